' Runs a ledger query over ODBC and loads the result into a new Excel worksheet, then relabels the
' headers, turns flag columns into Yes/No and formats the sheet. Control runs one way: the field
' list is built from the radio buttons, the connection DSN is chosen by process bitness, a
' client-side ADODB recordset is opened, a new sheet is added and named, and a QueryTable bound to
' the recordset fills it from A1. The recordset has to be open before the sheet exists, and the
' connection stays open until the refresh ends. The routine writes the shared fields GFName,
' CurrentSheetName and cDs and reads TCAAT_DisplayFldList13.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data
Imports Excel = Microsoft.Office.Interop.Excel
Imports system.IO
Imports Microsoft.Office.Tools.Excel
Imports PRISAREX_PF.processThread

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This loads the ledger cost breakup master into a new worksheet, using either the default
    ''' field list or the user-chosen one. Every failure while formatting the sheet is caught and
    ''' silenced, so the sheet may be left partly formatted.
    ''' </summary>
    Public Sub LedgerCostBreakup()
        ' This outer Try swallows anything the inner handlers rethrow, so the caller never
        ' receives an exception from this routine.
        Try
            ' Errors not handled more locally, such as a failed sheet add or QueryTable refresh,
            ' end the progress display and show the exception text.
            Try
                ' If neither radio button is checked, QueryString stays Nothing, which
                ' concatenates as an empty string, so the SELECT carries no field list.
                Dim QueryString As String = Nothing
                Dim Tab_Name As String = Nothing
                Dim Rsts As Microsoft.Office.Interop.Excel.QueryTable
                Dim i As Integer
                If Rb_Default.Checked = True Then
                    ' These 24 fields are in the same order as the headers written below and the
                    ' column letters used for formatting, so adding, removing or reordering one
                    ' means changing all three places.
                    QueryString = "$Name,$Parent,$_PrimaryGroup,$CreatedDate,$CreatedBy,$AlteredOn,$AlteredBy,$PayType,$PayStatType,$IsCostCentresOn,$IsCostTrackingOn,$AffectsStock,$ForPayroll,$Audited,$OpeningBalance,$_ClosingBalance,$_CashInFlow,$_CashOutFlow,$_Performance,$_ThisYearBalance,$_PrevYearBalance,$_ThisQuarterBalance,$_PrevQuarterBalance,$$Alias "
                ElseIf Rb_Display_Flds.Checked = True Then
                    ' Each chosen field gets a trailing comma and the last one is trimmed off. For
                    ' example, "$Name" and "$Parent" become "$Name,$Parent," and then
                    ' "$Name,$Parent".
                    For i = 0 To TCAAT_DisplayFldList13.Count - 1
                        QueryString = QueryString + TCAAT_DisplayFldList13(i).ToString + ","
                    Next i
                    QueryString = QueryString.TrimEnd(",")

                End If
                Tab_Name = "LedgerCostBreakup"
                ' From here on, every early exit ends this progress display before it returns.
                PRISAREX_PF.processThread.Show("Loading Ledger Cost Breakup Results...Please Wait")

                ' These are declared without a type so the COM objects from CreateObject are
                ' late-bound.
                Dim odbcCon = Nothing
                Dim AdoSrc = Nothing
                Dim i1 As Integer
                'Creating connection
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. ODBC DSNs are
                    ' tied to bitness, so the DSN has to match the host Office process.
                    If System.IntPtr.Size = 4 Then ' 32-bit
                        odbcCon = CreateObject("ADODB.Connection")
                        odbcCon.Open("DSN=TallyODBC_9000;")
                    ElseIf System.IntPtr.Size = 8 Then ' 64-bit
                        odbcCon = CreateObject("ADODB.Connection")
                        odbcCon.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Any failure to connect is reported to the user as Tally not being open,
                    ' whatever the actual cause.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                i1 = 1
                'Query execution
                Try
                    AdoSrc = CreateObject("ADODB.Recordset")
                    ' 3 is adUseClient. On Open, 1 is adOpenKeyset and 3 is adLockOptimistic. A
                    ' client-side cursor holds the whole result locally for the QueryTable to
                    ' read.
                    AdoSrc.CursorLocation = 3

                    AdoSrc.Open("Select " + QueryString + " from  " & Tab_Name & " ", odbcCon, 1, 3)
                    ' The inner Try keeps a failure here from reaching the catch below, which
                    ' would report it as Tally being closed.
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The recordset never opened, so only the connection needs closing before
                    ' returning.
                    odbcCon.Close()
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

                GFName = "Ledger Cost Breakup"
                ' Sheets.Add makes the new sheet active, and every ActiveSheet reference that
                ' follows depends on that.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                ' Excel rejects a sheet name already in use in the workbook. The fallback adds the
                ' current millisecond (0–999), for example "Mst_LedgerCostBreakup_437".
                ' CurrentSheetName records whichever name was applied.
                Try
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Name = "Mst_LedgerCostBreakup"
                        CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    End With
                Catch ex As Exception
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Name = "Mst_LedgerCostBreakup_" & Now.Millisecond
                        CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    End With
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try

                Try
                ' With the ADO recordset passed as Connection, the refresh writes the field names
                ' as row 1 and the records below it, starting at A1.
                With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index)
                    Rsts = .QueryTables.Add(Connection:=AdoSrc, Destination:=.Range("A1"))
                    ' This resets the shared cDs field to an empty DataSet. Nothing in this
                    ' routine fills it.
                    cDs = New DataSet
                    Rsts.Refresh()
                End With
                Finally
                ' The connection is no longer needed once the refresh has finished or failed.
                odbcCon.Close()
                odbcCon = Nothing
                End Try

                Try
                    ' Alerts are turned off so the Replace calls below raise no dialog, for
                    ' example when they find nothing to replace.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    ' The selection runs from A1 to the end of the filled header row. Because
                    ' LookAt is xlPart, every "$" is removed, so "$_PrimaryGroup" becomes
                    ' "_PrimaryGroup" and "$$Alias" becomes "Alias". With a user-chosen list,
                    ' these cleaned names stay as the headers.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    ' The friendly labels are written by position, so they are correct only for
                    ' the default field order.
                    If Rb_Default.Checked = True Then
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
                        Globals.ThisAddIn.Application.Cells(1, 24).value = "Alias"
                    End If

                    ' The column letters here and in the formatting below follow the default field
                    ' order: J:K are the cost centre and cost tracking flags, L:N are Affects
                    ' Stock, ForPayroll and Audited, and O:W are the nine amount columns. The
                    ' Yes/No conversion runs only for the default list; with a user-chosen field
                    ' list the formatting lands on whatever fields occupy those positions.
                    If Rb_Default.Checked = True Then
                    ' The selection extends from J2:K2 down to the end of the filled block in
                    ' column J, so a blank cell in column J stops the conversion there.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("J2:K2").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                    ' xlWhole matches entire cell values only, so "10" or "-1" is never partly
                    ' rewritten by the "1" search. Both 1 and -1 become Yes and 0 becomes No.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range("L2:N2").Select()
                    ' Unlike J:K, these are whole columns. The text headers in row 1 match none of
                    ' the search values, so they are left unchanged.
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    End If

                    ' This colours the sheet tab with palette index 4 of the workbook.
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                    ' Everything is left-aligned first. Row 1 is then centred and specific columns
                    ' are right-aligned, and those later settings override this one because they
                    ' come after it.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' FreezePanes freezes above the selected row, so selecting row 2 keeps the
                    ' header row visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                    Try
                        ' These whole-column settings include row 1, so in A, B, F and O:W the
                        ' header alignment set above is replaced.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("O2:R2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("S2:W2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception
                    End Try
                    Try
                        'Value Column as Decimals for the imported query results
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("O:W").EntireColumn.Select()
                        ' The built-in Comma style shows the amount columns with thousands
                        ' separators and two decimals.
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' AutoFilter toggles filtering on the region around A1. The sheet is new
                        ' and has none, so this turns it on.
                        Globals.ThisAddIn.Application.Selection.AutoFilter

                    Catch ex As Exception
                    End Try

                    Try
                        ' These run after the headers and sheet name are final. Any failure is
                        ' ignored so the remaining steps still run.
                        GlobalVariable1.HormoniseColName()
                        GlobalVariable1.HormoniseWorksheetName()
                    Catch ex As Exception
                    End Try

                    Try
                        ' When row 2 is empty, the result is treated as having no records. The
                        ' whole sheet is cleared and replaced by a single message.
                        If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Rows(2)) = 0 Then
                            ' XFD1048576 is the last cell of an .xlsx sheet. ClearContents removes
                            ' values but keeps formatting, so row 1 stays bold and centred under
                            ' the message.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents()
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' Sorting runs after the empty check, so it also runs on a sheet that
                        ' holds only the "No Records Found" message.
                        Sorting_Data()
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                Catch ex As Exception
                    ' A formatting failure that reaches here ends the progress display and
                    ' re-enables alerts without telling the user. The sheet keeps whatever
                    ' formatting was already applied.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Catch ex As Exception
        End Try
    End Sub


End Class
