' Reactivates a surrendered license from a client name, a hyphenated 16-character serial, an email
' and a password. Local checks run first, and then two POSTs go to the ReActivateSurrender
' endpoint over one HttpClient. The VerifySerialKey reply supplies the registered email, password,
' dates and SKey; these are matched against the input and written, each passed through
' EncryptJustMeBoth_Global, into a per-user registry subkey. InsertDB is then posted with an added
' SKey header; on success the ribbon groups are shown and the form closes. The progress window
' opened before the network work is closed before each message box that follows it.
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports T_CAAT.DalleVex_Activation
Imports WINCER_PF

Public Class Frm_DalleVex_Activate_Surrendered_License
    Private Sub Frm_DalleVex_Activate_Surrendered_License_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Adds hyphens as the user types. When the text already has 4, 9 or 14 characters, a hyphen is
    ''' appended and the caret moves to the end, so the typed character lands after it. For example,
    ''' with "ABCD" in the box, typing E gives "ABCD-E". Sixteen characters plus three hyphens make
    ''' the 19 that Basic_Validation requires.
    ''' </summary>
    Private Sub Txt_16DigitSerialNumber_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Txt_16DigitSerialNumber.KeyPress
        ' Allow backspace key
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            ' Do nothing to allow default behavior
        ElseIf Len(Txt_16DigitSerialNumber.Text) = 4 Then
            ' Insert hyphen after 4th character
            Txt_16DigitSerialNumber.Text = Txt_16DigitSerialNumber.Text.Insert(4, "-")
            Txt_16DigitSerialNumber.SelectionStart = Txt_16DigitSerialNumber.TextLength
        ElseIf Len(Txt_16DigitSerialNumber.Text) = 9 Then
            ' Insert hyphen after 9th character
            Txt_16DigitSerialNumber.Text = Txt_16DigitSerialNumber.Text.Insert(9, "-")
            Txt_16DigitSerialNumber.SelectionStart = Txt_16DigitSerialNumber.TextLength
        ElseIf Len(Txt_16DigitSerialNumber.Text) = 14 Then
            ' Insert hyphen after 14th character
            Txt_16DigitSerialNumber.Text = Txt_16DigitSerialNumber.Text.Insert(14, "-")
            Txt_16DigitSerialNumber.SelectionStart = Txt_16DigitSerialNumber.TextLength
        End If
    End Sub

    Private Function Validate_EmailID_Format(EmailID As String) As Boolean
        ''Simple code for validated email Id
        Dim EmailPattern As String
        Dim EmailMatch As Match
        EmailPattern = "^[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]@[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]\.[a-zA-Z][a-zA-Z\.]*[a-zA-Z]$"
        EmailMatch = Regex.Match(EmailID, EmailPattern)
        If EmailMatch.Success Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns True when a check fails, not when input is valid. Fields are checked in order: name,
    ''' serial, serial length, email, email format, then password. Only the first failure is
    ''' reported in a message box. The function stays False, as set on entry, when every check
    ''' passes.
    ''' </summary>
    Private Function Basic_Validation() As Boolean
        Basic_Validation = False
        If Txt_ClientName.Text = Nothing Or Len(Txt_ClientName.Text.Trim) = 0 Then
            MessageBox.Show("Specify Client Name", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Basic_Validation = True
            Exit Function
        ElseIf Txt_16DigitSerialNumber.Text = Nothing Or Len(Txt_16DigitSerialNumber.Text.Trim) = 0 Then
            MessageBox.Show("Specify Serial Number", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Basic_Validation = True
            Exit Function
        ElseIf Txt_16DigitSerialNumber.Text.Length <> 19 Then
            MessageBox.Show("Specify a correct Serial Number", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Basic_Validation = True
            Exit Function

        ElseIf LCase(Txt_EmailID.Text) = Nothing Or Len(Txt_EmailID.Text.Trim) = 0 Then
            MessageBox.Show("Please enter email id", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Basic_Validation = True
            Exit Function
        ElseIf Validate_EmailID_Format(LCase(Txt_EmailID.Text)) = False Then
            MessageBox.Show("Please enter Valid email id format", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Basic_Validation = True
            Exit Function

        ElseIf Txt_Password.Text = Nothing Or Len(Txt_Password.Text.Trim) = 0 Then
            MessageBox.Show("Please enter Password", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Basic_Validation = True
            Exit Function
        Else

        End If
    End Function
    ''' <summary>
    ''' Both PasswordChar and UseSystemPasswordChar are set together, because either one alone would
    ''' still mask the text.
    ''' </summary>
    Private Sub Chk_Show_Hide_password_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Show_Hide_password.CheckedChanged
        If Chk_Show_Hide_password.CheckState = CheckState.Checked Then
            Txt_Password.PasswordChar = Nothing
            Txt_Password.UseSystemPasswordChar = False
            Chk_Show_Hide_password.Text = "Hide Password"
        Else
            Txt_Password.PasswordChar = "*"
            Txt_Password.UseSystemPasswordChar = True
            Chk_Show_Hide_password.Text = "Show Password"
        End If
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click

        Me.Close()

    End Sub
    ''' <summary>
    ''' Shape of both server replies, deserialized from JSON with Newtonsoft; data is read only
    ''' after success is True.
    ''' </summary>
    Public Class ApiResponse
        Public Property success As Boolean
        Public Property message As String
        Public Property data As ResponseData
    End Class

    ''' <summary>
    ''' Holds the registered email and password compared with the input, the activation and expiry
    ''' dates stored in the registry, and the SKey sent back as a header on the second request.
    ''' </summary>
    Public Class ResponseData
        Public Property emailID As String
        Public Property pwd As String
        Public Property Actdate As Date
        Public Property Expdate As Date
        Public Property SKey As Integer
    End Class
    Private Async Sub Btn_Validate_Click(sender As Object, e As EventArgs) Handles Btn_Validate.Click
        Dim objDsk_Activation As T_CAAT.DalleVex_Activation.Global_DalleVex_Activation
        Dim objGlobal_DalleVex_Activation As T_CAAT.DalleVex_Activation.Global_DalleVex_Activation
        Dim response As String

        ' Stops here before the progress window opens, because Basic_Validation has already shown
        ' its own message.
        If Basic_Validation() = True Then
            Exit Sub
        End If

        processThread.Show("Activating the surrendered license, please wait")
        ' No request is made without a connection; only the progress window is closed and a notice
        ' is shown.
        If Global_DalleVex_Activation.IsInternetAvailable() Then
            ' Create an instance of Global_DalleVex_Activation and call the method
            objDsk_Activation = New Global_DalleVex_Activation()

            ' Client_Details builds the request object from the form fields and myVersion. The
            ' serialized object is the body of both POSTs, and its SerialNumber also serves as the
            ' Token header.
            objGlobal_DalleVex_Activation = objDsk_Activation.Client_Details(Txt_ClientName.Text, Txt_16DigitSerialNumber.Text, Txt_EmailID.Text, Txt_Password.Text, myVersion)

            Dim headers As New Dictionary(Of String, String) From {{"Token", objGlobal_DalleVex_Activation.SerialNumber}}


            Dim HttpClient As New HttpClient()

            Try
                ' The header is set on the client's defaults, so it also goes with the InsertDB
                ' request made later on the same client.
                HttpClient.DefaultRequestHeaders.Add("Token", objGlobal_DalleVex_Activation.SerialNumber)
                response = Await objDsk_Activation.MakePostRequest(HttpClient, ServerUrls.ReActivateSurrender & "?handler=VerifySerialKey", JsonConvert.SerializeObject(objGlobal_DalleVex_Activation))

                ' Check if response is not null or empty
                If Not String.IsNullOrWhiteSpace(response) Then
                    ' Deserialize the JSON response into an ApiResponse object
                    Dim objApiResponse As ApiResponse = JsonConvert.DeserializeObject(Of ApiResponse)(response)

                    Dim cMID As String
                    Dim cMPd As String
                    Dim cUUID As String
                    ' Check if the operation was successful
                    If objApiResponse.success Then
                        ' Access the data object from the response
                        cMID = objApiResponse.data.emailID
                        cMPd = objApiResponse.data.pwd


                        ' The email comparison ignores case, but the password check below must
                        ' match exactly.
                        If LCase(cMID) <> LCase(Txt_EmailID.Text) Then
                            processThread.Close()
                            MessageBox.Show("Please enter registered email id", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If

                        If cMPd <> Txt_Password.Text Then
                            processThread.Close()
                            MessageBox.Show("Please enter Valid Password", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If

                        Dim myregkey As RegistryKey
                        Dim cRegistryPath As String

                        cRegistryPath = Reg_Key

                        ' Registry writes target HKEY_CURRENT_USER\Software, opened writable so
                        ' that CreateSubKey can add the subkey.
                        myregkey = Registry.CurrentUser.OpenSubKey("Software", True)
                        Try
                            ' Earlier activation values are removed before new ones are written; a
                            ' failure here is swallowed so the rewrite still proceeds.
                            Global_DalleVex_Activation.Delete_Registry()
                        Catch ex As Exception

                        End Try


                        ' CreateSubKey opens the Reg_Key subkey if it exists, or creates it if
                        ' not, and returns it writable for the SetValue calls.
                        myregkey = myregkey.CreateSubKey(cRegistryPath)
                        Try
                            cUUID = Nothing
                            ' Joins the machine fields from Client_Details and the serial with "~"
                            ' separators into one stored value.
                            cUUID = objGlobal_DalleVex_Activation.MotherBoard & "~" & objGlobal_DalleVex_Activation.ProcessorID & "~" & objGlobal_DalleVex_Activation.SerialNumber

                            myregkey.SetValue("UUID", EncryptJustMeBoth_Global(gWinPwd, cUUID))
                            myregkey.SetValue("UserID", EncryptJustMeBoth_Global(gWinPwd, objGlobal_DalleVex_Activation.NameOfClient))
                            myregkey.SetValue("SKeyID", EncryptJustMeBoth_Global(gWinPwd, objGlobal_DalleVex_Activation.SerialNumber))
                            ' CStr renders the dates in the current culture's format, so the
                            ' stored text depends on that culture.
                            myregkey.SetValue("ACTID", EncryptJustMeBoth_Global(gWinPwd, CStr(objApiResponse.data.Actdate)))
                            myregkey.SetValue("ExpID", EncryptJustMeBoth_Global(gWinPwd, CStr(objApiResponse.data.Expdate)))
                            myregkey.SetValue("ReMID", EncryptJustMeBoth_Global(gWinPwd, cMID))
                            myregkey.SetValue("RePd", EncryptJustMeBoth_Global(gWinPwd, cMPd))

                        Catch ex As Exception

                        End Try

                        ' The second request now carries both the Token and SKey headers.
                        HttpClient.DefaultRequestHeaders.Add("SKey", CStr(objApiResponse.data.SKey))

                        ' Posts the same serialized object again, this time to the InsertDB
                        ' handler.
                        Dim response2 = Await objDsk_Activation.MakePostRequest(HttpClient, ServerUrls.ReActivateSurrender & "?handler=InsertDB", JsonConvert.SerializeObject(objGlobal_DalleVex_Activation))

                        ' Check if response is not null or empty
                        If Not String.IsNullOrWhiteSpace(response2) Then
                            ' Deserialize the JSON response into an ApiResponse object
                            Dim apiResponse2 As ApiResponse = JsonConvert.DeserializeObject(Of ApiResponse)(response2)

                            ' Check if the operation was successful
                            If apiResponse2.success Then
                                ' Only after InsertDB succeeds are the ribbon tab and its groups
                                ' made visible and the menus enabled; the form then closes itself.
                                Globals.Ribbons.Ribbon1.T_CAAT.Visible = True
                                unHide_TCAAT_Groups()
                                Enable_TCAAT_Menus_on_No_License()
                                processThread.Close()
                                MessageBox.Show(apiResponse2.message, "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Close()
                            Else
                                ' On an unsuccessful InsertDB reply the registry values already
                                ' written stay in place and the form remains open.
                                processThread.Close()
                                MessageBox.Show(apiResponse2.message, "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Else
                            ' With no InsertDB reply, the registry values written above are
                            ' removed again, so they do not outlive a failed second request.
                            Try
                                Global_DalleVex_Activation.Delete_Registry()
                            Catch ex As Exception

                            End Try
                            processThread.Close()
                            MessageBox.Show("Issue in connectivity with server,Please re-verify again", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        End If
                    Else
                        ' If operation was not successful, show error message
                        processThread.Close()
                        ' The server's own message explains why verification was refused.
                        MessageBox.Show(objApiResponse.message, "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    ' If response is null or empty, show an empty response message
                    processThread.Close()
                    ' An empty or whitespace reply from VerifySerialKey is treated as a connection
                    ' problem, and nothing is written to the registry.
                    MessageBox.Show("Issue in connectivity with server,Please re-verify again", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Finally
                ' Clean up the HttpClient instance
                HttpClient?.Dispose()
            End Try
        Else
            ' Closes the progress window opened above before telling the user to check the
            ' connection.
            processThread.Close()
            MessageBox.Show("Please check your Internet Connection", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
End Class
