' Stand-in for ADODB.Connection: an ODBC connection (DSN=... or DRIVER=...) through System.Data.Odbc.
' Access and Excel files (ACE/Jet OLE DB providers, the Excel ODBC driver) are not served here.
Imports System.Data.Odbc
Imports System.Runtime.InteropServices

Namespace ADODB

    <ProgId("ADODB.Connection")>
    Public Class Connection

        Public Property ConnectionString As String = ""
        Public Property Mode As ConnectModeEnum = ConnectModeEnum.adModeUnknown
        Friend Odbc As OdbcConnection

        ' 0 = adStateClosed, 1 = adStateOpen
        Public ReadOnly Property State As Integer
            Get
                Return If(Odbc IsNot Nothing AndAlso Odbc.State = System.Data.ConnectionState.Open, 1, 0)
            End Get
        End Property

        Public Sub Open(Optional ConnectionString As Object = Nothing, Optional UserID As Object = Nothing,
                        Optional Password As Object = Nothing, Optional Options As Integer = -1)
            If IsGiven(ConnectionString) Then Me.ConnectionString = CStr(ConnectionString)
            If State = 1 Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
            Dim cs As String = Me.ConnectionString
            RejectFileSource(cs)
            If IsGiven(UserID) AndAlso CStr(UserID) <> "" Then cs &= ";UID=" & CStr(UserID)
            If IsGiven(Password) AndAlso CStr(Password) <> "" Then cs &= ";PWD=" & CStr(Password)
            Dim c As New OdbcConnection(cs)
            c.Open()
            Odbc = c
        End Sub

        Public Sub Close()
            If Odbc Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            Odbc.Close()
            Odbc = Nothing
        End Sub

        Public Function Execute(CommandText As String) As Recordset
            Dim rs As New Recordset()
            rs.Open(CommandText, Me)
            Return rs
        End Function

        Friend Function OpenConnection() As OdbcConnection
            If State <> 1 Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            Return Odbc
        End Function

        Friend Shared Function IsGiven(value As Object) As Boolean
            Return value IsNot Nothing AndAlso Not TypeOf value Is System.Reflection.Missing AndAlso Not TypeOf value Is DBNull
        End Function

        ' Access databases and Excel workbooks are files, served by the Access stand-in (stubs/Access).
        Friend Shared Sub RejectFileSource(cs As String)
            Dim lower As String = cs.ToLowerInvariant()
            If lower.Contains("provider=microsoft.ace.oledb") OrElse lower.Contains("provider=microsoft.jet.oledb") OrElse
               lower.Contains("microsoft excel driver") OrElse lower.Contains("microsoft access driver") Then
                Throw New NotSupportedException("ADODB stand-in: Access/Excel file sources are not served over ADODB here: " & cs)
            End If
        End Sub

    End Class

End Namespace
