' Shows the Organization_Details rows in a grid and lets the user edit or activate the current
' row, found by its hidden sc_no. Initial_Details fills the grid. The edit and activate handlers
' call it again afterwards, so the grid shows what they changed in the database.
Imports System.Data.OleDb

''' <summary>
''' Lists the companies in Organization_Details. The selected one can be edited in
''' Frm_EditOrganization or made the active company.
''' </summary>
Public Class Frm_OrganizationDetails
    Private Const MdbConnection As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;"

    ''' <summary>
    ''' Loads the grid. The caller reads its row count to decide whether any company exists.
    ''' </summary>
    Public Sub Initial_Details()
        Dim dt As New DataTable
        ' A failed query leaves dt empty, so the grid shows no rows instead of an error.
        Try
            Using OledbConn As New OleDbConnection(MdbConnection)
                OledbConn.Open()
                Using da As New OleDbDataAdapter("Select [sc_no],[company_name],[address],[city],[state],[pincode],[email_address],[phone_no],[fax],[contact_person],[Active_Status] From [Organization_Details]", OledbConn)
                    da.Fill(dt)
                End Using
            End Using
        Catch ex As Exception
        End Try
        dgv_OrganizationDetails.DataSource = dt
        Try
            ' The column is hidden, not removed, so SelectedScNo can still read it. When the fill
            ' failed, dt has no columns and the lookup finds nothing; the Try absorbs that error.
            dgv_OrganizationDetails.Columns("sc_no").Visible = False
        Catch ex As Exception
        End Try
    End Sub

    Private Function SelectedScNo() As String
        ' An empty grid has no current row, so both the edit and activate handlers then do
        ' nothing.
        If dgv_OrganizationDetails.CurrentRow Is Nothing Then Return Nothing
        Return dgv_OrganizationDetails.CurrentRow.Cells("sc_no").Value.ToString
    End Function

    Private Sub btn_Edit_Click(sender As Object, e As EventArgs) Handles btn_Edit.Click, dgv_OrganizationDetails.CellDoubleClick
        Dim scNo As String = SelectedScNo()
        If scNo Is Nothing Then Exit Sub
        Dim frm As New Frm_EditOrganization
        frm.E_SC_No = scNo
        frm.ShowDialog()
        ' ShowDialog does not dispose the form when it closes, so it is disposed here before the
        ' grid is reloaded.
        frm.Dispose()
        Initial_Details()
    End Sub

    Private Sub btn_Activate_Click(sender As Object, e As EventArgs) Handles btn_Activate.Click
        Dim scNo As String = SelectedScNo()
        If scNo Is Nothing Then Exit Sub
        Try
            Using OledbConn As New OleDbConnection(MdbConnection)
                OledbConn.Open()
                ' The comparison is True only for the chosen row, so one statement activates that
                ' row and deactivates the rest. For example, choosing sc_no 3 among rows 1, 2 and
                ' 3 gives False, False, True.
                Using OledbCmd As New OleDbCommand("Update [Organization_Details] set [Active_Status]=([sc_no]=?)", OledbConn)
                    ' A value that is not numeric makes CInt throw, and the Catch shows that
                    ' message.
                    OledbCmd.Parameters.AddWithValue("?", CInt(scNo))
                    OledbCmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Initial_Details()
    End Sub

    Private Sub btn_Close_Click(sender As Object, e As EventArgs) Handles btn_Close.Click
        Me.Close()
    End Sub
End Class
