Imports System.Text.RegularExpressions
Imports System.Net.Http
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports WINCER_PF
Imports T_CAAT.DalleVex_Activation

Public Class Frm_DalleVex_New_License
    Private Sub Frm_DalleVex_New_License_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Inserts hyphens while the user types so the serial reads as four groups of four. KeyPress
    ''' fires before the typed character is added. When the box already holds 4, 9 or 14 characters,
    ''' a hyphen is appended and the caret moves to the end, so the new character lands after it.
    ''' For example, with "ABCD" in the box, typing "E" gives "ABCD-E". Sixteen characters plus
    ''' three hyphens give the 19 that Basic_Validation requires. Only keystrokes pass through here,
    ''' so pasted text is not reformatted.
    ''' </summary>
    Private Sub Txt_16DigitSerialNumber_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Txt_16DigitSerialNumber.KeyPress

        ' Backspace leaves early, so deleting back to a boundary length does not immediately
        ' re-add a hyphen.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            Return
        End If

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

    Private Function Validate_EmailID_Format(EmailID As String) As Boolean

        Dim FilterPartSplSym As String = "^[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]@[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]\.[a-zA-Z][a-zA-Z\.]*[a-zA-Z]$"
        Dim subm As Match = Regex.Match(EmailID, FilterPartSplSym)
        If subm.Success = True Then
            Return True
        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' The result is inverted: True means a check failed and its message was shown, and False means
    ''' every check passed. Btn_Activate_Click aborts on True. Checks run in order and stop at the
    ''' first failure, so the user sees one message at a time.
    ''' </summary>
    Private Function Basic_Validation() As Boolean

        ' In VB, comparing a String to Nothing is also true for an empty string. The
        ' trimmed-length test additionally rejects input that is only whitespace.
        If Txt_ClientName.Text = Nothing Or Len(Txt_ClientName.Text.Trim) = 0 Then
            MessageBox.Show("Specify Client Name", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Basic_Validation = True

        ElseIf Txt_16DigitSerialNumber.Text = Nothing Or Len(Txt_16DigitSerialNumber.Text.Trim) = 0 Then
            MessageBox.Show("Specify Serial Number", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Basic_Validation = True
        ElseIf Txt_16DigitSerialNumber.Text.Length <> 19 Then
            MessageBox.Show("Specify a correct Serial Number", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Basic_Validation = True
        ElseIf LCase(Txt_EmailID.Text) = Nothing Or Len(Txt_EmailID.Text.Trim) = 0 Then
            MessageBox.Show("Please enter email id", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Basic_Validation = True
        ElseIf Validate_EmailID_Format(LCase(Txt_EmailID.Text)) = False Then
            MessageBox.Show("Please enter Valid email id format", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Basic_Validation = True
        ElseIf Txt_Password.Text = Nothing Or Len(Txt_Password.Text.Trim) = 0 Then
            MessageBox.Show("Please enter Password", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Basic_Validation = True
        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' Both PasswordChar and UseSystemPasswordChar are changed on both password boxes.
    ''' UseSystemPasswordChar overrides PasswordChar, so clearing only PasswordChar would leave the
    ''' text masked.
    ''' </summary>
    Private Sub Chk_Show_Hide_password_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Show_Hide_password.CheckedChanged

        If Chk_Show_Hide_password.CheckState = CheckState.Checked Then
            Txt_Password.PasswordChar = Nothing
            txt_Reenter_Reg_Password.PasswordChar = Nothing

            Txt_Password.UseSystemPasswordChar = False
            txt_Reenter_Reg_Password.UseSystemPasswordChar = False
            Chk_Show_Hide_password.Text = "Hide Password"

        Else
            Txt_Password.PasswordChar = "*"
            txt_Reenter_Reg_Password.PasswordChar = "*"

            Txt_Password.UseSystemPasswordChar = True
            txt_Reenter_Reg_Password.UseSystemPasswordChar = True
            Chk_Show_Hide_password.Text = "Show Password"

        End If

    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' New registration shows the re-enter password box and clears it, so text from an earlier
    ''' switch does not carry over.
    ''' </summary>
    Private Sub Rb_New_Registration_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_New_Registration.CheckedChanged
        If Rb_New_Registration.Checked = True Then
            lbl_Email_ID.Text = "Enter Email ID :"
            Lbl_Password.Text = "Enter Password :"
            Lbl_Reenter_Pwd.Visible = True
            txt_Reenter_Reg_Password.Text = Nothing
            txt_Reenter_Reg_Password.Visible = True

        End If

    End Sub

    ''' <summary>
    ''' Existing registration hides the re-enter box and clears it, so stale text is not left hidden
    ''' behind the label.
    ''' </summary>
    Private Sub Rb_Existing_Registration_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Existing_Registration.CheckedChanged
        If Rb_Existing_Registration.Checked = True Then

            lbl_Email_ID.Text = "Enter Registered Email ID :"
            Lbl_Password.Text = "Enter Registered Password :"
            Lbl_Reenter_Pwd.Visible = False
            txt_Reenter_Reg_Password.Text = Nothing
            txt_Reenter_Reg_Password.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' Shape of the JSON returned by both server handlers, deserialized with Json.NET. The data
    ''' member is read only in the two "verified" branches.
    ''' </summary>
    Public Class ApiResponse
        Public Property success As Boolean
        Public Property message As String
        Public Property data As ResponseData
    End Class

    ''' <summary>
    ''' Registration record from the verify call. Actdate and Expdate are stored encrypted in the
    ''' registry, and SKey is sent back as a header on the InsertDB request.
    ''' </summary>
    Public Class ResponseData
        Public Property emailID As String
        Public Property password As String
        Public Property Actdate As Date
        Public Property Expdate As Date
        Public Property SKey As Integer
    End Class

    ''' <summary>
    ''' Flow: validate the form, check connectivity, and pack the inputs into a SerialKeyInfo. That
    ''' object is posted to the VerifySerialKey handler, and the code branches on the exact reply
    ''' message combined with the selected client type. Both accepted branches rewrite the registry
    ''' values and then post to InsertDB, and a successful reply reveals the ribbon tab. Before each
    ''' message box the wait indicator is closed, so it does not stay over the dialog.
    ''' </summary>
    Private Async Sub Btn_Activate_Click(sender As Object, e As EventArgs) Handles Btn_Activate.Click

        If Basic_Validation() = True Then
            Exit Sub
        End If

        ' The wait indicator opens before any network work.
        processThread.Show("Activating the license, please wait")

        If Global_DalleVex_Activation.IsInternetAvailable = False Then
            processThread.Close()
            MessageBox.Show("Please check your Internet Connection", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim DA As New Global_DalleVex_Activation
        Dim SerialKeyInfoClass As Global_DalleVex_Activation.SerialKeyInfo
        ' Besides the typed fields and myVersion, the returned object exposes MotherBoard and
        ' ProcessorID, which are used below to build the UUID value.
        SerialKeyInfoClass = DA.Client_Details(Txt_ClientName.Text, Txt_16DigitSerialNumber.Text, Txt_EmailID.Text, Txt_Password.Text, myVersion)

        Dim ClientType As String = Nothing

        ' ClientType goes to the server as a header and also selects the local branch after
        ' verification.
        If Rb_New_Registration.Checked = True Then
            ClientType = "New"
        ElseIf Rb_Existing_Registration.Checked = True Then
            ClientType = "Existing"
        End If

        Dim headers As New Dictionary(Of String, String) From {{"Token", SerialKeyInfoClass.SerialNumber}, {"ClientType", ClientType}}

        ' Headers added to DefaultRequestHeaders go with both requests made through this client.
        ' Disposal happens when the Using block ends, including on every early Exit Sub.
        Using client As New HttpClient()

            client.DefaultRequestHeaders.Add("Token", SerialKeyInfoClass.SerialNumber)
            client.DefaultRequestHeaders.Add("ClientType", ClientType)

            ' The reply body comes back as text. An empty or whitespace-only body is treated as a
            ' connectivity problem (see the final Else).
            Dim LicenseJson = Await DA.MakePostRequest(client, ServerUrls.Activation + "?handler=VerifySerialKey", JsonConvert.SerializeObject(SerialKeyInfoClass))

            Dim LicenseInfo As String = LicenseJson

            If Not String.IsNullOrWhiteSpace(LicenseInfo) Then

                Dim ApiResponse = JsonConvert.DeserializeObject(Of ApiResponse)(LicenseInfo)

                ' The branch depends on the exact message text. Any other wording, or success =
                ' False, falls to the Else, which shows the server's message. A found email
                ' combined with "New" is refused; a found email combined with "Existing" goes on
                ' to a credential check.
                If ApiResponse.success = True And ApiResponse.message = "Serial key verified and Emailid Found." Then
                    If ClientType = "New" Then
                        processThread.Close()
                        MessageBox.Show("Email id is already registred, please select Existing client option to proceed further", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    Else

                        Dim RegEmailID As String = ApiResponse.data.emailID
                        Dim RegPassword As String = ApiResponse.data.password

                        ' The email is compared case-insensitively, while the password must match
                        ' exactly.
                        If LCase(RegEmailID) <> LCase(Txt_EmailID.Text) Then
                            processThread.Close()
                            MessageBox.Show("Please enter registered email id", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If

                        If RegPassword <> Txt_Password.Text Then
                            processThread.Close()
                            MessageBox.Show("Please enter Valid Password", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If

                        ' Old entries are removed first, with errors ignored, and the subkey named
                        ' by Reg_Key is recreated under HKCU\Software. Software is opened writable
                        ' because CreateSubKey requires it.
                        Dim newkey As String = Reg_Key
                        Dim rootKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software", True)
                        Try
                            Global_DalleVex_Activation.Delete_Registry()
                        Catch ex As Exception
                        End Try
                        rootKey = rootKey.CreateSubKey(newkey)

                        Try

                            Dim UUID As String = Nothing
                            ' UUID joins the two hardware identifiers and the serial with "~", for
                            ' example "MB~CPU~ABCD-EFGH-IJKL-MNOP". Each value is encrypted with
                            ' gWinPwd. Any write error is swallowed, so activation continues even
                            ' if some values were not stored.
                            UUID = SerialKeyInfoClass.MotherBoard & "~" & SerialKeyInfoClass.ProcessorID & "~" & SerialKeyInfoClass.SerialNumber
                            rootKey.SetValue("UUID", EncryptJustMeBoth_Global(gWinPwd, UUID))
                            rootKey.SetValue("UserID", EncryptJustMeBoth_Global(gWinPwd, SerialKeyInfoClass.NameOfClient))
                            rootKey.SetValue("SKeyID", EncryptJustMeBoth_Global(gWinPwd, SerialKeyInfoClass.SerialNumber))
                            rootKey.SetValue("ACTID", EncryptJustMeBoth_Global(gWinPwd, ApiResponse.data.Actdate))
                            rootKey.SetValue("ExpID", EncryptJustMeBoth_Global(gWinPwd, ApiResponse.data.Expdate))

                            ' The existing-client branch stores the email and password returned by
                            ' the server, not the typed values.
                            rootKey.SetValue("ReMID", EncryptJustMeBoth_Global(gWinPwd, RegEmailID))
                            rootKey.SetValue("RePd", EncryptJustMeBoth_Global(gWinPwd, RegPassword))

                        Catch ex As Exception

                        End Try

                        ' SKey from the verify reply is added only now, so it is sent with the
                        ' InsertDB request alongside Token and ClientType.
                        client.DefaultRequestHeaders.Add("SKey", ApiResponse.data.SKey)

                        Dim InsertDB_InfoJson = Await DA.MakePostRequest(client, ServerUrls.Activation + "?handler=InsertDB", JsonConvert.SerializeObject(SerialKeyInfoClass))

                        Dim InsertDB_Info As String = InsertDB_InfoJson

                        If Not String.IsNullOrWhiteSpace(InsertDB_Info) Then

                            Dim InsertDB_ApiResponse = JsonConvert.DeserializeObject(Of ApiResponse)(InsertDB_Info)

                            ' On success the ribbon tab and its groups are shown, the menus are
                            ' enabled, and the form closes. On failure the server message is shown
                            ' and the form stays open so the user can retry.
                            If InsertDB_ApiResponse.success = True Then
                                Globals.Ribbons.Ribbon1.T_CAAT.Visible = True
                                unHide_TCAAT_Groups()
                                Enable_TCAAT_Menus_on_No_License()
                                processThread.Close()
                                MessageBox.Show(InsertDB_ApiResponse.message, "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Me.Close()

                            Else
                                processThread.Close()
                                MessageBox.Show(InsertDB_ApiResponse.message, "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                        Else
                            ' With no InsertDB reply, the registry values just written are
                            ' deleted, so the machine is not left looking activated.
                            Try
                                Global_DalleVex_Activation.Delete_Registry()
                            Catch ex As Exception
                            End Try

                        End If

                    End If

                ElseIf ApiResponse.success = True And ApiResponse.message = "Serial key verified and Emailid Not found" Then
                    ' This mirrors the found case: an unregistered email is refused under
                    ' "Existing" and proceeds under "New".
                    If ClientType = "Existing" Then
                        processThread.Close()
                        MessageBox.Show("Entered Email id is not registred, please select New client option to proceed further", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    Else
                        Dim newkey As String = Reg_Key
                        Dim rootKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software", True)
                        Try
                            Global_DalleVex_Activation.Delete_Registry()
                        Catch ex As Exception
                        End Try
                        rootKey = rootKey.CreateSubKey(newkey)

                        Try

                            Dim UUID As String = Nothing
                            UUID = SerialKeyInfoClass.MotherBoard & "~" & SerialKeyInfoClass.ProcessorID & "~" & SerialKeyInfoClass.SerialNumber
                            rootKey.SetValue("UUID", EncryptJustMeBoth_Global(gWinPwd, UUID))
                            rootKey.SetValue("UserID", EncryptJustMeBoth_Global(gWinPwd, SerialKeyInfoClass.NameOfClient))
                            rootKey.SetValue("SKeyID", EncryptJustMeBoth_Global(gWinPwd, SerialKeyInfoClass.SerialNumber))
                            rootKey.SetValue("ACTID", EncryptJustMeBoth_Global(gWinPwd, ApiResponse.data.Actdate))
                            rootKey.SetValue("ExpID", EncryptJustMeBoth_Global(gWinPwd, ApiResponse.data.Expdate))
                            ' A new client stores the email and password carried in SerialKeyInfo,
                            ' which came from the form.
                            rootKey.SetValue("ReMID", EncryptJustMeBoth_Global(gWinPwd, SerialKeyInfoClass.RegEmailId))
                            rootKey.SetValue("RePd", EncryptJustMeBoth_Global(gWinPwd, SerialKeyInfoClass.RegPassword))

                        Catch ex As Exception

                        End Try

                        ' As in the existing-client branch, SKey is attached only for the InsertDB
                        ' request.
                        client.DefaultRequestHeaders.Add("SKey", ApiResponse.data.SKey)

                        Dim InsertDB_InfoJson = Await DA.MakePostRequest(client, ServerUrls.Activation + "?handler=InsertDB", JsonConvert.SerializeObject(SerialKeyInfoClass))

                        Dim InsertDB_Info As String = InsertDB_InfoJson

                        If Not String.IsNullOrWhiteSpace(InsertDB_Info) Then

                            Dim InsertDB_ApiResponse = JsonConvert.DeserializeObject(Of ApiResponse)(InsertDB_Info)

                            If InsertDB_ApiResponse.success = True Then
                                Globals.Ribbons.Ribbon1.T_CAAT.Visible = True
                                unHide_TCAAT_Groups()
                                Enable_TCAAT_Menus_on_No_License()
                                processThread.Close()
                                MessageBox.Show(InsertDB_ApiResponse.message, "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Me.Close()

                            Else
                                processThread.Close()
                                MessageBox.Show(InsertDB_ApiResponse.message, "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                        Else
                            Try
                                ' This is the same cleanup as the existing-client branch, used
                                ' when InsertDB returns nothing.
                                Global_DalleVex_Activation.Delete_Registry()
                            Catch ex As Exception
                            End Try

                        End If

                    End If

                Else
                    ' This covers any reply that does not match the two expected messages,
                    ' including success = False.
                    processThread.Close()
                    MessageBox.Show(ApiResponse.message, "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

            Else
                ' An empty verify reply writes nothing to the registry, so the user can simply try
                ' again.
                processThread.Close()
                MessageBox.Show("Issue in connectivity with server,Please re-verify again", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

        End Using

    End Sub

End Class
