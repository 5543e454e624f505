' Lets the user pick the folder holding tally.exe and a data folder, lists the data folder's
' subfolders as company numbers, and starts tally.exe with the ticked ones loaded. On load, saved
' locations come from an Access database, or fixed defaults when none are stored, and fill the two
' text boxes. Setting the data text box fires its TextChanged handler, which refills the
' checklist. Connect checks the inputs, rewrites the Data= line of tally.ini in the exe folder,
' closes the form and starts the process. ScreenUpdating and DisplayAlerts on the host application
' are switched back on in the close, cancel and error paths.
Option Explicit On

Imports System.Management
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Data.OleDb
Imports System.IO
Imports System.Text

Public Class Frm_OpenTallyCompany

    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" _
   (ByVal lpAppName As String, _
   ByVal lpKeyName As String, _
   ByVal lpDefault As String, _
   ByVal lpReturnedString As System.Text.StringBuilder, _
   ByVal nSize As Integer, _
   ByVal lpFileName As String) As Integer

    Private Sub Btn_Browse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Dim SelIndex As String = Nothing
    ''' <summary>
    ''' Saved exe folder read in Load. The default radio button restores it, or a fixed default when
    ''' it is empty.
    ''' </summary>
    Dim tallyexeloc As String = Nothing
    ''' <summary>
    ''' Saved data folder read in Load. Rb_DefaultLocation restores it the same way as the exe
    ''' folder.
    ''' </summary>
    Dim dataloc As String = Nothing
    ''' <summary>
    ''' Set by Connect just before ChangePathInTallyIniFile, which builds the tally.ini path from
    ''' it, so it must be assigned first.
    ''' </summary>
    Dim ExeLocation As String = Nothing

    ' Change path in tally.ini file
    Protected Sub ChangePathInTallyIniFile()

        ' Only the first line containing "Data=" is replaced, since the loop exits after it. If no
        ' line matches, the file is written back as read. A missing file or a failed write is
        ' caught here, so Connect still goes on to start the process.
        Try
            Dim strtobechanged As String = "Data="
            Dim lines() As String = System.IO.File.ReadAllLines(ExeLocation + "\tally.ini")

            For i As Integer = 0 To lines.Length - 1
                Dim line As String = lines(i)
                If line.Contains(strtobechanged) Then
                    ' For a data folder of C:\Data this writes the line "Data=C:\Data".
                    lines(i) = "Data=" & Txt_BrowserLocation.Text
                    Exit For
                End If
            Next

            ' The whole file is rewritten from the array, keeping every other line in its original
            ' order.
            System.IO.File.WriteAllLines(ExeLocation + "\tally.ini", lines)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Btn_ConnectTally_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_ConnectTally.Click
        'Https://help.tallysolutions.com/tally-erp-9/troubleshooting/troubleshooting-program-errors/unknown-error-has-occurred.htm

        If Rb_UserSpecifiedLocation.Checked = True Then
            ' Each early exit calls EndPrb before showing its message and returning.
            EndPrb()
            If Txt_BrowserLocation.Text = "" Then
                MessageBox.Show("Please select Tally data location.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If

        If txt_tallyExeLoc.Text = "" Then
            EndPrb()
            MessageBox.Show("Please select the tally.exe file location.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Else
            ' The text box holds a folder, so the file name is appended: "C:\Program Files\X" is
            ' checked as "C:\Program Files\X\tally.exe".
            If Not System.IO.File.Exists(txt_tallyExeLoc.Text & "\" & "tally.exe") Then
                EndPrb()
                MessageBox.Show("Tally.exe is not found in the selected location.Please select valid location.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If

        ' At least one company must be ticked, since every ticked item becomes a /LOAD switch
        ' below.
        If Chk_CompanyNumber.CheckedItems.Count = 0 Then
            EndPrb()
            MessageBox.Show("Please select the Company Numbers to open Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' The progress window is shown only after all checks pass; every path below closes it
        ' again.
        PRISAREX_PF.processThread.Show("Opening Tally...Please wait")

        ExeLocation = txt_tallyExeLoc.Text
        ' Runs before the launch so the process reads the new data folder from tally.ini.
        ChangePathInTallyIniFile()
        Tally_SelCmpNumber = Chk_CompanyNumber.Items(CInt(SelIndex)).ToString
        ' Closing the form raises FormClosed, which restores the host flags. The rest of this
        ' handler still runs after the call.
        Me.Close()
        Try
            Dim startInfo As ProcessStartInfo = New ProcessStartInfo()
            startInfo.FileName = ExeLocation & "\tally.exe"
            Dim ATH As String = Nothing
            ' Quotes a value as one argument the way the Windows command line is read: a quote in it
            ' is escaped, and the backslashes before a quote or the end are doubled.
            Dim Arg = Function(a As String) Chr(34) & RegularExpressions.Regex.Replace(RegularExpressions.Regex.Replace(a, "(\\*)""", "$1$1\"""), "(\\+)$", "$1$1") & Chr(34)
            For i As Integer = 0 To Chk_CompanyNumber.CheckedItems.Count - 1
                ' Each ticked company adds its own /LOAD switch; for companies 10000 and 10001 this
                ' gives "/LOAD:10000 /LOAD:10001".
                ATH = ATH & " /LOAD:" & Chk_CompanyNumber.CheckedItems(i)
                ' Only the first pass starts with a space, since ATH begins as Nothing, so this
                ' only strips that leading space.
                ATH = ATH.TrimStart
            Next
            ' The other switches come once, so the TDL is loaded once, and the user name and
            ' password stay whole arguments whatever spaces or quotes they hold.
            startInfo.Arguments = "/NOINILOAD " & ATH & " " & Chr(34) & "/TDL:C:\ProgramData\PRISAREX\T_CAAT\CMPAutoLoad.TXT" & Chr(34) & " " & Arg("/SETVAR:SVVarUN:" & txt_UserName.Text) & " " & Arg("/SETVAR:SVVarPass:" & txt_password.Text)
            ' Of the two assignments the second one, Minimized, is the one that takes effect.
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            startInfo.WindowStyle = ProcessWindowStyle.Minimized
            ' UseShellExecute must be False for RedirectStandardOutput to be allowed by
            ' Process.Start.
            startInfo.UseShellExecute = False
            startInfo.RedirectStandardOutput = True
            Dim ImportProcess As Process = Process.Start(startInfo)

            ' Blocks this thread for five seconds so the progress window stays up while the
            ' program starts.
            System.Threading.Thread.Sleep(5000)
            PRISAREX_PF.processThread.Close()
        Catch ex As Exception
            ' If the process fails to start, the progress window is closed and the host flags are
            ' restored.
            PRISAREX_PF.processThread.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        ' Runs after the Try block on both paths, so after a failure these calls repeat the ones
        ' in the Catch.
        PRISAREX_PF.processThread.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Me.Close()

    End Sub

    Private Sub Frm_OpenTallyCompany_FormClosed1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Frm_OpenTallyCompany_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' QuickTip is set from the mode flag before anything is read.
            If TCAAT_Pro_SelectState = True Then
                QuickTip = "Tally"
            Else
                QuickTip = "Open Tally"
            End If

            Dim Com As OleDbConnection = New OleDbConnection
            ' The database lives under pfFolderPath in the PRISAREX\T_CAAT folder.
            Com = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & pfFolderPath & "\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=" & "" & ";")
            Com.Open()
            Dim reader As OleDbDataReader

            Dim str As String = "Select [TallyLoc],[DataLoc] from [TallyLocations]"
            Dim cmd As OleDbCommand = New OleDbCommand(str)


            cmd.Connection = Com


            reader = cmd.ExecuteReader()
            ' With several rows, the last one read wins. With none, both fields stay Nothing,
            ' which compares equal to "" in VB, so the defaults below apply.
            Do While reader.Read()
                tallyexeloc = reader.Item(0).ToString
                dataloc = reader.Item(1).ToString
            Loop

            If tallyexeloc = "" Then
                tallyexeloc = "C:\Program Files\TallyPrime"
            End If
            If dataloc = "" Then
                dataloc = "C:\Users\Public\TallyPrime\data"
            End If

            ' Setting Txt_BrowserLocation.Text below fires its TextChanged handler, which fills
            ' the company checklist.
            txt_tallyExeLoc.Text = tallyexeloc
            Txt_BrowserLocation.Text = dataloc
            Try
                ' Brings the host window forward. A failure is ignored, and Me.Activate at the end
                ' puts this form back on top.
                AppActivate("Microsoft excel")
            Catch ex As Exception
            End Try

        Catch ex As Exception
            ' A database failure skips filling the text boxes and only restores the host flags.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Me.Activate()
    End Sub

    Private Sub Btn_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Help.Click
        Try
            ' Opens the OpenTally.html topic of the help file. Errors are ignored.
            System.Windows.Forms.Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "OpenTally.html")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub rb_userselTallyexe_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb_userselTallyexe.CheckedChanged
        ' Clears the box and makes it editable so the user can type or browse for a folder.
        If rb_userselTallyexe.Checked = True Then
            btn_BrowseFolderTallyExe.Visible = True
            txt_tallyExeLoc.Text = ""
            txt_tallyExeLoc.ReadOnly = False
        End If
    End Sub

    Private Sub rb_DefaultTallyexe_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb_DefaultTallyexe.CheckedChanged
        ' Hides browsing and shows the saved exe folder, or the fixed default, as read-only.
        If rb_DefaultTallyexe.Checked = True Then
            btn_BrowseFolderTallyExe.Visible = False
            If tallyexeloc = "" Then
                txt_tallyExeLoc.Text = "C:\Program Files\TallyPrime"
            Else
                txt_tallyExeLoc.Text = tallyexeloc
            End If
            txt_tallyExeLoc.ReadOnly = True
        End If
    End Sub

    Private Sub btn_SaveLocation_Click(sender As System.Object, e As System.EventArgs) Handles btn_SaveLocation.Click
        Try
            PRISAREX_PF.processThread.Show("Saving default location...Please wait.")
            ' Stores both current text box values, so they become the locations the next Load
            ' reads.
            SaveTallyLocation(txt_tallyExeLoc.Text, Txt_BrowserLocation.Text)
            EndPrb()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Rb_UserSpecifiedLocation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_UserSpecifiedLocation.CheckedChanged

        ' Clearing the text also fires TextChanged, which empties the company checklist.
        If Rb_UserSpecifiedLocation.Checked = True Then
            btn_BrowseFolderData.Visible = True
            Txt_BrowserLocation.Text = ""
            Txt_BrowserLocation.ReadOnly = False
        End If
    End Sub

    Private Sub btn_BrowseFolderTallyExe_Click(sender As System.Object, e As System.EventArgs) Handles btn_BrowseFolderTallyExe.Click
        ' Cancelling the dialog clears the box instead of keeping the previous path.
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            txt_tallyExeLoc.Text = FolderBrowserDialog1.SelectedPath
            txt_tallyExeLoc.ReadOnly = False
        Else
            txt_tallyExeLoc.Text = ""
            txt_tallyExeLoc.ReadOnly = False
        End If
    End Sub

    Private Sub btn_BrowseFolderData_Click(sender As System.Object, e As System.EventArgs) Handles btn_BrowseFolderData.Click
        ' The chosen folder's TextChanged event refills the checklist. Cancelling clears it.
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            Txt_BrowserLocation.Text = FolderBrowserDialog1.SelectedPath
            Txt_BrowserLocation.ReadOnly = False
        Else
            Txt_BrowserLocation.Text = ""
            Txt_BrowserLocation.ReadOnly = False
        End If
    End Sub

    Private Sub Rb_DefaultLocation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_DefaultLocation.CheckedChanged
        If Rb_DefaultLocation.Checked = True Then
            btn_BrowseFolderData.Visible = False
            ' Restoring the saved folder fires TextChanged, which lists its companies again.
            If dataloc = "" Then
                Txt_BrowserLocation.Text = "C:\Users\Public\TallyPrime\data"
            Else
                Txt_BrowserLocation.Text = dataloc
            End If

            Txt_BrowserLocation.ReadOnly = True
        End If
    End Sub

    Private Sub chk_SelectAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chk_SelectAll.CheckedChanged
        ' Ticks or clears every company at once through the shared helpers.
        If chk_SelectAll.Checked Then
            SelectAll(Chk_CompanyNumber)
        Else
            UnSelectAll(Chk_CompanyNumber)
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim abt As New Frm_TCAAT_TipOftheDay
        abt.ShowDialog()
    End Sub

    Private Sub Txt_BrowserLocation_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Txt_BrowserLocation.TextChanged
        Try
            ' The list is cleared first, so a missing folder leaves it empty.
            Chk_CompanyNumber.Items.Clear()

            If Txt_BrowserLocation.Text = Nothing Then
            Else
                Tally_DataLocation = Txt_BrowserLocation.Text
                Dim DirectoryExists As Boolean

                DirectoryExists = System.IO.Directory.Exists(Txt_BrowserLocation.Text)
                ' For a folder that does not exist, Tally_DataLocation is reset to Nothing, the
                ' user is told, and the handler returns.
                If DirectoryExists = False Then
                    Tally_DataLocation = Nothing
                    MessageBox.Show("Specified Location is not available.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
            ' Each immediate subfolder's name becomes one item; a folder data\10000 gives the item
            ' "10000", later passed as /LOAD:10000.
            Dim dirs() As String = IO.Directory.GetDirectories(Tally_DataLocation)
            Dim dir As String
            For Each dir In dirs
                Dim d As New DirectoryInfo(dir)
                Chk_CompanyNumber.Items.Add(d.Name)
            Next
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Any error while listing folders leaves the list as filled so far and restores the
            ' host flags.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Exit Sub
        End Try

    End Sub
End Class
