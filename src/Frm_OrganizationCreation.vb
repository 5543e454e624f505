' Adds a company to Organization_Details from the form's text boxes and makes it the only active
' company. The OK handler rejects a blank name, clears the active flag on every existing row, then
' inserts the new row with the flag set. Both statements run in turn on one connection.
Imports System.Data.OleDb

''' <summary>
''' Creates a company in Organization_Details (the fields Frm_EditOrganization edits). The new
''' company is made the active one, whose name and address head the reports.
''' </summary>
Public Class Frm_OrganizationCreation

    Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click
        ' Trim makes a name of only spaces count as blank. The other fields may be left empty.
        If tb_CompanyName.Text.Trim = "" Then
            MessageBox.Show("Please Enter the Company Name.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            Using OledbConn As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
                OledbConn.Open()
                ' This runs before the insert, so after success the new row is the only active
                ' one.
                Using deactivate As New OleDbCommand("Update [Organization_Details] set [Active_Status]=False", OledbConn)
                    deactivate.ExecuteNonQuery()
                End Using
                Using OledbCmd As New OleDbCommand("Insert Into [Organization_Details] ([company_name],[address],[city],[state],[pincode],[email_address],[phone_no],[fax],[contact_person],[Active_Status]) Values (?,?,?,?,?,?,?,?,?,True)", OledbConn)
                    ' OleDb parameters bind by position, not by name. The order of this array must
                    ' match the column list in the insert, from company name to contact person.
                    For Each tb As TextBox In {tb_CompanyName, tb_CompanyAddress, tb_City, tb_State, tb_Pincode, tb_EMailAddress, tb_PhNo, tb_Fax, tb_ContactPerson}
                        OledbCmd.Parameters.AddWithValue("?", tb.Text)
                    Next
                    OledbCmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            ' The form stays open after a failure, so the entries are kept for another try.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End Try
        MessageBox.Show("Company Details Created.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.Close()
    End Sub

    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Me.Close()
    End Sub
End Class
