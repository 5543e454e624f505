' Stand-in for System.Data.OleDb's OleDbCommand, OleDbParameter(Collection), OleDbDataAdapter,
' OleDbException and OleDbSchemaGuid (ACE provider, see OleDbConnection.vb). A command's Access SQL
' is carried over by AccessSql and run on the connection's SQLite database; parameters bind by
' position, as OLE DB binds them.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Common
Imports System.Globalization
Imports AccessStub
Imports Mono.Data.Sqlite

Public NotInheritable Class OleDbSchemaGuid
    Public Shared ReadOnly Tables As New Guid("5b1e6d2a-9c41-4f0e-8a3b-0a1e2b3c4d01")
    Public Shared ReadOnly Columns As New Guid("5b1e6d2a-9c41-4f0e-8a3b-0a1e2b3c4d02")
End Class

Public NotInheritable Class OleDbException
    Inherits DbException
    Public Sub New(message As String, Optional inner As Exception = Nothing)
        MyBase.New(message, inner)
        HResult = &H80004005
    End Sub
End Class

Public NotInheritable Class OleDbCommand
    Inherits DbCommand

    Private _connection As OleDbConnection
    Private _text As String = ""
    Private _timeout As Integer = 30
    Private _type As CommandType = CommandType.Text
    Private _transaction As DbTransaction
    Private ReadOnly _parameters As New OleDbParameterCollection()

    Public Sub New()
    End Sub

    Public Sub New(cmdText As String)
        _text = If(cmdText, "")
    End Sub

    Public Sub New(cmdText As String, connection As OleDbConnection)
        _text = If(cmdText, "")
        _connection = connection
    End Sub

    Public Sub New(cmdText As String, connection As OleDbConnection, transaction As OleDbTransaction)
        Me.New(cmdText, connection)
        _transaction = transaction
    End Sub

    Public Overrides Property CommandText As String
        Get
            Return _text
        End Get
        Set(value As String)
            _text = If(value, "")
        End Set
    End Property

    Public Overrides Property CommandTimeout As Integer
        Get
            Return _timeout
        End Get
        Set(value As Integer)
            ' Any value is kept, negative ones too, and it is never passed to a SQLite command;
            ' the library's OleDbCommand throws ArgumentException on a negative timeout.
            _timeout = value
        End Set
    End Property

    Public Overrides Property CommandType As CommandType
        Get
            Return _type
        End Get
        Set(value As CommandType)
            _type = value
        End Set
    End Property

    Public Shadows Property Connection As OleDbConnection
        Get
            Return _connection
        End Get
        Set(value As OleDbConnection)
            _connection = value
        End Set
    End Property

    Protected Overrides Property DbConnection As DbConnection
        Get
            Return _connection
        End Get
        Set(value As DbConnection)
            _connection = CType(value, OleDbConnection)
        End Set
    End Property

    Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
        Get
            Return _parameters
        End Get
    End Property

    Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
        Get
            Return _parameters
        End Get
    End Property

    Protected Overrides Property DbTransaction As DbTransaction
        Get
            Return _transaction
        End Get
        Set(value As DbTransaction)
            _transaction = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False here; the library's OleDbCommand starts with True.
    ''' </summary>
    Public Overrides Property DesignTimeVisible As Boolean

    ''' <summary>
    ''' Defaults to None here; the library's OleDbCommand starts with Both.
    ''' </summary>
    Public Overrides Property UpdatedRowSource As UpdateRowSource

    Public Overrides Sub Cancel()
    End Sub

    ''' <summary>
    ''' Does nothing, even on a closed connection, where the library's OleDbCommand.Prepare throws
    ''' InvalidOperationException.
    ''' </summary>
    Public Overrides Sub Prepare()
    End Sub

    Protected Overrides Function CreateDbParameter() As DbParameter
        Return New OleDbParameter()
    End Function

    Public Overrides Function ExecuteNonQuery() As Integer
        Dim t = Translate("ExecuteNonQuery")
        If t.IntoTarget IsNot Nothing Then Return SelectInto(t)
        Using c = NewSqlite(t.Sql, t.ParamCount)
            Try
                Return c.ExecuteNonQuery()
            Catch ex As SqliteException
                Throw Failure(ex, t)
            End Try
        End Using
    End Function

    Public Overrides Function ExecuteScalar() As Object
        Using r = ExecuteReader()
            If r.Read() AndAlso r.FieldCount > 0 Then Return r.GetValue(0)
            Return Nothing
        End Using
    End Function

    Public Shadows Function ExecuteReader() As OleDbDataReader
        Return ExecuteReader(CommandBehavior.Default)
    End Function

    Public Shadows Function ExecuteReader(behavior As CommandBehavior) As OleDbDataReader
        Dim t = Translate("ExecuteReader")
        If t.IntoTarget IsNot Nothing Then
            SelectInto(t)
            t = New Translated() With {.Sql = "SELECT 1 WHERE 0"}
        End If
        Dim c = NewSqlite(t.Sql, t.ParamCount)
        Try
            ' Only CloseConnection is looked at; other behaviors such as SingleRow or SchemaOnly
            ' are passed over, while the library honours them.
            Return New OleDbDataReader(c.ExecuteReader(), c, If((behavior And CommandBehavior.CloseConnection) <> 0, _connection, Nothing), t)
        Catch ex As SqliteException
            c.Dispose()
            Throw Failure(ex, t)
        End Try
    End Function

    Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
        Return ExecuteReader(behavior)
    End Function

    Private Function Translate(what As String) As Translated
        If _connection Is Nothing Then Throw New InvalidOperationException(what & ": Connection property has not been initialized.")
        If _connection.State <> ConnectionState.Open Then Throw New InvalidOperationException(what & " requires an open and available Connection. The connection's current state is closed.")
        Dim text = If(_type = CommandType.TableDirect, "SELECT * FROM [" & _text & "]", _text)
        Try
            Return AccessSql.Translate(text, _connection)
        Catch ex As SqliteException
            Throw Failure(ex, New Translated() With {.Sql = text})
        End Try
    End Function

    Private Function NewSqlite(sql As String, count As Integer) As SqliteCommand
        ' The command's Transaction is never checked or applied here; the library throws when the
        ' connection has a pending local transaction that the command was not given.
        Dim c = _connection.Sqlite.CreateCommand()
        c.CommandText = sql
        For i = 0 To count - 1
            If i >= _parameters.Count Then
                c.Dispose()
                Throw New OleDbException("No value given for one or more required parameters.")
            End If
            c.Parameters.Add(New SqliteParameter("@p" & i.ToString(CultureInfo.InvariantCulture), _parameters(i).StoredValue()))
        Next
        Return c
    End Function

    ''' <summary>SELECT ... INTO: the new table takes the columns and types of the SELECT.</summary>
    Private Function SelectInto(t As Translated) As Integer
        Dim defs As New List(Of String)
        Using c = NewSqlite(t.Sql, t.ParamCount)
            Try
                Using r As New OleDbDataReader(c.ExecuteReader(), Nothing, Nothing, t)
                    For i = 0 To r.FieldCount - 1
                        defs.Add(AccessSql.Quote(r.GetName(i)) & " " & OleDbDataReader.SqlType(r.GetFieldType(i)))
                    Next
                End Using
            Catch ex As SqliteException
                Throw Failure(ex, t)
            End Try
        End Using
        Using c = NewSqlite("CREATE TABLE " & t.IntoTarget & " (" & String.Join(", ", defs) & ")", 0)
            Try
                c.ExecuteNonQuery()
            Catch ex As SqliteException
                Throw Failure(ex, New Translated() With {.Verb = "CREATE"})
            End Try
        End Using
        Using c = NewSqlite("INSERT INTO " & t.IntoTarget & " " & t.Sql, t.ParamCount)
            Try
                Return c.ExecuteNonQuery()
            Catch ex As SqliteException
                Throw Failure(ex, t)
            End Try
        End Using
    End Function

    ''' <summary>An SQLite error as the Access engine words it, where the code looks at the words.</summary>
    Friend Shared Function Failure(ex As Exception, t As Translated) As OleDbException
        Dim lines = ex.Message.Replace(vbCr, "").Split(ControlChars.Lf)
        Dim msg = lines(lines.Length - 1).Trim()
        Dim arg = If(msg.IndexOf(": ") >= 0, msg.Substring(msg.IndexOf(": ") + 2).Trim(), "")
        Dim text As String = msg
        If msg.StartsWith("no such table:") Then
            If t.Verb = "DROP" Then
                text = "Table '" & arg & "' does not exist."
            ElseIf arg.Contains("$") Then
                text = "The Microsoft Access database engine could not find the object '" & arg & "'. Make sure the object exists and that you spell its name and the path name correctly. If '" & arg & "' is not a local object, check your network connection or contact the server administrator."
            Else
                text = "The Microsoft Access database engine cannot find the input table or query '" & arg & "'. Make sure it exists and that its name is spelled correctly."
            End If
        ElseIf msg.StartsWith("no such column:") Then
            text = "No value given for one or more required parameters."
        ElseIf msg.StartsWith("no such function:") Then
            text = "Undefined function '" & arg & "' in expression."
        ElseIf msg.Contains("syntax error") OrElse msg.StartsWith("incomplete input") Then
            Select Case t.Verb
                Case "SELECT" : text = "The SELECT statement includes a reserved word or an argument name that is misspelled or missing, or the punctuation is incorrect."
                Case "INSERT" : text = "Syntax error in INSERT INTO statement."
                Case "UPDATE", "DELETE" : text = "Syntax error in " & t.Verb & " statement."
                Case "CREATE", "ALTER" : text = "Syntax error in " & t.Verb & " TABLE statement."
                Case "DROP" : text = "Syntax error in DROP TABLE or DROP INDEX."
                Case Else : text = "Invalid SQL statement; expected 'DELETE', 'INSERT', 'PROCEDURE', 'SELECT', or 'UPDATE'."
            End Select
        ElseIf msg.StartsWith("table ") AndAlso msg.EndsWith("already exists") Then
            text = "Table '" & msg.Substring(6, msg.Length - 6 - " already exists".Length).Trim(""""c) & "' already exists."
        ElseIf msg.StartsWith("duplicate column name:") Then
            text = "Field '" & arg & "' already exists in table."
        ElseIf msg.StartsWith("UNIQUE constraint failed") Then
            text = "The changes you requested to the table were not successful because they would create duplicate values in the index, primary key, or relationship."
        ElseIf msg.StartsWith("NOT NULL constraint failed:") Then
            text = "You must enter a value in the '" & arg & "' field."
        ElseIf msg.Contains("database is locked") Then
            text = "Could not update; currently locked."
        End If
        Return New OleDbException(text, ex)
    End Function

End Class

Public NotInheritable Class OleDbParameter
    Inherits DbParameter

    Private _name As String = ""
    Private _sourceColumn As String = ""

    Public Sub New()
    End Sub

    Public Sub New(name As String, value As Object)
        ParameterName = name
        Me.Value = value
    End Sub

    Public Overrides Property DbType As DbType = DbType.Object
    Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
    Public Overrides Property IsNullable As Boolean
    Public Overrides Property Size As Integer
    Public Overrides Property SourceColumnNullMapping As Boolean
    Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
    Public Overrides Property Value As Object

    Public Overrides Property ParameterName As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = If(value, "")
        End Set
    End Property

    Public Overrides Property SourceColumn As String
        Get
            Return _sourceColumn
        End Get
        Set(value As String)
            _sourceColumn = If(value, "")
        End Set
    End Property

    Public Overrides Sub ResetDbType()
        DbType = DbType.Object
    End Sub

    ''' <summary>The value as the SQLite file keeps it (dates as text, True as 1).</summary>
    Friend Function StoredValue() As Object
        Dim v = Value
        If v Is Nothing Then Throw New OleDbException("Parameter " & If(_name.Length > 0, _name, "?") & " has no default value.")
        If TypeOf v Is DBNull OrElse TypeOf v Is String OrElse TypeOf v Is Byte() Then Return v
        If TypeOf v Is DateTime Then Return AccessFunctions.DateText(CType(v, DateTime))
        If TypeOf v Is TimeSpan Then Return AccessFunctions.DateText(New DateTime(1899, 12, 30) + CType(v, TimeSpan))
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        If TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal Then Return Convert.ToDouble(v)
        If TypeOf v Is [Enum] OrElse TypeOf v Is Integer OrElse TypeOf v Is Long OrElse TypeOf v Is Short OrElse TypeOf v Is Byte OrElse
           TypeOf v Is SByte OrElse TypeOf v Is UShort OrElse TypeOf v Is UInteger OrElse TypeOf v Is ULong Then Return Convert.ToInt64(v)
        Return Convert.ToString(v, CultureInfo.CurrentCulture)
    End Function

End Class

Public NotInheritable Class OleDbParameterCollection
    Inherits DbParameterCollection

    Private ReadOnly _items As New List(Of OleDbParameter)

    Public Function AddWithValue(parameterName As String, value As Object) As OleDbParameter
        Return Add(New OleDbParameter(parameterName, value))
    End Function

    Public Overloads Function Add(value As OleDbParameter) As OleDbParameter
        _items.Add(value)
        Return value
    End Function

    Public Overloads Overrides Function Add(value As Object) As Integer
        ' A Nothing value is added as it is, where the library's collection throws
        ' ArgumentNullException.
        _items.Add(CType(value, OleDbParameter))
        Return _items.Count - 1
    End Function

    Default Public Shadows Property Item(index As Integer) As OleDbParameter
        Get
            Return _items(index)
        End Get
        Set(value As OleDbParameter)
            _items(index) = value
        End Set
    End Property

    Default Public Shadows Property Item(parameterName As String) As OleDbParameter
        Get
            ' A name not in the collection gives index -1, so the List throws
            ' ArgumentOutOfRangeException, where the library throws IndexOutOfRangeException.
            Return _items(IndexOf(parameterName))
        End Get
        Set(value As OleDbParameter)
            _items(IndexOf(parameterName)) = value
        End Set
    End Property

    Public Overrides ReadOnly Property Count As Integer
        Get
            Return _items.Count
        End Get
    End Property

    Public Overrides ReadOnly Property SyncRoot As Object
        Get
            Return _items
        End Get
    End Property

    Public Overrides Sub AddRange(values As Array)
        For Each v In values
            Add(v)
        Next
    End Sub

    Public Overrides Sub Clear()
        _items.Clear()
    End Sub

    Public Overloads Overrides Function Contains(value As Object) As Boolean
        Return _items.Contains(TryCast(value, OleDbParameter))
    End Function

    Public Overloads Overrides Function Contains(value As String) As Boolean
        Return IndexOf(value) >= 0
    End Function

    Public Overrides Sub CopyTo(array As Array, index As Integer)
        CType(_items, ICollection).CopyTo(array, index)
    End Sub

    Public Overrides Function GetEnumerator() As IEnumerator
        Return _items.GetEnumerator()
    End Function

    Protected Overloads Overrides Function GetParameter(index As Integer) As DbParameter
        Return _items(index)
    End Function

    Protected Overloads Overrides Function GetParameter(parameterName As String) As DbParameter
        Return _items(IndexOf(parameterName))
    End Function

    Public Overloads Overrides Function IndexOf(value As Object) As Integer
        Return _items.IndexOf(TryCast(value, OleDbParameter))
    End Function

    Public Overloads Overrides Function IndexOf(parameterName As String) As Integer
        Return _items.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Overrides Sub Insert(index As Integer, value As Object)
        _items.Insert(index, CType(value, OleDbParameter))
    End Sub

    Public Overrides Sub Remove(value As Object)
        _items.Remove(CType(value, OleDbParameter))
    End Sub

    Public Overloads Overrides Sub RemoveAt(index As Integer)
        _items.RemoveAt(index)
    End Sub

    Public Overloads Overrides Sub RemoveAt(parameterName As String)
        _items.RemoveAt(IndexOf(parameterName))
    End Sub

    Protected Overloads Overrides Sub SetParameter(index As Integer, value As DbParameter)
        _items(index) = CType(value, OleDbParameter)
    End Sub

    Protected Overloads Overrides Sub SetParameter(parameterName As String, value As DbParameter)
        _items(IndexOf(parameterName)) = CType(value, OleDbParameter)
    End Sub

End Class

Public NotInheritable Class OleDbDataAdapter
    Inherits DbDataAdapter

    Public Sub New()
    End Sub

    Public Sub New(selectCommand As OleDbCommand)
        Me.SelectCommand = selectCommand
    End Sub

    Public Sub New(selectCommandText As String, selectConnection As OleDbConnection)
        SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
    End Sub

    Public Sub New(selectCommandText As String, selectConnectionString As String)
        SelectCommand = New OleDbCommand(selectCommandText, New OleDbConnection(selectConnectionString))
    End Sub

    Public Shadows Property SelectCommand As OleDbCommand
        Get
            Return CType(MyBase.SelectCommand, OleDbCommand)
        End Get
        Set(value As OleDbCommand)
            MyBase.SelectCommand = value
        End Set
    End Property

    ''' <summary>Fills the table from an ADODB recordset, its fields as columns, read late-bound from its current row on.</summary>
    Public Overloads Function Fill(dataTable As DataTable, adodbRecordSet As Object) As Integer
        Dim fields = adodbRecordSet.Fields
        For i As Integer = 0 To fields.Count - 1
            ' Each new column is typed Object, where the library's Fill from a recordset types the
            ' columns from the fields.
            If Not dataTable.Columns.Contains(fields(i).Name) Then dataTable.Columns.Add(CStr(fields(i).Name), GetType(Object))
        Next
        Dim count As Integer = 0
        Do While Not adodbRecordSet.EOF
            Dim row = dataTable.NewRow()
            For i As Integer = 0 To fields.Count - 1
                row(CStr(fields(i).Name)) = If(fields(i).Value, DBNull.Value)
            Next
            dataTable.Rows.Add(row)
            count += 1
            adodbRecordSet.MoveNext()
        Loop
        Return count
    End Function

End Class
