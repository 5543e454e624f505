' Imports the professional tax computation table from an ODBC data source into a new worksheet of
' the active workbook, after the user confirms. The handler opens a late-bound ADO connection
' whose DSN matches the process bitness and reads the 26 fields into a client-side recordset. It
' hands that recordset to a QueryTable, which writes it at A1. It then relabels the headers,
' transposes the block so each field becomes a row and each record a column, right-aligns the
' amount and date rows, freezes column A and adds a filter. Excel's ScreenUpdating and
' DisplayAlerts stay off while it runs and are switched back on when it finishes normally or after
' a handled error. Shared add-in fields are set along the way for activity logging, which runs
' unless the rerun status is Yes.
Imports System.Drawing
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office
Imports Office = Microsoft.Office.Core
Imports StringExtensions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools
Imports System.Linq
Imports WINCER_Tab.CustomTabControl
Imports System.Drawing.Text
Imports System.Drawing.Color
Imports Newtonsoft.Json
Imports System.Windows.Forms.Ribbon35
Imports System.Windows.Controls
Imports WINCER_PF
Imports WINCER_GRD
Imports Microsoft.Win32
Imports System.Security
Imports System.Management
Imports System.Data
Imports ADODB
Imports ExcelDataReader


Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase


    ''' <summary>
    ''' Handles the Prof. Tax menu button. Nothing changes unless the user answers Yes. Every exit
    ''' path turns screen updating back on, and the normal path also restores alerts. An error
    ''' while importing closes the connection and is shown to the user.
    ''' </summary>
    Private Sub Compliances_Prof_Tax_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Compliances_Prof_Tax.Click

        ' Both settings are switched off before the prompt appears, so the No branch and every
        ' early exit below have to turn them back on themselves.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try

            Dim result = MessageBox.Show("Do you want to import ""Prof. Tax Computations"" from Tally? ", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            ' Answering No leaves the workbook untouched. Exit Sub skips the restore at the end of
            ' the Yes branch, so both settings are restored here first.
            If result = DialogResult.No Then
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            Else

                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' Declared outside the inner Try and set to Nothing so the error handlers can test
                ' whether a connection exists before calling Close on it.
                Dim conn = Nothing
                Try

                    Dim FieldsTitle As String = Nothing
                    Dim Tablename As String = Nothing

                    ' Each $-prefixed name is read from the table. Names aliased with as [...]
                    ' come back under that alias, and the rest keep their $ prefix, which is
                    ' stripped on the sheet later. This order fixes the order of the 26 headers
                    ' written further down.
                    FieldsTitle = "$Name,$Address,$Parent,$TaxType as [Tax Type],$PayType as [Pay Type],$PayslipName as [Payslip Name],$AttendanceType as [Attendance Type],$LeaveType as [Leave Type],$CalculationPeriod as [Calculation Period],$RoundingMethod as [Rounding Method],$ComputationType as [Computation Type],$CalculationType as [Calculation Type],$PayStatType as  [Pay Stat Type],$ProfessionalTaxNumber as [Professional Tax Number],$OpeningBalance as [Opening Balance],$_ClosingBalance as [Closing Balance],$_PrimaryGroup as [Primary Group],$_OnAccountValue as [On Account Value],$_CashOutFlow as [Cah OutFlow],$_ThisYearBalance as [This Year Balance],$_PrevYearBalance as [Previous Year Balance],$_ThisQuarterBalance as [This Quarter Balance],$CreatedDate as [Created On],$CreatedBy as [Created By],$AlteredOn as [Altered On],$AlteredBy as [Altered By]"

                    Tablename = "PTComputation"

                    STartProgressBar()

                    Dim qt As QueryTable

                    Dim rs = Nothing

                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. ODBC data
                        ' sources are registered separately for each bitness, so the DSN must
                        ' match the process Excel runs in.
                        If IntPtr.Size = 4 Then
                            conn = CreateObject("ADODB.Connection")
                            conn.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            'to the 64-bit processs
                            conn = CreateObject("ADODB.Connection")
                            conn.Open("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As Exception
                        ' Any failure to create or open the connection lands here and is reported
                        ' as the source not being open. No connection was opened, so there is
                        ' nothing to close.
                        HttpReplace()
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try

                    Dim Delimiter As Integer = 1

                    Try
                        rs = CreateObject("ADODB.Recordset")
                        rs.CursorLocation = 3 'adUseClient
                        ' The last two arguments are the ADO cursor type 1 (adOpenKeyset) and lock
                        ' type 3 (adLockOptimistic). With the client-side cursor set above, the
                        ' whole result is fetched into the recordset when it opens.
                        rs.Open("Select " & FieldsTitle & " from  " & Tablename & " ", conn, 1, 3)
                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                        ' A failed query closes the connection that was opened before reporting,
                        ' using the same message as a failed connection.
                        HttpReplace()
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        If conn IsNot Nothing Then conn.Close()
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try

                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                    GFName = "Prof_Tax"

                    Try
                        ' Activity logging is skipped when the shared rerun status is Yes.
                        ' Otherwise each value is captured inside its own Try, so a missing active
                        ' workbook or sheet leaves that field unchanged while the rest still run,
                        ' followed by TCAAT_AddTo_Table(1).
                        If TCAAT_Rerun_Status = "Yes" Then

                        Else
                            Try
                                GetCompanyName()
                            Catch ex As Exception

                            End Try
                            ALgReActualFuncName = "Prof_Tax"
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

                    ' Sheets.Add inserts the new sheet before the active one and activates it, so
                    ' the ActiveSheet references from here on point at the import sheet.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                    Try
                        ' If a sheet named ProfTax already exists, the rename fails and the
                        ' current millisecond (0 to 999) is appended instead. If that name is also
                        ' taken, the error falls through to the outer handler, which shows its
                        ' message.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "ProfTax"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "ProfTax_" & DateAndTime.Now.Millisecond
                    End Try

                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try
                    ' The open recordset is passed as the QueryTable's connection, so the records
                    ' land on the new sheet from A1, with a header row of field names above them.
                    qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                    cDs = New System.Data.DataSet

                    ' Refresh performs the actual write. The connection is closed only after it,
                    ' because the recordset being written came from that connection.
                    qt.Refresh()

                    conn.Close()
                    conn = Nothing

                    Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False

                        ' Selects row 1 from A1 up to the last contiguous header and strips the $
                        ' left on unaliased names such as $Name. The selection stops at the first
                        ' empty header cell.
                        Globals.ThisAddIn.Application.Cells(1, 1).select
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                        FieldsTitle = "$Name,$Address,$Parent,$TaxType as [Tax Type],$PayType as [Pay Type],$PayslipName as [Payslip Name],$AttendanceType as [Attendance Type],$LeaveType as [Leave Type],$CalculationPeriod as [Calculation Period],$RoundingMethod as [Rounding Method],$ComputationType as [Computation Type],$CalculationType as [Calculation Type],$PayStatType as  [Pay Stat Type],$ProfessionalTaxNumber as [Professional Tax Number],$OpeningBalance as [Opening Balance],$_ClosingBalance as [Closing Balance],$_PrimaryGroup as [Primary Group],$_OnAccountValue as [On Account Value],$_CashOutFlow as [Cah OutFlow],$_ThisYearBalance as [This Year Balance],$_PrevYearBalance as [Previous Year Balance],$_ThisQuarterBalance as [This Quarter Balance],$CreatedDate as [Created On],$CreatedBy as [Created By],$AlteredOn as [Altered On],$AlteredBy as [Altered By]"

                        ' These labels overwrite all 26 header cells in the same order as the
                        ' field list, so the final headers do not depend on how the driver reports
                        ' the aliases.
                        Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                        Globals.ThisAddIn.Application.Cells(1, 2).value = "Address"
                        Globals.ThisAddIn.Application.Cells(1, 3).value = "Parent"
                        Globals.ThisAddIn.Application.Cells(1, 4).value = "Tax Type"
                        Globals.ThisAddIn.Application.Cells(1, 5).value = "Pay Type"
                        Globals.ThisAddIn.Application.Cells(1, 6).value = "Payslip Name"
                        Globals.ThisAddIn.Application.Cells(1, 7).value = "Attendance Type"
                        Globals.ThisAddIn.Application.Cells(1, 8).value = "Leave Type"
                        Globals.ThisAddIn.Application.Cells(1, 9).value = "Calculation Period"
                        Globals.ThisAddIn.Application.Cells(1, 10).value = "Rounding Method"
                        Globals.ThisAddIn.Application.Cells(1, 11).value = "Computation Type"
                        Globals.ThisAddIn.Application.Cells(1, 12).value = "Calculation Type"
                        Globals.ThisAddIn.Application.Cells(1, 13).value = "Pay Stat Type"
                        Globals.ThisAddIn.Application.Cells(1, 14).value = "Professional Tax Number"
                        Globals.ThisAddIn.Application.Cells(1, 15).value = "Opening Balance"
                        Globals.ThisAddIn.Application.Cells(1, 16).value = "Closing Balance"
                        Globals.ThisAddIn.Application.Cells(1, 17).value = "Primary Group"
                        Globals.ThisAddIn.Application.Cells(1, 18).value = "On Account Value"
                        Globals.ThisAddIn.Application.Cells(1, 19).value = "Cash OutFlow"
                        Globals.ThisAddIn.Application.Cells(1, 20).value = "This Year Balance"
                        Globals.ThisAddIn.Application.Cells(1, 21).value = "Previous Year Balance"
                        Globals.ThisAddIn.Application.Cells(1, 22).value = "This Quarter Balance"
                        Globals.ThisAddIn.Application.Cells(1, 23).value = "Created On"
                        Globals.ThisAddIn.Application.Cells(1, 24).value = "Created By"
                        Globals.ThisAddIn.Application.Cells(1, 25).value = "Altered On"
                        Globals.ThisAddIn.Application.Cells(1, 26).value = "Altered By"

                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        ' Alignment and the bold header are set before transposing. PasteSpecial
                        ' with xlPasteAll carries formats along, so the bold header row becomes
                        ' the bold label column.
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                        Try

                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                            ' Copies the block from A1 down and across and pastes it transposed
                            ' below it, clear of the source, then deletes the rows between so that
                            ' it starts at A3. Fields become rows and each record becomes a column,
                            ' with the field labels in column A.
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                            ' srcRows counts the header plus the records. Example: 4 records give
                            ' srcRows = 5, so the 5 by 26 block A1:Z5 is pasted transposed at A8
                            ' as A8:E33, and deleting rows 3 to 7 moves it up to A3:E28.
                            Dim srcRows As Integer = Globals.ThisAddIn.Application.Selection.Rows.Count
                            Globals.ThisAddIn.Application.Selection.Copy
                            ' With no records, End(xlDown) from the lone header runs to the
                            ' sheet's last row. The target A(srcRows + 3) then lies past the
                            ' sheet, and the error goes to the empty handler with only the header
                            ' row on the sheet.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A" & (srcRows + 3)).Select
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A3:A" & (srcRows + 2)).EntireRow.Delete

                        Catch ex As Exception

                        End Try

                        ' These two deletes remove the header row and first record left above the
                        ' transposed block, which then starts at A1 with the field labels in
                        ' column A.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Entirerow.delete
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.delete

                        Try

                            ' After transposing, row n holds field n of the list. Rows 15 and 16
                            ' are the opening and closing balances, rows 18 to 23 run from On
                            ' Account Value to Created On, and row 25 is Altered On. These rows
                            ' are right-aligned from column B to the last contiguous record, and
                            ' the labels in column A stay left-aligned.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B15:B16").Select
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.ActiveSheet.Range("B18:B23").Select
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.ActiveSheet.Range("B25").Select
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                        Catch ex As Exception

                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                        ' A split after column 1 with no row split, followed by freezing, keeps
                        ' the label column visible while scrolling across records.
                        Dim win As Excel.Window = Globals.ThisAddIn.Application.ActiveWindow
                        win.SplitColumn = 1
                        win.SplitRow = 0
                        win = Nothing
                        Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        Try
                            ' AutoFilter on a single cell applies to the current region around it.
                            ' After the transpose that region is the whole block, so the filter
                            ' buttons sit on the Name row.
                            Globals.ThisAddIn.Application.Range("A1").Select()

                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception

                        End Try

                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try

                        Try
                            ' After a successful transpose, A2 holds the Address label, so these
                            ' five cells are all empty only when no data was laid out, as in the
                            ' no-records case. The whole sheet is then cleared and only the
                            ' message is left in A1.
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                           Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                           Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                           Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                           Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                Globals.ThisAddIn.Application.Selection.ClearContents()
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                            End If

                        Catch ex As Exception

                        End Try

                        ' Normal completion restores both settings here, and they are set again at
                        ' the end of the Yes branch.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True

                    Catch ex As Exception
                        ' A failure in the formatting steps keeps whatever was already written to
                        ' the sheet and only restores the settings. EndProgressBar is also called
                        ' just after this block, on both paths.
                        EndProgressBar()
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                    End Try

                    EndProgressBar()

                Catch ex As Exception
                    ' Errors outside the formatting block, such as a failed fallback rename,
                    ' QueryTable creation or refresh, end here. conn is Nothing after the normal
                    ' close, so the test skips a second Close. The error text is shown, and the
                    ' settings are restored after this handler.
                    EndProgressBar()
                    If conn IsNot Nothing Then conn.Close()
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try


            End If

            ' Reached after the success path and after the handled error above, so screen updating
            ' and alerts are switched back on in either case.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True


        Catch ex As Exception

        End Try


    End Sub

End Class
