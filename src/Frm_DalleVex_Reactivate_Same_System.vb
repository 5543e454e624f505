' Reactivates a license on this computer from the user's client name, serial number, email and
' password. The form checks the inputs locally, posts the client details to a verification
' handler, and compares the returned email and password with what was typed. On a match it
' rewrites the encrypted activation values under the current user's registry and posts to a second
' handler that records the activation. A success there reveals and enables the ribbon menus and
' closes the form.
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports Microsoft.Win32
Imports T_CAAT.DalleVex_Activation
Imports System.IO.IsolatedStorage
Imports WINCER_PF

Imports Mixpanel

Public Class Frm_DalleVex_Reactivate_Same_System

    ''' <summary>
    ''' Shape of both server replies; Newtonsoft fills these properties from the JSON keys by name.
    ''' </summary>
    Public Class ApiResponse
        Public Property success As Boolean
        Public Property message As String
        Public Property data As ResponseData
    End Class
    ''' <summary>
    ''' Account record returned on a successful verification; its values are what get encrypted into
    ''' the registry.
    ''' </summary>
    Public Class ResponseData
        Public Property emailID As String
        Public Property pwd As String
        Public Property Actdate As Date
        Public Property Expdate As Date
        Public Property SKey As Integer
    End Class

    Private Sub Frm_DalleVex_Reactivate_Same_System_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The result is inverted: True means a check failed and a message was already shown. When
    ''' every check passes, no assignment runs and the function returns False. The checks run in
    ''' order and stop at the first failure.
    ''' </summary>
    Private Function Basic_Validation() As Boolean

        '---find Client Name
        If Txt_ClientName.Text = Nothing Or Len(Txt_ClientName.Text.Trim) = 0 Then
            MessageBox.Show("Specify Client Name", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Basic_Validation = True : Exit Function
        End If

        '---find serial No
        If Txt_16DigitSerialNumber.Text = Nothing Or Len(Txt_16DigitSerialNumber.Text.Trim) = 0 Then
            MessageBox.Show("Specify Serial Number", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Basic_Validation = True : Exit Function
        End If

        '---check Serial number Length---
        If Not Txt_16DigitSerialNumber.Text.Length = 19 Then
            MessageBox.Show("Specify a correct Serial Number", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Basic_Validation = True : Exit Function
        End If

        '---find email ID
        If LCase(Txt_EmailID.Text) = Nothing Or Len(Txt_EmailID.Text.Trim) = 0 Then
            MessageBox.Show("Please enter email id", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Basic_Validation = True : Exit Function
        ElseIf Not Validate_EmailID_Format(LCase(Txt_EmailID.Text)) Then
            MessageBox.Show("Please enter Valid email id format", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Basic_Validation = True : Exit Function
        ElseIf Txt_Password.Text = Nothing Or Len(Txt_Password.Text.Trim) = 0 Then
            MessageBox.Show("Please enter Password", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Basic_Validation = True : Exit Function
        Else

        End If

    End Function

    Private Sub Chk_Show_Hide_password_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Show_Hide_password.CheckedChanged
        ' UseSystemPasswordChar decides whether the text is masked; the checkbox caption is
        ' flipped to name the next action.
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


    Private Function Validate_EmailID_Format(ByVal EmailID As String) As Boolean
        Dim pattern As String = "^[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]@[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]\.[a-zA-Z][a-zA-Z\.]*[a-zA-Z]$"

        ' False = Bad email,  True = Good email
        Dim match As Match = Regex.Match(EmailID, pattern)
        If match.Success Then
            Return True
        Else
            Return False
        End If
    End Function


    Private Async Sub Btn_ActivateFormatted_Click(sender As Object, e As EventArgs) Handles Btn_ActivateFormatted.Click
        ' Basic_Validation returns True on a failed check, so the handler stops here and the user
        ' sees that check's message.
        If Basic_Validation() Then
            Exit Sub
        End If

        processThread.Show("Activating license, please wait")
        If Global_DalleVex_Activation.IsInternetAvailable() Then
            Dim Psys_FN As New Global_DalleVex_Activation

            ' Builds the request object from the form fields; its serial, motherboard and
            ' processor values are reused later for the headers and the registry.
            Dim oClinet = Psys_FN.Client_Details(Txt_ClientName.Text, Txt_16DigitSerialNumber.Text, Txt_EmailID.Text, Txt_Password.Text, myVersion)

            Dim headers = New Dictionary(Of String, String) From {
                {"Token", oClinet.SerialNumber}
            }
            Using client = New HttpClient()

                ' The serial goes in a Token header on this client, so both later posts carry it.
                client.DefaultRequestHeaders.Add("Token", oClinet.SerialNumber)
                Dim response As String = Await Psys_FN.MakePostRequest(client, ServerUrls.Formattedsystem & "?handler=VerifySerialKey", JsonConvert.SerializeObject(oClinet))

                If Not String.IsNullOrWhiteSpace(response) Then
                    Dim result As ApiResponse = JsonConvert.DeserializeObject(Of ApiResponse)(response)

                    ' A successful verification is not enough: the returned email must match the
                    ' typed one ignoring case, and the password must match exactly.
                    If result.success Then
                        Dim sEmail_mixid = result.data.emailID '-----take it Email id
                        Dim spwd = result.data.pwd
                        If LCase(sEmail_mixid) <> LCase(Txt_EmailID.Text) Then
                            processThread.Close()
                            MessageBox.Show("Please enter registered email id", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        ElseIf spwd <> Txt_Password.Text Then
                            processThread.Close()
                            MessageBox.Show("Please enter Valid Password", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If

                        Dim myVers As String = Reg_Key
                        ' Opened writable because a subkey is created under it below.
                        Dim myReg As RegistryKey = Registry.CurrentUser.OpenSubKey("Software", True)
                        Try
                            ' Clears any earlier activation values first, and any exception is
                            ' ignored so activation goes on. The same cleanup runs again if the
                            ' second post gets no reply.
                            Global_DalleVex_Activation.Delete_Registry()
                        Catch ex As Exception
                        End Try

                        ' CreateSubKey opens the key if it already exists, and the variable now
                        ' points at the product subkey instead of Software.
                        myReg = myReg.CreateSubKey(myVers)
                        Try
                            Dim SysId As String = Nothing
                            ' Joins three hardware and license values with "~"; for example,
                            ' "MB1", "P2" and "S3" become "MB1~P2~S3".
                            SysId = oClinet.MotherBoard & "~" & oClinet.ProcessorID & "~" & oClinet.SerialNumber
                            ' Every value is stored encrypted with gWinPwd. A failure partway
                            ' through is ignored, which leaves only the values written up to that
                            ' point.
                            myReg.SetValue("UUID", EncryptJustMeBoth_Global(gWinPwd, SysId))
                            myReg.SetValue("UserID", EncryptJustMeBoth_Global(gWinPwd, oClinet.NameOfClient)) '---Encrypt ClientName
                            myReg.SetValue("SKeyID", EncryptJustMeBoth_Global(gWinPwd, oClinet.SerialNumber)) '---Encrypt SKey
                            myReg.SetValue("ACTID", EncryptJustMeBoth_Global(gWinPwd, result.data.Actdate))
                            myReg.SetValue("ExpID", EncryptJustMeBoth_Global(gWinPwd, result.data.Expdate))
                            myReg.SetValue("ReMID", EncryptJustMeBoth_Global(gWinPwd, sEmail_mixid))
                            myReg.SetValue("RePd", EncryptJustMeBoth_Global(gWinPwd, spwd))
                        Catch ex As Exception
                        End Try

                        ' Added after the first post, so only the InsertDB request carries SKey.
                        client.DefaultRequestHeaders.Add("SKey", result.data.SKey)

                        Dim response1 As String = Await Psys_FN.MakePostRequest(client, ServerUrls.Formattedsystem & "?handler=InsertDB", JsonConvert.SerializeObject(oClinet))

                        If Not String.IsNullOrWhiteSpace(response1) Then
                            Dim result1 As ApiResponse = JsonConvert.DeserializeObject(Of ApiResponse)(response1)


                            ' When the server answers but reports failure, the registry values are
                            ' left in place and the form stays open with the server's message.
                            If result1.success Then
                                Globals.Ribbons.Ribbon1.T_CAAT.Visible = True

                                ' Runs only after the server confirms the insert, making the
                                ' ribbon tab and its groups and menus usable.
                                GlobalVariable1.unHide_TCAAT_Groups()
                                GlobalVariable1.Enable_TCAAT_Menus_on_No_License()

                                processThread.Close()

                                MessageBox.Show(result1.message, "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Me.Close()
                            Else
                                processThread.Close()
                                MessageBox.Show(result1.message, "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Else
                            ' With no reply to the insert, the values just written are removed
                            ' again so no half-finished activation remains.
                            Try
                                Global_DalleVex_Activation.Delete_Registry()
                            Catch ex As Exception
                            End Try
                            processThread.Close()
                            MessageBox.Show("Issue in connectivity with server,Please re-verify again", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        processThread.Close()
                        MessageBox.Show(result.message, "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                Else
                    ' An empty first reply means nothing was written to the registry, so the user
                    ' is only told to retry.
                    processThread.Close()
                    MessageBox.Show("Issue in connectivity with server,Please re-verify again", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End Using

        Else

            ' Without an internet connection no request is made and the registry is not touched.
            processThread.Close()
            MessageBox.Show("Please check your Internet Connection", "DalleVex", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub


End Class
