' Runs the add-in's startup licence and update checks. InitializeAddInAsync first forces
' ServerUrls to initialise on a worker thread. It then reads the encrypted "LKVID" value under
' HKCU\Software\<Reg_Key>, and when that value is missing or holds a day other than today it calls
' GetLicenseKeyFromRegistry for an online verification. Only after such a verification does it ask
' the server about updates. That answer can run an installer and quit Excel, or hide most ribbon
' groups. GetLicenseKeyFromRegistry decrypts four stored identifiers and posts them to the
' VerifySerialKey handler, then to InsertDB, and on success writes activation, expiry and today's
' date back, so a second start on the same day makes no network calls. Every registry value goes
' through GlobalVariable1's encrypt/decrypt pair keyed with gWinPwd.
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports T_CAAT.DalleVex_Activation
Imports WINCER_PF

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Fixes the licence server of this run (test or production, from the TCAAT_LICENSING_URL
    ''' setting): ServerUrls joins its paths to BaseUrl once, when first used.
    ''' </summary>
    Private Sub Test_Prod_Ind()
        ' RunClassConstructor runs the type's shared constructor only if it has not run yet in
        ' this app domain, so calling it again later does nothing.
        System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(GetType(ServerUrls).TypeHandle)
    End Sub

    Private Async Function InitializeAddInAsync() As Task
        Try
            ' This is awaited before any registry or network work, so ServerUrls has been
            ' initialised before GetLicenseKeyFromRegistry builds its request URL.
            Await Task.Run(Sub() Test_Prod_Ind())

            ' recheck becomes True only when verification was attempted on this start, and the
            ' update query below depends on it. A start on a day already verified therefore asks
            ' the server about nothing.
            Dim recheck As Boolean = False
            Dim Keyvalue As String = Nothing
            ' If this key does not exist, tcaatkey is Nothing and the whole block is skipped: no
            ' verification, no expiry warning and no update check.
            Dim tcaatkey As Microsoft.Win32.RegistryKey = Registry.CurrentUser.OpenSubKey("Software\" & GlobalVariable1.Reg_Key, True)
            If tcaatkey IsNot Nothing Then
                Dim Instllativedate = tcaatkey.GetValue("LKVID", "")
                ' LKVID is written only by GetLicenseKeyFromRegistry after InsertDB succeeds, so
                ' an empty value goes straight to verification. This branch never shows the expiry
                ' balloon.
                If String.IsNullOrEmpty(Instllativedate.ToString()) Then
                    Await GetLicenseKeyFromRegistry()
                    recheck = True
                Else
                    Keyvalue = Instllativedate.ToString()
                    Keyvalue = GlobalVariable1.DecryprJustMeBoth_Global(GlobalVariable1.gWinPwd, Keyvalue)
                    Dim gDateValue As Date
                    ' The TryParse result is ignored. Text that is not a date leaves gDateValue at
                    ' Date.MinValue, which never equals today, so verification runs again.
                    Date.TryParse(Keyvalue, gDateValue)

                    ' Only the calendar day is compared. A stamp from 23:59 yesterday fails this
                    ' test and one from 00:01 today passes, so a successful verification happens
                    ' at most once per day.
                    If gDateValue.Date = Now.Date Then
                    Else
                        ' Verification runs before ExpID is read, so the expiry check below sees
                        ' any expiry date the verification has just stored.
                        Await GetLicenseKeyFromRegistry()
                        recheck = True

                        Try
                            Dim Expdate As String = CStr(tcaatkey.GetValue("ExpID", ""))
                            Expdate = GlobalVariable1.DecryprJustMeBoth_Global(GlobalVariable1.gWinPwd, Expdate)
                            Dim expdateDB As Date
                            Date.TryParse(Expdate, expdateDB)
                            ' Days is the whole-day part of the difference. For example, an expiry
                            ' of 10 March with today as 5 March gives 5 and the "in 5 days" text.
                            ' A past expiry, or an unparsable ExpID (Date.MinValue), gives a
                            ' negative count and no balloon.
                            Dim daysRemaining As TimeSpan = expdateDB - Now.Date
                            If daysRemaining.Days <= 7 AndAlso 0 <= daysRemaining.Days Then
                                notifyIcon = New System.Windows.Forms.NotifyIcon()
                                notifyIcon.Icon = System.Drawing.SystemIcons.Warning
                                notifyIcon.Visible = True
                                notifyIcon.BalloonTipTitle = "T-CAAT License Expiry "
                                If daysRemaining.Days = 0 Then
                                    notifyIcon.BalloonTipText = "Your T-CAAT license expires today. Please renew immediately to avoid interruption."
                                ElseIf daysRemaining.Days = 1 Then
                                    notifyIcon.BalloonTipText = "Your T-CAAT license will expire tomorrow. Please renew it as soon as possible."
                                Else
                                    notifyIcon.BalloonTipText = "Your T-CAAT license is about to expire in " & daysRemaining.Days & " days. Please renew soon."
                                End If


                                notifyIcon.BalloonTipIcon = ToolTipIcon.Warning
                                ' The timeout argument is in milliseconds, so the balloon is
                                ' requested for 10 seconds.
                                notifyIcon.ShowBalloonTip(10000)
                            End If
                        Catch ex As Exception

                        End Try
                    End If


                End If
            End If
            If recheck = True Then

                ' Without a connection no update query is made and nothing is shown on this start.
                If DalleVex_Activation.Global_DalleVex_Activation.IsInternetAvailable Then
                    Dim Response_updates = Await DalleVex_Activation.Global_DalleVex_Activation.Check_for_DalleVex_Updates()


                    ' A blank reply from the update check is reported as a connectivity problem in
                    ' the Else branch below.
                    If Not String.IsNullOrWhiteSpace(Response_updates) Then
                        Dim apiresponse_up As ApiResponse_Updates = JsonConvert.DeserializeObject(Of ApiResponse_Updates)(Response_updates)
                        ' The branch is chosen by exact message text. Any other text, or success
                        ' False, falls through to the empty Else. Because And does not
                        ' short-circuit, both comparisons are always evaluated.
                        If apiresponse_up.success = True And apiresponse_up.message = "Force updates available" Then

                            processThread.Close()
                            If MessageBox.Show("Important Update: A newer version of T-CAAT is available and must be installed to continue using the application." & vbCrLf & vbCrLf & "Click Yes to download and install the update now." & vbCrLf & "Click No to exit — T-CAAT will no longer function until the update is installed.",
                        "eCAAT - Mandatory Update", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then

                                ' The download runs on a worker thread. Its returned string is
                                ' both shown to the user and passed to Process.Start as the
                                ' installer to run.
                                Dim NotInstalled As String = Await Task.Run(Function() apiresponse_up.AutoDownloadandInstall())

                                Dim result As DialogResult = MessageBox.Show("The file has been downloaded successfully to the following location and is ready to install:" &
                                               vbCrLf & NotInstalled & vbCrLf & vbCrLf &
                                               "Note: Microsoft Excel will now close automatically to proceed with the installation.",
                                               "T-CAAT - Installation Notice",
                                               MessageBoxButtons.OK,
                                               MessageBoxIcon.Information)

                                If result = DialogResult.OK Then
                                    Dim tcaakey As Microsoft.Win32.RegistryKey = Registry.CurrentUser.OpenSubKey("Software\" & GlobalVariable1.Reg_Key, True)
                                    If Not tcaakey Is Nothing Then

                                        ' Deleting LKVID makes the next start verify again.
                                        ' DeleteValue throws when the name is absent, so a missing
                                        ' LKVID also leaves Upds in place.
                                        If Not tcaakey.GetValue("Upds", 0) Is Nothing Then
                                            Try
                                                tcaakey.DeleteValue("LKVID")
                                                tcaakey.DeleteValue("Upds")
                                            Catch ex As Exception
                                                Dim errdeleteval As Exception = ex
                                            End Try
                                        End If
                                    End If


                                    Try
                                        Process.Start(NotInstalled)
                                        ' Quit is reached only if Process.Start did not throw. On
                                        ' failure the error is shown and Excel stays open.
                                        Globals.ThisAddIn.Application.Quit()

                                    Catch ex As Exception
                                        Dim errdeleteval As Exception = ex
                                        MessageBox.Show("Unable to start the T-CAAT update installer: " & ex.Message, "T-CAAT - Installation Notice", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End Try
                                End If

                            Else
                                ' Declining a forced update stores an encrypted Upds flag of 1. It
                                ' also leaves only the T_CAAT tab visible, with its four tool
                                ' groups hidden, so the tools are unavailable in this session.
                                Dim tcaakeyF As Microsoft.Win32.RegistryKey = Registry.CurrentUser.OpenSubKey("Software\" & GlobalVariable1.Reg_Key, True)
                                If Not tcaakeyF Is Nothing Then
                                    tcaakeyF.SetValue("Upds", GlobalVariable1.EncryptJustMeBoth_Global(GlobalVariable1.gWinPwd, 1))
                                    Globals.Ribbons.Ribbon1.T_CAAT.Visible = True
                                    Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = False
                                    Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = False
                                    Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = False
                                    Globals.Ribbons.Ribbon1.Group_TCAAT_Tools.Visible = False

                                End If

                            End If
                        ElseIf apiresponse_up.success = True And apiresponse_up.message = "Regular updates available" Then
                            processThread.Close()

                            ' This update is optional. Choosing No changes neither the registry
                            ' nor the ribbon.
                            If MessageBox.Show("Latest version of T-CAAT : " & apiresponse_up.data.ServerVersion & " available click yes to download and No to cancel", "DalleVex", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                                ' This uses SilentDownloadAndInstall in place of
                                ' AutoDownloadandInstall. From here the flow matches the
                                ' forced-update branch.
                                Dim NotInstalled As String = Await Task.Run(Function() apiresponse_up.SilentDownloadAndInstall())

                                Dim result As DialogResult = MessageBox.Show("The file has been downloaded successfully to the following location and is ready to install:" &
                                               vbCrLf & NotInstalled & vbCrLf & vbCrLf &
                                               "Note: Microsoft Excel will now close automatically to proceed with the installation.",
                                               "T-CAAT - Installation Notice",
                                               MessageBoxButtons.OK,
                                               MessageBoxIcon.Information)

                                If result = DialogResult.OK Then
                                    Dim tcaakey As Microsoft.Win32.RegistryKey = Registry.CurrentUser.OpenSubKey("Software\" & GlobalVariable1.Reg_Key, True)
                                    If Not tcaakey Is Nothing Then

                                        If Not tcaakey.GetValue("Upds", 0) Is Nothing Then
                                            Try
                                                tcaakey.DeleteValue("LKVID")
                                                tcaakey.DeleteValue("Upds")
                                            Catch ex As Exception
                                                Dim errdeleteval As Exception = ex
                                            End Try
                                        End If
                                    End If


                                    Try
                                        Process.Start(NotInstalled)
                                        Globals.ThisAddIn.Application.Quit()

                                    Catch ex As Exception
                                        Dim errdeleteval As Exception = ex
                                        MessageBox.Show("Unable to start the T-CAAT update installer: " & ex.Message, "T-CAAT - Installation Notice", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End Try
                                End If
                            Else

                            End If
                        ElseIf apiresponse_up.success = True And apiresponse_up.message = "Using Latest version" Then

                            processThread.Close()


                        Else

                        End If

                    Else

                        processThread.Close()

                        MessageBox.Show("Issue in connectivity with server,Please check updates again", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)


                    End If
                End If
            End If

        Catch ex As Exception
            ' Any exception not handled inside ends here, including a failed JSON parse or a null
            ' deserialised reply.
            MessageBox.Show("Issue in Add in Initialisation Contact DalleVex Support Team: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The only return gives String.Empty, and every exception is swallowed, so callers can rely
    ''' only on its registry writes. If the key is missing, tcaakey stays Nothing and the SetValue
    ''' calls below throw into the silent handlers.
    ''' </summary>
    Public Async Function GetLicenseKeyFromRegistry() As Task(Of String)
        Try
            Dim getuserID As String = Nothing
            Dim getskeyID As String = Nothing
            Dim getremId As String = Nothing
            Dim getrePdId As String = Nothing

            Dim tcaakey As Microsoft.Win32.RegistryKey = Registry.CurrentUser.OpenSubKey("Software\" & GlobalVariable1.Reg_Key, True)
            If tcaakey IsNot Nothing Then

                ' A missing value defaults to 0, which CStr turns into "0". That string is then
                ' passed to the decryptor like any stored value.
                getuserID = CStr(tcaakey.GetValue("UserID", 0))
                getskeyID = CStr(tcaakey.GetValue("SKeyID", 0))
                getremId = CStr(tcaakey.GetValue("ReMID", 0))
                getrePdId = CStr(tcaakey.GetValue("RePd", 0))


                getuserID = GlobalVariable1.DecryprJustMeBoth_Global(GlobalVariable1.gWinPwd, getuserID)
                getskeyID = GlobalVariable1.DecryprJustMeBoth_Global(GlobalVariable1.gWinPwd, getskeyID)
                getremId = GlobalVariable1.DecryprJustMeBoth_Global(GlobalVariable1.gWinPwd, getremId)
                getrePdId = GlobalVariable1.DecryprJustMeBoth_Global(GlobalVariable1.gWinPwd, getrePdId)


            End If
            ' With no connection nothing is sent or written, so LKVID keeps its old value and the
            ' next start tries again.
            If Global_DalleVex_Activation.IsInternetAvailable() Then

                Dim Activation As DalleVex_Activation.Global_DalleVex_Activation = New DalleVex_Activation.Global_DalleVex_Activation


                ' The payload carries the four decrypted identifiers plus myVersion. Its
                ' SerialNumber is also sent as the Token header.
                Dim Client_data = Activation.Client_Details(getuserID, getskeyID, getremId, getrePdId, GlobalVariable1.myVersion)


                Dim lH_Headers As New Dictionary(Of String, String) From {
                            {"Token", Client_data.SerialNumber}
                        }


                Dim response As String

                ' One client sends both requests, so the Token header added once goes with
                ' VerifySerialKey and InsertDB. SKey is added only after the first reply.
                Using client As New System.Net.Http.HttpClient()


                    client.DefaultRequestHeaders.Add("Token", Client_data.SerialNumber)

                    response = Await Activation.MakePostRequest(client, ServerUrls.Dailyverification & "?handler=VerifySerialKey", JsonConvert.SerializeObject(Client_data))


                    If Not String.IsNullOrWhiteSpace(response) Then


                        Dim verifyResponse As Frm_DalleVex_Surrender_License.ApiResponse = JsonConvert.DeserializeObject(Of Frm_DalleVex_Surrender_License.ApiResponse)(response)

                        ' Only this exact message counts as a valid key. Any other reply writes
                        ' nothing, and LKVID keeps its previous value.
                        If verifyResponse.success = True And verifyResponse.message = "Serial key verified and valid." Then
                            Try
                                ' These two writes have their own Try, so a failure here does not
                                ' stop the InsertDB request.
                                tcaakey.SetValue("ACTID", GlobalVariable1.EncryptJustMeBoth_Global(GlobalVariable1.gWinPwd, CStr(verifyResponse.data.Actdate)))
                                tcaakey.SetValue("ExpID", GlobalVariable1.EncryptJustMeBoth_Global(GlobalVariable1.gWinPwd, CStr(verifyResponse.data.Expdate)))
                            Catch ex As Exception
                                Dim C_ex As Exception = ex
                            End Try

                            client.DefaultRequestHeaders.Add("SKey", CStr(verifyResponse.data.SKey))

                            Dim responseDB As String = Await Activation.MakePostRequest(client, ServerUrls.Dailyverification & "?handler=InsertDB", JsonConvert.SerializeObject(Client_data))


                            If Not String.IsNullOrWhiteSpace(responseDB) Then
                                Dim apiresponse_D As Frm_DalleVex_Surrender_License.ApiResponse = JsonConvert.DeserializeObject(Of Frm_DalleVex_Surrender_License.ApiResponse)(responseDB)
                                If apiresponse_D.success Then
                                    ' LKVID gets the current timestamp only after both requests
                                    ' succeed. InitializeAddInAsync compares its date part with
                                    ' today to skip verification for the rest of the day.
                                    tcaakey.SetValue("LKVID", GlobalVariable1.EncryptJustMeBoth_Global(GlobalVariable1.gWinPwd, CStr(Date.Now)))

                                End If

                            End If

                        ElseIf verifyResponse.success = True And verifyResponse.message = "serialkey is already expired" Then
                            Try

                                ' An expired key calls Delete_Registry. Any failure there is
                                ' swallowed and the method still returns String.Empty.
                                Global_DalleVex_Activation.Delete_Registry()

                            Catch ex As Exception
                                Dim ex_R As Exception = ex
                            End Try

                        Else

                        End If
                    Else

                    End If

                End Using

            End If


        Catch ex As Exception

        End Try
        Return String.Empty
    End Function

End Class
