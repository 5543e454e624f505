Imports System.Data.SqlClient

''' <summary>
''' The alternate (copy) customer database: statements run on the main database are replayed here.
''' With no alternate connection string set, nothing is replayed.
''' </summary>
Public Class Alternate_Server_Connections
    Public Shared Alternate_CRM_Connection_String As String = Nothing

    Public Shared Sub Insert_Update_Delete_Query_for_Azure_Database(ByVal Query As String, ByVal TableName As String, ByVal ShowMessage As Boolean)
        If String.IsNullOrEmpty(Alternate_CRM_Connection_String) Then Exit Sub
        Using cn As New SqlConnection(Alternate_CRM_Connection_String)
            cn.Open()
            Using cm As New SqlCommand(Query, cn)
                cm.ExecuteNonQuery()
            End Using
        End Using
        If ShowMessage Then MessageBox.Show(TableName & " updated.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
End Class
