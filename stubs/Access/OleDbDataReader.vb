' Stand-in for System.Data.OleDb.OleDbDataReader (ACE provider, see OleDbConnection.vb): reads an
' SQLite result and gives each column the .NET type Access gives its field type (Long as Integer,
' YesNo as Boolean, dates stored as text as Date ...). A computed column has no declared type; it
' takes the type of its first non-null value, and text in the 'yyyy-MM-dd HH:mm:ss' form a date.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Common
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports AccessStub
Imports Mono.Data.Sqlite

Public NotInheritable Class OleDbDataReader
    Inherits DbDataReader

    Private Const Undeclared As Integer = -1
    Private Shared ReadOnly DateForm As New Regex("^\d{4}-\d{2}-\d{2} \d{2}:\d{2}:\d{2}$")

    Private ReadOnly _inner As SqliteDataReader
    Private ReadOnly _command As SqliteCommand
    Private ReadOnly _closeConnection As OleDbConnection
    Private ReadOnly _statement As Translated
    Private ReadOnly _codes As Integer()
    Private ReadOnly _types As Type()
    Private ReadOnly _ahead As New Queue(Of Object())
    Private _current As Object()
    Private _innerDone As Boolean
    Private _closed As Boolean

    Friend Sub New(inner As SqliteDataReader, command As SqliteCommand, closeConnection As OleDbConnection, statement As Translated)
        _inner = inner
        _command = command
        _closeConnection = closeConnection
        _statement = statement
        Dim n = inner.FieldCount
        ReDim _codes(n - 1)
        ReDim _types(n - 1)
        For i = 0 To n - 1
            Dim decl = inner.GetDataTypeName(i)
            _codes(i) = If(String.IsNullOrEmpty(decl), Undeclared, TypeCode(decl))
            If _codes(i) <> Undeclared Then _types(i) = ClrType(_codes(i))
        Next
    End Sub

    ' ---------------------------------------------------------------- types

    ''' <summary>The OLE DB type number of a declared Access/SQLite column type.</summary>
    Friend Shared Function TypeCode(decl As String) As Integer
        Dim d = decl.ToUpperInvariant()
        If d.Contains("CHAR") OrElse d.Contains("TEXT") OrElse d.Contains("MEMO") OrElse d.Contains("STRING") OrElse d.Contains("NOTE") OrElse d.Contains("CLOB") Then Return 130
        If d.Contains("YESNO") OrElse d.Contains("BIT") OrElse d.Contains("BOOL") OrElse d.Contains("LOGICAL") Then Return 11
        If d.Contains("DATE") OrElse d.Contains("TIME") Then Return 7
        If d.Contains("CURRENCY") OrElse d.Contains("MONEY") Then Return 6
        If d.Contains("DECIMAL") OrElse d.Contains("NUMERIC") Then Return 131
        If d.Contains("SHORT") OrElse d.Contains("SMALLINT") Then Return 2
        If d.Contains("BYTE") OrElse d.Contains("TINYINT") Then Return 17
        If d.Contains("INT") OrElse d.Contains("LONG") OrElse d.Contains("COUNTER") OrElse d.Contains("AUTOINCREMENT") Then Return If(d.Contains("BINARY"), 128, 3)
        If d.Contains("SINGLE") Then Return 4
        If d.Contains("DOUBLE") OrElse d.Contains("FLOAT") OrElse d.Contains("REAL") OrElse d.Contains("NUMBER") Then Return 5
        If d.Contains("BLOB") OrElse d.Contains("BINARY") OrElse d.Contains("IMAGE") OrElse d.Contains("OLE") Then Return 128
        If d.Contains("GUID") Then Return 72
        Return 130
    End Function

    Private Shared Function ClrType(code As Integer) As Type
        Select Case code
            Case 11 : Return GetType(Boolean)
            Case 7 : Return GetType(DateTime)
            Case 6, 131 : Return GetType(Decimal)
            Case 2 : Return GetType(Short)
            Case 17 : Return GetType(Byte)
            Case 3 : Return GetType(Integer)
            Case 4 : Return GetType(Single)
            Case 5 : Return GetType(Double)
            Case 128 : Return GetType(Byte())
            ' A GUID column (code 72) falls into this case and comes back as String, so
            ' GetDataTypeName also reports it as DBTYPE_WVARCHAR. The real OleDbDataReader hands
            ' GUID fields out as System.Guid.
            Case Else : Return GetType(String)
        End Select
    End Function

    ''' <summary>The Access DDL type a SELECT ... INTO column of this .NET type gets.</summary>
    Friend Shared Function SqlType(t As Type) As String
        If t Is GetType(Double) Then Return "DOUBLE"
        If t Is GetType(Integer) OrElse t Is GetType(Long) Then Return "INTEGER"
        If t Is GetType(Short) Then Return "SHORT"
        If t Is GetType(Byte) Then Return "BYTE"
        If t Is GetType(Single) Then Return "SINGLE"
        If t Is GetType(Decimal) Then Return "CURRENCY"
        If t Is GetType(DateTime) Then Return "DATETIME"
        If t Is GetType(Boolean) Then Return "YESNO"
        If t Is GetType(Byte()) Then Return "LONGBINARY"
        Return "TEXT COLLATE NOCASE"
    End Function

    ''' <summary>Column i of the inner reader's current row, as the column's type holds it.</summary>
    Private Function Fetch(i As Integer) As Object
        If _inner.IsDBNull(i) Then Return DBNull.Value
        Dim code = _codes(i)
        If code = 7 Then
            ' Dates are text; a number counts days from 30 Dec 1899.
            Dim d As DateTime?
            Try
                d = AccessFunctions.ToDate(_inner.GetString(i))
            Catch ex As Exception
                Try
                    d = AccessFunctions.ToDate(_inner.GetDouble(i))
                Catch ex2 As Exception
                    d = Nothing
                End Try
            End Try
            Return If(d.HasValue, CObj(d.Value), DBNull.Value)
        End If
        Dim v As Object
        Try
            v = _inner.GetValue(i)
        Catch ex As Exception
            Return DBNull.Value
        End Try
        If code = Undeclared Then Return v
        Return Coerce(v, _types(i))
    End Function

    Private Shared Function Coerce(v As Object, t As Type) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull OrElse v.GetType() Is t Then Return v
        Try
            If t Is GetType(DateTime) Then
                Dim d = AccessFunctions.ToDate(v)
                Return If(d.HasValue, CObj(d.Value), DBNull.Value)
            End If
            If t Is GetType(String) Then
                If TypeOf v Is Double Then Return CDbl(v).ToString(CultureInfo.CurrentCulture)
                Return Convert.ToString(v, CultureInfo.CurrentCulture)
            End If
            If t Is GetType(Boolean) AndAlso TypeOf v Is String Then
                Dim n = AccessFunctions.ToNum(v)
                Return If(n.HasValue, CObj(n.Value <> 0), DBNull.Value)
            End If
            If TypeOf v Is String AndAlso t IsNot GetType(Byte()) Then
                Dim n = AccessFunctions.ToNum(v)
                If Not n.HasValue Then Return DBNull.Value
                v = n.Value
            End If
            Return Convert.ChangeType(v, t, CultureInfo.InvariantCulture)
        Catch ex As Exception
            Return DBNull.Value
        End Try
    End Function

    Private Function FetchRow() As Object()
        If _innerDone Then Return Nothing
        Dim ok As Boolean
        Try
            ok = _inner.Read()
        Catch ex As SqliteException
            Throw OleDbCommand.Failure(ex, _statement)
        End Try
        If Not ok Then _innerDone = True : Return Nothing
        Dim row(_codes.Length - 1) As Object
        For i = 0 To row.Length - 1
            row(i) = Fetch(i)
        Next
        Return row
    End Function

    ''' <summary>Resolves the type of a computed column from its first non-null value, reading
    ''' ahead as far as needed.</summary>
    Private Sub Resolve(i As Integer)
        If _types(i) IsNot Nothing Then Return
        Dim found As Object = Nothing
        If _current IsNot Nothing AndAlso Not TypeOf _current(i) Is DBNull Then found = _current(i)
        If found Is Nothing Then
            For Each row In _ahead
                If Not TypeOf row(i) Is DBNull Then found = row(i) : Exit For
            Next
        End If
        While found Is Nothing
            Dim row = FetchRow()
            If row Is Nothing Then Exit While
            _ahead.Enqueue(row)
            If Not TypeOf row(i) Is DBNull Then found = row(i)
        End While
        If TypeOf found Is Long OrElse TypeOf found Is Double Then
            _types(i) = GetType(Double)
        ElseIf TypeOf found Is Byte() Then
            _types(i) = GetType(Byte())
        ElseIf TypeOf found Is String AndAlso DateForm.IsMatch(CStr(found)) Then
            _types(i) = GetType(DateTime)
        Else
            _types(i) = GetType(String)
        End If
    End Sub

    ' ---------------------------------------------------------------- DbDataReader

    Public Overrides Function Read() As Boolean
        If _closed Then Throw New InvalidOperationException("Invalid attempt to call Read when reader is closed.")
        If _ahead.Count > 0 Then
            _current = _ahead.Dequeue()
        Else
            _current = FetchRow()
        End If
        Return _current IsNot Nothing
    End Function

    Public Overrides Function GetValue(ordinal As Integer) As Object
        If _current Is Nothing Then Throw New InvalidOperationException("No data exists for the row/column.")
        Dim v = _current(ordinal)
        If _codes(ordinal) = Undeclared AndAlso _types(ordinal) IsNot Nothing Then Return Coerce(v, _types(ordinal))
        Return v
    End Function

    Public Overrides Function GetValues(values As Object()) As Integer
        Dim n = Math.Min(values.Length, FieldCount)
        For i = 0 To n - 1
            values(i) = GetValue(i)
        Next
        Return n
    End Function

    Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
        Get
            Return GetValue(ordinal)
        End Get
    End Property

    Default Public Overrides ReadOnly Property Item(name As String) As Object
        Get
            Return GetValue(GetOrdinal(name))
        End Get
    End Property

    Public Overrides ReadOnly Property FieldCount As Integer
        Get
            Return _codes.Length
        End Get
    End Property

    Public Overrides Function GetName(ordinal As Integer) As String
        Return _inner.GetName(ordinal)
    End Function

    Public Overrides Function GetOrdinal(name As String) As Integer
        For i = 0 To FieldCount - 1
            If String.Equals(GetName(i), name, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Throw New IndexOutOfRangeException(name)
    End Function

    Public Overrides Function GetFieldType(ordinal As Integer) As Type
        Resolve(ordinal)
        Return _types(ordinal)
    End Function

    Public Overrides Function GetDataTypeName(ordinal As Integer) As String
        Dim t = GetFieldType(ordinal)
        Select Case Type.GetTypeCode(t)
            Case System.TypeCode.String : Return "DBTYPE_WVARCHAR"
            Case System.TypeCode.Double : Return "DBTYPE_R8"
            Case System.TypeCode.Int32 : Return "DBTYPE_I4"
            Case System.TypeCode.Int16 : Return "DBTYPE_I2"
            Case System.TypeCode.Byte : Return "DBTYPE_UI1"
            Case System.TypeCode.Single : Return "DBTYPE_R4"
            Case System.TypeCode.Decimal : Return "DBTYPE_CY"
            Case System.TypeCode.DateTime : Return "DBTYPE_DATE"
            Case System.TypeCode.Boolean : Return "DBTYPE_BOOL"
            Case Else : Return "DBTYPE_BINARY"
        End Select
    End Function

    Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
        Return TypeOf GetValue(ordinal) Is DBNull
    End Function

    ''' <summary>
    ''' This getter and the typed getters below it convert through Convert or CStr, so a string or a
    ''' value of another numeric type is changed into the requested type. The real OleDbDataReader
    ''' does no such conversion and throws InvalidCastException when the stored value is not already
    ''' of that type.
    ''' </summary>
    Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
        Return Convert.ToBoolean(GetValue(ordinal))
    End Function

    Public Overrides Function GetByte(ordinal As Integer) As Byte
        Return Convert.ToByte(GetValue(ordinal))
    End Function

    Public Overrides Function GetChar(ordinal As Integer) As Char
        Return Convert.ToChar(GetValue(ordinal))
    End Function

    Public Overrides Function GetDateTime(ordinal As Integer) As DateTime
        Return Convert.ToDateTime(GetValue(ordinal))
    End Function

    Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
        Return Convert.ToDecimal(GetValue(ordinal))
    End Function

    Public Overrides Function GetDouble(ordinal As Integer) As Double
        Return Convert.ToDouble(GetValue(ordinal))
    End Function

    Public Overrides Function GetFloat(ordinal As Integer) As Single
        Return Convert.ToSingle(GetValue(ordinal))
    End Function

    Public Overrides Function GetGuid(ordinal As Integer) As Guid
        Return New Guid(Convert.ToString(GetValue(ordinal)))
    End Function

    Public Overrides Function GetInt16(ordinal As Integer) As Short
        Return Convert.ToInt16(GetValue(ordinal))
    End Function

    Public Overrides Function GetInt32(ordinal As Integer) As Integer
        Return Convert.ToInt32(GetValue(ordinal))
    End Function

    Public Overrides Function GetInt64(ordinal As Integer) As Long
        Return Convert.ToInt64(GetValue(ordinal))
    End Function

    Public Overrides Function GetString(ordinal As Integer) As String
        Return CStr(GetValue(ordinal))
    End Function

    Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer As Byte(), bufferOffset As Integer, length As Integer) As Long
        Dim data = CType(GetValue(ordinal), Byte())
        If buffer Is Nothing Then Return data.Length
        Dim n = CInt(Math.Max(0, Math.Min(length, data.Length - dataOffset)))
        Array.Copy(data, dataOffset, buffer, bufferOffset, n)
        Return n
    End Function

    Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer As Char(), bufferOffset As Integer, length As Integer) As Long
        Dim data = GetString(ordinal)
        If buffer Is Nothing Then Return data.Length
        Dim n = CInt(Math.Max(0, Math.Min(length, data.Length - dataOffset)))
        data.CopyTo(CInt(dataOffset), buffer, bufferOffset, n)
        Return n
    End Function

    Public Overrides Function GetEnumerator() As IEnumerator
        Return New DbEnumerator(Me)
    End Function

    Public Overrides Function GetSchemaTable() As DataTable
        ' Only ten schema columns are built here. ColumnSize is fixed at -1, AllowDBNull is always
        ' True, and the key, unique, long, read-only and autoincrement flags are always False. The
        ' real reader's schema table carries more columns, such as precision, scale and base table
        ' and column names, filled from the provider's metadata.
        Dim dt As New DataTable("SchemaTable")
        dt.Columns.Add("ColumnName", GetType(String))
        dt.Columns.Add("ColumnOrdinal", GetType(Integer))
        dt.Columns.Add("ColumnSize", GetType(Integer))
        dt.Columns.Add("DataType", GetType(Type))
        dt.Columns.Add("AllowDBNull", GetType(Boolean))
        dt.Columns.Add("IsKey", GetType(Boolean))
        dt.Columns.Add("IsUnique", GetType(Boolean))
        dt.Columns.Add("IsLong", GetType(Boolean))
        dt.Columns.Add("IsReadOnly", GetType(Boolean))
        dt.Columns.Add("IsAutoIncrement", GetType(Boolean))
        For i = 0 To FieldCount - 1
            dt.Rows.Add(GetName(i), i, -1, GetFieldType(i), True, False, False, False, False, False)
        Next
        Return dt
    End Function

    Public Overrides Function NextResult() As Boolean
        ' This always returns False, so no further result set is ever reached. The real NextResult
        ' advances to the next result of a batch when the provider returns one.
        Return False
    End Function

    Public Overrides ReadOnly Property Depth As Integer
        Get
            Return 0
        End Get
    End Property

    Public Overrides ReadOnly Property HasRows As Boolean
        Get
            If _current IsNot Nothing OrElse _ahead.Count > 0 Then Return True
            Dim row = FetchRow()
            If row Is Nothing Then Return False
            _ahead.Enqueue(row)
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property IsClosed As Boolean
        Get
            Return _closed
        End Get
    End Property

    Public Overrides ReadOnly Property RecordsAffected As Integer
        Get
            Return _inner.RecordsAffected
        End Get
    End Property

    Public Overrides Sub Close()
        If _closed Then Return
        _closed = True
        _inner.Close()
        If _command IsNot Nothing Then _command.Dispose()
        If _closeConnection IsNot Nothing Then _closeConnection.Close()
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then Close()
        MyBase.Dispose(disposing)
    End Sub

End Class
