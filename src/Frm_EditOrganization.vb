' Loads one organisation record from a local Access database into text boxes, lets the user edit
' it, and writes every field back in one update. The caller must set E_SC_No before the form
' loads, because both the load query and the update's WHERE clause are built from it. The
' connection, command and reader fields are shared: each handler opens its own new connection and
' closes it before returning. If loading fails, the OK button is disabled so the blank boxes
' cannot be saved over the record.
Imports System.Data.OleDb
Public Class Frm_EditOrganization
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The load and OK handlers each replace these with new instances, so they only ever hold the
    ''' most recent handler's objects.
    ''' </summary>
    Public OledbConn As New OleDbConnection
    Public OledbCmd As New OleDbCommand
    Public DR As OleDbDataReader
    Public Qry As String = Nothing
    ''' <summary>
    ''' Key of the record to edit; the same value selects the row on load and limits the update, so
    ''' both act on one record.
    ''' </summary>
    Public E_SC_No As String = Nothing

    Private Sub Frm_EditOrganization_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            OledbConn = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            OledbConn.Open()

            ' E_SC_No must be set before the form loads and is inserted into the SQL as it stands.
            ' If it is Nothing the query fails, the Catch reports it and every box stays blank.
            Qry = "Select [company_name],[address],[city],[state],[pincode],[email_address],[phone_no],[fax],[contact_person] From [Organization_Details] where [sc_no]=" & E_SC_No & ""

            OledbCmd = New OleDbCommand(Qry, OledbConn)
            DR = OledbCmd.ExecuteReader
            ' If several rows match, each pass overwrites the boxes and the last row wins; if none
            ' match, the boxes keep their designer text.
            While DR.Read
                ' Each column is tested for DBNull first, because converting DBNull to a string
                ' would throw and drop into the Catch.
                If DR(0) Is DBNull.Value Then
                    tb_CompanyName.Text = Nothing
                Else
                    tb_CompanyName.Text = (DR(0))
                End If

                If DR(1) Is DBNull.Value Then
                    tb_CompanyAddress.Text = Nothing
                Else
                    tb_CompanyAddress.Text = (DR(1))
                End If


                If DR(2) Is DBNull.Value Then
                    tb_City.Text = Nothing
                Else
                    tb_City.Text = (DR(2))
                End If

                If DR(3) Is DBNull.Value Then
                    tb_State.Text = Nothing
                Else
                    tb_State.Text = (DR(3))
                End If

                If DR(4) Is DBNull.Value Then
                    tb_Pincode.Text = Nothing
                Else
                    tb_Pincode.Text = (DR(4))
                End If

                If DR(5) Is DBNull.Value Then
                    tb_EMailAddress.Text = Nothing
                Else
                    tb_EMailAddress.Text = (DR(5))
                End If

                If DR(6) Is DBNull.Value Then
                    tb_PhNo.Text = Nothing
                Else
                    tb_PhNo.Text = (DR(6))
                End If

                If DR(7) Is DBNull.Value Then
                    tb_Fax.Text = Nothing
                Else
                    tb_Fax.Text = (DR(7))
                End If

                If DR(8) Is DBNull.Value Then
                    tb_ContactPerson.Text = Nothing
                Else
                    tb_ContactPerson.Text = (DR(8))
                End If
            End While

            DR.Close()
            OledbCmd.Cancel()

        Catch ex As Exception
            ' Disabling OK stops a partly filled or empty form from being written back over the
            ' stored record.
            btn_OK.Enabled = False
            MessageBox.Show("Details could not be loaded: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' This is needed when an exception is thrown during the read, so the reader is closed
            ' before its connection.
            If DR IsNot Nothing AndAlso Not DR.IsClosed Then DR.Close()
            OledbConn.Close()
        End Try
    End Sub

    Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click
        Try
            OledbConn = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            OledbConn.Open()

            ' Only the SET values are parameters; the key is joined into the text.
            Qry = "Update [Organization_Details] set [company_name]=?,[address]=?,[city]=?,[state]=?,[pincode]=?,[email_address]=?,[phone_no]=?,[fax]=?,[contact_person]=? where [sc_no]=" & E_SC_No & ""


            OledbCmd = New OleDbCommand(Qry, OledbConn)
            ' The OLE DB provider binds ? placeholders by position, not by name, so these nine
            ' calls must stay in the same order as the SET columns. An empty box sends an empty
            ' string, not NULL.
            OledbCmd.Parameters.AddWithValue("@company_name", tb_CompanyName.Text)
            OledbCmd.Parameters.AddWithValue("@address", tb_CompanyAddress.Text)
            OledbCmd.Parameters.AddWithValue("@city", tb_City.Text)
            OledbCmd.Parameters.AddWithValue("@state", tb_State.Text)
            OledbCmd.Parameters.AddWithValue("@pincode", tb_Pincode.Text)
            OledbCmd.Parameters.AddWithValue("@email_address", tb_EMailAddress.Text)
            OledbCmd.Parameters.AddWithValue("@phone_no", tb_PhNo.Text)
            OledbCmd.Parameters.AddWithValue("@fax", tb_Fax.Text)
            OledbCmd.Parameters.AddWithValue("@contact_person", tb_ContactPerson.Text)
            OledbCmd.ExecuteNonQuery()
            MessageBox.Show("Details Updated successfully", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            OledbCmd.Cancel()

        Catch ex As Exception
            OledbCmd.Cancel()
            MessageBox.Show("Details not updated, please check your inputs", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            OledbConn.Close()
            ' The form stays open after a failed update so the user can correct the inputs and
            ' press OK again.
            Exit Sub
        End Try
        Me.Close()
        OledbConn.Close()
    End Sub

    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click

        ' Closes without writing anything, so any edits in the boxes are discarded.
        Me.Close()

    End Sub

    Private Sub btn_Help_Click(sender As Object, e As EventArgs) Handles btn_Help.Click
        ' Opens the named topic in the help file whose path is held in the shared global.
        Help.ShowHelp(Me, GlobalVariable1.gReHelpFile, HelpNavigator.Topic, "Organization_View.html")
    End Sub

End Class
