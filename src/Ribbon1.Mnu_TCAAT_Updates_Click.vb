' Checks a server for a newer release when the ribbon's update item is clicked, then leads the
' user through downloading and launching the installer. The click handler awaits a JSON reply,
' reads it into the two nested response classes and branches on the exact text of its message
' field. A forced update either installs and closes Excel or, if declined, writes a registry
' marker and hides the working ribbon groups. A regular update can simply be declined. Every
' branch calls WINCER_PF.processThread.Close() before its first message box.
Imports System.Data.OleDb
Imports System.IO

Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.Strings
Imports Mixpanel


Imports Microsoft.Win32
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Data.Odbc
Imports System.Web
Imports Microsoft.Win32.TaskScheduler

Imports System.Net.Security
Imports System
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports System.Windows.Forms
Imports Microsoft.Office.Tools.Ribbon
Imports T_CAAT.DalleVex_Activation


Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase


    ''' <summary>
    ''' Shape of the server's JSON reply as read by Newtonsoft, which matches these property names
    ''' to JSON keys without regard to case. A missing "data" object leaves data as Nothing, and
    ''' only the two update branches read it.
    ''' </summary>
    Public Class ApiResponse
        Public Property success As Boolean
        Public Property message As String
        Public Property data As ResponseData
    End Class
    Public Class ResponseData
        Public Property ServerVersion As String
        Public Property ServerUrlLink As String
        Public Property ServerChm_Name As String
    End Class

    ''' <summary>
    ''' This is an Async Sub, so control returns to the ribbon at the first Await and the rest of
    ''' the handler runs when the update check completes.
    ''' </summary>
    Private Async Sub Mnu_TCAAT_Updates_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_Updates.Click

        If Global_DalleVex_Activation.IsInternetAvailable() = True Then
            Dim response As String = Await Global_DalleVex_Activation.Check_for_DalleVex_Updates()
            Dim updateResponse As ApiResponse
            ' An empty or whitespace reply counts as a server failure and shows the same message
            ' as a failed connection.
            If Not String.IsNullOrWhiteSpace(response) Then

                updateResponse = JsonConvert.DeserializeObject(Of ApiResponse)(response)
                ' The message must match exactly, including case, and And evaluates both operands.
                ' Any other text, or success False, falls through to the connectivity message in
                ' the final Else.
                If updateResponse.success = True And updateResponse.message = "Force updates available" Then
                    WINCER_PF.processThread.Close()
                    Dim AUpds As DialogResult = MessageBox.Show("Important Update: A newer version of T-CAAT is available and must be installed to continue using the application." & vbNewLine & vbNewLine & "Click Yes to download and install the update now." & vbNewLine & "Click No to exit — T-CAAT will no longer function until the update is installed.", "T-CAAT - Mandatory Update", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                    If AUpds = Windows.Forms.DialogResult.Yes Then


                        ' GetResult blocks this handler until the download finishes, so the notice
                        ' below always shows the path that was returned.
                        Dim savefile As String = Global_DalleVex_Activation.DownloadAndInstallUpdate(updateResponse.data.ServerUrlLink, updateResponse.data.ServerVersion).GetAwaiter().GetResult()

                        ''Upd LKVID
                        Dim UpdsResult As DialogResult = MessageBox.Show("The file has been downloaded successfully to the following location and is ready to install:" & vbNewLine & savefile & vbNewLine & vbNewLine & "Note: Microsoft Excel will now close automatically to proceed with the installation.", "T-CAAT - Installation Notice", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        If UpdsResult = Windows.Forms.DialogResult.OK Then


                            ' The key is opened writable because values are deleted below.
                            ' OpenSubKey returns Nothing when the key does not exist; the registry
                            ' step is then skipped, but the installer still starts.
                            Dim key1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\" & Reg_Key, True)
                            If Not key1 Is Nothing Then
                                If key1.GetValue("Upds", 0) IsNot Nothing Then
                                    Try
                                        ' DeleteValue throws when the value is missing. If LKVID
                                        ' is absent, the Catch is reached before Upds is deleted.
                                        key1.DeleteValue("LKVID")
                                        key1.DeleteValue("Upds")
                                    Catch ex1 As Exception

                                    End Try

                                End If
                                ' Releases the handle whether or not the deletes succeeded.
                                key1.Close()
                            End If
                            ''Launch DeskAud setup 
                            Try
                                ' Start opens the file through its shell association. Excel quits
                                ' only if Start did not throw; otherwise the error is shown and
                                ' Excel stays open.
                                System.Diagnostics.Process.Start(savefile)

                                Globals.ThisAddIn.Application.Quit()
                            Catch ex As Exception
                                MessageBox.Show("The installer could not be started:" & vbNewLine & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End Try
                        End If

                    Else

                        ' Reached when the forced update is declined. The marker and the hidden
                        ' groups apply only when the key exists. With no key, the ribbon is left
                        ' as it is.
                        Dim key1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\" & Reg_Key, True)

                        If Not key1 Is Nothing Then

                            key1.SetValue("Upds", EncryptJustMeBoth_Global(gWinPwd, 1))
                            key1.Close()
                            ' Keeps the tab itself visible but hides its four groups listed below.
                            Globals.Ribbons.Ribbon1.T_CAAT.Visible = True
                            Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = False
                            Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = False
                            Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = False
                            Globals.Ribbons.Ribbon1.Group_TCAAT_Tools.Visible = False

                        End If
                    End If
                ElseIf updateResponse.success = True And updateResponse.message = "Regular updates available" Then

                    WINCER_PF.processThread.Close()
                    Dim AUpds As DialogResult = MessageBox.Show("Latest version of T-CAAT : " & updateResponse.data.ServerVersion + " available click yes to download and No to cancel", "DalleVex", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)

                    If AUpds = Windows.Forms.DialogResult.Yes Then


                        ' From here on, the install sequence matches the forced branch.
                        Dim savefile As String = Global_DalleVex_Activation.DownloadAndInstallUpdate(updateResponse.data.ServerUrlLink, updateResponse.data.ServerVersion).GetAwaiter().GetResult()
                        ''Upd LKVID
                        Dim UpdsResult As DialogResult = MessageBox.Show("The file has been downloaded successfully to the following location and is ready to install:" & vbNewLine & savefile & vbNewLine & vbNewLine & "Note: Microsoft Excel will now close automatically to proceed with the installation.", "eCAAT - Installation Notice", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        If UpdsResult = Windows.Forms.DialogResult.OK Then


                            Dim key1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\" & Reg_Key, True)
                            If Not key1 Is Nothing Then
                                If key1.GetValue("Upds", 0) IsNot Nothing Then
                                    Try
                                        key1.DeleteValue("LKVID")
                                        key1.DeleteValue("Upds")
                                    Catch ex1 As Exception

                                    End Try


                                End If
                                key1.Close()
                            End If
                            ''Launch DeskAud setup 
                            Try
                                System.Diagnostics.Process.Start(savefile)

                                Globals.ThisAddIn.Application.Quit()
                            Catch ex As Exception
                                MessageBox.Show("The installer could not be started:" & vbNewLine & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End Try

                        End If
                    End If
                ElseIf updateResponse.success = True And updateResponse.message = "Using Latest version" Then

                    WINCER_PF.processThread.Close()
                    ' Shows the server's own message text, which here is "Using Latest version".
                    MessageBox.Show(updateResponse.message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Else
                    WINCER_PF.processThread.Close()
                    MessageBox.Show("Issue in connectivity with server,Please check updates again", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If

            Else

                WINCER_PF.processThread.Close()
                MessageBox.Show("Issue in connectivity with server,Please check updates again", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                Return

            End If
        Else
            ' Reached when the internet check fails, before any call to the server.
            WINCER_PF.processThread.Close()
            MessageBox.Show("Issue in connectivity with server,Please check your internet connection", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return
        End If

    End Sub
End Class
