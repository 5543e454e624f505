' Collects a customer's bug report or suggestion, stores it as a ticket, assigns it to staff and
' emails the support desk. On load the form picks a software name from From_WhichTab and fills the
' menu list from KR_Template for that software. Sending checks three inputs first. ok_add_event
' then builds a ticket reference and inserts the report. It reads back the report's ID and the
' staff IDs for the software, inserts the assignment and sends a mail with any chosen files. Each
' write is also handed, as the same SQL text, to Alternate_Server_Connections. The caller must set
' Cust_ID, Cust_Name, Cust_reg_Emailid and From_WhichTab before the form loads.
Imports System.Data.SqlClient
Imports WINCER_PF
Imports System.Net
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports System.IO

Public Class Frm_Customer_Feedback
    ''' <summary>
    ''' Set by the opening code before Load; it is shown in the name box, stored as Reported_Cust_Id
    ''' with quotes doubled, and written into the mail.
    ''' </summary>
    Public Cust_ID As String
    Public Cust_Name As String = Nothing
    Public Cust_reg_Emailid As String = Nothing
    ''' <summary>
    ''' Chooses the software name in Load_Menus_to_Dropdownlist; assigning Nothing makes it 0, which
    ''' matches none of the four cases there.
    ''' </summary>
    Public From_WhichTab As Integer = Nothing
    ''' <summary>
    ''' Hold the menu names read at load; MySource1 becomes the combo's autocomplete list.
    ''' </summary>
    Dim lst1 As New List(Of String)
    Dim MySource1 As New AutoCompleteStringCollection
    Private connectionstring As String = Nothing
    ''' <summary>
    ''' Highest report ID read from Bug_Report_Master, then raised by one to number the new ticket.
    ''' </summary>
    Private ticket_generator As Integer
    ''' <summary>
    ''' Ticket reference built by Ticket_number_generator_sub and used as Ticket_ref_No in every
    ''' later query and in the mail.
    ''' </summary>
    Private ticks As String = Nothing
    ''' <summary>
    ''' ID of the inserted report, read back by its ticket reference and stored as Report_Id in the
    ''' assignment row.
    ''' </summary>
    Private id_bug As String
    ''' <summary>
    ''' Bare file names taken from the browse dialogs, used as the attachment names in the mail.
    ''' </summary>
    Private Screenshot_FileName As String = Nothing
    Private Attach_FileName As String = Nothing
    ''' <summary>
    ''' Software name chosen from From_WhichTab; it also titles every message box and filters the
    ''' menu and staff lookups.
    ''' </summary>
    Private software As String = Nothing
    Private Sub Frm_Customer_Feedback_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        connectionstring = GlobalVariable1.CRM_Connection_String
        ' Shows the ID followed by the name in brackets; a Cust_Name left as Nothing gives empty
        ' brackets.
        Txt_Customer_Name.Text = Cust_ID & " (" & Cust_Name & ")"
        ' Runs before the index reset so the software name and menu list exist; the send check
        ' treats the first issue type as a placeholder.
        Load_Menus_to_Dropdownlist()
        Cbo_issue_type.SelectedIndex = 0
    End Sub
    Private Sub Btn_Send_Feedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Send_Feedback.Click


        ' Index 0 is the placeholder added by Load_Menus_to_Dropdownlist, so anything at or below
        ' it means no real menu was picked.
        If Cbo_Menu.SelectedIndex <= 0 Then
            MessageBox.Show("Please Select the Panel / Menu / Function", software, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If Cbo_issue_type.SelectedIndex = 0 Then
            MessageBox.Show("Please Issue Type", software, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' An empty box compares equal to Nothing in Visual Basic string comparison, so this
        ' catches empty text; text of only spaces still passes.
        If Txt_Issue.Text = Nothing Then
            MessageBox.Show("Please specify the issue", software, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Failures that escape ok_add_event are dropped here without a message; the method shows
        ' its own messages for the cases it handles.
        Try
            ok_add_event()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds the next ticket reference in ticks from the highest report ID plus one and the
    ''' optional prefix and suffix in Ticket_number. Each read sits in its own Try, so a failed read
    ''' leaves the counter or the strings at their earlier values and the code carries on.
    ''' </summary>
    Private Sub Ticket_number_generator_sub()
        Dim prefix_string As String = Nothing
        Dim suffix_string As String = Nothing
        Try
            Using cn As New SqlConnection(connectionstring)
                cn.Open()
                Using cm As New SqlCommand()
                    cm.Connection = cn
                    cm.CommandText = "Select max(ID) from Bug_Report_Master"
                    Dim dr As SqlDataReader = cm.ExecuteReader()
                    While dr.Read()
                        Try
                            ' On an empty table MAX returns NULL; comparing that DBNull value
                            ' throws, and the catch sets the counter to 1 before the later
                            ' increment.
                            If dr(0) = vbNull Then
                                ticket_generator = 1
                            Else
                                ticket_generator = dr(0)
                            End If
                        Catch ex As Exception
                            ticket_generator = 1
                        End Try
                    End While
                End Using
                cn.Close()
            End Using
        Catch ex As Exception
        End Try
        Try
            Using cn1 As New SqlConnection(connectionstring)
                cn1.Open()
                Using cm1 As New SqlCommand()
                    cm1.Connection = cn1
                    ' Only the last row's values survive the loop, so the table is read as a
                    ' single settings row.
                    cm1.CommandText = "select prefix, suffix from Ticket_number"
                    Dim dr As SqlDataReader = cm1.ExecuteReader()
                    While dr.Read()
                        If Not dr(0) = Nothing Then
                            prefix_string = dr(0)
                        End If
                        If Not dr(1) = Nothing Then
                            suffix_string = dr(1)
                        End If
                    End While
                End Using
                cn1.Close()
            End Using
        Catch ex As Exception
        End Try
        ' Worked example: highest ID 41 with prefix TK and suffix A gives TK-42A; prefix TK alone
        ' gives TK-42; neither gives 42.
        ticket_generator = ticket_generator + 1
        If prefix_string <> Nothing And suffix_string = Nothing Then
            ticks = prefix_string & "-" & ticket_generator
        ElseIf prefix_string <> Nothing And suffix_string <> Nothing Then
            ticks = prefix_string & "-" & ticket_generator & suffix_string
        ElseIf prefix_string = Nothing And suffix_string = Nothing Then
            ticks = ticket_generator
        End If
    End Sub
    ''' <summary>
    ''' Saves the feedback and notifies support in four stages: insert the report, look up its ID
    ''' and the staff for the software, insert the assignment, then mail. A failure in the first
    ''' stage shows an error and stops. A lookup failure is ignored and leaves the staff IDs at 0. A
    ''' mail failure shows a warning and sets the stored Mail_sent_status back to 0.
    ''' </summary>
    Protected Sub ok_add_event()

        Dim comment As String = Txt_Issue.Text
        Dim command_addevnt As String
        Dim ba As String = Nothing
        ' If neither button is checked, ba stays Nothing and is stored as an empty string.
        If Rd_Bugs.Checked = True Then
            ba = "Bug"
        ElseIf Rd_Suggestions.Checked = True Then
            ba = "Suggestion"
        End If

        ' Sets ticks before any SQL below uses it.
        Ticket_number_generator_sub()
        Dim softname As String = Nothing
        Dim error_type As String
        Dim testing_id, approve_id As Integer

        Try

            ' Doubles each single quote so the issue text fits inside a quoted SQL literal, e.g.
            ' can't becomes can''t.
            Dim pattern As String = ("'")
            Dim replacement As String = ("''")
            Dim rgx As New Regex(pattern)
            Dim result As String = rgx.Replace(comment, replacement)
            command_addevnt = Nothing
            softname = software

            error_type = Cbo_issue_type.SelectedItem.ToString
            Dim report_date As Date = Date.Now
            Dim ss_status As Boolean = Nothing
            Dim attch_status As Boolean = Nothing

            Dim ss_link As String = Nothing
            Dim attch_link As String = Nothing
            Try
                ' A non-empty path sets the flag True, otherwise it stays False; the SQL below
                ' receives it as the text True or False.
                If Not (Txt_Screenshoot.Text = Nothing) Then
                    ss_status = True
                End If
            Catch ex As Exception
            End Try
            Try
                If Not (Txt_AttachFiles.Text = Nothing) Then
                    attch_status = True
                End If
            Catch ex As Exception
            End Try
            command_addevnt = Nothing
            ' Bug_Status 0 and Mail_sent_status 1 are the starting values, and the mail-failure
            ' path later sets Mail_sent_status to 0. Both link columns get empty strings because
            ' ss_link and attch_link stay Nothing.
            command_addevnt = "INSERT INTO Bug_Report_Master   " &
                        "(Software, Menu, Issue, Issue_type,  Screen_shot_link_status, " &
                        "Screen_shot_ref_link, Attach_file_link_status, Attach_file_link, " &
                        "Ticket_ref_No,  Reported_Date , Bug_Status, Reported_Cust_Id,  Mail_sent_status, Bug_or_Suggestion) " &
                        " VALUES  ('" & softname & "', '" & Replace(Cbo_Menu.SelectedItem.ToString(), "'", "''") & "','" & result & "','" & error_type & "', " &
                        " '" & ss_status & "' ,'" & ss_link & "', '" & attch_status & "','" & attch_link & "','" & ticks & "', " &
                        " CAST (GETDATE() AS date) , 0 , '" & Replace(Cust_ID, "'", "''") & "', 1 ,'" & ba & "') "
            Using cn As New SqlConnection(connectionstring)
                cn.Open()
                Using cm As New SqlCommand()
                    cm.Connection = cn
                    cm.CommandText = command_addevnt
                    cm.ExecuteNonQuery()
                End Using
                cn.Close()
            End Using
            Try
                ' The same SQL text goes to the secondary store; its failure is ignored, so the
                ' local insert stands.
                Alternate_Server_Connections.Insert_Update_Delete_Query_for_Azure_Database(command_addevnt, "Bug_Report_Master", False)
            Catch ex As Exception
            End Try

        Catch ex As Exception
            MessageBox.Show("Your Feedback could not be saved, please try again", software, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Dim responsibleid As Integer
        Try
            Using cn As New SqlConnection(connectionstring)
                cn.Open()
                Using cm As New SqlCommand()
                    cm.Connection = cn
                    ' Reads the new row back by its ticket reference; MAX picks the highest ID if
                    ' the reference repeats.
                    cm.CommandText = "Select max(ID) from Bug_Report_Master Where Ticket_ref_No = @ticket"
                    cm.Parameters.AddWithValue("@ticket", If(ticks, String.Empty))
                    Dim dr As SqlDataReader = cm.ExecuteReader()
                    While dr.Read()
                        id_bug = dr(0)
                    End While
                End Using
                cn.Close()

                cn.Open()
                Using cm1 As New SqlCommand()
                    cm1.Connection = cn
                    cm1.CommandText = "Select Software, Responsible_Staff_ID_No, Testing_Saff_id, Approving_staff_id from Bug_Software_staff_relation Where Software = @software"
                    cm1.Parameters.AddWithValue("@software", If(softname, String.Empty))
                    Dim dr1 As SqlDataReader = cm1.ExecuteReader()
                    While dr1.Read()
                        ' Columns 1 to 3 are the responsible, testing and approving staff IDs;
                        ' with several rows the last one wins, and with none all three stay 0.
                        responsibleid = dr1(1)
                        testing_id = dr1(2)
                        approve_id = dr1(3)
                    End While
                End Using
                cn.Close()
            End Using
        Catch ex As Exception
        End Try

        Try
            Dim startDate As Date = Date.Now
            Dim command_addevnt_Assign_table As String = Nothing
            ' Status 0 marks a fresh assignment; the three staff IDs go in unquoted as numbers.
            command_addevnt_Assign_table = "INSERT INTO Bug_Assigned_Master " &
                  "(Report_Id, Status, ticket_Id, Emp_Id, Testing_empId, Approver_empId,Assigned_Date) " &
                  "VALUES ('" & id_bug & "',0,'" & ticks & "', " & responsibleid & "," & testing_id & "," & approve_id & ",CAST (GETDATE() AS date))"


            Using cn As New SqlConnection(connectionstring)
                cn.Open()
                Using cm As New SqlCommand()
                    cm.Connection = cn
                    cm.CommandText = command_addevnt_Assign_table
                    cm.ExecuteNonQuery()
                End Using
                cn.Close()
            End Using


            Try
                Alternate_Server_Connections.Insert_Update_Delete_Query_for_Azure_Database(command_addevnt_Assign_table, "Bug_Assigned_Master", False)
            Catch ex As Exception
            End Try

            Try
                ' The wait display is closed on success and also on failure before the exception
                ' is rethrown to the outer handler.
                processThread.Show("Sending Response to Specified Email ID,Please wait")
                Try
                    Dim from As String = "support@helpdesk.example"
                    Dim clientmail As String = "sales@helpdesk.example"
                    Dim mailAddress As New System.Net.Mail.MailAddress("Support Desk <sales@helpdesk.example>")
                    ' MailMessage takes the sender first and the recipient second, so the mail
                    ' goes to the address held in from; the From header is replaced below by
                    ' mailAddress.
                    Using mailMsg As New MailMessage(clientmail, from)
                        Dim body As String = Nothing
                        mailMsg.Subject = "Feedback from the client related to  " & software & "  software"
                        If Not (Txt_Screenshoot.Text = Nothing) Then

                            Dim s_Screenshoot As String = Txt_Screenshoot.Text
                            Dim pdfAttachment1 As New System.Net.Mail.Attachment(s_Screenshoot)
                            ' The attachment carries the bare file name saved by the browse
                            ' handler.
                            pdfAttachment1.Name = Screenshot_FileName
                            mailMsg.Attachments.Add(pdfAttachment1)
                        End If
                        If Not (Txt_AttachFiles.Text = Nothing) Then
                            Dim s_attachFiles As String = Txt_AttachFiles.Text
                            Dim pdfAttachment2 As New System.Net.Mail.Attachment(s_attachFiles)
                            pdfAttachment2.Name = Attach_FileName
                            mailMsg.Attachments.Add(pdfAttachment2)
                        End If
                        ' The body is HTML, so lines are joined with br tags; the issue text is
                        ' inserted as typed.
                        body = body & "<br /> Dear Support Team, " & "<br /> The below client has reported a bug/ suggestion with the Ticket Number  :" & ticks & " Please login to customer portal to see the error"
                        body = body & "<br /> Customer ID :                 " & Cust_ID
                        body = body & "<br /> Customer Name :                 " & Cust_Name
                        body = body & "<br /> Registered Email id  :                 " & Cust_reg_Emailid
                        body = body & "<br /> Serial key  :                 " & GlobalVariable1.Feedback_serialkey
                        body = body & "<br /> Software Name  :                 " & softname
                        body = body & "<br />Issue Reported  :                 " & Txt_Issue.Text
                        body = body & "<br />"
                        body = body & "<br />"
                        body = body & "<br />"
                        body = body & "<br />Regards"
                        body = body & "<br />SelveTec Team"
                        body = body & "<br />"
                        mailMsg.Body = body
                        mailMsg.IsBodyHtml = True
                        Using smtp As New SmtpClient
                            smtp.Host = "smtpout.secureserver.net"
                            Dim EnableSsl As Boolean = True
                            smtp.EnableSsl = EnableSsl
                            Dim NetworkCred As New System.Net.NetworkCredential(clientmail, "SMTP_PASSWORD")
                            mailMsg.From = mailAddress
                            ' Credentials are assigned after UseDefaultCredentials, so the
                            ' explicit NetworkCredential is the one used.
                            smtp.UseDefaultCredentials = True
                            smtp.Credentials = NetworkCred
                            smtp.Port = 80
                            smtp.Send(mailMsg)
                        End Using

                    End Using
                    processThread.Close()
                Catch ex As Exception
                    processThread.Close()
                    ' Rethrowing skips the success message and sends control to the catch below.
                    Throw
                End Try
                MessageBox.Show("Your Feedback has been sent to T-CAAT Suite Support Team, We will get back to you shortly", software, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
            Catch ex As Exception
                MessageBox.Show("Your Feedback has been saved, but the email to the Support Team could not be sent", software, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' The report row was inserted with Mail_sent_status 1; this sets it to 0 for this
                ' ticket reference, recording that no mail went out.
                command_addevnt_Assign_table = "Update [Bug_Report_Master ] set [Mail_sent_status]= 0 where Ticket_ref_No = '" & ticks & "'"
                Using cn As New SqlConnection(connectionstring)
                    cn.Open()
                    Using cm As New SqlCommand()
                        cm.Connection = cn
                        cm.CommandText = command_addevnt_Assign_table
                        cm.ExecuteNonQuery()
                    End Using
                    cn.Close()
                End Using
                Try
                    ' Mirrors the status change to the secondary store, ignoring any failure
                    ' there.
                    Alternate_Server_Connections.Insert_Update_Delete_Query_for_Azure_Database(command_addevnt_Assign_table, "Bug_Report_Master", False)
                Catch ex1 As Exception
                End Try
            End Try
        Catch ex As Exception
        End Try

    End Sub
    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Maps From_WhichTab values 1 to 4 to a software name, then fills Cbo_Menu with that
    ''' software's KR_Template rows of type F behind a placeholder at index 0. Any other tab value
    ''' leaves software as Nothing, which the query sends as an empty string. If the query fails,
    ''' the list holds only the placeholder. The same names feed the autocomplete source.
    ''' </summary>
    Private Sub Load_Menus_to_Dropdownlist()
        If From_WhichTab = 1 Then
            software = "T-CAAT Ent"
        ElseIf From_WhichTab = 2 Then
            software = "Auto T-CAAT Ent"
        ElseIf From_WhichTab = 3 Then
            software = "T-CAAT Pro"
        ElseIf From_WhichTab = 4 Then
            software = "Auto T-CAAT Pro"
        End If

        Cbo_Menu.Items.Clear()
        Try
            Cbo_Menu.Items.Add("Please Select Function")
            Using cn As New SqlConnection(connectionstring)
                cn.Open()
                Dim comm_str As String = Nothing
                comm_str = "select Function_Loc from KR_Template where software = @software and type = 'F'"
                Using cm As New SqlCommand(comm_str)
                    cm.Connection = cn
                    cm.Parameters.AddWithValue("@software", If(software, String.Empty))
                    Dim dr As SqlDataReader = cm.ExecuteReader()
                    While dr.Read()
                        Cbo_Menu.Items.Add(dr(0))
                        lst1.Add(dr(0))
                    End While
                    dr.Close()
                End Using
                cn.Close()
            End Using
        Catch ex As Exception
        End Try
        ' Autocomplete suggests and completes from the loaded names only, since the source is the
        ' custom list.
        MySource1.AddRange(lst1.ToArray)
        Cbo_Menu.AutoCompleteCustomSource = MySource1
        Cbo_Menu.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        Cbo_Menu.AutoCompleteSource = AutoCompleteSource.CustomSource
        Cbo_Menu.SelectedIndex = 0
    End Sub

    Private Sub Btn_Screenshot_Browse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Screenshot_Browse.Click
        ' Cleared first, so cancelling the dialog leaves no screenshot and none is attached.
        Txt_Screenshoot.Text = Nothing
        Dim Drivelocation As OpenFileDialog = New OpenFileDialog
        Drivelocation.Title = "Open File Dialog"
        Drivelocation.InitialDirectory = "C:\"
        Drivelocation.Filter = "All files (*.*)|*.*|All files (*.*)|*.*"
        ' FilterIndex is 1-based, so 2 selects the second of the two identical All files entries.
        Drivelocation.FilterIndex = 2
        Drivelocation.RestoreDirectory = True
        If Drivelocation.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Dim filepath As String = Drivelocation.FileName
            Screenshot_FileName = System.IO.Path.GetFileName(filepath)
            Txt_Screenshoot.Text = filepath

        End If
    End Sub

    Private Sub Btn_AttachFiles_Browse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_AttachFiles_Browse.Click
        ' Cleared first, so cancelling the dialog leaves no attachment and none is sent.
        Txt_AttachFiles.Text = Nothing
        Dim Drivelocation As OpenFileDialog = New OpenFileDialog
        Drivelocation.Title = "Open File Dialog"
        Drivelocation.InitialDirectory = "C:\"
        Drivelocation.Filter = "All files (*.*)|*.*|All files (*.*)|*.*"
        Drivelocation.FilterIndex = 2
        Drivelocation.RestoreDirectory = True
        If Drivelocation.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Dim filepath As String = Drivelocation.FileName
            ' The bare file name becomes the attachment name, while the box keeps the full path
            ' that the mail reads the file from.
            Attach_FileName = System.IO.Path.GetFileName(filepath)
            Txt_AttachFiles.Text = filepath

        End If
    End Sub
End Class
