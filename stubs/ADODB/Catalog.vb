' Stand-in for ADOX.Catalog: lists the tables and columns of an ODBC connection, and Create makes
' an empty Access database, which the stand-ins keep as an SQLite file at the Data Source path.
Imports System.Collections.Generic
Imports System.Data.Odbc
Imports System.IO
Imports System.Runtime.InteropServices

Namespace ADOX

    <ProgId("ADOX.Catalog")>
    Public Class Catalog

        Private Conn As ADODB.Connection

        ' An ADODB.Connection or a connection string.
        Public Property ActiveConnection As Object
            Get
                Return Conn
            End Get
            Set(value As Object)
                If TypeOf value Is ADODB.Connection Then
                    Conn = DirectCast(value, ADODB.Connection)
                Else
                    Conn = New ADODB.Connection()
                    Conn.Open(CStr(value))
                End If
            End Set
        End Property

        Public ReadOnly Property Tables As Tables
            Get
                If Conn Is Nothing Then Throw New InvalidOperationException("ADOX stand-in: the catalog has no active connection.")
                Dim odbc As OdbcConnection = Conn.OpenConnection()
                Dim result As New Tables()
                For Each name As String In Query(odbc, "SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = ? ORDER BY TABLE_NAME", odbc.Database)
                    result.Add(New Table(odbc, name))
                Next
                Return result
            End Get
        End Property

        ' The catalog is read from the standard INFORMATION_SCHEMA views (Mono's OdbcConnection has no GetSchema).
        Friend Shared Function Query(odbc As OdbcConnection, sql As String, ParamArray values As String()) As List(Of String)
            Dim result As New List(Of String)
            Using cmd As New OdbcCommand(sql, odbc)
                For Each v As String In values
                    cmd.Parameters.AddWithValue("?", v)
                Next
                Using reader As OdbcDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        result.Add(reader.GetString(0))
                    End While
                End Using
            End Using
            Return result
        End Function

        Public Function Create(ConnectString As String) As Object
            Dim path As String = DataSourcePath(ConnectString)
            If path Is Nothing Then
                Throw New NotSupportedException("ADOX stand-in: Create serves only Access (ACE/Jet) databases: " & ConnectString)
            End If
            If File.Exists(path) Then Throw New IOException("Database already exists: " & path)
            Mono.Data.Sqlite.SqliteConnection.CreateFile(path)
            ' Unlike ADOX, whose Create opens the new database and assigns it to ActiveConnection,
            ' this stub returns Nothing and leaves ActiveConnection as it was.
            Return Nothing
        End Function

        ' The Data Source of an ACE/Jet connection string as a local path, or Nothing for other providers.
        Private Shared Function DataSourcePath(cs As String) As String
            Dim provider As String = Nothing
            Dim source As String = Nothing
            For Each part As String In cs.Split(";"c)
                Dim eq As Integer = part.IndexOf("="c)
                If eq < 0 Then Continue For
                Dim key As String = part.Substring(0, eq).Trim().ToLowerInvariant()
                Dim value As String = part.Substring(eq + 1).Trim().Trim(""""c)
                If key = "provider" Then provider = value.ToLowerInvariant()
                If key = "data source" Then source = value
            Next
            If source Is Nothing OrElse provider Is Nothing OrElse
               Not (provider.StartsWith("microsoft.ace.oledb") OrElse provider.StartsWith("microsoft.jet.oledb")) Then Return Nothing
            If System.IO.Path.DirectorySeparatorChar = "/"c Then
                If source.Length > 2 AndAlso source(1) = ":"c AndAlso source.Substring(2).StartsWith("\ProgramData", StringComparison.OrdinalIgnoreCase) Then
                    source = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & source.Substring(2 + "\ProgramData".Length)
                End If
                source = source.Replace("\"c, "/"c)
            End If
            Return source
        End Function

    End Class

    Public Class Tables
        Implements IEnumerable

        Private ReadOnly Items As New List(Of Table)

        Friend Sub Add(t As Table)
            Items.Add(t)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Table
            Get
                ' A table name that is not in the list gives Nothing in this stub, unlike ADOX,
                ' which raises an item-not-found error.
                If TypeOf Index Is String Then Return Items.Find(Function(t) String.Equals(t.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Return Items(CInt(Index))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function

    End Class

    Public Class Table

        Private ReadOnly Odbc As OdbcConnection
        Public ReadOnly Property Name As String

        Friend Sub New(odbc As OdbcConnection, name As String)
            Me.Odbc = odbc
            Me.Name = name
        End Sub

        Public ReadOnly Property Columns As Columns
            Get
                Dim result As New Columns()
                For Each column As String In Catalog.Query(Odbc, "SELECT COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = ? AND TABLE_NAME = ? ORDER BY ORDINAL_POSITION", Odbc.Database, Name)
                    result.Add(New Column With {.Name = column})
                Next
                Return result
            End Get
        End Property

    End Class

    Public Class Columns
        Implements IEnumerable

        Private ReadOnly Items As New List(Of Column)

        Friend Sub Add(c As Column)
            Items.Add(c)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Column
            Get
                ' An unknown column name gives Nothing in this stub, where ADOX raises an
                ' item-not-found error.
                If TypeOf Index Is String Then Return Items.Find(Function(c) String.Equals(c.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Return Items(CInt(Index))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function

    End Class

    Public Class Column
        Public Property Name As String
    End Class

End Namespace
