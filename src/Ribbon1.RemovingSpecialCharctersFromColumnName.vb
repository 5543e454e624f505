' Prepares the active worksheet for analysis by checking its name, its header row and its empty
' columns, asking the user before each change, and then reloads globals when anything changed. The
' file also holds three ribbon handlers for help and release notes.
' RemovingSpecialCharctersFromColumnName runs its checks in a fixed order: sheet name, then empty
' columns and header characters, then missing headers, then listed special characters in headers.
' Each step reads the sheet as the previous step left it. Once the progress display starts, it is
' closed before each prompt and reopened for the work that follows. changeCell records whether the
' sheet was altered and gates LoadGlobalVariables at the end, while CloseForm is set to "True" at
' the later decline or cancel exits.
Imports T_CAAT.Migration_From_eCAAT_to_eCAAT_Family
Imports System.IO
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop

Imports System.Net.Mail.MailMessage
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Core
Imports Microsoft.VisualBasic.FileIO
Imports System.Net.WebRequestMethods
Imports System.Drawing.Imaging
Imports System.Net.Mime.MediaTypeNames
Imports WINCER_PF

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Most catch blocks are empty, so a step that fails is skipped silently and the next step
    ''' still runs against the sheet as it stands; changeCell starts as "No" and becomes "Yes" once
    ''' any step alters the sheet.
    ''' </summary>
    Private Sub RemovingSpecialCharctersFromColumnName()
        Dim changeCell As String = "No"
        Try
            Dim SheetName As String
            SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

            ' Only the listed characters trigger the prompt, so a name such as "Sales Q1" that
            ' contains just a space passes this test unchanged.
            If SheetName.Contains("~") Or SheetName.Contains("`") Or SheetName.Contains("!") Or SheetName.Contains("@") Or SheetName.Contains("#") Or SheetName.Contains("$") Or SheetName.Contains("%") Or SheetName.Contains("^") Or SheetName.Contains("&") Or SheetName.Contains("*") Or SheetName.Contains("(") Or SheetName.Contains(")") Or SheetName.Contains("-") Or SheetName.Contains("+") Or SheetName.Contains("=") Or SheetName.Contains("{") Or SheetName.Contains("}") Or SheetName.Contains("\") Or SheetName.Contains(";") Or SheetName.Contains(":") Or SheetName.Contains("'") Or SheetName.Contains("<") Or SheetName.Contains(">") Or SheetName.Contains("/") Or SheetName.Contains("?") Or SheetName.Contains(".") Or SheetName.Contains(",") Then
                Dim result
                result = MessageBox.Show("Selected worksheet is having special characters. Do you want to remove special characters?" & vbCrLf & " Click Yes to remove " & vbCrLf & " Click No to exit", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

                If result = DialogResult.Yes Then
                    Try
                        Dim worksheetName As String
                        Dim modifiedWorksheetName As String

                        ' The replacement below keeps only ASCII letters, digits and underscores,
                        ' so "Sales-2023 Q1" becomes "Sales2023Q1"; spaces are removed too, even
                        ' though they did not trigger the prompt.
                        Globals.ThisAddIn.Application.DisplayAlerts = False

                        ' Get the current worksheet name
                        worksheetName = Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet.Name.ToString()

                        ' Remove special characters from the worksheet name
                        modifiedWorksheetName = Regex.Replace(worksheetName, "[^A-Za-z0-9_]", "")

                        ' Set the new worksheet name
                        Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet.Name = modifiedWorksheetName
                    Catch ex As Exception
                        ' A name made only of removed characters leaves an empty string, which
                        ' Excel refuses as a sheet name, so that case ends here with this message.
                        MessageBox.Show("Unable to rename the worksheet. " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                    changeCell = "Yes"
                    ' After a successful rename, all column checks are skipped and control jumps
                    ' to the reload at the end.
                    GoTo ReloadGlobals
                Else
                    If result = DialogResult.No Then
                        ' Answering No leaves the sheet name as it is and ends without touching
                        ' the columns or CloseForm.
                        Exit Sub
                    End If
                End If

            End If

        Catch ex As Exception
        End Try
        ' Nothing is checked when the loaded field list is a single "f1" (compared
        ' case-insensitively) or when the loaded row count is zero.
        If gCFAllFields.Count = 1 And LCase(gCFAllFields(0).ToString) = "f1" Then
            Exit Sub
        End If
        If gCFTotalRows = 0 Then
            Exit Sub
        End If

        ' CloseForm is reset here and is set to "True" at the later No or Cancel exits below.
        CloseForm = "False"

        processThread.Show("Validating Column Names and Identifying Column Data Types...Please Wait")

        Dim changeCellColumn As String = "No"

        Try
            ' Get the number of columns
            Dim numberOfColumns As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

            ' Loop through each column from the last to the first
            For i As Integer = numberOfColumns To 1 Step -1
                ' Columns are scanned from the used range's last column backwards, and the first
                ' column with no non-blank cells (CountA of 0) flags cleanup; one empty column is
                ' enough.
                Dim wf As Excel.WorksheetFunction = Globals.ThisAddIn.Application.WorksheetFunction

                If wf.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 0 Then
                    changeCellColumn = "Yes"
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Try
            ' StRow holds the used-range column count, not a row number; each header cell in row 1
            ' is tested.
            Dim StRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            For i As Integer = 0 To StRow - 1
                Dim colName As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i + 1).Value
                    If Not colName = Nothing Then
                        ' Unlike the sheet-name rule, this pattern allows spaces, so "Net Amount"
                        ' passes while "Net%" or "Amt[1]" flags cleanup; empty header cells are
                        ' skipped.
                        Dim specialRegex As New Regex("[^A-Za-z0-9_ ]")
                    Dim hasSpecialCharacter As Boolean = specialRegex.IsMatch(colName)

                        If hasSpecialCharacter = "True" Then
                            changeCellColumn = "Yes"
                            Exit For
                        End If
                    End If
                Next
        Catch ex As Exception

        End Try

        Try
            ' Both scans above feed this one flag, so a single prompt covers empty columns and
            ' header characters together.
            If changeCellColumn = "Yes" Then
                EndProgressBar()

                Dim result
                result = MessageBox.Show("Selected worksheet is having empty columns/rows/special characters. Do you want to remove empty columns/rows/special characters?" & vbCrLf & " Click Yes to remove " & vbCrLf & " Click No to exit", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

                If result = DialogResult.Yes Then
                    ' The order is fixed: empty columns go first, then names are harmonised, then
                    ' empty rows are removed, and each step works on the sheet the one before it
                    ' left.
                    RemoveEmptyColumns()
                    HarmoniseColumnName()
                    RemoveEmptyRows()
                    changeCell = "Yes"
                    processThread.Show("Validating Column Names and Identifying Column Data Types...Please Wait")
                Else
                    If result = DialogResult.No Then
                        ' Declining marks CloseForm and stops before any further checks.
                        CloseForm = "True"
                        Exit Sub
                    End If
                End If

            End If
        Catch ex As Exception

        End Try

        Try
            Dim stClr As String = Nothing
            Dim stEmpty = "No"

            ' After this loop, stClr reflects only the last used column's header cell: "FullEmpty"
            ' if that cell is empty, otherwise "SomeEmpty".
            For i = 1 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value Is Nothing Then
                    stClr = "FullEmpty"
                Else
                    stClr = "SomeEmpty"
                End If
            Next

            If stClr = "FullEmpty" Then
                stEmpty = "Yes"
            Else

                ' When the last header is present, this second pass looks for any empty header and
                ' stops at the first one; for example, headers "A", empty, "C" give stEmpty "Yes".
                For i = 1 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value Is Nothing Then
                        stEmpty = "Yes"
                        stClr = "SomeEmpty"
                        Exit For
                    End If
                Next
            End If

            If stEmpty = "Yes" Then
                EndProgressBar()
                Try
                    Dim result
                    ' The two prompts differ only in wording; both offer adding names, deleting
                    ' top rows, or cancelling.
                    If stClr = "FullEmpty" Then
                        result = MessageBox.Show("First row doesn't have column name. Do you want to add column names?" & vbCrLf & " Click Yes to add column names " & vbCrLf & " Click No to Remove Top 'X' Rows" & vbCrLf & " Click Cancel to exit", "eCAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                    Else
                        result = MessageBox.Show("Some of the columns in the first row don't have column name. Do you want to add column names?" & vbCrLf & " Click Yes to add column names " & vbCrLf & " Click No to Remove Top 'X' Rows" & vbCrLf & " Click Cancel to exit", "eCAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                    End If

                    If result = DialogResult.Yes Then
                        processThread.Show("Adding column names...Please Wait")
                        AddingColumnName()
                        EndProgressBar()

                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True

                        changeCell = "Yes"
                    Else
                        If result = DialogResult.No Then
                            Try

                                Dim iResponse As String = Nothing
                                ' The input box opens with 0 filled in.
                                iResponse = InputBox("Enter the Top 'X' Rows to Delete.", "Delete Top 'X' Rows", 0)

                                Try
                                    ' An Integer compared with Nothing is compared against 0, so
                                    ' leaving the default 0 shows the reminder and ends. Text that
                                    ' cannot convert throws here, is swallowed, and then fails
                                    ' again at the assignment below, which skips the deletion.
                                    If CInt(iResponse) = Nothing Then
                                        MessageBox.Show("Please enter top 'x' rows to delete.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Sub
                                    End If
                                Catch ex As Exception

                                End Try

                                Globals.ThisAddIn.Application.DisplayAlerts = False
                                Globals.ThisAddIn.Application.ScreenUpdating = False
                                processThread.Show("Deleting Specified Top 'X' rows...Please Wait")

                                Dim topXRows As Integer = iResponse

                                ' Rows are deleted from row X up to row 1, so each deletion leaves
                                ' the rows still to be deleted at their original numbers; entering
                                ' 3 deletes rows 3, 2 and 1.
                                For i As Integer = topXRows To 1 Step -1
                                    Globals.ThisAddIn.Application.ActiveSheet.Rows(i).EntireRow.Delete()
                                Next

                            Catch ex As Exception

                            End Try
                            ' Progress is closed and alerts and screen updating are restored
                            ' whether or not the deletion succeeded, and changeCell is set either
                            ' way.
                            EndProgressBar()

                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Globals.ThisAddIn.Application.ScreenUpdating = True

                            changeCell = "Yes"
                        Else
                            ' Cancel, or closing the dialog, ends here with Excel's display
                            ' settings restored.
                            CloseForm = "True"
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Exit Sub

                        End If
                    End If
                Catch ex As Exception

                End Try
            End If

            ' This check uses the same explicit character list as the sheet-name test, not the
            ' regex above, so characters outside the list, such as spaces or brackets, do not
            ' trigger it.
            Dim specialCharac As String = "No"
            For i = 1 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                Dim rngCellColumn As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value
                If Not rngCellColumn Is Nothing Then

                    If rngCellColumn.Contains("~") Or rngCellColumn.Contains("`") Or rngCellColumn.Contains("!") Or rngCellColumn.Contains("@") Or rngCellColumn.Contains("#") Or rngCellColumn.Contains("$") Or rngCellColumn.Contains("%") Or rngCellColumn.Contains("^") Or rngCellColumn.Contains("&") Or rngCellColumn.Contains("*") Or rngCellColumn.Contains("(") Or rngCellColumn.Contains(")") Or rngCellColumn.Contains("-") Or rngCellColumn.Contains("+") Or rngCellColumn.Contains("=") Or rngCellColumn.Contains("{") Or rngCellColumn.Contains("}") Or rngCellColumn.Contains("\") Or rngCellColumn.Contains(";") Or rngCellColumn.Contains(":") Or rngCellColumn.Contains("'") Or rngCellColumn.Contains("<") Or rngCellColumn.Contains(">") Or rngCellColumn.Contains("/") Or rngCellColumn.Contains("?") Or rngCellColumn.Contains(".") Or rngCellColumn.Contains(",") Then
                        specialCharac = "Yes"
                        Exit For
                    End If
                End If
            Next

            If specialCharac = "Yes" Then
                EndProgressBar()

                Dim result
                result = MessageBox.Show("Some of the columns has special characters. These need to be removed for performing eCAAT functions. " & vbCrLf & " Click Yes (Same Worksheet) to continue " & vbCrLf & " Click No to Create Copy of Worksheet and continue " & vbCrLf & " Click Cancel to exit", "eCAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                If result = DialogResult.Yes Then
                    processThread.Show("Removing special characters from column names...Please Wait")
                    ' Yes cleans the headers of the active sheet in place.
                    RemoveSpecialCharFromColumns()
                    EndProgressBar()

                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    changeCell = "Yes"
                Else
                    If result = DialogResult.No Then
                        processThread.Show("Removing special characters from column names...Please Wait")

                        Try
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            ' No copies the sheet after the active one; the copy becomes active
                            ' and is renamed with an "Ext_" prefix ("Data" becomes "Ext_Data").
                            ' The cleanup below therefore changes the copy and leaves the source
                            ' headers as they were.
                            Dim srcSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name

                            Globals.ThisAddIn.Application.Sheets(srcSheet).Select()
                            Globals.ThisAddIn.Application.Sheets(srcSheet).Copy(After:=Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)

                            ' If the rename fails, for example because a sheet with that name
                            ' already exists, the error is swallowed and the cleanup still runs on
                            ' whichever sheet is active.
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "Ext_" & srcSheet
                        Catch ex As Exception

                        End Try

                        RemoveSpecialCharFromColumns()
                        EndProgressBar()

                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        changeCell = "Yes"
                    Else
                        CloseForm = "True"
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Exit Sub
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

' This point is reached both by the GoTo after a sheet rename and by falling through; globals are
' reloaded only when some step altered the sheet, so their values match its new layout.
ReloadGlobals:
        Try
            If changeCell = "Yes" Then
                LoadGlobalVariables()
            End If
        Catch ex As Exception

        End Try

        ' The progress display is closed on every path that reaches the end.
        EndProgressBar()

    End Sub
    ''' <summary>
    ''' If no help file reference is held, the update check runs instead of opening help; otherwise
    ''' gReHelpVal is set to 1 before the help form loads, the only difference from the Search
    ''' handler, which sets 2.
    ''' </summary>
    Private Sub Mnu_tCAAT_Help_Contents_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_Help_Contents.Click
        If TCAAT_gReHelpFile Is Nothing Then
            Call Check_for_Updates_with_reference_with_Help()
        Else
            Try
                gReHelpVal = 1
                Dim frm As New Frm_TCAAT_HelpForm
                frm.TCAATHelpFileLoad()
            Catch ex As Exception
            End Try
        End If
        ' Alerts and screen updating are restored on both branches.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub
    ''' <summary>
    ''' Works like the Contents handler, but sets gReHelpVal to 2 before loading the help form.
    ''' </summary>
    Private Sub Mnu_tCAAT_Help_Search_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_Help_Search.Click
        If TCAAT_gReHelpFile Is Nothing Then
            Call Check_for_Updates_with_reference_with_Help()
        Else
            Try
                gReHelpVal = 2
                Dim frm As New Frm_TCAAT_HelpForm
                frm.TCAATHelpFileLoad()
            Catch ex As Exception
            End Try
        End If
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    Private Sub Mnu_TC_ReleaseNote_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_ReleaseNote.Click
        Try

            ' Any existing copy is deleted first, so the Exists test below is normally false and
            ' the notes are written afresh from the embedded resource before opening, which keeps
            ' the file in step with that resource.
            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\TCAAT_Release_Notes.txt") Then
                System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\TCAAT_Release_Notes.txt")
            End If
            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\TCAAT_Release_Notes.txt") Then
                ' Process.Start on a .txt path opens it in the program Windows associates with
                ' text files.
                Process.Start(pfFolderPath & "\WINCER\T_CAAT\TCAAT_Release_Notes.txt")
            Else
                Call SavefromResources_BatFile(pfFolderPath & "\WINCER\T_CAAT\TCAAT_Release_Notes.txt", My.Resources.TCAAT_Release_Notes)
                Process.Start(pfFolderPath & "\WINCER\T_CAAT\TCAAT_Release_Notes.txt")
            End If

        Catch ex As Exception
        End Try
    End Sub

End Class
