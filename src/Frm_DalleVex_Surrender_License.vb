' Lets the user surrender the product license. On load it reads the stored registration values
' from the current user's registry, decodes them with DecryprJustMeBoth_Global, and pre-fills the
' serial number and client name. The surrender button first checks the typed email and password
' against those stored values. It then posts the activation details to the server's
' VerifySerialKey handler and checks the returned email and password again. Finally it deletes the
' local registry entries and posts to InsertDB. The four Registry fields are filled only by Load
' and read by Basic_Validation, so validation relies on Load having run first.
Imports Microsoft.Win32
Imports System.Net.Http
Imports Newtonsoft.Json
Imports T_CAAT.DalleVex_Activation
Imports System.Text.RegularExpressions
Imports WINCER_PF
Public Class Frm_DalleVex_Surrender_License
    ''' <summary>
    ''' Hold decoded registry values; Basic_Validation compares the typed email and password against
    ''' RegistryEmailID and RegistryPassword.
    ''' </summary>
    Dim RegistryUserID As String = Nothing
    Dim RegistrySKey As String = Nothing
    Dim RegistryEmailID As String = Nothing
    Dim RegistryPassword As String = Nothing
    Private Sub Frm_DalleVex_Surrender_License_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        processThread.Show("Checking for Internet Connection. Please wait")
        ' Opens HKCU\Software\<Reg_Key> for writing; any value that is absent falls back to the
        ' string "0" before decoding.
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\" & Reg_Key & "", True)
        RegistryUserID = key.GetValue("UserID", "0")
        RegistrySKey = key.GetValue("SKeyID", "0")
        RegistryEmailID = key.GetValue("ReMID", "0")
        RegistryPassword = key.GetValue("RePd", "0")

        ' Each value is decoded with gWinPwd, so every later comparison works on the decoded text
        ' rather than the raw registry string.
        RegistryUserID = DecryprJustMeBoth_Global(gWinPwd, RegistryUserID)
        RegistrySKey = DecryprJustMeBoth_Global(gWinPwd, RegistrySKey)
        RegistryEmailID = DecryprJustMeBoth_Global(gWinPwd, RegistryEmailID)
        RegistryPassword = DecryprJustMeBoth_Global(gWinPwd, RegistryPassword)

        Txt_16DigitSerialNumber.Text = RegistrySKey
        Txt_ClientName.Text = RegistryUserID

        processThread.Close()
    End Sub
    Private Function Validate_EmailID_Format(ByVal EmailID As String) As Boolean
        Dim pattern As String = "^[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]@[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]\.[a-zA-Z][a-zA-Z\.]*[a-zA-Z]$"
        Dim match As Match = Regex.Match(EmailID, pattern)
        If match.Success Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Blocks the space key so keyboard input cannot add spaces to the email.
    ''' </summary>
    Private Sub Txt_EmailID_KeyDown(sender As Object, e As KeyEventArgs) Handles Txt_EmailID.KeyDown
        If e.KeyCode = Keys.Space Then
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True when a check fails, after showing its message, so the caller stops. When every
    ''' check passes, control reaches the end without a Return, and the function yields the Boolean
    ''' default False. Checks run in order: client name, email present, email format, registered
    ''' email, password present, password match.
    ''' </summary>
    Private Function Basic_Validation() As Boolean
        If Txt_ClientName.Text = Nothing Or Len(Txt_ClientName.Text.Trim) = 0 Then
            MessageBox.Show("Specify Client Name", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True
        ElseIf LCase(Txt_EmailID.Text) = Nothing Or Len(Txt_EmailID.Text.Trim) = 0 Then
            MessageBox.Show("Please enter email id", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True
        ElseIf Not Validate_EmailID_Format(LCase(Txt_EmailID.Text)) Then
            MessageBox.Show("Please enter Valid email id format", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True
        ElseIf LCase(Txt_EmailID.Text) <> RegistryEmailID Then
            MessageBox.Show("Please enter Registered Email ID", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True
        ElseIf Txt_Password.Text = Nothing Or Len(Txt_Password.Text.Trim) = 0 Then
            MessageBox.Show("Please enter Password", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True
        ElseIf Txt_Password.Text <> RegistryPassword Then
            MessageBox.Show("Please enter Valid Password", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True
        End If
    End Function

    ''' <summary>
    ''' KeyPress fires before the typed character is added, so a dash is appended at lengths 4, 9
    ''' and 14. The caret is moved to the end so the character lands after the dash. For example,
    ''' "ABCD" plus typing "E" gives "ABCD-E", and sixteen characters end up as four dash-separated
    ''' groups.
    ''' </summary>
    Private Sub Txt_16DigitSerialNumber_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Txt_16DigitSerialNumber.KeyPress
        If Len(Txt_16DigitSerialNumber.Text) = 4 Then
            Txt_16DigitSerialNumber.Text = Txt_16DigitSerialNumber.Text.Insert(4, "-")
            Txt_16DigitSerialNumber.SelectionStart = Txt_16DigitSerialNumber.TextLength
        ElseIf Len(Txt_16DigitSerialNumber.Text) = 9 Then
            Txt_16DigitSerialNumber.Text = Txt_16DigitSerialNumber.Text.Insert(9, "-")
            Txt_16DigitSerialNumber.SelectionStart = Txt_16DigitSerialNumber.TextLength
        ElseIf Len(Txt_16DigitSerialNumber.Text) = 14 Then
            Txt_16DigitSerialNumber.Text = Txt_16DigitSerialNumber.Text.Insert(14, "-")
            Txt_16DigitSerialNumber.SelectionStart = Txt_16DigitSerialNumber.TextLength
        End If
    End Sub

    ''' <summary>
    ''' Switches between masked and plain password text and flips the checkbox caption to name the
    ''' next action.
    ''' </summary>
    Private Sub Chk_Show_Hide_password_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Show_Hide_password.CheckedChanged
        If Chk_Show_Hide_password.CheckState = CheckState.Checked Then
            Txt_Password.PasswordChar = ""
            Txt_Password.UseSystemPasswordChar = False
            Chk_Show_Hide_password.Text = "Hide Password"
        Else
            Txt_Password.PasswordChar = "*"
            Txt_Password.UseSystemPasswordChar = True
            Chk_Show_Hide_password.Text = "Show Password"
        End If
    End Sub
    ''' <summary>
    ''' Shape that Newtonsoft.Json fills from each server reply; success decides the branch taken
    ''' and message is shown to the user.
    ''' </summary>
    Public Class ApiResponse
        Public Property success As Boolean
        Public Property message As String
        Public Property data As ResponseData
    End Class

    ''' <summary>
    ''' Payload of a successful VerifySerialKey reply; emailID and pwd are rechecked against the
    ''' form, and SKey is sent back as a header.
    ''' </summary>
    Public Class ResponseData
        Public Property emailID As String
        Public Property pwd As String
        Public Property Actdate As DateTime
        Public Property Expdate As DateTime
        Public Property SKey As Integer
    End Class
    ''' <summary>
    ''' Each exit path after the wait indicator is shown closes processThread before showing its
    ''' message, so the indicator does not stay over the dialog.
    ''' </summary>
    Private Async Sub Btn_Validate_Surrender_Click(sender As Object, e As EventArgs) Handles Btn_Validate_Surrender.Click
        If (Basic_Validation() = True) Then
            Exit Sub
        End If

        processThread.Show("surrendering license, please wait")
        If Global_DalleVex_Activation.IsInternetAvailable() Then
            Dim Activating_Client_Details = New Global_DalleVex_Activation()
            ' Builds the request body from the form fields and myVersion; the same object is
            ' serialized for both the VerifySerialKey and InsertDB requests.
            Dim ProductActivationData As Global_DalleVex_Activation = Activating_Client_Details.Client_Details(Txt_ClientName.Text, Txt_16DigitSerialNumber.Text, Txt_EmailID.Text, Txt_Password.Text, myVersion)

            Dim headerParams2 = New Dictionary(Of String, String)()
            headerParams2.Add("Token", ProductActivationData.SerialNumber)
            Using client As New HttpClient
                ' Headers stay on this client, so Token, which is the serial number, is sent with
                ' both requests.
                client.DefaultRequestHeaders.Add("Token", ProductActivationData.SerialNumber)
                Dim responseContent = Await Activating_Client_Details.MakePostRequest(client, ServerUrls.Surrender & "?handler=VerifySerialKey",
                        JsonConvert.SerializeObject(ProductActivationData))

                If Not String.IsNullOrWhiteSpace(responseContent) Then
                    Dim apiResponse = JsonConvert.DeserializeObject(Of ApiResponse)(responseContent)
                    If apiResponse.success Then
                        Dim mail = apiResponse.data.emailID
                        Dim Password = apiResponse.data.pwd
                        ' Server-side recheck: email is compared case-insensitively, and the
                        ' password exactly.
                        If LCase(mail) <> LCase(Txt_EmailID.Text) Then
                            processThread.Close()
                            MessageBox.Show("Please enter registered email id", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        Else
                            If Password <> Txt_Password.Text Then
                                processThread.Close()
                                MessageBox.Show("Please enter Valid Password", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                        End If
                        Dim regkey As String = Reg_Key
                        Dim softwareKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software", True)
                        Try
                            ' Local registration is removed before InsertDB runs, and any
                            ' exception from the delete is ignored. If InsertDB then fails, the
                            ' registry is already cleared.
                            Global_DalleVex_Activation.Delete_Registry()
                        Catch ex As Exception

                        End Try

                        ' SKey is added only after verification, so only the InsertDB request
                        ' carries it.
                        client.DefaultRequestHeaders.Add("SKey", apiResponse.data.SKey)
                        Dim responseContent1 = Await Activating_Client_Details.MakePostRequest(client, ServerUrls.Surrender & "?handler=InsertDB",
                          JsonConvert.SerializeObject(ProductActivationData))

                        If Not String.IsNullOrWhiteSpace(responseContent1) Then
                            Dim apiResponse_1 = JsonConvert.DeserializeObject(Of ApiResponse)(responseContent1)
                            If apiResponse_1.success Then
                                ' On a successful surrender, the T_CAAT ribbon tab stays visible
                                ' but its groups are hidden and its menus are disabled, as for an
                                ' unlicensed state.
                                Globals.Ribbons.Ribbon1.T_CAAT.Visible = True
                                Hide_TCAAT_Groups()
                                Disable_TCAAT_Menus_on_No_License()
                                processThread.Close()
                                MessageBox.Show(apiResponse_1.message, "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Me.Close()
                            Else
                                processThread.Close()
                                MessageBox.Show(apiResponse_1.message, "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Else
                            ' An empty InsertDB reply repeats the registry delete and closes the
                            ' indicator without showing any message.
                            Try
                                Global_DalleVex_Activation.Delete_Registry()
                            Catch ex As Exception

                            End Try
                            processThread.Close()
                        End If

                    Else
                        processThread.Close()
                        MessageBox.Show(apiResponse.message, "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                Else
                    ' An empty or whitespace-only VerifySerialKey reply is treated as a
                    ' connectivity failure, and nothing local is changed.
                    processThread.Close()
                    MessageBox.Show("Issue in connectivity with server,Please re-verify again", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

            End Using

        Else
            processThread.Close()
            MessageBox.Show("Please check your Internet Connection", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

End Class
