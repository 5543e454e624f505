Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal
Imports System.Drawing
Imports WINCER_PF

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pulls ledger rows with three fields from the Tally ODBC source through ADO into a new
    ''' worksheet by way of a QueryTable, then relabels and formats the result. Screen updating and
    ''' alerts are switched off first, so the sheet creation, the data load and the formatting run
    ''' without redraws or prompts.
    ''' </summary>
    Sub LM_VAT()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            Try
                Dim strSelectFields As String
                Dim swhere As String
                Dim strfromfields As String
                Dim arCompany As Integer

                strSelectFields = "$Name As [LedgerName], $VATApplicable As [VATApplicable], $VATDealerType As [VATDealerType]"
                strfromfields = "Ledger"

                processThread.Show("Extracting Ledger Masters - VAT details...Please Wait")
                Dim qt As QueryTable
                Dim MyConnection As Object
                Dim MyRecordSet As Object

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' chosen matches the bitness of the host Excel process, as an ODBC driver
                    ' must.
                    If IntPtr.Size = 4 Then
                        MyConnection = CreateObject("ADODB.Connection")
                        MyConnection.Open("DSN=TallyODBC_9000;")    '32 Bit
                    ElseIf IntPtr.Size = 8 Then
                        MyConnection = CreateObject("ADODB.Connection")
                        MyConnection.Open("DSN=TallyODBC64_9000;")    '64 Bit
                    End If
                Catch ex As Exception
                    ' A failed Open lands here. Screen updating is restored before the message
                    ' box, and the method returns before any sheet is added.
                    HttpReplace()
                    EndProgressBar()

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                'Start writing data to RecordSet

                arCompany = 1

                Try
                    MyRecordSet = CreateObject("ADODB.Recordset")
                    ' CursorLocation 3 is adUseClient, so the result is fetched into a client-side
                    ' cursor. The Open arguments 1 and 3 are adOpenKeyset and adLockOptimistic.
                    MyRecordSet.CursorLocation = 3


                    ' The SQL is built as "Select <fields> From Ledger" followed by swhere. The
                    ' $-prefixed source fields are aliased here, and the header row is rewritten
                    ' again after the load.
                    MyRecordSet.Open("Select " & strSelectFields & " From " & strfromfields & "" & swhere & "", MyConnection, 1, 3)
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                    ' This failure path matches the connection one, but it also closes and
                    ' releases the connection that is already open before leaving.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    MyConnection.Close()
                    MyConnection = Nothing
                    Exit Sub
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

                GFName = "LM - VAT"
                Try
                    ' When TCAAT_Rerun_Status is "Yes", no activity-log details are captured.
                    ' Otherwise each value is read in its own Try, so one failure does not stop
                    ' the rest. The workbook, sheet and path are taken before Sheets.Add, so they
                    ' describe the sheet that was active beforehand.
                    If GlobalVariable1.TCAAT_Rerun_Status = "Yes" Then
                    Else
                        Try
                            GetCompanyName()

                        Catch ex As Exception

                        End Try
                        ALgReActualFuncName = "LM - VAT"
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        Try
                            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                        Catch ex As Exception

                        End Try
                        Try
                            ActivityLogWrkShtName = (Globals.ThisAddIn.Application.ActiveSheet).Name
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

                ' The Finally closes and releases the recordset and connection whether the sheet
                ' creation, the rename or the refresh succeeds or throws.
                Try
                ' Sheets.Add inserts the new sheet and makes it active, so every ActiveSheet
                ' reference below points to it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_LM_VAT"
                Catch ex As Exception
                    ' Renaming throws when the name is taken. The fallback appends the current
                    ' second, 0 to 59, as in "Mst_LM_VAT_37", and counts on while that name is
                    ' taken too.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("Mst_LM_VAT_" & Now.Second)
                End Try

                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try
                ' The QueryTable is bound to the open ADO recordset with output anchored at A1.
                ' Nothing is written to the sheet until Refresh runs.
                qt = Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=MyRecordSet, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))


                cDs = New DataSet

                ' Refresh copies the recordset into the sheet, with the field names in row 1 and
                ' the data from row 2. It must run before the Finally closes the recordset.
                qt.Refresh()

                Finally
                    MyRecordSet.Close()
                    MyRecordSet = Nothing
                    MyConnection.Close()
                    MyConnection = Nothing
                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' Selecting A1 and extending with End(xlToRight) selects the contiguous header
                    ' cells, and Replace strips any "$" from them. The three header cells are then
                    ' overwritten with fixed names, so columns A to C carry these labels whatever
                    ' the driver returned.
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.Cells(1, 1).Value = "LedgerName"
                    Globals.ThisAddIn.Application.Cells(1, 2).Value = "VATApplicable"
                    Globals.ThisAddIn.Application.Cells(1, 3).Value = "VATDealerType"
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                    ' Selecting row 2 before setting FreezePanes freezes the rows above it, which
                    ' keeps the header visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    'BOLD FIRST ROW & CENTER TEXT
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    ' Autofit runs again because the bold header text can be wider than it was
                    ' when the columns were first fitted.
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                    Try
                        ' Expanding A2:C2 to whole columns left-aligns columns A to C, including
                        ' their row 1 cells. Within those columns this overrides the centring just
                        ' given to the header row.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' With A1 selected, AutoFilter adds filter buttons to the header row
                            ' of the surrounding data block.
                            Globals.ThisAddIn.Application.Selection.AutoFilter
                        Catch ex As Exception

                        End Try
                        Try
                            GlobalVariable1.HormoniseColName()
                            GlobalVariable1.HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' If formatting fails, the progress display is closed and alerts are turned
                    ' back on. The loaded data stays on the new sheet.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                End Try

                ' The progress display is closed on the normal path as well as in every catch that
                ' can be reached after it was shown.
                EndProgressBar()
            Catch ex As Exception
                ' Any exception escaping the inner block is swallowed after the progress display
                ' is closed. The outermost Try also swallows everything, so this method never
                ' throws to its caller.
                EndProgressBar()
            End Try
        Catch ex As Exception

        End Try

    End Sub
End Class
