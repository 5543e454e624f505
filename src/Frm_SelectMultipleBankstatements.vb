' Lets the user pick several worksheets of the active workbook, or several Excel files in a chosen
' folder, to work on together. The two radio buttons switch the dialog between these modes,
' changing the caption, the folder controls and the OK button text, and refilling the checked
' list. The OK handler fills ListOfSelectedItems and MultipleType with the chosen names and their
' kind. In workbook mode it first closes every open workbook, can back up each chosen file, then
' opens each one. Screen updating and Excel alerts are switched off while files are opened.
Imports Microsoft.Office.Interop.Excel
Public Class Frm_SelectMultipleBankstatements
    Private Sub rb_Worksheets_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Worksheets.CheckedChanged
        If rb_Worksheets.Checked = True Then
            Me.GroupBox2.Text = "Select Worksheets :"
            txt_workbookLocation.Visible = False
            btn_SelectLocation.Visible = False
            btn_ok.Text = "Ok"
            GetWorksheetsNameInCurrentWorkbook()
        End If
    End Sub
    ''' <summary>
    ''' Refills the list with the sheet names of the active workbook. Any error, such as having no
    ''' active workbook, is swallowed, so the list may stay empty or partly filled.
    ''' </summary>
    Protected Sub GetWorksheetsNameInCurrentWorkbook()
        chkl_SelectMultiple.Items.Clear()
        Try
            For Each obj As Microsoft.Office.Interop.Excel.Worksheet In Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets
                chkl_SelectMultiple.Items.Add(obj.Name)
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub rb_Workbooks_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Workbooks.CheckedChanged
        If rb_Workbooks.Checked = True Then
            Me.GroupBox2.Text = "Select Workbooks :"
            txt_workbookLocation.Visible = True
            btn_SelectLocation.Visible = True
            btn_ok.Text = "Open"
            chkl_SelectMultiple.Items.Clear()
            ' The list is refilled only when a folder has already been chosen, so switching modes
            ' before browsing shows an empty list.
            If txt_workbookLocation.Text <> "" Then GetWorkbooksNameInSelectedLocation()
        End If
    End Sub
    Private Sub btn_SelectLocation_Click(sender As Object, e As EventArgs) Handles btn_SelectLocation.Click
        If FolderBrowserDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        ' Nothing changes when the dialog is cancelled.
        txt_workbookLocation.Text = FolderBrowserDialog1.SelectedPath
        GetWorkbooksNameInSelectedLocation()
    End Sub
    Protected Sub GetWorkbooksNameInSelectedLocation()
        Try
            chkl_SelectMultiple.Items.Clear()
            chkl_SelectMultiple.Items.Clear()
            Dim FileList As String
            FileList = txt_workbookLocation.Text + "\"
            ' Dir with a folder path ending in a backslash returns the first file name in that
            ' folder, and each later argument-less Dir() call returns the next one. The result is
            ' "" once the folder has no more files, and also for an empty folder.
            Dim myfiles As String = Dir(FileList)
            If myfiles.Contains(".xls") Then
                chkl_SelectMultiple.Items.Add(myfiles)
            End If
            While myfiles <> ""
                myfiles = Dir()
                Try
                    ' Any name containing ".xls" also matches ".xlsx" and ".xlsm", so the second
                    ' test adds nothing. The final "" returned by Dir fails this test, so Continue
                    ' While re-checks the loop condition and the loop ends without adding an empty
                    ' entry.
                    If myfiles.Contains(".xls") Or myfiles.Contains(".xlsx") Then
                    Else
                        Continue While
                    End If
                Catch ex As Exception
                End Try
                chkl_SelectMultiple.Items.Add(myfiles)
            End While
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btn_ok_Click(sender As Object, e As EventArgs) Handles btn_ok.Click
        Try
            ' Clears the results of any earlier run, so leaving early with nothing checked reports
            ' no selection.
            MultipleType = ""
            ListOfSelectedItems.Clear()
            If chkl_SelectMultiple.CheckedItems.Count = 0 Then
                If rb_Workbooks.Checked = True Then
                    MessageBox.Show("Please select atleast one workbook.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf rb_Worksheets.Checked = True Then
                    MessageBox.Show("Please select atleast one worksheet.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                Exit Sub
            End If
            Dim copyok As Boolean = False
            If rb_Workbooks.Checked = True Then
                Dim action = MessageBox.Show("The function will modify the existing data in the selected files. Do you want to create copies of the selected files?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If action = System.Windows.Forms.DialogResult.Yes Then
                    copyok = True
                ElseIf action = System.Windows.Forms.DialogResult.No Then

                End If
                Try
                    ' Every open workbook is closed and its changes are saved before the chosen
                    ' files are opened. Errors here are ignored.
                    For Each obj As Microsoft.Office.Interop.Excel.Workbook In Globals.ThisAddIn.Application.Workbooks
                        obj.Close(True)
                    Next
                Catch ex As Exception

                End Try
            End If
            ' Both settings are restored at the end of this handler and when it fails.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            For k As Integer = 0 To chkl_SelectMultiple.CheckedItems.Count - 1
                If rb_Workbooks.Checked = True Then
                    PRISAREX_PF.processThread.Show("Opening selected files...Please wait")
                    ListOfSelectedItems.Add(chkl_SelectMultiple.CheckedItems(k).ToString())
                    If copyok Then
                        Dim ext As String = IO.Path.GetExtension(chkl_SelectMultiple.CheckedItems(k).ToString())
                        Dim filenamewithoutext As String = IO.Path.GetFileNameWithoutExtension(chkl_SelectMultiple.CheckedItems(k).ToString())
                        Dim i As Integer = 1
                        Dim destinationfnm As String = txt_workbookLocation.Text & "\" & chkl_SelectMultiple.CheckedItems(k).ToString()
                        ' The first candidate is the source file itself, which exists, so the loop
                        ' always runs at least once and the copy goes to the first free numbered
                        ' name.
                        While System.IO.File.Exists(destinationfnm)
                            ' Interlocked.Increment returns the new value of i, and i - 1 is read
                            ' after it, so Min yields the value before the increment. Starting at
                            ' i = 1, the names tried are "report1.xlsx", then "report2.xlsx", and
                            ' so on.
                            Dim npath As String = String.Format("{0}{1}", filenamewithoutext, Math.Min(System.Threading.Interlocked.Increment(i), i - 1))
                            destinationfnm = IO.Path.Combine(txt_workbookLocation.Text, npath & ext)
                        End While
                        My.Computer.FileSystem.CopyFile(txt_workbookLocation.Text & "\" & chkl_SelectMultiple.CheckedItems(k).ToString(), destinationfnm, True)
                    End If
                    ' The original file is opened, not the copy, so edits land in the original and
                    ' the copy keeps the untouched data.
                    Globals.ThisAddIn.Application.Workbooks.Open(txt_workbookLocation.Text & "\" & chkl_SelectMultiple.CheckedItems(k).ToString())
                    ' The sheet counts of all opened workbooks are added to worksheetcount, which
                    ' this handler never resets.
                    worksheetcount = worksheetcount + Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count
                    MultipleType = "Workbook"
                Else
                    ListOfSelectedItems.Add(chkl_SelectMultiple.CheckedItems(k).ToString())
                    MultipleType = "Worksheet"
                End If
            Next
            If rb_Workbooks.Checked = True Then
                ' Excel's Workbooks collection is indexed here by file name, which brings the
                ' first checked file to the front after all the files are opened.
                Globals.ThisAddIn.Application.Workbooks(chkl_SelectMultiple.CheckedItems(0).ToString()).Activate()
            End If
            EndPrb()
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Me.Close()
        Catch ex As Exception
            ' On any failure the selection is discarded, so a partial run records nothing.
            ' Workbooks already opened stay open.
            MultipleType = ""
            ListOfSelectedItems.Clear()
            EndPrb()
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub btn_Close_Click(sender As Object, e As EventArgs) Handles btn_Close.Click
        Me.Close()
    End Sub
    Private Sub chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chk_SelectAll.CheckedChanged
        If chk_SelectAll.Checked = True Then
            SelectAll(chkl_SelectMultiple)
        Else
            UnSelectAll(chkl_SelectMultiple)
        End If
    End Sub
End Class
