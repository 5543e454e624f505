' Stand-in for Excel's Sort/SortFields, AutoFilter, QueryTables/QueryTable and WorksheetFunction
' objects (Microsoft.Office.Interop.Excel). A query table's Refresh writes its source's header and
' rows at its destination: an ADODB recordset read late-bound, or an "ODBC;..." connection string
' with Sql/CommandText run through System.Data.Odbc.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Reflection
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Public Class Sort
        Private ReadOnly ws As Worksheet
        Private ReadOnly bound As Func(Of Area?)
        Private rangeSet As Range
        Private ReadOnly _fields As SortFields

        Friend Sub New(ws As Worksheet, bound As Func(Of Area?), Optional defaultHeader As Integer = XlYesNoGuess.xlNo)
            Me.ws = ws
            Me.bound = bound
            _fields = New SortFields()
            Header = defaultHeader
        End Sub

        Public ReadOnly Property SortFields As SortFields
            Get
                Return _fields
            End Get
        End Property

        Public ReadOnly Property Rng As Range
            Get
                Return rangeSet
            End Get
        End Property

        Public Property Header As Object
        Public Property MatchCase As Object = False
        ''' <summary>
        ''' Orientation is stored but never read by Apply, which always builds its keys from columns
        ''' and sorts rows; Excel sorts columns left to right when Orientation is xlSortRows.
        ''' </summary>
        Public Property Orientation As Object = XlSortOrientation.xlSortColumns
        Public Property SortMethod As Object = XlSortMethod.xlPinYin

        Public Sub SetRange(Rng As Object)
            rangeSet = CType(Rng, Range)
        End Sub

        ''' <summary>Sorts the set range (or the filter/query table range) by the sort fields.</summary>
        Public Sub Apply()
            Dim a As Area?
            Dim target As Worksheet = ws
            If rangeSet IsNot Nothing Then
                a = rangeSet.FA
                target = rangeSet.Ws
            ElseIf bound IsNot Nothing Then
                a = bound()
            End If
            If a Is Nothing AndAlso _fields.Items.Count > 0 Then
                Dim k = _fields.Items(0).Key
                target = k.Ws
                a = New Range(k.Ws, k.FA).CurrentRegion.FA
            End If
            If a Is Nothing Then Throw ComException("The sort reference is not valid.")
            Dim keys = _fields.Items.Select(Function(f) New SortKey With {.Column = f.Key.FA.C1, .Descending = CInt(f.Order) = XlSortOrder.xlDescending}).ToList()
            Range.SortArea(target, a.Value, keys, CInt(Header), CBool(MatchCase))
        End Sub
    End Class

    Public Class SortFields
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of SortField)

        Public Function Add(Key As Object, Optional SortOn As Object = Nothing, Optional Order As Object = Nothing, Optional CustomOrder As Object = Nothing, Optional DataOption As Object = Nothing) As SortField
            ' CustomOrder is accepted but dropped, and Apply never reads SortOn or DataOption, so
            ' a custom list order or a sort by colour has no effect here, unlike Excel.
            Dim f As New SortField With {.Key = CType(Key, Range), .SortOn = If(IsMissing(SortOn), 0, SortOn), .Order = If(IsMissing(Order), XlSortOrder.xlAscending, Order), .DataOption = If(IsMissing(DataOption), 0, DataOption)}
            Items.Add(f)
            Return f
        End Function

        Public Sub Clear()
            Items.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class SortField
        Friend Key As Range
        Public Property SortOn As Object
        Public Property Order As Object
        Public Property DataOption As Object
        ''' <summary>
        ''' Delete has an empty body, so the field stays in SortFields and still takes part in
        ''' Apply, unlike Excel, where Delete removes the sort field.
        ''' </summary>
        Public Sub Delete()
        End Sub
    End Class

    ''' <summary>A sheet's auto filter (its range, sort and ShowAllData).</summary>
    Public Class AutoFilter
        Private ReadOnly ws As Worksheet
        Friend Sub New(ws As Worksheet)
            Me.ws = ws
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return New Range(ws, ws.FilterArea.Value)
            End Get
        End Property

        Public ReadOnly Property FilterMode As Boolean
            Get
                Return ws.FilterMode
            End Get
        End Property

        Public ReadOnly Property Sort As Sort
            Get
                If ws.FilterSort Is Nothing Then ws.FilterSort = New Sort(ws, Function() ws.FilterArea, XlYesNoGuess.xlYes)
                Return ws.FilterSort
            End Get
        End Property

        Public Sub ShowAllData()
            ws.ShowAllData()
        End Sub

        Public Sub ApplyFilter()
            ws.ApplyFilter()
        End Sub
    End Class

    <DefaultMember("Item")>
    Public Class QueryTables
        Implements IEnumerable
        Private ReadOnly ws As Worksheet
        Friend Sub New(ws As Worksheet)
            Me.ws = ws
        End Sub

        Public Function Add(Connection As Object, Destination As Range, Optional Sql As Object = Nothing) As QueryTable
            Dim qt As New QueryTable(Destination.Ws, Connection, Destination, Sql)
            Destination.Ws.QueryTableList.Add(qt)
            Return qt
        End Function

        Default Public ReadOnly Property Item(Index As Object) As QueryTable
            Get
                ' A name that matches no query table makes First throw InvalidOperationException
                ' here, where Excel raises a COM error.
                If TypeOf Index Is String Then Return ws.QueryTableList.First(Function(q) String.Equals(q.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Return ws.QueryTableList(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return ws.QueryTableList.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return ws.QueryTableList.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class _QueryTable
        Friend ReadOnly Ws As Worksheet
        Private ResultArea As Area?
        Private _sort As Sort

        Friend Sub New(ws As Worksheet, connection As Object, destination As Range, sql As Object)
            Me.Ws = ws
            Me.Connection = connection
            Me.Destination = destination
            If Not IsMissing(sql) Then CommandText = sql
            Name = "ExternalData_" & (ws.QueryTableList.Count + 1)
        End Sub

        Public Property Connection As Object
        Public Property CommandText As Object
        Public Property CommandType As Object
        Public Property Sql As Object
            Get
                Return CommandText
            End Get
            Set(value As Object)
                CommandText = value
            End Set
        End Property
        Public ReadOnly Property Destination As Range
        Public Property Name As String
        Public Property FieldNames As Boolean = True
        Public Property RowNumbers As Boolean
        Public Property FillAdjacentFormulas As Boolean
        Public Property PreserveFormatting As Boolean = True
        Public Property RefreshOnFileOpen As Boolean
        Public Property BackgroundQuery As Boolean = True
        ''' <summary>
        ''' Refresh never reads RefreshStyle: it clears the contents of the previous result and then
        ''' overwrites the cells at Destination, whereas Excel's default xlInsertDeleteCells inserts
        ''' or deletes cells to fit the new rows.
        ''' </summary>
        Public Property RefreshStyle As Object = XlCellInsertionMode.xlInsertDeleteCells
        Public Property SavePassword As Boolean
        Public Property SaveData As Boolean = True
        Public Property AdjustColumnWidth As Boolean = True
        Public Property RefreshPeriod As Integer
        Public Property PreserveColumnInfo As Boolean = True
        Public Property TextFilePromptOnRefresh As Boolean
        Public Property Recordset As Object

        Public ReadOnly Property ResultRange As Range
            Get
                If ResultArea Is Nothing Then Return Nothing
                Return New Range(Ws, ResultArea.Value)
            End Get
        End Property

        Public ReadOnly Property Sort As Sort
            Get
                If _sort Is Nothing Then _sort = New Sort(Ws, Function() ResultArea, XlYesNoGuess.xlYes)
                Return _sort
            End Get
        End Property

        Public ReadOnly Property Parent As Object
            Get
                Return Ws
            End Get
        End Property

        ''' <summary>Writes the source's field names (when FieldNames) and rows at Destination.</summary>
        Public Function Refresh(Optional BackgroundQuery As Object = Nothing) As Boolean
            ' The BackgroundQuery argument and property are ignored, so the query always runs to
            ' completion before Refresh returns, unlike Excel, which may run it in the background;
            ' RowNumbers, AdjustColumnWidth and PreserveFormatting are not applied either.
            Dim header As New List(Of String)
            Dim rows As New List(Of Object())
            Dim src As Object = If(Recordset, Connection)
            If TypeOf src Is String Then
                ReadOdbc(CStr(src), header, rows)
            Else
                ReadRecordset(src, header, rows)
            End If
            Dim d = Destination.FA
            If ResultArea IsNot Nothing Then
                Dim old = ResultArea.Value
                Ws.XL.Range(old.R1, old.C1, old.R2, old.C2).Clear(XLClearOptions.Contents)
            End If
            Dim r = d.R1
            If FieldNames Then
                For i = 0 To header.Count - 1
                    Ws.XL.Cell(r, d.C1 + i).Value = header(i)
                Next
                r += 1
            End If
            For Each row In rows
                For i = 0 To row.Length - 1
                    SetTyped(Ws.XL.Cell(r, d.C1 + i), row(i))
                Next
                r += 1
            Next
            ResultArea = New Area(d.R1, d.C1, Math.Max(d.R1, r - 1), d.C1 + Math.Max(0, header.Count - 1))
            Return True
        End Function

        Private Shared Sub ReadRecordset(rs As Object, header As List(Of String), rows As List(Of Object()))
            Try
                If Not (CBool(rs.BOF) AndAlso CBool(rs.EOF)) Then rs.MoveFirst()
            Catch
            End Try
            Dim n As Integer = CInt(rs.Fields.Count)
            For i = 0 To n - 1
                header.Add(CStr(rs.Fields(i).Name))
            Next
            While Not CBool(rs.EOF)
                Dim row(n - 1) As Object
                For i = 0 To n - 1
                    row(i) = rs.Fields(i).Value
                Next
                rows.Add(row)
                rs.MoveNext()
            End While
        End Sub

        Private Sub ReadOdbc(conn As String, header As List(Of String), rows As List(Of Object()))
            Dim cs = conn
            If cs.StartsWith("ODBC;", StringComparison.OrdinalIgnoreCase) Then cs = cs.Substring(5)
            Dim sqlText As String
            If TypeOf CommandText Is Array Then
                sqlText = String.Join("", CType(CommandText, Array).Cast(Of Object)().Select(Function(o) CStr(o)))
            Else
                sqlText = CStr(CommandText)
            End If
            Using cn As New System.Data.Odbc.OdbcConnection(cs)
                cn.Open()
                Using cmd As New System.Data.Odbc.OdbcCommand(sqlText, cn)
                    Using rd = cmd.ExecuteReader()
                        For i = 0 To rd.FieldCount - 1
                            header.Add(rd.GetName(i))
                        Next
                        While rd.Read()
                            Dim row(rd.FieldCount - 1) As Object
                            rd.GetValues(row)
                            rows.Add(row)
                        End While
                    End Using
                End Using
            End Using
        End Sub

        Public Sub Delete()
            Ws.QueryTableList.Remove(DirectCast(Me, QueryTable))
        End Sub

        ''' <summary>
        ''' CancelRefresh has an empty body; Refresh never leaves a query running, so there is
        ''' nothing for it to stop.
        ''' </summary>
        Public Sub CancelRefresh()
        End Sub
    End Class

    Public Class QueryTable
        Inherits _QueryTable
        Friend Sub New(ws As Worksheet, connection As Object, destination As Range, sql As Object)
            MyBase.New(ws, connection, destination, sql)
        End Sub
    End Class

    ''' <summary>The worksheet functions the add-in calls, over ranges, arrays and values.</summary>
    Public Class WorksheetFunction
        Private Shared Iterator Function Flatten(args As IEnumerable(Of Object)) As IEnumerable(Of Object)
            For Each a In args
                If TypeOf a Is Missing Then Continue For
                If TypeOf a Is Range Then
                    Dim rg = CType(a, Range)
                    For Each c In rg.CellsOf(False)
                        Yield CellValue(c)
                    Next
                ElseIf TypeOf a Is Array AndAlso Not TypeOf a Is String Then
                    For Each o In CType(a, Array)
                        Yield o
                    Next
                Else
                    Yield a
                End If
            Next
        End Function

        Private Shared Function All(first As Object, rest As Object()) As IEnumerable(Of Object)
            Dim l As New List(Of Object) From {first}
            If rest IsNot Nothing Then l.AddRange(rest)
            Return Flatten(l)
        End Function

        Private Shared Function Numbers(first As Object, rest As Object()) As List(Of Double)
            Dim l As New List(Of Double)
            For Each o In All(first, rest)
                If o Is Nothing OrElse TypeOf o Is String OrElse TypeOf o Is Boolean Then Continue For
                If TypeOf o Is Date Then l.Add(CDate(o).ToOADate()) : Continue For
                Try
                    l.Add(Convert.ToDouble(o))
                Catch
                End Try
            Next
            Return l
        End Function

        Public Function CountA(Arg1 As Object, ParamArray Args As Object()) As Double
            Return All(Arg1, Args).Count(Function(o) o IsNot Nothing)
        End Function

        Public Function Count(Arg1 As Object, ParamArray Args As Object()) As Double
            Return Numbers(Arg1, Args).Count
        End Function

        Public Function Sum(Arg1 As Object, ParamArray Args As Object()) As Double
            Return Numbers(Arg1, Args).Sum()
        End Function

        Public Function Max(Arg1 As Object, ParamArray Args As Object()) As Double
            Dim l = Numbers(Arg1, Args)
            Return If(l.Count = 0, 0, l.Max())
        End Function

        Public Function Min(Arg1 As Object, ParamArray Args As Object()) As Double
            Dim l = Numbers(Arg1, Args)
            Return If(l.Count = 0, 0, l.Min())
        End Function

        Public Function Average(Arg1 As Object, ParamArray Args As Object()) As Double
            Dim l = Numbers(Arg1, Args)
            If l.Count = 0 Then Throw ComException("Unable to get the Average property of the WorksheetFunction class")
            Return l.Average()
        End Function

        ''' <summary>Inclusive percentile, as PERCENTILE.</summary>
        Public Function Percentile(Arg1 As Object, Arg2 As Object) As Double
            Dim l = Numbers(Arg1, Nothing)
            l.Sort()
            Dim k = CDbl(Arg2)
            If l.Count = 0 OrElse k < 0 OrElse k > 1 Then Throw ComException("Unable to get the Percentile property of the WorksheetFunction class")
            Dim pos = k * (l.Count - 1)
            Dim lo = CInt(Math.Floor(pos))
            If lo >= l.Count - 1 Then Return l(l.Count - 1)
            Return l(lo) + (pos - lo) * (l(lo + 1) - l(lo))
        End Function

        ''' <summary>MATCH: 1-based position of Arg1 in Arg2 (0 exact, 1 largest &lt;=, -1 smallest &gt;=).</summary>
        Public Function Match(Arg1 As Object, Arg2 As Object, Optional Arg3 As Object = Nothing) As Double
            Dim items = Flatten({Arg2}).ToList()
            Dim mt = Opt(Arg3, 1)
            Dim key = If(TypeOf Arg1 Is Range, CType(Arg1, Range).ScalarValue(), Arg1)
            Dim best = -1
            For i = 0 To items.Count - 1
                Dim c = Compare(items(i), key)
                If mt = 0 Then
                    If TypeOf key Is String AndAlso TypeOf items(i) Is String Then
                        If WildcardRegex(CStr(key), True, False).IsMatch(CStr(items(i))) Then Return i + 1
                    ElseIf c = 0 AndAlso items(i) IsNot Nothing Then
                        Return i + 1
                    End If
                ElseIf mt > 0 Then
                    If c <= 0 Then best = i Else Exit For
                Else
                    If c >= 0 Then best = i Else Exit For
                End If
            Next
            If best < 0 Then Throw ComException("Unable to get the Match property of the WorksheetFunction class")
            Return best + 1
        End Function

        Private Shared Function Compare(a As Object, b As Object) As Integer
            If a Is Nothing AndAlso b Is Nothing Then Return 0
            If a Is Nothing Then Return -1
            If b Is Nothing Then Return 1
            Dim isNumA = Not TypeOf a Is String AndAlso Not TypeOf a Is Boolean
            Dim isNumB = Not TypeOf b Is String AndAlso Not TypeOf b Is Boolean
            If isNumA AndAlso isNumB Then
                Dim x = If(TypeOf a Is Date, CDate(a).ToOADate(), Convert.ToDouble(a))
                Dim y = If(TypeOf b Is Date, CDate(b).ToOADate(), Convert.ToDouble(b))
                Return x.CompareTo(y)
            End If
            If TypeOf a Is String AndAlso TypeOf b Is String Then Return String.Compare(CStr(a), CStr(b), StringComparison.OrdinalIgnoreCase)
            Return If(isNumA, -1, 1)
        End Function
    End Class

End Namespace
