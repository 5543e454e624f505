' Opens the Excel workbook that matches the template chosen in the combo box and closes the
' windows of the other two templates. Before opening, the user chooses between starting fresh and
' keeping the saved copy. Fresh means the saved copy is deleted and rewritten from the embedded
' resource through SavefromResources. Cancel returns without touching any file or window. The
' three branches run the same steps in the same order and differ only in the workbook name and the
' resource used.
Imports System.IO
Imports T_CAAT.GlobalVariable1
Partial Public Class Frm_ScheduleIIIReports
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each format maps to one workbook under pfFolderPath\PRISAREX\T_CAAT: Format 1 to
    ''' Schedule3Reports.xlsx, Format 2 to ScheduleIII_LatestTemplates.xlsx, and Format 3 to
    ''' ScheduleIII_LatestTemplates1.xlsx. Item text must match these strings exactly.
    ''' </summary>
    Private Sub Cbo_SelectTemplates_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_SelectTemplates.SelectedIndexChanged
        ' Excel prompts are turned off while the chosen workbook is opened and turned back on
        ' before the other workbooks below are closed, so unsaved changes there are asked about.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Each branch runs the same sequence: ask, optionally delete, recreate if missing, open,
        ' restore prompts, close the other two template windows, then activate the chosen one.
        If Cbo_SelectTemplates.SelectedItem.ToString = "Format 1" Then
            Try
                ' The DialogResult is held as Object and compared against the enum values, which
                ' Visual Basic converts at comparison time; Yes means fresh data, No means keep
                ' the saved file, Cancel means do nothing.
                Dim dlastTime As Object = MessageBox.Show("Do you want to open fresh schedule-III report data or already used one. " & vbCrLf & " Click ""Yes"" to load fresh schedule-III report data." + vbCrLf + " Click ""No"" to load saved schedule-III report data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                ' Deleting instead of overwriting makes the existence check below fail, so fresh
                ' data always comes from the embedded resource; a delete that throws, for example
                ' because the file is in use, lands in the Catch, and the open step is skipped.
                If dlastTime = Windows.Forms.DialogResult.Yes Then
                    If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\Schedule3Reports.xlsx") Then
                        File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\Schedule3Reports.xlsx")
                    End If
                ElseIf dlastTime = Windows.Forms.DialogResult.No Then
                ElseIf dlastTime = Windows.Forms.DialogResult.Cancel Then
                    ' Prompts are restored here because Exit Sub skips the reset that follows the
                    ' Try, and no file is touched and no window is closed on Cancel.
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End If

                ' Only a missing file is written; on first use with no saved copy, choosing No
                ' writes the resource just as Yes would.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\Schedule3Reports.xlsx") Then
                Else
                    SavefromResources(pfFolderPath & "\PRISAREX\T_CAAT\Schedule3Reports.xlsx",
                                      My.Resources.Schedule3Reports)
                End If

                ' This check is repeated so Open is tried only if writing the file worked. Any
                ' failure in this Try is reported, and the close steps still run.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\Schedule3Reports.xlsx") Then
                    Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\PRISAREX\T_CAAT\Schedule3Reports.xlsx")
                Else
                End If

            Catch ex As Exception
                ' The message shows the exception text and the routine continues, so the other
                ' template windows are still closed even when opening failed.
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' Windows(name) throws when no open window has that caption, so each close has its own
            ' Try and an empty Catch that treats an absent workbook as nothing to close; Activate
            ' comes first so ActiveWindow refers to that window.
            Try
                Globals.ThisAddIn.Application.Windows("ScheduleIII_LatestTemplates.xlsx").Activate()
                Globals.ThisAddIn.Application.ActiveWindow.Close()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Windows("ScheduleIII_LatestTemplates1.xlsx").Activate()
                Globals.ThisAddIn.Application.ActiveWindow.Close()
            Catch ex As Exception
            End Try
            ' Closing other windows can move focus, so the chosen workbook is activated last; if
            ' it never opened, the lookup throws and is ignored.
            Try
                Globals.ThisAddIn.Application.Windows("Schedule3Reports.xlsx").Activate()
            Catch ex As Exception
            End Try

        ElseIf Cbo_SelectTemplates.SelectedItem.ToString = "Format 2" Then
            ' Same steps as Format 1, applied to ScheduleIII_LatestTemplates.xlsx and its matching
            ' resource.
            Try
                Dim dlastTime As Object = MessageBox.Show("Do you want to open fresh schedule-III report data or already used one. " & vbCrLf & " Click ""Yes"" to load fresh schedule-III report data." + vbCrLf + " Click ""No"" to load saved schedule-III report data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                If dlastTime = Windows.Forms.DialogResult.Yes Then
                    If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\ScheduleIII_LatestTemplates.xlsx") Then
                        File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\ScheduleIII_LatestTemplates.xlsx")
                    End If
                ElseIf dlastTime = Windows.Forms.DialogResult.No Then
                ElseIf dlastTime = Windows.Forms.DialogResult.Cancel Then
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End If

                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\ScheduleIII_LatestTemplates.xlsx") Then
                Else
                    ' The resource written here is ScheduleIII_LatestTemplates, matching the file
                    ' name checked above.
                    SavefromResources(pfFolderPath & "\PRISAREX\T_CAAT\ScheduleIII_LatestTemplates.xlsx",
                                      My.Resources.ScheduleIII_LatestTemplates)
                End If

                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\ScheduleIII_LatestTemplates.xlsx") Then
                    Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\PRISAREX\T_CAAT\ScheduleIII_LatestTemplates.xlsx")
                Else
                End If


            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' For Format 2, the windows closed are those of Format 1 and Format 3, each in its own
            ' Try so that one absent workbook does not stop the other close.
            Try
                Globals.ThisAddIn.Application.Windows("Schedule3Reports.xlsx").Activate()
                Globals.ThisAddIn.Application.ActiveWindow.Close()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Windows("ScheduleIII_LatestTemplates1.xlsx").Activate()
                Globals.ThisAddIn.Application.ActiveWindow.Close()
            Catch ex As Exception
            End Try
            Try
                ' Brought forward last for the same reason as in Format 1.
                Globals.ThisAddIn.Application.Windows("ScheduleIII_LatestTemplates.xlsx").Activate()
            Catch ex As Exception
            End Try
        ElseIf Cbo_SelectTemplates.SelectedItem.ToString = "Format 3" Then
            ' Same steps again, applied to ScheduleIII_LatestTemplates1.xlsx and its resource.
            Try
                Dim dlastTime As Object = MessageBox.Show("Do you want to open fresh schedule-III report data or already used one. " & vbCrLf & " Click ""Yes"" to load fresh schedule-III report data." + vbCrLf + " Click ""No"" to load saved schedule-III report data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                If dlastTime = Windows.Forms.DialogResult.Yes Then
                    If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\ScheduleIII_LatestTemplates1.xlsx") Then
                        File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\ScheduleIII_LatestTemplates1.xlsx")
                    End If
                ElseIf dlastTime = Windows.Forms.DialogResult.No Then
                ElseIf dlastTime = Windows.Forms.DialogResult.Cancel Then
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End If

                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\ScheduleIII_LatestTemplates1.xlsx") Then
                Else
                    SavefromResources(pfFolderPath & "\PRISAREX\T_CAAT\ScheduleIII_LatestTemplates1.xlsx",
                                      My.Resources.ScheduleIII_LatestTemplates1)
                End If

                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\ScheduleIII_LatestTemplates1.xlsx") Then
                    Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\PRISAREX\T_CAAT\ScheduleIII_LatestTemplates1.xlsx")
                Else
                End If


            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' For Format 3, the Format 1 and Format 2 windows are closed before the chosen
            ' workbook is activated.
            Try
                Globals.ThisAddIn.Application.Windows("Schedule3Reports.xlsx").Activate()
                Globals.ThisAddIn.Application.ActiveWindow.Close()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Windows("ScheduleIII_LatestTemplates.xlsx").Activate()
                Globals.ThisAddIn.Application.ActiveWindow.Close()
            Catch ex As Exception
            End Try
            Try
                ' If opening failed above, this lookup throws, the error is ignored, and whichever
                ' window Excel left active stays in front.
                Globals.ThisAddIn.Application.Windows("ScheduleIII_LatestTemplates1.xlsx").Activate()
            Catch ex As Exception
            End Try
        End If

    End Sub


End Class
