' Collects feedback on a Windows form, checks it, and emails it as an HTML message over SMTP. The
' submit handler checks the feedback type, text, first name and email in that order, and stops at
' the first failure with an error box. Only then does it call the mail builder, which reads the
' form's controls directly, shows a progress window while sending, and returns whether the send
' worked. The form closes only on a True result, so a failed send keeps the entered data for
' another try.
Imports System.Net.Mail
Imports System.Net
Public Class Frm_Feedback
    ''' <summary>
    ''' All three radio buttons start cleared, so the user must make an explicit choice; submit
    ''' refuses while none is checked.
    ''' </summary>
    Private Sub Frm_Feedback_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        rd_Comments.Checked = False
        rd_Suggestions.Checked = False
        rd_queries.Checked = False
    End Sub

    Private Sub txt_CustID_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_CustID.Leave
        If String.IsNullOrEmpty(txt_CustID.Text) Then Exit Sub
        ' An empty ID is allowed and is later sent as "NA". Any text that contains the prefix
        ' anywhere passes, e.g. "xWILC-1". A failure only shows a message; it neither keeps focus
        ' in the box nor blocks submission.
        If txt_CustID.Text.Contains("WILC-") = True Then
            Exit Sub
        Else
            MessageBox.Show("Please enter valid Customer ID", "T-CAAT Suite", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Function IsValidEmailFormat(ByVal s As String) As Boolean
        Return System.Text.RegularExpressions.Regex.IsMatch(s, "^([0-9a-zA-Z]([-\.\w]*[0-9a-zA-Z])*@([0-9a-zA-Z][-\w]*[0-9a-zA-Z]\.)+[a-zA-Z]{2,9})$")
    End Function

    Private Sub txt_MobileNo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_MobileNo.KeyPress
        ' Character code 8 is Backspace and 48 to 57 are the digits 0 to 9. Setting Handled
        ' discards any other typed key.
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub Btn_submit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_submit.Click
        If rd_Comments.Checked = False And rd_Suggestions.Checked = False And rd_queries.Checked = False Then
            MessageBox.Show("Please select Feedback Type", "T-CAAT Suite", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' In Visual Basic, comparing a String to Nothing treats Nothing as "", so an empty box
        ' matches here.
        If txt_Feedback.Text = Nothing Then
            MessageBox.Show("Please Enter your Feedback, its valuable for us to enhance our software", "T-CAAT Suite", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If txt_FirstName.Text = Nothing Then
            MessageBox.Show("Please Enter your First Name", "T-CAAT Suite", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If txt_Emailid.Text = Nothing Then
            MessageBox.Show("Please Enter your Email id", "T-CAAT Suite", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If IsValidEmailFormat(txt_Emailid.Text) = False Then
            MessageBox.Show("Please Enter valid Email id", "T-CAAT Suite", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Try
            ' A False result comes after the mail function has already shown its own error, and it
            ' leaves the form open.
            If Mail_Format_for_Customers_for_Feedback() = True Then
                MessageBox.Show("Thank you for your valuable feedback", "T-CAAT Suite", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Function Mail_Format_for_Customers_for_Feedback() As Boolean
        Dim feedback As String = Nothing
        Dim Customer_ID As String = Nothing

        ' The checked button's label becomes the feedback type in the mail. The earlier check in
        ' submit guarantees that one of the three branches is taken.
        If rd_Comments.Checked = True Then
            feedback = "Comments"
        ElseIf rd_Suggestions.Checked = True Then
            feedback = "Suggestions"
        ElseIf rd_queries.Checked = True Then
            feedback = "Queries"
        End If

        If txt_CustID.Text = Nothing Then
            Customer_ID = "NA"
        Else
            Customer_ID = txt_CustID.Text
        End If

        ' The progress window opens before the Try, so both the success path and the catch path
        ' close it before returning.
        PRISAREX_PF.processThread.Show("Sending Response to Specified Email ID,Please wait")
        Try
            Dim mail_Supportuser As String = "sales@vendor.example"
            Dim mail_Adminuser As String = "support@vendor.example"

            Dim senderAddress As New MailAddress("Vendor Solutions <sales@vendor.example>")
            Using m As MailMessage = New MailMessage(mail_Adminuser, mail_Supportuser)
                Dim mailbody As String = Nothing
                m.Subject = "Feedback from the client / prospect related to T-CAAT Suite software"
                ' Appending to a Nothing string works because Visual Basic concatenation treats
                ' Nothing as "". Each field goes on a new HTML line.
                mailbody += "<br /> Dear sales Team, <br /> The below client / Prospect has sent Feedback  "
                mailbody += "<br /> First Name :                 " + txt_FirstName.Text
                mailbody += "<br /> Last Name :                 " + txt_LastName.Text
                mailbody += "<br /> Email Id :             " + txt_Emailid.Text
                mailbody += "<br /> Phone Number :         " + txt_MobileNo.Text
                mailbody += "<br /> Feedback Type :         " + feedback
                mailbody += "<br /> Description on Feedback :     " + txt_Feedback.Text
                mailbody += "<br /> Existing Customer  :     " + Customer_ID
                mailbody += "<br />"
                m.Body = mailbody
                m.IsBodyHtml = True
                ' The Using block disposes the client after Send, whether or not Send throws.
                Using SMTP As New SmtpClient
                    SMTP.Host = "smtpout.secureserver.net"
                    SMTP.EnableSsl = True

                    Dim NetworkCred As New System.Net.NetworkCredential(mail_Adminuser, "SMTP_PASSWORD_PLACEHOLDER")
                    m.From = senderAddress
                    SMTP.UseDefaultCredentials = True
                    SMTP.Credentials = NetworkCred
                    SMTP.Port = 80
                    ' Send blocks until the server responds. Any failure jumps to the Catch, which
                    ' reports the message and returns False.
                    SMTP.Send(m)
                End Using

            End Using
            PRISAREX_PF.processThread.Close()
            Return True
        Catch ex As Exception
            PRISAREX_PF.processThread.Close()
            MessageBox.Show("Unable to send feedback: " & ex.Message, "T-CAAT Suite", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Closes the form without sending anything.
    ''' </summary>
    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub
End Class
