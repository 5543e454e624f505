' Imports ledger-wise cost figures from a local ODBC data source into a new worksheet of the
' active workbook when a command bar button is clicked. After the user confirms, the handler opens
' an ADO connection and recordset, binds the recordset to a QueryTable on a fresh sheet, and
' refreshes it to pull the rows in. It then rewrites the header row, converts flag columns to
' Yes/No and formats the sheet. Screen updating and alerts are switched off for the work and
' switched back on on every exit path reached inside the outer Try. Shared add-in state such as
' GFName and the activity-log fields is set along the way for the helper routines called here.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Each failure stage shows its own message and exits early. The outermost Catch is empty, so
    ''' anything that escapes the inner handlers ends the click silently.
    ''' </summary>
    Friend Sub Cost_Centre_Breakup_Ledger_Cost_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Cost_Centre_Breakup_Ledger_Cost.Click
        Try
            Dim retVal As DialogResult = MessageBox.Show("Do you want to import ""Ledger-wise Cost Breakup"" from Tally? ", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            ' Only an explicit Yes continues; No or closing the box restores the Excel settings
            ' and leaves without touching the workbook.
            If retVal = Windows.Forms.DialogResult.Yes Then
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            ' Both settings stay off until one of the exit paths below turns them back on.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim oCn As Object = Nothing

            Try
                Dim TDLField As String = Nothing
                Dim TDLName As String = Nothing

                ' The 23 fields map in order onto columns A to W of the new sheet, and the header
                ' and formatting code below depends on that order. Adding or moving a field shifts
                ' every fixed column letter used later.
                TDLField = "$Name,$Parent,$_PrimaryGroup,$CreatedDate,$CreatedBy,$AlteredOn,$AlteredBy,$PayType,$PayStatType,$IsCostCentresOn,$IsCostTrackingOn,$AffectsStock,$ForPayroll,$Audited,$OpeningBalance,$_ClosingBalance,$_CashInFlow,$_CashOutFlow,$_Performance,$_ThisYearBalance,$_PrevYearBalance,$_ThisQuarterBalance,$_PrevQuarterBalance "
                TDLName = "LedgerCostBreakup"

                STartProgressBar()
                Dim oQt As Microsoft.Office.Interop.Excel.QueryTable
                Dim oRes As Object = Nothing
                Dim vState As Integer

                Try
                    ' The DSN is chosen by process bitness: IntPtr.Size is 4 in a 32-bit Excel and
                    ' 8 in a 64-bit one. Any other size leaves oCn as Nothing, and the recordset
                    ' open then fails into the catch below.
                    If IntPtr.Size = 4 Then ' 32bit
                        oCn = CreateObject("ADODB.Connection")
                        oCn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then ' 64bit
                        oCn = CreateObject("ADODB.Connection")
                        oCn.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                vState = 1

                Try
                    oRes = CreateObject("ADODB.Recordset")
                    ' A value of 3 is the ADO client-side cursor, so the whole result set is
                    ' fetched into the recordset before the QueryTable reads it.
                    oRes.CursorLocation = 3
                    ' Cursor type 1 and lock type 3 are the ADO keyset cursor and optimistic
                    ' locking. The table name follows FROM and the field list follows SELECT.
                    oRes.Open("Select " & TDLField & " from  " & TDLName & " ", oCn, 1, 3)

                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    ' The connection is closed here because the normal close further down is never
                    ' reached on this path.
                    If oCn IsNot Nothing Then oCn.Close()

                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                ' Set before the logging and helper calls below, which read this shared name.
                GFName = "CostCentre_LedgerCost"


                Try

                    ' On a rerun the company lookup and activity-log entry are skipped, so each
                    ' import is logged only once. Any error in this block is swallowed and the
                    ' import still goes ahead.
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else
                        Try
                            GetCompanyName()
                        Catch ex As Exception
                        End Try

                        ' These globals must all be filled before TCAAT_AddTo_Table runs, which
                        ' reads them.
                        ALgReActualFuncName = "CostCentre_LedgerCost"
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld

                        Try
                            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                        Catch ex As Exception
                        End Try
                        Try
                            ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex As Exception
                        End Try
                        Try
                            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Catch ex As Exception
                        End Try

                        TCAAT_AddTo_Table(1)

                    End If
                Catch ex As Exception

                End Try

                ' The new sheet becomes the active sheet, and every ActiveSheet reference after
                ' this line targets it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' Renaming throws if a sheet with this name already exists. The fallback
                    ' appends the current millisecond, for example LedgerCostBreakup_347, so
                    ' repeated imports in one workbook still get distinct names.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "LedgerCostBreakup"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "LedgerCostBreakup_" & Now.Millisecond
                End Try
                Try

                    Delimiters()
                Catch ex As Exception
                End Try


                ' The QueryTable is bound to the already-open recordset and writes into A1 of the
                ' active sheet, found through its index.
                oQt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRes, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                cDs = New DataSet
                ' Refresh copies the rows into the sheet. The connection is closed only after
                ' that, because the recordset needs it until the data has been read.
                oQt.Refresh()
                oCn.Close()
                oCn = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    ' Selects the contiguous header cells from A1 rightwards. The $ prefixes are
                    ' stripped, and the explicit header texts below then overwrite these cells
                    ' anyway.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                                  MatchCase:=False, SearchFormat:=False, _
                                  ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Created Date"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Created By"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Altered On"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Altered By"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Pay Type"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Pay StatType"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Is CostCentres On"
                    Globals.ThisAddIn.Application.Cells(1, 11).value = "Is Cost Tracking On"
                    Globals.ThisAddIn.Application.Cells(1, 12).value = "Affects Stock"
                    Globals.ThisAddIn.Application.Cells(1, 13).value = "ForPayroll"
                    Globals.ThisAddIn.Application.Cells(1, 14).value = "Audited"
                    Globals.ThisAddIn.Application.Cells(1, 15).value = "Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 16).value = "Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 17).value = "Cash InFlow"
                    Globals.ThisAddIn.Application.Cells(1, 18).value = "Cash OutFlow"
                    Globals.ThisAddIn.Application.Cells(1, 19).value = "Performance"
                    Globals.ThisAddIn.Application.Cells(1, 20).value = "This Year Balance"
                    Globals.ThisAddIn.Application.Cells(1, 21).value = "Prev Year Balance"
                    Globals.ThisAddIn.Application.Cells(1, 22).value = "This Quarter Balance"
                    Globals.ThisAddIn.Application.Cells(1, 23).value = "Prev Quarter Balance"

                    ' J and K hold the two cost-centre flags. The selection runs down from row 2
                    ' to where End(xlDown) stops in the first column.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("J2:K2").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                    ' Whole-cell matching means only a cell holding exactly 1 becomes Yes; a value
                    ' such as 10 is left alone. True may arrive as 1 or -1, so both are mapped,
                    ' and 0 becomes No.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                              MatchCase:=False, SearchFormat:=False, _
                              ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                              MatchCase:=False, SearchFormat:=False, _
                              ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                              MatchCase:=False, SearchFormat:=False, _
                              ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range("L2:N2").Select
                    ' For L to N the entire columns are used, so row 1 is searched too. Its header
                    ' texts never equal 1, -1 or 0, so they stay unchanged.
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                              MatchCase:=False, SearchFormat:=False, _
                              ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                              MatchCase:=False, SearchFormat:=False, _
                              ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                              MatchCase:=False, SearchFormat:=False, _
                              ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before freezing keeps row 1 visible as a fixed header while
                    ' scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    ' Autofit runs again because bolding the header row can widen it beyond the
                    ' first fit.
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    ' Alignment failures are ignored so that the number style and filter steps
                    ' below still run.
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.Range("O2:R2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        ' This range reaches column Y, past the last data column W, so it also
                        ' aligns empty columns.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("S2:Y2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                    Catch ex As Exception
                    End Try

                    Try
                        ' O to W are the balance and cash-flow columns, and they get the Comma
                        ' number style.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("O:W").EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' Turns on AutoFilter for the data block around A1.
                        Globals.ThisAddIn.Application.Selection.AutoFilter
                    Catch ex As Exception
                    End Try

                    Try
                        ' Both helpers work on the active sheet's current column and sheet names,
                        ' so they run only after the headers and the sheet name are final.
                        HormoniseColName()
                        HormoniseWorksheetName()
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                    Globals.ThisAddIn.Application.DisplayAlerts = True

                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                ' Reached when an error escapes from the sheet or QueryTable steps. If the
                ' connection is still open it is closed before the failure message.
                If oCn IsNot Nothing Then oCn.Close()
                MessageBox.Show("Ledger-wise Cost Breakup could not be imported.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            ' Both the success path and the failure path above fall through to here, so Excel
            ' settings are restored either way.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        Catch ex As Exception

        End Try

    End Sub

End Class
