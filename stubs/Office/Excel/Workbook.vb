' Stand-in for Excel's Workbook and Sheets objects (Microsoft.Office.Interop.Excel). Each workbook
' keeps its cells in one ClosedXML XLWorkbook, which also reads and writes its .xlsx file.
Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Public Class _Workbook
        Friend ReadOnly AppRef As _Application
        Friend XL As XLWorkbook
        Friend ReadOnly SheetMap As New Dictionary(Of IXLWorksheet, Worksheet)
        Friend ActiveWs As Worksheet
        Friend SheetCounter As Integer
        Friend IsReadOnly As Boolean
        Private _name As String
        Private _fullName As String
        Private _window As Window
        Private ReadOnly _pivotCaches As PivotCaches

        ''' <summary>A new workbook (name "BookN") or one read from / based on a file.</summary>
        Friend Sub New(app As _Application, nameOrFile As String, Optional fromFile As Boolean? = Nothing)
            AppRef = app
            _pivotCaches = New PivotCaches(Me)
            If fromFile Is Nothing Then
                XL = New XLWorkbook()
                _name = nameOrFile
                _fullName = nameOrFile
                SheetCounter = 1
                XL.AddWorksheet("Sheet1")
            Else
                Dim f = nameOrFile
                If Not File.Exists(f) Then Throw ComException("Sorry, we couldn't find " & f & ". Is it possible it was moved, renamed or deleted?")
                If f.EndsWith(".csv", StringComparison.OrdinalIgnoreCase) Then
                    XL = New XLWorkbook()
                    Dim ws = XL.AddWorksheet(SafeSheetName(System.IO.Path.GetFileNameWithoutExtension(f)))
                    Dim r = 0
                    For Each line In File.ReadAllLines(f)
                        r += 1
                        Dim c = 0
                        For Each field In SplitCsv(line)
                            c += 1
                            SetInput(ws.Cell(r, c), field)
                        Next
                    Next
                Else
                    ' ClosedXML reads parts of its source stream again when saving: keep it open.
                    XL = New XLWorkbook(New MemoryStream(File.ReadAllBytes(f)))
                End If
                If fromFile.Value Then
                    ' Workbooks.Add(Template): a new, unsaved book based on the file.
                    app.BookCounter += 1
                    _name = System.IO.Path.GetFileNameWithoutExtension(f) & "1"
                    _fullName = _name
                Else
                    _fullName = f
                    _name = FileNameOf(f)
                End If
                SheetCounter = XL.Worksheets.Count
                If XL.Worksheets.Count = 0 Then XL.AddWorksheet("Sheet1")
            End If
            Dim first As IXLWorksheet = Nothing
            For Each s In XL.Worksheets
                If s.TabActive Then first = s
            Next
            If first Is Nothing Then first = XL.Worksheet(1)
            ActiveWs = Wrap(first)
        End Sub

        Private Shared Function SafeSheetName(n As String) As String
            For Each ch In "[]:*?/\"
                n = n.Replace(ch, "_"c)
            Next
            Return If(n.Length > 31, n.Substring(0, 31), n)
        End Function

        Private Shared Function SplitCsv(line As String) As List(Of String)
            Dim res As New List(Of String)
            Dim sb As New System.Text.StringBuilder()
            Dim q = False
            Dim i = 0
            While i < line.Length
                Dim ch = line(i)
                If q Then
                    If ch = """"c Then
                        If i + 1 < line.Length AndAlso line(i + 1) = """"c Then sb.Append(""""c) : i += 1 Else q = False
                    Else
                        sb.Append(ch)
                    End If
                ElseIf ch = """"c Then
                    q = True
                ElseIf ch = ","c Then
                    res.Add(sb.ToString()) : sb.Clear()
                Else
                    sb.Append(ch)
                End If
                i += 1
            End While
            res.Add(sb.ToString())
            Return res
        End Function

        Friend Shared Function FileNameOf(f As String) As String
            Dim i = Math.Max(f.LastIndexOf("\"c), f.LastIndexOf("/"c))
            Return If(i >= 0, f.Substring(i + 1), f)
        End Function

        Friend Function Wrap(s As IXLWorksheet) As Worksheet
            Dim w As Worksheet = Nothing
            If Not SheetMap.TryGetValue(s, w) Then
                w = New Worksheet(DirectCast(Me, Workbook), s)
                SheetMap(s) = w
            End If
            Return w
        End Function

        Friend Function AllSheets() As List(Of Worksheet)
            Dim l As New List(Of Worksheet)
            For Each s In XL.Worksheets
                l.Add(Wrap(s))
            Next
            l.Sort(Function(a, b) a.XL.Position.CompareTo(b.XL.Position))
            Return l
        End Function

        Public ReadOnly Property Application As Application
            Get
                Return AppRef.App
            End Get
        End Property

        Public ReadOnly Property Parent As Object
            Get
                Return AppRef.App
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return _fullName
            End Get
        End Property

        Public ReadOnly Property Path As String
            Get
                Dim i = Math.Max(_fullName.LastIndexOf("\"c), _fullName.LastIndexOf("/"c))
                Return If(i >= 0, _fullName.Substring(0, i), "")
            End Get
        End Property

        Public ReadOnly Property [ReadOnly] As Boolean
            Get
                Return IsReadOnly
            End Get
        End Property

        Public Property Saved As Boolean
        Public Property ShowPivotTableFieldList As Boolean

        Public ReadOnly Property Window As Window
            Get
                If _window Is Nothing Then _window = New Window(DirectCast(Me, Workbook))
                Return _window
            End Get
        End Property

        Public ReadOnly Property Windows As Object
            Get
                Return New Window() {Window}
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return New Sheets(Me, Nothing)
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return New Sheets(Me, Nothing)
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return ActiveWs
            End Get
        End Property

        Public ReadOnly Property PivotCaches As PivotCaches
            Get
                Return _pivotCaches
            End Get
        End Property

        Public Sub Activate()
            AppRef.Activate(DirectCast(Me, Workbook))
        End Sub

        ''' <summary>
        ''' RefreshAll refreshes only the query tables here, whereas Excel also refreshes the
        ''' workbook's pivot tables and its other data connections.
        ''' </summary>
        Public Sub RefreshAll()
            For Each ws In AllSheets()
                For Each qt In ws.QueryTableList
                    qt.Refresh(False)
                Next
            Next
        End Sub

        Friend Sub WriteFile(f As String)
            Dim dir = System.IO.Path.GetDirectoryName(f)
            If Not String.IsNullOrEmpty(dir) AndAlso Not Directory.Exists(dir) Then Throw ComException("Cannot access '" & f & "'.")
            For Each s In XL.Worksheets
                s.TabActive = (ActiveWs IsNot Nothing AndAlso s Is ActiveWs.XL)
                s.TabSelected = s.TabActive
            Next
            ' ClosedXML keeps the stream it last saved to: hand it one that stays open.
            Dim ms As New MemoryStream()
            XL.SaveAs(ms)
            File.WriteAllBytes(f, ms.ToArray())
        End Sub

        Public Sub Save()
            If _fullName.IndexOfAny({"\"c, "/"c}) < 0 Then
                SaveAs(System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), _name & ".xlsx"))
                Return
            End If
            WriteFile(_fullName)
            Saved = True
        End Sub

        Public Sub SaveAs(Optional Filename As Object = Nothing, Optional FileFormat As Object = Nothing, Optional Password As Object = Nothing, Optional WriteResPassword As Object = Nothing, Optional ReadOnlyRecommended As Object = Nothing, Optional CreateBackup As Object = Nothing, Optional AccessMode As Object = Nothing, Optional ConflictResolution As Object = Nothing, Optional AddToMru As Object = Nothing, Optional TextCodepage As Object = Nothing, Optional TextVisualLayout As Object = Nothing, Optional Local As Object = Nothing)
            Dim f = If(IsMissing(Filename), _fullName, CStr(Filename))
            If System.IO.Path.GetExtension(f) = "" Then f &= ".xlsx"
            ' SaveAs ignores FileFormat, Password, WriteResPassword and the other format options
            ' here and always writes an .xlsx package through ClosedXML, even for a name ending in
            ' .csv; Excel saves in the requested format and applies the passwords.
            WriteFile(f)
            _fullName = f
            _name = FileNameOf(f)
            IsReadOnly = False
            Saved = True
            AppRef.RecentFiles.Add(f, AddToMru)
        End Sub

        Public Sub SaveCopyAs(Optional Filename As Object = Nothing)
            WriteFile(CStr(Filename))
        End Sub

        Public Sub Close(Optional SaveChanges As Object = Nothing, Optional Filename As Object = Nothing, Optional RouteWorkbook As Object = Nothing)
            If OptBool(SaveChanges, False) Then
                If Not IsMissing(Filename) Then SaveAs(Filename) Else Save()
            End If
            AppRef.Remove(DirectCast(Me, Workbook))
        End Sub

        ''' <summary>The next default sheet name (Sheet2, Sheet3, ...).</summary>
        Friend Function NextSheetName() As String
            Do
                SheetCounter += 1
                Dim n = "Sheet" & SheetCounter
                Dim taken = False
                For Each s In XL.Worksheets
                    If String.Equals(s.Name, n, StringComparison.OrdinalIgnoreCase) Then taken = True
                Next
                If Not taken Then Return n
            Loop
        End Function
    End Class

    Public Class Workbook
        Inherits _Workbook
        Friend Sub New(app As _Application, nameOrFile As String, Optional fromFile As Boolean? = Nothing)
            MyBase.New(app, nameOrFile, fromFile)
        End Sub
    End Class

    ''' <summary>A workbook's sheets (all of them, or a chosen few such as the selected sheets).</summary>
    <DefaultMember("Item")>
    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly wb As _Workbook
        Private ReadOnly chosen As List(Of Worksheet)

        Friend Sub New(wb As _Workbook, chosen As List(Of Worksheet))
            Me.wb = wb
            Me.chosen = chosen
        End Sub

        Private Function List() As List(Of Worksheet)
            If chosen IsNot Nothing Then Return chosen
            Return wb.AllSheets()
        End Function

        Public ReadOnly Property Application As Application
            Get
                Return wb.Application
            End Get
        End Property

        Public ReadOnly Property Parent As Object
            Get
                Return wb
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                Dim l = List()
                If TypeOf Index Is String Then
                    For Each s In l
                        If String.Equals(s.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return s
                    Next
                    Throw ComException("Subscript out of range")
                End If
                Dim i = CInt(Index)
                If i < 1 OrElse i > l.Count Then Throw ComException("Subscript out of range")
                Return l(i - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List().Count
            End Get
        End Property

        Public ReadOnly Property Visible As Object
            Get
                ' Visible always reports visible here and cannot be set, whatever the sheets' own
                ' settings; in Excel it reads and sets the visibility of the sheets in the
                ' collection.
                Return XlSheetVisibility.xlSheetVisible
            End Get
        End Property

        ''' <summary>Adds Count new sheets (SheetN) before Before, after After, or before the active
        ''' sheet; the last one added becomes active and is returned.</summary>
        Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing, Optional Count As Object = Nothing, Optional Type As Object = Nothing) As Object
            ' The Type argument is ignored, so only worksheets are ever added; Excel adds a chart
            ' sheet or another sheet type when Type asks for one.
            Dim n = Opt(Count, 1)
            Dim pos As Integer
            If TypeOf Before Is Worksheet Then
                pos = CType(Before, Worksheet).XL.Position
            ElseIf TypeOf After Is Worksheet Then
                pos = CType(After, Worksheet).XL.Position + 1
            Else
                pos = wb.ActiveWs.XL.Position
            End If
            Dim added As Worksheet = Nothing
            For i = 1 To n
                Dim s = wb.XL.AddWorksheet(wb.NextSheetName(), pos + i - 1)
                added = wb.Wrap(s)
            Next
            added.Activate()
            Return added
        End Function

        Public Sub Delete()
            For Each s In List().ToArray()
                s.Delete()
            Next
        End Sub

        Public Sub [Select](Optional Replace As Object = Nothing)
            Dim l = List()
            ' Replace is ignored, and only the first sheet of the collection is activated; Excel
            ' selects every sheet in the collection as a group.
            If l.Count > 0 Then l(0).Select()
        End Sub

        Public Sub Copy(Optional Before As Object = Nothing, Optional After As Object = Nothing)
            For Each s In List()
                s.Copy(Before, After)
            Next
        End Sub

        Public Sub Move(Optional Before As Object = Nothing, Optional After As Object = Nothing)
            For Each s In List()
                s.Move(Before, After)
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List().GetEnumerator()
        End Function
    End Class

End Namespace
