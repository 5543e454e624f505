' Stand-in for ADODB.Connection: an ODBC connection (DSN=... or DRIVER=...) through System.Data.Odbc.
' Access and Excel files (ACE/Jet OLE DB providers, the Excel and Access ODBC drivers) are handed to
' the Access stand-in's OleDbConnection (stubs/Access), which reads them.
Imports System.Data.Common
Imports System.Data.Odbc
Imports System.Runtime.InteropServices

Namespace ADODB

    <ProgId("ADODB.Connection")>
    Public Class Connection

        Public Property ConnectionString As String = ""
        ''' <summary>
        ''' Mode is stored but never used when opening in this stub, unlike ADO, which hands it to
        ''' the provider as the connection's permissions.
        ''' </summary>
        Public Property Mode As ConnectModeEnum = ConnectModeEnum.adModeUnknown
        Friend Db As DbConnection

        ' 0 = adStateClosed, 1 = adStateOpen
        Public ReadOnly Property State As Integer
            Get
                ' Only 0 or 1 is reported here, whereas ADO's State can also carry its connecting,
                ' executing and fetching flags.
                Return If(Db IsNot Nothing AndAlso Db.State = System.Data.ConnectionState.Open, 1, 0)
            End Get
        End Property

        Public Sub Open(Optional ConnectionString As Object = Nothing, Optional UserID As Object = Nothing,
                        Optional Password As Object = Nothing, Optional Options As Integer = -1)
            If IsGiven(ConnectionString) Then Me.ConnectionString = CStr(ConnectionString)
            If State = 1 Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
            Dim cs As String = Me.ConnectionString
            Dim file As String = FileSource(cs)
            If file IsNot Nothing Then
                Dim f As New OleDbConnection(file)
                f.Open()
                Db = f
                Return
            End If
            If IsGiven(UserID) AndAlso CStr(UserID) <> "" Then cs &= ";UID=" & CStr(UserID)
            If IsGiven(Password) AndAlso CStr(Password) <> "" Then cs &= ";PWD=" & CStr(Password)
            Dim c As New OdbcConnection(cs)
            c.Open()
            Db = c
        End Sub

        Public Sub Close()
            If Db Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            Db.Close()
            Db = Nothing
        End Sub

        ''' <summary>
        ''' Only the command text is accepted here, whereas ADO's Execute also takes optional
        ''' RecordsAffected and Options arguments.
        ''' </summary>
        Public Function Execute(CommandText As String) As Recordset
            Dim rs As New Recordset()
            rs.Open(CommandText, Me)
            Return rs
        End Function

        Friend Function OpenConnection() As DbConnection
            If State <> 1 Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            Return Db
        End Function

        Friend Shared Function IsGiven(value As Object) As Boolean
            Return value IsNot Nothing AndAlso Not TypeOf value Is System.Reflection.Missing AndAlso Not TypeOf value Is DBNull
        End Function

        ' Access databases and Excel workbooks are files: their ODBC drivers' connection strings
        ' (DBQ=file) become the ACE provider's; Nothing for any other ODBC source.
        Friend Shared Function FileSource(cs As String) As String
            Dim lower As String = cs.ToLowerInvariant()
            If lower.Contains("provider=microsoft.ace.oledb") OrElse lower.Contains("provider=microsoft.jet.oledb") Then Return cs
            Dim excel As Boolean = lower.Contains("microsoft excel driver")
            If Not excel AndAlso Not lower.Contains("microsoft access driver") Then Return Nothing
            Dim dbq As String = cs.Split(";"c).Select(Function(p) p.Trim()).FirstOrDefault(Function(p) p.StartsWith("DBQ=", StringComparison.OrdinalIgnoreCase))
            Return "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & If(dbq, "DBQ=").Substring(4) & If(excel, ";Extended Properties=""Excel 12.0;HDR=YES""", "")
        End Function

    End Class

End Namespace
