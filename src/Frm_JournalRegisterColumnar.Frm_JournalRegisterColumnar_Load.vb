' Prepares the journal register columnar form: on load it sets the tooltip caption by edition
' flag, presets the date pickers to an April–March financial year and reads Excel's registered
' version into msoffice. Help opens the edition's help topic, and Cancel closes the form and turns
' Excel's screen updating and alerts back on.
Imports Microsoft.Win32
Imports System.Environment

Partial Public Class Frm_JournalRegisterColumnar
    Inherits System.Windows.Forms.Form

    Private Sub Frm_JournalRegisterColumnar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If GSTCAAT_SelectState = True Then
            QuickTip = "Journal - Columnar"
        ElseIf TCAAT_Pro_SelectState = True Then
            QuickTip = "Journal-Columnar"
        Else
            QuickTip = "Journal - Columnar"
        End If

        Try
            'Check for year and Set Date in dtp_Startdate and Dtp_EndDate
            Dim Currentyear As Integer
            ' January to June fall in the year ending this March, and July onward in the year
            ' ending next March; for example, 15 Aug 2024 gives 1 Apr 2024 to 31 Mar 2025.
            If Today.Month < 7 Then
                Currentyear = Today.Year 'Current Year
            Else
                Currentyear = Today.Year + 1 'Current Year
            End If
            Dim startYear As Date = New Date(Currentyear - 1, 4, 1)
            Dim EndYear As Date = New Date(Currentyear, 3, 31)
            Dtp_StartDate.Value = startYear
            Dtp_EndDate.Value = EndYear
        Catch ex As Exception

        End Try

        Try
            Dim regKey As Microsoft.Win32.RegistryKey

            ' If either registry key is missing, the exception is swallowed and msoffice keeps its
            ' earlier value.
            Using appKey As RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey("Excel.Application")
                regKey = appKey.OpenSubKey("CurVer")
            End Using

            Using regKey
                msoffice = regKey.GetValue("").ToString()

                regKey.Close()
            End Using

        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Try
            ' The Pro flag is checked before GST here, the reverse of Load, so Pro wins if both
            ' flags are set.
            If TCAAT_Pro_SelectState = True Then
                Help.ShowHelp(Me, gReHelpFile_TCPro, HelpNavigator.Topic, "JournalRegisterCloumnar.html")
            ElseIf GSTCAAT_SelectState = True Then
                Help.ShowHelp(Me, GSTCAAT_gReHelpFile, HelpNavigator.Topic, "JournalRegisterCloumnar.html")
            Else
                Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "JournalRegisterCloumnar.html")

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub


End Class
