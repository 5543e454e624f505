' Imports Prof. Tax computation records from an ODBC data source into a new worksheet of the
' active workbook, laid out with one field per row and one record per column. The ribbon click
' handler runs a guard check, saves a never-saved workbook, asks for confirmation, then opens an
' ADODB connection whose DSN depends on process bitness and queries PTComputation. The rows land
' in a QueryTable on a new sheet; the headers are rewritten, transposed and formatted there. State
' is shared with the rest of the add-in through globals such as CrushTally, TCAAT_Rerun_Status,
' GFName and the activity-log fields.
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop'FOR CORE EXCEL FUNCTIONALITY
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.IO.IsolatedStorage
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports Shell32
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System
Imports System.Threading.Tasks
Imports Microsoft.Office.Tools.Excel
Imports PRISAREX_PF
Imports PRISAREX_Tab
Imports System.Windows.Forms
Imports PRISAREX_tCAAT_Module

Partial Public Class Ribbon1
    Inherits RibbonBase


    ''' <summary>
    ''' Handles the Prof. Tax menu item. Most failures are swallowed by nested Try blocks. The only
    ''' messages the user sees are the confirmation prompt and the connection error.
    ''' </summary>
    Private Sub Mnu_tCAAT_Payroll_PTComputation_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_ProfTax.Click

        ' Screen updating and alerts stay off for the whole import. Each early Exit Sub turns them
        ' back on first, because leaving the handler with them off would leave Excel frozen and
        ' silent.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False


        Try
            TallyCrush()

            ' TallyCrush is expected to set the shared CrushTally flag. A value of "Yes" stops the
            ' import before anything is saved or asked.
            If CrushTally = "Yes" Then
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim F_Path As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                ' A workbook that was never saved has no folder in FullName. It is saved under the
                ' per-user TemporaryFiles folder, with the date and time to the millisecond added to the name to
                ' avoid clashes. Any save failure is ignored and the import goes on.
                If F_Path.Contains("\") Or F_Path.Contains("/") Then
                Else
                    Dim strDocname As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & System.Environment.UserName & "\TemporaryFiles\" & strDocname & ".xlsx", FileFormat:=XlFileFormat.xlOpenXMLWorkbook)
                End If
            Catch ex As Exception

            End Try

            ' Any answer other than Yes restores the two application flags and leaves. At that
            ' point no connection or sheet has been created.
            If MessageBox.Show("Do you want to import ""Prof. Tax Computations"" from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            ' The flags are set off again before the import starts, after the modal prompt has
            ' returned.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim objConnection As Object = Nothing

            Try
                Dim strQuery As String = Nothing
                Dim strObjectName As String = Nothing
                Dim objRecordset As Object = Nothing
                Dim qtRecords As QueryTable


                ' Twenty-six fields are listed, and their order matches the header cells written
                ' to columns 1 to 26 further down. Fields without an alias come back as column
                ' headers that still carry the leading "$".
                strQuery = "$Name,$Address,$Parent,$TaxType as [Tax Type],$PayType as [Pay Type],$PayslipName as [Payslip Name],$AttendanceType as [Attendance Type],$LeaveType as [Leave Type],$CalculationPeriod as [Calculation Period],$RoundingMethod as [Rounding Method],$ComputationType as [Computation Type],$CalculationType as [Calculation Type],$PayStatType as  [Pay Stat Type],$ProfessionalTaxNumber as [Professional Tax Number],$OpeningBalance as [Opening Balance],$_ClosingBalance as [Closing Balance],$_PrimaryGroup as [Primary Group],$_OnAccountValue as [On Account Value],$_CashOutFlow as [Cah OutFlow],$_ThisYearBalance as [This Year Balance],$_PrevYearBalance as [Previous Year Balance],$_ThisQuarterBalance as [This Quarter Balance],$CreatedDate as [Created On],$CreatedBy as [Created By],$AlteredOn as [Altered On],$AlteredBy as [Altered By]"
                strObjectName = "PTComputation"

                STartProgressBar()

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. It picks the DSN
                    ' registered for that bitness, since a process can only load an ODBC driver of
                    ' its own bitness.
                    If IntPtr.Size = 4 Then
                        ' 32-bit 
                        objConnection = CreateObject("ADODB.Connection")
                        objConnection.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        ' 64-bit 
                        objConnection = CreateObject("ADODB.Connection")
                        objConnection.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim rrr As Integer = 1
                Try

                    objRecordset = CreateObject("ADODB.Recordset")
                    ' In ADO, CursorLocation 3 is a client-side cursor. The arguments 1 and 3 to
                    ' Open are a keyset cursor with optimistic locking. The whole result is
                    ' fetched into the recordset.
                    objRecordset.CursorLocation = 3
                    objRecordset.Open("Select " & strQuery & " from  " & strObjectName & " ", objConnection, 1, 3)

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    If objConnection IsNot Nothing Then objConnection.Close()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                ' GFName is set before the activity-log block and the sheet work, so the helpers
                ' called afterwards see this import's name.
                GFName = "Prof_Tax"


                Try
                    ' On a rerun the activity log is left untouched. Otherwise the log globals are
                    ' filled and one entry is added with TCAAT_AddTo_Table. Each value is read in
                    ' its own Try, so a missing active workbook or sheet leaves the earlier value
                    ' in place.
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
                        ALgReintFld = "Prof. Tax"
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception

                End Try

                ' Sheets.Add makes the new sheet the active one. Every later ActiveSheet,
                ' Selection and Cells reference in this handler targets it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_ProfTax"
                Catch ex As Exception
                    ' If the name is taken, the current millisecond (0 to 999) is appended, for
                    ' example "Mst_ProfTax_417". A second clash in the same millisecond would
                    ' throw to the outer Catch.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_ProfTax" & "_" & Now.Millisecond
                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' The QueryTable is built from the open recordset at A1 of the active sheet.
                ' Refresh copies the records into cells, and only after that is the connection
                ' closed and released. Setting it to Nothing keeps the outer Catch from closing it
                ' a second time.
                qtRecords = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRecordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                cDs = New Data.DataSet
                qtRecords.Refresh()
                objConnection.Close()
                objConnection = Nothing

                Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Selects row 1 from A1 to the last filled header cell, so the "$" prefixes
                    ' are removed from headers only and never from data values.
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select

                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:= _
                                            XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    strQuery = "$Name,$Address,$Parent,$TaxType as [Tax Type],$PayType as [Pay Type],$PayslipName as [Payslip Name],$AttendanceType as [Attendance Type],$LeaveType as [Leave Type],$CalculationPeriod as [Calculation Period],$RoundingMethod as [Rounding Method],$ComputationType as [Computation Type],$CalculationType as [Calculation Type],$PayStatType as  [Pay Stat Type],$ProfessionalTaxNumber as [Professional Tax Number],$OpeningBalance as [Opening Balance],$_ClosingBalance as [Closing Balance],$_PrimaryGroup as [Primary Group],$_OnAccountValue as [On Account Value],$_CashOutFlow as [Cah OutFlow],$_ThisYearBalance as [This Year Balance],$_PrevYearBalance as [Previous Year Balance],$_ThisQuarterBalance as [This Quarter Balance],$CreatedDate as [Created On],$CreatedBy as [Created By],$AlteredOn as [Altered On],$AlteredBy as [Altered By]"


                    ' The fixed header texts overwrite whatever names the query produced, so the
                    ' sheet's labels do not depend on the driver's column naming.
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

                    ' Alignment is applied to the used range before the transpose. Because the
                    ' paste below uses xlPasteAll, the formats, including the bold header row,
                    ' travel with the values and end up on column A.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Dim extraRows As Integer = 0
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Dim srcRows As Integer = Globals.ThisAddIn.Application.Selection.Rows.Count
                        ' Pasting transposed just below the block turns the 26 header cells into column A, with
                        ' each record in its own column to the right.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(srcRows + 1, 1).Select()
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                        ' Example: a header row and 3 records give srcRows = 4, and the transposed
                        ' block is pasted from row 5. Deleting row 2 and then row 1 moves it up to
                        ' row 3, and deleting extraRows = 2 more rows brings it to row 1. If the
                        ' copy or paste throws, extraRows stays 0.
                        extraRows = srcRows - 2
                    Catch ex As Exception

                    End Try


                    ' Row 2 is deleted before row 1 so both indexes still point at the original
                    ' header and first-record rows. Any further source rows are then removed,
                    ' leaving the transposed block starting on row 1.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Entirerow.delete()

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.delete()
                    If extraRows > 0 Then Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Resize(extraRows).EntireRow.Delete()
                    Try

                        ' After the transpose, row n holds field n of the header list. Rows 15 and
                        ' 16 are the opening and closing balances, rows 18 to 23 run from On
                        ' Account Value to Created On, and row 25 is Altered On. These rows are
                        ' right-aligned from column B to the last filled record column.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B15:B16").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.Range("B18:B23").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B25").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                    With Globals.ThisAddIn.Application.ActiveWindow
                        ' A split after column 1 and no row split keep the field-name column
                        ' visible while the record columns scroll sideways.
                        .SplitColumn = 1
                        .SplitRow = 0
                    End With
                    Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' AutoFilter is applied to the region around A1. A failure here, for
                        ' example on an empty sheet, is ignored.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception

                    End Try

                    Try
                        ' The column-name and sheet-name helpers run in one Try, so if the first
                        ' throws, the second is skipped. FreezeHeaderRow is outside that Try, and
                        ' its failure falls through to the Catch below.
                        HormoniseColName()
                        HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try
                    FreezeHeaderRow()

                    Try
                        ' When the first five cells of row 2 all read as empty, the sheet is
                        ' treated as having no data and replaced with a single message cell.
                        If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                            ' Cells is the full grid of the sheet in any file format, so nothing from
                            ' the query table is left behind.
                            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                        End If
                    Catch ex As Exception

                    End Try

                    ' at this point set the cell selection 
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                Catch ex As Exception

                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                EndProgressBar()

            Catch ex As Exception

                ' This Catch covers failures from the query-table setup onward and closes the
                ' connection if it is still held. It does not restore the application flags, which
                ' the lines after it do.
                EndProgressBar()
                If objConnection IsNot Nothing Then objConnection.Close()
            End Try

            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True


        Catch ex As Exception

        End Try

        Try
            ' The usage event is only reached when the main Try finishes or is caught, not after
            ' any Exit Sub. Task.Run is not awaited, so this Try only catches failures in
            ' scheduling the task, not errors raised inside Add_MixPanel.
            Task.Run(Function() GlobalFunctions.Add_MixPanel("Employees - " + Mnu_TCAAT_ProfTax.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Payroll.Label))
        Catch ex As Exception

        End Try


    End Sub


End Class
