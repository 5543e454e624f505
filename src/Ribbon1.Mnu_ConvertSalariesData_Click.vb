' Runs the ribbon command that checks the active salaries worksheet and then opens the conversion
' form, or else writes a report of duplicate columns on a new sheet. The command stops early if
' the workbook is flagged as stored in OneDrive, as open in more than one instance, or as
' read-only. After the special-character step it reads the duplicate flag and two parallel lists
' from GlobalVariable1, which hold each duplicate header and its column number at the same index.
' Only when no duplicates are flagged does the modal form open. After the form closes, the command
' records usage and sends an analytics event on a background task.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Office.Core
Imports Newtonsoft.Json
Imports Microsoft.Office.Tools.Excel
Imports System.Data.OleDb
Imports Microsoft.Win32.TaskScheduler
Imports System.Web


Partial Public Class Ribbon1
    Inherits RibbonBase

    ''' <summary>
    ''' Handles the Salaries menu item, and each exit path before the form opens ends the command
    ''' without showing it. The order matters: the storage and read-only checks run first, then
    ''' shared state is cleared, then the sheet is cleaned, and only then is the duplicate flag
    ''' read.
    ''' </summary>
    Private Sub Mnu_ConvertSalariesData_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_Salaries.Click
        ' Reset to "No" before anything else, so a "Yes" left over from an earlier run cannot send
        ' this run into the duplicate report; the flag is next read after
        ' IdentifyAndRemove_SpecialCharactersFromWorkSheet has run.
        GlobalVariable1.Duplicate_ColumnAvailable_Salaries = "No"
        ' Any exception from the OneDrive check or from reading its flags is swallowed, and the
        ' command then goes on as if neither flag were "Yes".
        Try
            Call Verify_WhetherFileSavedInOneDrive()
            ' Or evaluates both comparisons; the command exits if either flag equals "Yes"
            ' exactly, so any other value, including Nothing, lets it continue.
            If GlobalVariable1.File_StoredInOneDrive = "Yes" Or GlobalVariable1.Multiple_InstanceStatus = "Yes" Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        ' This call sits outside any Try, so an exception it raises leaves the click handler at
        ' this point, before the read-only flag is tested.
        Call VerifyWhetherExcelReadOnly()

        Try
            ' Only the exact text "Yes" stops the command here; an exception while reading the
            ' flag is ignored and the command continues.
            If GlobalVariable1.File_ReadOnlyStatus = "Yes" Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        ' The sheet name and the three activity-log values are cleared so that values from a
        ' previous command do not carry into this run.
        GlobalVariable1.finalsheetname = Nothing

        GlobalVariable1.ActLogWorkbookName = ""
        GlobalVariable1.ActLogWorkSheetName = ""
        GlobalVariable1.ActLogFilePath = ""

        ' Runs before the duplicate test because the test reads
        ' GlobalVariable1.Duplicate_ColumnAvailable_Salaries and the two duplicate lists once this
        ' step has finished.
        Call IdentifyAndRemove_SpecialCharactersFromWorkSheet()
        ' The form is created before the duplicate check so that both the report branch and its
        ' Catch can dispose it on their early exits.
        Dim frmWorkBook_PathName As New Frm_ConvertSalariesData

        ' The active-sheet option is preselected before the form is shown to the user.
        frmWorkBook_PathName.rb_Activesheet.Checked = True

        Try
            If GlobalVariable1.Duplicate_ColumnAvailable_Salaries = "Yes" Then
                ' The new sheet is added after the current active sheet and becomes the active
                ' sheet, so every later ActiveSheet, ActiveCell and Selection call in this branch
                ' writes to it, not to the data sheet. Any exception in this branch is caught
                ' below, which ends the command like this branch does.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(Reflection.Missing.Value, Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name), Reflection.Missing.Value, Reflection.Missing.Value)
                Try
                    ' If a sheet with this name already exists, the assignment throws and the
                    ' Catch below tries a suffixed name instead.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "DuplicateColumns_InSalaries"
                Catch ex As Exception
                    ' Now.Millisecond gives 0 to 999, so a name such as
                    ' "DuplicateColumns_InSalaries_437" reaches at most 31 characters, which is
                    ' Excel's limit for sheet names. If this name also collides, the outer Catch
                    ' shows the message and ends the command.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "DuplicateColumns_InSalaries" & "_" & Now.Millisecond
                End Try
                ' Row 1 gets three headers: the duplicate column's text, its letters, and its
                ' number. The data rows below follow the same A, B, C layout.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "DuplicateColumns"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ColumnRange"
                Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ColumnNo"
                ' A1:C1 is selected so the bold font, alignment and fill set below apply to all
                ' three header cells together.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:C1").Select()
                With Globals.ThisAddIn.Application.Selection.Font
                    .Bold = True
                End With
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Excel.Constants.xlCenter
                    .VerticalAlignment = Excel.Constants.xlBottom
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Excel.Constants.xlContext
                    .MergeCells = False
                End With
                With Globals.ThisAddIn.Application.Selection.Interior
                    .Pattern = Excel.Constants.xlBoth
                    .PatternColorIndex = Excel.Constants.xlAutomatic
                    .Color = 65535
                    .TintAndShade = 0
                    .PatternTintAndShade = 0
                End With
                ' Index aje reads both lists at the same position, so the list of numbers must be
                ' at least as long as the list of names. Row aje+2 keeps the data under the
                ' header, so index 0 goes to row 2 and index 4 goes to row 6.
                For aje = 0 To GlobalVariable1.Ary_ListOfDuplicateColumns_Salaries.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & CStr(aje + 2) & "").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "" & GlobalVariable1.Ary_ListOfDuplicateColumns_Salaries.Item(aje).ToString()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B" & CStr(aje + 2) & "").Select()
                    ' A failure in the letter lookup leaves column B empty for that row only, and
                    ' the loop then goes on to write column C.
                    Try
                        ' The match is on exact text, so only "1" to "52" map to a letter (1 gives
                        ' A, 27 gives AA, 52 gives AZ). A higher number takes its letters from the
                        ' cell address, while column C still gets the raw number.
                        If GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("1", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "A"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("2", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "B"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("3", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "C"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("4", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "D"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("5", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "E"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("6", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "F"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("7", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "G"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("8", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "H"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("9", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "I"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("10", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "J"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("11", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "K"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("12", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "L"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("13", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "M"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("14", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "N"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("15", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "O"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("16", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "P"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("17", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Q"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("18", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "R"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("19", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "S"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("20", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "T"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("21", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "U"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("22", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "V"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("23", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "W"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("24", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "X"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("25", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Y"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("26", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Z"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("27", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AA"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("28", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AB"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("29", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AC"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("30", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AD"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("31", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AE"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("32", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AF"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("33", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AG"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("34", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AH"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("35", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AI"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("36", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AJ"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("37", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AK"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("38", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AL"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("39", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AM"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("40", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AN"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("41", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AO"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("42", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AP"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("43", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AQ"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("44", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AR"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("45", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AS"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("46", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AT"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("47", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AU"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("48", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AV"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("49", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AW"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("50", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AX"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("51", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AY"
                        ElseIf GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString() = CType("52", String) Then
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "AZ"
                        Else
                            ' Cells(1, n).Address(False, False) returns a relative address with no
                            ' dollar signs, and removing "1" keeps only the letters. For example,
                            ' 53 gives "BA1", which becomes "BA". A value that CInt cannot convert
                            ' throws here and is caught just below.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, CInt(GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString())).Address(False, False)).Replace("1", "")
                        End If
                    Catch ex As Exception
                    End Try
                    ' Column C always receives the raw list value as text. This write is outside
                    ' the inner Try, so a missing item at this index throws to the outer Catch,
                    ' which ends the command.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C" & CStr(aje + 2) & "").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "" & GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Item(aje).ToString()
                Next
                ' The progress bar is ended before the autofit and the message box, so it is not
                ' left showing while the user reads the message.
                GlobalVariable1.EndProgressBar()
                ' Autofit runs on the report sheet, which is still active, so the new headers and
                ' values become readable; the data sheet is not resized.
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The message box is modal. The handler waits until the user closes it, then
                ' restores the application settings and leaves without opening the form.
                MessageBox.Show("Selected worksheet having some duplicate column(s). Please delete the duplicate columns & perform this function. ", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' DisplayAlerts and ScreenUpdating are both set back to True on this exit,
                ' whatever state they were in before.
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                frmWorkBook_PathName.Dispose()
                Exit Sub
            End If
        Catch ex As Exception
            ' This path runs for any exception in the branch above, including one thrown halfway
            ' through writing the report. It shows the same message, so the user may see a partly
            ' filled sheet. It also leaves the progress bar alone, because EndProgressBar is only
            ' called in the branch above.
            MessageBox.Show("Selected worksheet having some duplicate column(s). Please delete the duplicate columns & perform this function. ", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            frmWorkBook_PathName.Dispose()
            Exit Sub
        End Try


        ' ShowDialog blocks until the form closes, and the form is disposed right after, whatever
        ' the user chose in it. The code below runs in both cases.
        frmWorkBook_PathName.ShowDialog()
        frmWorkBook_PathName.Dispose()

        Try
            ' This brings the Excel window whose caption matches back to the front after the
            ' dialog. If no window matches, the error is ignored.
            AppActivate(Globals.ThisAddIn.Application.ActiveWorkbook.Application.Caption)
        Catch ex As Exception
        End Try
        ' The usage count is recorded after every run that reaches the form, whether or not the
        ' user went ahead with the conversion in it.
        Call GlobalFunctions.lanraVik_UpdateMostUsedFunctions("Salaries", "", "Convert2Vouchers")
        Try
            ' The analytics call runs on a thread-pool task, and the handler does not wait for it.
            ' This Try only catches a failure to start the task, not an exception thrown inside
            ' it.
            Threading.Tasks.Task.Run(Function() GlobalFunctions.Add_MixPanel(Mnu_TCAAT_Salaries.Label, Group_TCAAT_DataConversionTool.Label, ""))
        Catch ex As Exception
        End Try
    End Sub

End Class
