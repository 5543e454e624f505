' Imports pay heads from an accounting data source, reached through an ODBC DSN, into a new Excel
' worksheet and formats them as a report. The click handler asks the user to confirm, opens an
' ADODB connection whose DSN depends on process bitness, and opens a recordset on the PayHead
' table. It hands that recordset to an Excel QueryTable, which writes the rows at A1 of a freshly
' added sheet. The headers are then set to fixed labels, four flag columns are rewritten as
' Yes/No, and alignment, number styles, frozen panes and an AutoFilter are applied. Screen
' updating and alerts are off during the run and are switched back on before returning on the
' success path and on the handled failure paths.
Imports System
Imports System.Linq
Imports System.Data
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Office = Microsoft.Office.Core
Imports System.Text.RegularExpressions
Imports System.Net.Http
Imports System.Windows.Forms.MessageBox
Imports system.Data.OleDb
Imports System.Data.SqlClient
Imports System.Xml.XPath
Imports CustomTabControl
Imports GrdLibrary
Imports GrdLibrary.Gridinfo
Imports System.Math
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports cmccrackyal
Imports System.Management
Imports Microsoft.VisualBasic.ApplicationServices
Imports PreadsheetformattingModule.FormatModules
Imports ReportsSheetStyles.SheetFormat

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Runs when the Payroll_Salary command bar button is clicked. Data moves one way: DSN
    ''' connection, then recordset, then QueryTable, then worksheet. The QueryTable must exist and
    ''' be refreshed before any formatting step, because those steps read the cells the refresh
    ''' writes. The outer Try at the end swallows anything not handled inside, so the button never
    ''' raises an error back to Excel.
    ''' </summary>
    Private Sub Payroll_Salary_Click(ByVal Ctrl As Office.CommandBarButton, ByRef CancelDefault As Boolean) Handles Payroll_Salary.Click
        ' Redraw and alert prompts are turned off before the dialog so that the sheet rename and
        ' the large clear-contents further down run without prompts. The No branch at the end
        ' turns them back on.
        Application.ScreenUpdating = False
        Application.DisplayAlerts = False
        Try
            Dim Result As DialogResult = MessageBox.Show("Do you want to import ""Salary details"" from Tally? ", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            If (Result = DialogResult.Yes) Then
                Application.ScreenUpdating = False
                Application.DisplayAlerts = False
                Dim cNtObject As Object = Nothing
                Try
                    Dim fields As String = Nothing
                    Dim TB As String = Nothing

                    ' Each entry is a source column with a leading $, and most also have a
                    ' bracketed alias. The order here sets the sheet's column order: Name lands in
                    ' A, Is Cost Center On in column 15 (O), and Altered By in column 32 (AF). The
                    ' fixed header labels and the column letters used in formatting below depend
                    ' on this order, so adding or moving a field means updating all of them.
                    fields = "$Name,$Address,$TaxType as [Tax Type],$PayType as [Pay Type],$PayslipName as [Payslip Name],$AttendanceType as [Attendance Type],$LeaveType as [Leave Type],$CalculationPeriod as [Calculation Period],$RoundingMethod as [Rounding Method],$ComputationType as [Computation Type],$CalculationType as [Calculation Type],$ITNature as [IT Nature],$ITComponent as [IT Component],$ServiceCategory as [Service Category],$IsCostCentresOn as [Is Cost Center On],$ShowinPayslip as [Show In Payslip],$UseForGratuity as [Use For Gratuity],$IsTDSProjected as [Is TDS Projected],$CalculationBasis as [Calculation Basis],$RoundingLimit as [Rounding Limit],$OpeningBalance as [Opening Balance],$_ClosingBalance as [Closing Balance],$_PrimaryGroup as [Primary Group],$_OnAccountValue as [On Account Value],$_ThisYearBalance as [This Year Balance],$_PrevYearBalance as [Previous Year Balance],$_ThisQuarterBalance as [This Quarter Balance],$_PrevQuarterBalance as [Previous Quarter Balance],$CreatedOn as [Created On],$CreatedBy as [Created By],$AlteredOn as [Altered On],$AlteredBy as [Altered By]"
                    TB = "PayHead"

                    ' The progress bar started here is closed by EndProgressBar on every branch
                    ' shown below, both on success and on failure.
                    STartProgressBar()

                    Dim i As Integer
                    Dim rSObject As Object = Nothing
                    Dim Qtable As Excel.QueryTable

                    'Connection establish
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. Each bitness
                        ' needs its own DSN name, so the matching ODBC driver is used. On any
                        ' other size no connection is created, and the recordset open below then
                        ' fails into its catch.
                        If IntPtr.Size = 4 Then
                            cNtObject = CreateObject("ADODB.Connection")
                            cNtObject.Open("DSN=TallyODBC_9000;")

                        ElseIf IntPtr.Size = 8 Then
                            cNtObject = CreateObject("ADODB.Connection")
                            cNtObject.Open("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As Exception

                        ' When the connection fails, the progress bar is closed and Excel redraw
                        ' and alerts are restored before the message box. Because of Exit Sub,
                        ' none of the later cleanup runs, so it has to happen here.
                        HttpReplace()

                        EndProgressBar()

                        Application.ScreenUpdating = True
                        Application.DisplayAlerts = True
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Leaving early skips the sheet creation, so a failed connection adds no
                        ' empty worksheet to the workbook.
                        Exit Sub
                    End Try

                    'RecordSet establish
                    i = 1
                    Try
                        rSObject = CreateObject("ADODB.Recordset")
                        ' These are ADODB constants. CursorLocation 3 is a client-side cursor. In
                        ' Open, 1 is a keyset cursor and 3 is optimistic locking. A client-side
                        ' cursor loads the rows locally, which is why the connection can be closed
                        ' right after the QueryTable refresh.
                        rSObject.CursorLocation = 3
                        ' The query text is built by concatenation and reads "Select
                        ' $Name,$Address,... from  PayHead ". It uses the same field list that
                        ' drives the column layout.
                        rSObject.Open("Select " & fields & " from  " & TB & " ", cNtObject, 1, 3)
                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception

                        HttpReplace()

                        EndProgressBar()

                        Application.ScreenUpdating = True
                        Application.DisplayAlerts = True
                        ' At this point the connection may already be open, so it is closed here
                        ' before the early exit. The recordset failure path is the only early exit
                        ' that has a connection to release.
                        If cNtObject IsNot Nothing Then cNtObject.Close()
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try

                    Try

                        HttpReplace()
                    Catch ex As Exception

                    End Try

                    gfname = "Salary Info"
                    Try
                        ' A rerun skips both the company lookup and the activity-log entry. Only a
                        ' fresh click from the button records a log row.
                        If TCAAT_Rerun_Status = "Yes" Then
                            'Do not call Activity log as anyways it will be called from "Run" button
                        Else
                            Try
                                GetCompanyName()
                            Catch ex As Exception

                            End Try
                            '==========Call Log=====================
                            ALgReActualFuncName = "Salary Info"
                            ' The activity-log fields are all filled before TCAAT_AddTo_Table(1)
                            ' is called. Each lookup of the active workbook or sheet sits in its
                            ' own Try, so a missing workbook leaves that field unchanged rather
                            ' than aborting the import.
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



                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add() 'need to add new sheet before Query table name --> camel case is being followed for Query Table Name

                    Try
                        ' The rename to "SalaryInfo" fails when a sheet with that name already
                        ' exists. The fallback then appends the current millisecond, for example
                        ' "SalaryInfo_437". If that name is also taken, the exception reaches the
                        ' outer catch and the import stops after cleanup.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "SalaryInfo"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "SalaryInfo" & "_" & Now.Millisecond
                    End Try

                    Try
                        ' Delimiters runs after the new sheet exists and before the QueryTable is
                        ' created, and a failure inside it is ignored.
                        Delimiters()
                    Catch ex As Exception

                    End Try

                    ' Worksheets(ActiveSheet.Index) is used to reach the sheet just added and
                    ' renamed, and the QueryTable is anchored at its A1. The recordset is passed
                    ' as the connection, so the refresh reads rows straight from it.
                    Qtable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rSObject, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                    cDs = New DataSet()
                    'any normal fields can be written here to refresh from ODBC driver, fields having no data will blank
                    Qtable.Refresh()
                    ' The connection is released right after the refresh, because the rows are
                    ' already on the sheet. Setting it to Nothing also stops the outer catch from
                    ' closing it a second time.
                    cNtObject.Close()
                    cNtObject = Nothing

                    Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        ' A1 through the last contiguous header cell to its right is selected, and
                        ' any $ in those headers is stripped. This covers headers without an
                        ' alias, such as $Name and $Address, which otherwise keep the source
                        ' prefix.
                        Globals.ThisAddIn.Application.Cells(1, 1).select()                                                                                      'values with $ signs (whose value has no datta)  will be alone only refreshed on last
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()                      'which can be done here with help of cell macro
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        ' The 32 headers are written explicitly in the same order as the field
                        ' list. The sheet therefore gets readable labels whatever names the driver
                        ' returns for each column.
                        Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                        Globals.ThisAddIn.Application.Cells(1, 2).value = "Address"
                        Globals.ThisAddIn.Application.Cells(1, 3).value = "Tax Type"
                        Globals.ThisAddIn.Application.Cells(1, 4).value = "Pay Type"
                        Globals.ThisAddIn.Application.Cells(1, 5).value = "Payslip Name"
                        Globals.ThisAddIn.Application.Cells(1, 6).value = "Attendance Type"
                        Globals.ThisAddIn.Application.Cells(1, 7).value = "Leave Type"
                        Globals.ThisAddIn.Application.Cells(1, 8).value = "Calculation Period"
                        Globals.ThisAddIn.Application.Cells(1, 9).value = "Rounding Method"
                        Globals.ThisAddIn.Application.Cells(1, 10).value = "Computation Type"
                        Globals.ThisAddIn.Application.Cells(1, 11).value = "Calculation Type"
                        Globals.ThisAddIn.Application.Cells(1, 12).value = "IT Nature"
                        Globals.ThisAddIn.Application.Cells(1, 13).value = "IT Component"
                        Globals.ThisAddIn.Application.Cells(1, 14).value = "Service Category"
                        Globals.ThisAddIn.Application.Cells(1, 15).value = "Is Cost Center On"
                        Globals.ThisAddIn.Application.Cells(1, 16).value = "Show In Payslip"
                        Globals.ThisAddIn.Application.Cells(1, 17).value = "Use For Gratuity"
                        Globals.ThisAddIn.Application.Cells(1, 18).value = "Is TDS Projected"
                        Globals.ThisAddIn.Application.Cells(1, 19).value = "Calculation Basis"
                        Globals.ThisAddIn.Application.Cells(1, 20).value = "Rounding Limit"
                        Globals.ThisAddIn.Application.Cells(1, 21).value = "Opening Balance"
                        Globals.ThisAddIn.Application.Cells(1, 22).value = "Closing Balance"
                        Globals.ThisAddIn.Application.Cells(1, 23).value = "Primary Group"
                        Globals.ThisAddIn.Application.Cells(1, 24).value = "On Account Value"
                        Globals.ThisAddIn.Application.Cells(1, 25).value = "This Year Balance"
                        Globals.ThisAddIn.Application.Cells(1, 26).value = "Previous Year Balance"
                        Globals.ThisAddIn.Application.Cells(1, 27).value = "This Quarter Balance"
                        Globals.ThisAddIn.Application.Cells(1, 28).value = "Previous Quarter Balance"
                        Globals.ThisAddIn.Application.Cells(1, 29).value = "Created On"
                        Globals.ThisAddIn.Application.Cells(1, 30).value = "Created By"
                        Globals.ThisAddIn.Application.Cells(1, 31).value = "Altered On"
                        Globals.ThisAddIn.Application.Cells(1, 32).value = "Altered By"

                        ' Column 15 (Is Cost Center On) is selected from row 2 down to the last
                        ' contiguous filled cell, and its flag values are rewritten in place. The
                        ' same three replacements follow for columns 16, 17 and 18.
                        Globals.ThisAddIn.Application.Cells(2, 15).select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                        ' "-1" is replaced before "1". In the reverse order, a cell holding -1
                        ' would first become "-Yes" and would no longer match. The 0 to No step
                        ' runs last, after every form of true has been handled.
                        Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                        ' Column 16 (Show In Payslip) gets the same flag rewrite, in the same
                        ' order, as column 15.
                        Globals.ThisAddIn.Application.Cells(2, 16).select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                        Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                        ' Column 17 (Use For Gratuity) gets the same -1, 1 and 0 rewrite.
                        Globals.ThisAddIn.Application.Cells(2, 17).select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                        Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                        ' Column 18 (Is TDS Projected) is the last flag column. After this, every
                        ' flag column shows Yes/No instead of numeric values.
                        Globals.ThisAddIn.Application.Cells(2, 18).select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                        Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                        ' Columns are autofitted once before alignment and again after the header
                        ' row is bolded. The second fit allows for the wider bold header text.
                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                        ' With row 2 selected, FreezePanes fixes row 1 in place, so the headers
                        ' stay visible while scrolling.
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        Try
                            ' Columns S to V (Calculation Basis to Closing Balance), X to AC (On
                            ' Account Value to Created On) and AE (Altered On) are right-aligned.
                            ' This overrides the left alignment given to the used range above. The
                            ' block is wrapped in its own Try so the Comma styles below still get
                            ' applied even if it fails.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("S2:V2").Select()
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            Globals.ThisAddIn.Application.ActiveSheet.Range("X2:AC2").Select()
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            Globals.ThisAddIn.Application.ActiveSheet.Range("AE2").Select()
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Catch ex As Exception
                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("U:V").EntireColumn.Select()
                            ' Columns U and V are Opening Balance and Closing Balance. The Comma
                            ' style gives them thousand separators, and this holds only while the
                            ' field order above stays the same.
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try
                        Try
                            ' Columns X to AB are On Account Value through Previous Quarter
                            ' Balance, which get the same Comma style as the other amount columns.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("X:AB").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try

                        Try
                            ' AutoFilter is toggled from A1, after all headers and formats are in
                            ' place, so that the filter range covers the whole header row.
                            Globals.ThisAddIn.Application.Range("A1").Select()                                            'Filter has disturbs other filtered sheet
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception
                        End Try
                        Try
                            ' HormoniseColName and HormoniseWorksheetName run after the
                            ' formatting, each in its own Try, so a failure in either still leaves
                            ' a formatted sheet.
                            HormoniseColName()
                        Catch ex As Exception
                        End Try
                        Try
                            HormoniseWorksheetName()
                        Catch ex As Exception
                        End Try
                        Try                                                                                                                 'Already Tally does not have any data show this error message as well
                            ' An empty import is detected when columns A to E of row 2 are all
                            ' empty. A sheet holding only headers is treated as having no data.
                            If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                                ' A1:XFD1048576 is the full grid of a modern workbook. Clearing it
                                ' removes the headers as well, so the sheet is left with only the
                                ' "No Records Found" message in A1.
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                Globals.ThisAddIn.Application.Selection.ClearContents()
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                            End If
                        Catch ex As Exception
                        End Try

                        ' The cursor goes back to A1 and redraw and alerts are switched on while
                        ' still inside the Try. The catch below repeats this, so a formatting
                        ' error does not leave Excel frozen.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                    End Try

                    ' This runs whether the formatting Try succeeded or failed, so the progress
                    ' bar is always closed once the sheet has been filled.
                    EndProgressBar()

                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                Catch ex As Exception
                    ' This outer handler catches errors from the rename fallback, the query table,
                    ' or the Refresh. It closes the progress bar and the connection and restores
                    ' the settings so Excel is not left without redraw.
                    EndProgressBar()
                    ' cNtObject is only non-Nothing here if the failure happened before the close
                    ' after Refresh, so an open connection gets released.
                    If cNtObject IsNot Nothing Then cNtObject.Close()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                End Try
                ' These lines run after both the success path and the outer catch, and turn Excel
                ' redraw and alerts back on a final time.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Else
                ' When the user answers No, nothing is imported, and only the settings changed at
                ' the start of the handler are restored.
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
