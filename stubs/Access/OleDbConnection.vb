' Stand-in for System.Data.OleDb.OleDbConnection with the Microsoft ACE provider, which Mono does not
' implement. The OleDb* types of this library sit in the global namespace, so the add-in's
' unqualified names bind to them ahead of Imports System.Data.OleDb.
' - An Access data source (.mdb, .accdb, .prk ...) is an SQLite file opened through Mono.Data.Sqlite
'   (an empty file is an empty database); a missing file fails as Access does.
' - An "Excel 12.0" data source is the .xlsx read through ClosedXML: each [Sheet$] or [Sheet$A1:D9]
'   a query names is loaded into an in-memory SQLite table (header row = column names, column types
'   guessed from the first 8 rows), and the query runs there.
' Passwords (Jet OLEDB:Database Password) are not kept.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Common
Imports System.Globalization
Imports System.IO
Imports AccessStub
Imports ClosedXML.Excel
Imports Mono.Data.Sqlite

''' <summary>
''' Parses the connection string into a data source, a provider and Excel flags, and Open then backs
''' the connection with a SQLite connection. That connection is either the named file itself or an
''' in-memory database, into which SheetTable loads each referenced worksheet on first use from a
''' workbook cached across connections. Transactions, column lookups and schema queries all use that
''' SQLite connection, so they need Open to have run first.
''' </summary>
Public NotInheritable Class OleDbConnection
    Inherits DbConnection

    Private _connectionString As String = ""
    Private _dataSource As String = ""
    Private _provider As String = ""
    Private _isExcel As Boolean
    Private _header As Boolean = True
    Private _state As ConnectionState = ConnectionState.Closed
    Private _db As SqliteConnection
    Private _book As XLWorkbook
    Private ReadOnly _sheets As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _attached As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Sub New()
    End Sub

    Public Sub New(connectionString As String)
        Me.ConnectionString = connectionString
    End Sub

    Public Overrides Property ConnectionString As String
        Get
            Return _connectionString
        End Get
        Set(value As String)
            ' This stub accepts a new string even while the connection is open and silently skips
            ' parts without a key, where the real OleDbConnection throws InvalidOperationException
            ' while open and ArgumentException for a malformed string.
            _connectionString = If(value, "")
            _dataSource = "" : _provider = "" : _isExcel = False : _header = True
            For Each part In SplitOutside(_connectionString, ";"c)
                Dim eq = part.IndexOf("="c)
                If eq <= 0 Then Continue For
                Dim key = part.Substring(0, eq).Trim().ToLowerInvariant()
                Dim val = Unquote(part.Substring(eq + 1).Trim())
                Select Case key
                    Case "data source" : _dataSource = val
                    Case "provider" : _provider = val
                    Case "extended properties"
                        For Each p In val.Split(";"c)
                            If p.Trim().StartsWith("Excel", StringComparison.OrdinalIgnoreCase) Then _isExcel = True
                            If p.Replace(" ", "").Equals("HDR=NO", StringComparison.OrdinalIgnoreCase) Then _header = False
                        Next
                End Select
            Next
        End Set
    End Property

    Public ReadOnly Property Provider As String
        Get
            Return _provider
        End Get
    End Property

    Public Overrides ReadOnly Property Database As String
        Get
            Return ""
        End Get
    End Property

    Public Overrides ReadOnly Property DataSource As String
        Get
            Return _dataSource
        End Get
    End Property

    Public Overrides ReadOnly Property ServerVersion As String
        Get
            ' Always "12.0", even on a closed connection, where the real class reports the
            ' provider's version and throws InvalidOperationException when the connection is
            ' closed.
            Return "12.0"
        End Get
    End Property

    Public Overrides ReadOnly Property State As ConnectionState
        Get
            Return _state
        End Get
    End Property

    Friend ReadOnly Property IsExcel As Boolean
        Get
            Return _isExcel
        End Get
    End Property

    Friend ReadOnly Property Sqlite As SqliteConnection
        Get
            If _state <> ConnectionState.Open Then Throw New InvalidOperationException("The connection is closed.")
            Return _db
        End Get
    End Property

    Public Overrides Sub Open()
        If _state = ConnectionState.Open Then Throw New InvalidOperationException("The connection was not closed. The connection's current state is open.")
        If _dataSource.Length = 0 Then Throw New InvalidOperationException("The ConnectionString property has not been initialized.")
        Dim path = LocalPath(_dataSource)
        If Not File.Exists(path) Then Throw New OleDbException("Could not find file '" & _dataSource & "'.")
        AccessFunctions.Register()
        If _isExcel Then
            _book = OpenBook(path)
            _db = New SqliteConnection("Data Source=:memory:;Version=3")
            _db.Open()
        Else
            Dim b As New SqliteConnectionStringBuilder() With {.DataSource = path, .Version = 3}
            ' Write-ahead logging lets one connection write while another still reads, as Access
            ' allows; Mono's Open sets the journal mode named here.
            _db = New SqliteConnection(b.ToString() & ";Journal Mode=WAL")
            Try
                _db.Open()
                Run("SELECT count(*) FROM sqlite_master")
            Catch ex As SqliteException
                _db.Dispose() : _db = Nothing
                Throw New OleDbException("Unrecognized database format '" & _dataSource & "'.", ex)
            End Try
        End If
        _state = ConnectionState.Open
    End Sub

    Public Overrides Sub Close()
        If _db IsNot Nothing Then _db.Dispose()
        _db = Nothing : _book = Nothing
        _sheets.Clear() : _attached.Clear()
        _state = ConnectionState.Closed
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then Close()
        MyBase.Dispose(disposing)
    End Sub

    Public Overrides Sub ChangeDatabase(databaseName As String)
        ' Always throws NotSupportedException in this stub, where the real class passes the change
        ' of database to the provider of the open connection.
        Throw New NotSupportedException()
    End Sub

    Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
        ' The requested isolation level is ignored here, where the real class asks the provider
        ' for that level.
        Return BeginTransaction()
    End Function

    ' A transaction covers every command on this connection until Commit or Rollback, as in Access.
    Public Shadows Function BeginTransaction() As OleDbTransaction
        Return New OleDbTransaction(Me, Sqlite.BeginTransaction())
    End Function

    Protected Overrides Function CreateDbCommand() As DbCommand
        Return New OleDbCommand("", Me)
    End Function

    ' The last workbook read, kept while its file is unchanged: the add-in opens a connection per
    ' query. Reading cells is serialised on BookLock.
    Private Shared ReadOnly BookLock As New Object()
    Private Shared _bookKey As String
    Private Shared _lastBook As XLWorkbook

    Private Shared Function OpenBook(path As String) As XLWorkbook
        Dim info As New FileInfo(path)
        Dim key = path & "|" & info.LastWriteTimeUtc.Ticks.ToString(CultureInfo.InvariantCulture) & "|" & info.Length.ToString(CultureInfo.InvariantCulture)
        SyncLock BookLock
            If key = _bookKey Then Return _lastBook
            Try
                Using fs As New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
                    Dim ms As New MemoryStream()
                    fs.CopyTo(ms)
                    ms.Position = 0
                    _lastBook = New XLWorkbook(ms)
                    _bookKey = key
                End Using
            Catch ex As Exception
                Throw New OleDbException("External table is not in the expected format.", ex)
            End Try
            Return _lastBook
        End SyncLock
    End Function

    Private Sub Run(sql As String)
        Using c = _db.CreateCommand()
            c.CommandText = sql
            c.ExecuteNonQuery()
        End Using
    End Sub

    ' ---------------------------------------------------------------- files

    ''' <summary>The local file for a Windows path the code names: backslashes become slashes and a
    ''' name that differs only in case is found, as Windows would.</summary>
    Friend Shared Function LocalPath(p As String) As String
        If Path.DirectorySeparatorChar = "\"c OrElse String.IsNullOrEmpty(p) Then Return p
        Dim full = Path.GetFullPath(p.Replace("\"c, "/"c))
        If File.Exists(full) OrElse Directory.Exists(full) Then Return full
        Dim cur = "/"
        For Each part In full.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim nextPath = Path.Combine(cur, part)
            If Not File.Exists(nextPath) AndAlso Not Directory.Exists(nextPath) AndAlso Directory.Exists(cur) Then
                For Each e In Directory.GetFileSystemEntries(cur)
                    If String.Equals(Path.GetFileName(e), part, StringComparison.OrdinalIgnoreCase) Then nextPath = e : Exit For
                Next
            End If
            cur = nextPath
        Next
        Return cur
    End Function

    ''' <summary>Schema name of another Access file named in [;database=...].[Table].</summary>
    Friend Function AttachExternal(file As String) As String
        Dim path = LocalPath(file)
        Dim schemaName As String = Nothing
        If _attached.TryGetValue(path, schemaName) Then Return schemaName
        If Not IO.File.Exists(path) Then Throw New OleDbException("Could not find file '" & file & "'.")
        schemaName = "ext" & (_attached.Count + 1).ToString(CultureInfo.InvariantCulture)
        Using c = _db.CreateCommand()
            c.CommandText = "ATTACH DATABASE @f AS " & schemaName
            c.Parameters.Add(New SqliteParameter("@f", path))
            c.ExecuteNonQuery()
        End Using
        _attached(path) = schemaName
        Return schemaName
    End Function

    ''' <summary>Column names and OLE DB type numbers of a table, named as SQLite names it
    ''' ("T" or ext1."T"); empty when there is no such table.</summary>
    Friend Function ColumnCodes(sqlTable As String) As List(Of KeyValuePair(Of String, Integer))
        Dim list As New List(Of KeyValuePair(Of String, Integer))
        Dim dot = sqlTable.IndexOf("."c)
        Dim pragma = If(Not sqlTable.StartsWith("""") AndAlso dot > 0,
                        "PRAGMA " & sqlTable.Substring(0, dot) & ".table_info(" & sqlTable.Substring(dot + 1) & ")",
                        "PRAGMA table_info(" & sqlTable & ")")
        Using c = _db.CreateCommand()
            c.CommandText = pragma
            Using r = c.ExecuteReader()
                While r.Read()
                    list.Add(New KeyValuePair(Of String, Integer)(Convert.ToString(r("name")), OleDbDataReader.TypeCode(Convert.ToString(r("type")))))
                End While
            End Using
        End Using
        Return list
    End Function

    ' ---------------------------------------------------------------- Excel sheets

    ''' <summary>The SQLite table for a sheet reference (Sheet1$, 'My Sheet$', Sheet1$A1:C9), loading
    ''' it on first use; Nothing when the name is no sheet of the workbook.</summary>
    Friend Function SheetTable(name As String) As String
        If Not _isExcel OrElse _book Is Nothing Then Return Nothing
        Dim dollar = name.LastIndexOf("$"c)
        If dollar < 0 Then Return Nothing
        Dim sheetName = name.Substring(0, dollar).Trim("'"c)
        Dim range = name.Substring(dollar + 1).Trim("'"c).ToUpperInvariant()
        SyncLock BookLock
            Return SheetTableLocked(sheetName, range)
        End SyncLock
    End Function

    Private Function SheetTableLocked(sheetName As String, range As String) As String
        Dim ws As IXLWorksheet = Nothing
        For Each w In _book.Worksheets
            If String.Equals(w.Name, sheetName, StringComparison.OrdinalIgnoreCase) Then ws = w : Exit For
        Next
        If ws Is Nothing Then Return Nothing
        Dim key = ws.Name & "$" & range
        Dim table As String = Nothing
        If _sheets.TryGetValue(key, table) Then Return table
        table = AccessSql.Quote(key)
        LoadSheet(ws, range, table)
        _sheets(key) = table
        Return table
    End Function

    Private Enum CellKind
        Blank
        Number
        Text
        [Date]
        Bool
    End Enum

    Private Shared Function KindOf(v As XLCellValue) As CellKind
        Select Case v.Type
            Case XLDataType.Number : Return CellKind.Number
            Case XLDataType.Text : Return If(v.GetText().Length = 0, CellKind.Blank, CellKind.Text)
            Case XLDataType.DateTime, XLDataType.TimeSpan : Return CellKind.Date
            Case XLDataType.Boolean : Return CellKind.Bool
            Case Else : Return CellKind.Blank
        End Select
    End Function

    Private Sub LoadSheet(ws As IXLWorksheet, range As String, table As String)
        Dim rng As IXLRange = Nothing
        If range.Length > 0 Then
            rng = ws.Range(range)
        ElseIf ws.LastRowUsed() IsNot Nothing Then
            rng = ws.Range(ws.FirstRowUsed().RowNumber(), ws.FirstColumnUsed().ColumnNumber(), ws.LastRowUsed().RowNumber(), ws.LastColumnUsed().ColumnNumber())
        End If
        Dim rows = If(rng Is Nothing, 0, rng.RowCount())
        Dim cols = If(rng Is Nothing, 1, rng.ColumnCount())
        Dim values(rows - 1, cols - 1) As XLCellValue
        If rng IsNot Nothing Then
            Dim top = rng.RangeAddress.FirstAddress.RowNumber, left = rng.RangeAddress.FirstAddress.ColumnNumber
            For r = 0 To rows - 1
                For c = 0 To cols - 1
                    values(r, c) = ws.Cell(top + r, left + c).Value
                Next
            Next
        End If
        Dim firstData = If(_header, 1, 0)
        ' Column names: the header row with "." as "#", F1, F2 ... where it is empty or absent.
        Dim names As New List(Of String)
        Dim seen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For c = 0 To cols - 1
            Dim name = ""
            If _header AndAlso rows > 0 Then
                Dim h = values(0, c)
                Select Case h.Type
                    Case XLDataType.Text : name = h.GetText()
                    Case XLDataType.Number : name = h.GetNumber().ToString(CultureInfo.InvariantCulture)
                    Case XLDataType.Blank, XLDataType.Error : name = ""
                    Case Else : name = h.ToString()
                End Select
                name = name.Replace("."c, "#"c)
            End If
            If name.Length = 0 Then name = "F" & (c + 1).ToString(CultureInfo.InvariantCulture)
            Dim unique = name
            Dim k = 1
            While seen.Contains(unique)
                unique = name & k.ToString(CultureInfo.InvariantCulture)
                k += 1
            End While
            seen.Add(unique)
            names.Add(unique)
        Next
        ' Column types: the kind most of the first 8 data rows hold (text on a tie or none).
        Dim kinds(cols - 1) As CellKind
        For c = 0 To cols - 1
            Dim counts(4) As Integer
            For r = firstData To Math.Min(rows - 1, firstData + 7)
                counts(KindOf(values(r, c))) += 1
            Next
            kinds(c) = CellKind.Text
            Dim best = counts(CellKind.Text)
            For Each kd In {CellKind.Number, CellKind.Date, CellKind.Bool}
                If counts(kd) > best Then best = counts(kd) : kinds(c) = kd
            Next
        Next
        Dim defs As New List(Of String)
        For c = 0 To cols - 1
            Dim typ = "TEXT COLLATE NOCASE"
            Select Case kinds(c)
                Case CellKind.Number : typ = "DOUBLE"
                Case CellKind.Date : typ = "DATETIME"
                Case CellKind.Bool : typ = "YESNO"
            End Select
            defs.Add(AccessSql.Quote(names(c)) & " " & typ)
        Next
        Run("CREATE TABLE " & table & " (" & String.Join(", ", defs) & ")")
        Using tx = _db.BeginTransaction(), cmd = _db.CreateCommand()
            Dim marks As New List(Of String)
            For c = 0 To cols - 1
                marks.Add("@c" & c.ToString(CultureInfo.InvariantCulture))
                cmd.Parameters.Add(New SqliteParameter(marks(c)))
            Next
            cmd.CommandText = "INSERT INTO " & table & " VALUES (" & String.Join(", ", marks) & ")"
            For r = firstData To rows - 1
                For c = 0 To cols - 1
                    cmd.Parameters(c).Value = CellValue(values(r, c), kinds(c))
                Next
                cmd.ExecuteNonQuery()
            Next
            tx.Commit()
        End Using
    End Sub

    ''' <summary>A cell's value as the column's type holds it; what does not fit is Null.</summary>
    Private Shared Function CellValue(v As XLCellValue, kind As CellKind) As Object
        Dim own = KindOf(v)
        If own = CellKind.Blank Then Return DBNull.Value
        Select Case kind
            Case CellKind.Text
                Select Case own
                    Case CellKind.Text : Return v.GetText()
                    Case CellKind.Number : Return v.GetNumber().ToString(CultureInfo.InvariantCulture)
                    Case CellKind.Bool : Return If(v.GetBoolean(), "TRUE", "FALSE")
                    Case Else : Return v.ToString()
                End Select
            Case CellKind.Number
                Select Case own
                    Case CellKind.Number : Return v.GetNumber()
                    Case CellKind.Date : Return If(v.Type = XLDataType.DateTime, v.GetDateTime().ToOADate(), v.GetTimeSpan().TotalDays)
                    Case CellKind.Bool : Return If(v.GetBoolean(), -1.0, 0.0)
                    Case Else
                        Dim d As Double
                        If Double.TryParse(v.GetText(), NumberStyles.Any, CultureInfo.CurrentCulture, d) Then Return d
                        Return DBNull.Value
                End Select
            Case CellKind.Date
                Select Case own
                    Case CellKind.Date : Return AccessFunctions.DateText(If(v.Type = XLDataType.DateTime, v.GetDateTime(), DateTime.FromOADate(v.GetTimeSpan().TotalDays)))
                    Case CellKind.Number
                        Dim n = v.GetNumber()
                        If n > -657435 AndAlso n < 2958466 Then Return AccessFunctions.DateText(DateTime.FromOADate(n))
                        Return DBNull.Value
                    Case CellKind.Text
                        Dim d = AccessFunctions.ToDate(v.GetText())
                        If d.HasValue Then Return AccessFunctions.DateText(d.Value)
                        Return DBNull.Value
                    Case Else : Return DBNull.Value
                End Select
            Case Else
                Select Case own
                    Case CellKind.Bool : Return If(v.GetBoolean(), 1, 0)
                    Case CellKind.Number : Return If(v.GetNumber() <> 0, 1, 0)
                    Case Else : Return DBNull.Value
                End Select
        End Select
    End Function

    ' ---------------------------------------------------------------- schema

    ''' <summary>Tables: TABLE_NAME, TABLE_TYPE (restrictions catalog, schema, table, type).
    ''' Columns: TABLE_NAME, COLUMN_NAME, ORDINAL_POSITION, DATA_TYPE (restrictions catalog, schema,
    ''' table, column). Sheets are named as the Excel driver names them: Sheet1$, 'My Sheet$'.</summary>
    Public Function GetOleDbSchemaTable(schema As Guid, restrictions As Object()) As DataTable
        If _state <> ConnectionState.Open Then Throw New InvalidOperationException("The connection is closed.")
        Dim want As Func(Of Integer, String) = Function(i) If(restrictions IsNot Nothing AndAlso i < restrictions.Length AndAlso restrictions(i) IsNot Nothing AndAlso Not TypeOf restrictions(i) Is DBNull, CStr(restrictions(i)), Nothing)
        Dim tables As New List(Of String())    ' name as listed, SQLite table, type
        If _isExcel Then
            SyncLock BookLock
                For Each ws In _book.Worksheets
                    Dim listed = ws.Name & "$"
                    If Not System.Text.RegularExpressions.Regex.IsMatch(ws.Name, "^[A-Za-z_][A-Za-z0-9_]*$") Then listed = "'" & listed & "'"
                    tables.Add({listed, Nothing, "TABLE"})
                Next
            End SyncLock
        Else
            Using c = _db.CreateCommand()
                c.CommandText = "SELECT name, type FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite!_%' ESCAPE '!'"
                Using r = c.ExecuteReader()
                    While r.Read()
                        tables.Add({r.GetString(0), AccessSql.Quote(r.GetString(0)), If(r.GetString(1) = "view", "VIEW", "TABLE")})
                    End While
                End Using
            End Using
        End If
        tables.Sort(Function(a, b) String.Compare(a(0), b(0), StringComparison.OrdinalIgnoreCase))
        Dim dt As New DataTable(If(schema = OleDbSchemaGuid.Columns, "Columns", "Tables"))
        For Each col In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME"}
            dt.Columns.Add(col, GetType(String))
        Next
        Dim tableFilter = want(2)
        If tableFilter IsNot Nothing AndAlso _isExcel Then tableFilter = tableFilter.Trim("'"c)
        If schema = OleDbSchemaGuid.Tables Then
            dt.Columns.Add("TABLE_TYPE", GetType(String))
            For Each t In tables
                If tableFilter IsNot Nothing AndAlso Not String.Equals(t(0).Trim("'"c), tableFilter, StringComparison.OrdinalIgnoreCase) Then Continue For
                If want(3) IsNot Nothing AndAlso Not String.Equals(t(2), want(3), StringComparison.OrdinalIgnoreCase) Then Continue For
                dt.Rows.Add(Nothing, Nothing, t(0), t(2))
            Next
        ElseIf schema = OleDbSchemaGuid.Columns Then
            dt.Columns.Add("COLUMN_NAME", GetType(String))
            dt.Columns.Add("ORDINAL_POSITION", GetType(Long))
            dt.Columns.Add("IS_NULLABLE", GetType(Boolean))
            dt.Columns.Add("DATA_TYPE", GetType(Integer))
            For Each t In tables
                If tableFilter IsNot Nothing AndAlso Not String.Equals(t(0).Trim("'"c), tableFilter, StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim sqlName = If(t(1), SheetTable(t(0)))
                Using c = _db.CreateCommand()
                    c.CommandText = "PRAGMA table_info(" & sqlName & ")"
                    Using r = c.ExecuteReader()
                        While r.Read()
                            Dim colName = Convert.ToString(r("name"))
                            If want(3) IsNot Nothing AndAlso Not String.Equals(colName, want(3), StringComparison.OrdinalIgnoreCase) Then Continue While
                            dt.Rows.Add(Nothing, Nothing, t(0), colName, Convert.ToInt64(r("cid")) + 1, Convert.ToInt64(r("notnull")) = 0 AndAlso Convert.ToInt64(r("pk")) = 0, OleDbDataReader.TypeCode(Convert.ToString(r("type"))))
                        End While
                    End Using
                End Using
            Next
        Else
            ' Only the Tables and Columns rowsets are served, each with a reduced set of columns,
            ' where the real class returns any rowset the provider supports, with its full
            ' columns.
            Throw New ArgumentException("The schema rowset is not supported.")
        End If
        Return dt
    End Function

    ' ---------------------------------------------------------------- connection string

    Private Shared Function SplitOutside(s As String, sep As Char) As List(Of String)
        Dim parts As New List(Of String)
        Dim quote As Char = Nothing
        Dim start = 0
        For i = 0 To s.Length - 1
            Dim c = s(i)
            If quote <> Nothing Then
                If c = quote Then quote = Nothing
            ElseIf (c = """"c OrElse c = "'"c) AndAlso s.Substring(start, i - start).Trim().EndsWith("=") Then
                quote = c
            ElseIf c = sep Then
                parts.Add(s.Substring(start, i - start)) : start = i + 1
            End If
        Next
        parts.Add(s.Substring(start))
        Return parts
    End Function

    Private Shared Function Unquote(v As String) As String
        If v.Length >= 2 AndAlso (v(0) = """"c OrElse v(0) = "'"c) AndAlso v(v.Length - 1) = v(0) Then Return v.Substring(1, v.Length - 2)
        Return v
    End Function

End Class

' Stand-in for System.Data.OleDb.OleDbTransaction: the SQLite transaction of the connection.
Public NotInheritable Class OleDbTransaction
    Inherits DbTransaction

    Private ReadOnly _connection As OleDbConnection
    Private ReadOnly _inner As SqliteTransaction

    Friend Sub New(connection As OleDbConnection, inner As SqliteTransaction)
        _connection = connection
        _inner = inner
    End Sub

    Protected Overrides ReadOnly Property DbConnection As DbConnection
        Get
            Return _connection
        End Get
    End Property

    Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
        Get
            Return _inner.IsolationLevel
        End Get
    End Property

    Public Overrides Sub Commit()
        _inner.Commit()
    End Sub

    Public Overrides Sub Rollback()
        _inner.Rollback()
    End Sub
End Class
