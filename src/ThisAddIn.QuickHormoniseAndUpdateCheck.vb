' Handles add-in commands: opening the sparkline dialog, saving a timestamped undo copy of the
' active workbook, waiting for the suite process to exit before starting an update, showing a
' patch download form, and filtering the used range by the selected cells. The handlers share
' module-level state: CheckVal and gCFNum after LoadGlobalVariables, UndoFileLocation and
' UndoFileName for undo, and LatestVersion and Client for downloads.
Option Explicit On

Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.IO.Compression
Imports System.Net
Imports System.Threading
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.Deployment.Application
Imports System.Management
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Imports WINCER_GRD
Imports WINCER_PF

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    Private Sub GST_forSparkline_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)

        TCAAT_TrendlineStatus = "False"
        Try

            ' This runs before the checks below, which read the shared CheckVal and gCFNum values.
            Call LoadGlobalVariables()

            'Exit if the sheetname contains special char
            If (CheckVal = 1) Then
                EndProgressBar()
                MessageBox.Show("Please rename Worksheet with valid name (without special characters).", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                ' Any value other than 1 is reset to 0, so a later run starts clear.
                CheckVal = 0
            End If

            If (gCFNum.Count = 0) Then
                MessageBox.Show("No Numeric Field available.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim Sparklineform As New Frm_Sparklines
            Sparklineform.ShowDialog()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' On any failure both undo fields go back to Nothing, so no undo copy is recorded.
    ''' </summary>
    Private Sub QuickHormonise_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles QuickHormonise.Click

        UndoFileLocation = Nothing
        UndoFileName = Nothing
        Try
            Dim mfolder As String
            mfolder = "C:\ProgramData\WINCER\T_CAAT\" & Environment.UserName & "\UndoFiles"
            UndoFileName = Application.ActiveWorkbook.Name
            Dim filename() As String = {Path.GetFileNameWithoutExtension(Application.ActiveWorkbook.Name), Path.GetExtension(Application.ActiveWorkbook.Name)}

            ' For example, Book1.xlsx saved at 14:05:09 becomes Book1_undo plus the date, then
            ' _14_5_9.xlsx. Hour, minute and second are not zero-padded.
            filename(0) = filename(0) & "_undo" & Format(Now.Date, "yyyy-MM-dd") & "_" & Now.Hour & "_" & Now.Minute & "_" & Now.Second
            ' An older copy with the same name is removed first. File.Delete does not throw when
            ' the file is absent.
            File.Delete(mfolder & "\" & filename(0) & filename(1))
            UndoFileLocation = If(mfolder & "\" & filename(0) & filename(1), "")

            ' SaveCopyAs writes the copy without changing the open workbook's own name or path.
            CType(Application.ActiveWorkbook, Excel._Workbook).SaveCopyAs(UndoFileLocation)

        Catch ex As Exception
            UndoFileLocation = Nothing
            UndoFileName = Nothing
        End Try

        Try

        Catch ex As Exception

        End Try

    End Sub

    Private Sub Check_Updates_Available_every_Month_1st_Day()
        ' Proceeds only when the registry-based reminder check returns True.
        If Migration_From_eCAAT_to_eCAAT_Family.New_Logic_for_Verification_of_Updates_from_registry_Based_on_User_Reminder_Status() Then
            Dim suiteProcesses() As Process
            ' Polls every 7 seconds until no process with this name is running. The loop has no
            ' limit and blocks the calling thread while it waits.
            Do
                suiteProcesses = Process.GetProcessesByName("T-CAAT Suite")
                If Not (suiteProcesses.Length > 0) Then
                    Exit Do
                End If
                Thread.Sleep(7000)
            Loop
            Dim userTypeForm As New Frm_UserType
            userTypeForm.Call_exe_For_Updates_From_Addin()
        End If
    End Sub

    Private Sub BalloonClicked()
        Client = New WebClient
        Dim setupFileName As String
        Dim setupFolderUrl As String
        ' The installer name is built from LatestVersion, and the full download address is passed
        ' to the form through its file-name box.
        setupFileName = "eCAAT_Setup_Patch_" & LatestVersion & ".exe"
        setupFolderUrl = "https://www.selvetec.com/setups/New/"
        Dim downloadUrl As String = setupFolderUrl & setupFileName
        Dim downloadForm As New mainForm
        With downloadForm
            .txtFileName.Text = downloadUrl
            .Show()
        End With
    End Sub

    Private Sub SelectedFilterClickEvent()

        Try
            Dim mysheet As String = Application.ActiveSheet.UsedRange.address
            Dim iRange As Integer = 0
            Dim SelectedRangeVal As String
            Dim Selectedcolumn As String
            ' If the selection is the whole used range, no specific values were chosen.
            If (mysheet = Application.Selection.address) Then
                MessageBox.Show("Please select the unique values to filter.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                Dim mn As Integer = 0

                Try
                    ' Counts the selected cells. The decrement turns the count into the last
                    ' index, so 3 cells give mn = 2 and an array with slots 0 to 2.
                    For Each mm In Application.Selection.Cells
                        mn += 1
                    Next
                    mn -= 1
                Catch ex As Exception

                End Try

                Dim SelectedValues(mn) As String

                Try

                    For Each mst As Excel.Range In Application.Selection.Cells
                        ' Text gives each cell's displayed value, so the filter matches what the
                        ' user sees.
                        SelectedValues(iRange) = mst.Text
                        iRange += 1
                    Next

                    ' This converts the sheet column into a field number relative to the used
                    ' range. Active column E (5) with the range starting at C (3) gives field 3.
                    Selectedcolumn = Application.ActiveCell.Column - Application.ActiveSheet.Range(mysheet).Column + 1

                    ' xlFilterValues with an array of criteria keeps the rows whose value matches
                    ' any one of the selected texts.
                    Application.ActiveSheet.Range(mysheet).AutoFilter(Field:=Selectedcolumn, Criteria1:=SelectedValues, Operator:=Excel.XlAutoFilterOperator.xlFilterValues)
                    Application.Cells(1, 1).Select()
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        Catch ex As Exception
        End Try

    End Sub

End Class
