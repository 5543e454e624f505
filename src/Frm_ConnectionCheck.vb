''' <summary>
''' Lets the user pick the folder holding the executable named by regExeFile, then launches it with
''' elevation. On load, a folder is read from the TallyLocations table, or a fixed default is used
''' if none is stored, and shown in the text box. Two radio buttons switch between that stored
''' folder (read-only, browse hidden) and a folder the user types or browses to. The caller must set
''' regExeFile before Button1 is clicked, because the launch path is built from it.
''' </summary>
Public Class Frm_ConnectionCheck

    Public regExeFile As String = Nothing
    ''' <summary>
    ''' Keeps the folder found on load so the default radio button can restore it after the user has
    ''' edited the box.
    ''' </summary>
    Dim tallyexeloc As String = Nothing
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim prcStartInfo As New ProcessStartInfo()
        Dim prc As New Process()
        If System.IO.File.Exists(txt_tallyExeLoc.Text & "\" & regExeFile) Then
            With prcStartInfo
                .UseShellExecute = True
                .FileName = txt_tallyExeLoc.Text & "\" & regExeFile
                .WindowStyle = ProcessWindowStyle.Normal
                ' With UseShellExecute, the "runas" verb asks Windows for elevation. Declining the
                ' prompt throws, and the Catch below reports that as a cancellation.
                .Verb = "runas"
            End With
            Try
                'start the process specified by the process start info
                prc = Process.Start(prcStartInfo)
                MessageBox.Show("Please open Tally and select a company and run connection check function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show("The operation was cancelled.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Else
            MessageBox.Show(regExeFile + " is not available in the given location.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        ' Closes on every outcome: launched, cancelled or file missing.
        Me.Close()
    End Sub

    Private Sub btn_BrowseFolderTallyExe_Click(sender As System.Object, e As System.EventArgs) Handles btn_BrowseFolderTallyExe.Click
        Try
            ' The dialog result is not checked. On Cancel, SelectedPath keeps its prior value and
            ' still overwrites the text box.
            FolderBrowserDialog1.ShowDialog()
            txt_tallyExeLoc.Text = FolderBrowserDialog1.SelectedPath
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Frm_ConnectionCheck_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            Dim pf_conn As New OleDbConnection
            pf_conn = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\Prisarex.prk;Jet OLEDB:Database Password=" + "" + ";")
            pf_conn.Open()
            Dim pf_rd As OleDbDataReader
            Dim strSQLUsrSelect As String
            strSQLUsrSelect = _
                    "Select [TallyLoc],[DataLoc] from [TallyLocations]"
            Dim pf_cmd As New OleDbCommand(strSQLUsrSelect)
            pf_cmd.Connection = pf_conn
            pf_rd = pf_cmd.ExecuteReader()
            ' Only the first column is used, and if there are several rows the last one read wins.
            While pf_rd.Read
                tallyexeloc = pf_rd.Item(0).ToString
            End While
            ' With no rows tallyexeloc stays Nothing, which VB treats as equal to "", so the
            ' default applies then too.
            If tallyexeloc = "" Then
                tallyexeloc = "C:\Program Files\Tally\Tally.ERP9"
            End If
            txt_tallyExeLoc.Text = tallyexeloc
            Try
                ' Tries to bring a window with this title to the front; any failure is ignored.
                AppActivate("Microsoft excel")
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Any load failure skips filling the text box and just re-enables Excel screen
            ' updating and alerts.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Me.Activate()
    End Sub

    Private Sub rb_DefaultTallyexe_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb_DefaultTallyexe.CheckedChanged
        If rb_DefaultTallyexe.Checked Then
            btn_BrowseFolderTallyExe.Visible = False
            ' Uses the same fallback as the load handler.
            If tallyexeloc = "" Then
                txt_tallyExeLoc.Text = "C:\Program Files\Tally\Tally.ERP9"
            Else
                txt_tallyExeLoc.Text = tallyexeloc
            End If
            txt_tallyExeLoc.ReadOnly = True
        End If
    End Sub

    Private Sub rb_userselTallyexe_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb_userselTallyexe.CheckedChanged
        If rb_userselTallyexe.Checked Then
            btn_BrowseFolderTallyExe.Visible = True
            ' Clears the box so the user must type or browse to a folder.
            txt_tallyExeLoc.Text = ""
            txt_tallyExeLoc.ReadOnly = False
        End If
    End Sub
End Class
