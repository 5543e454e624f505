' Stand-in for Excel's Application object (Microsoft.Office.Interop.Excel): active workbook, sheet,
' selection and cell state, the Workbooks and Windows collections, application-wide settings kept
' as plain properties, the clipboard state of Copy/Cut, and WorksheetFunction.
Imports System.Collections.Generic
Imports System.Reflection

Namespace Microsoft.Office.Interop.Excel

    Public Class _Application
        Friend ReadOnly WorkbookList As New List(Of Workbook)
        Friend ActiveBook As Workbook
        Friend BookCounter As Integer
        Friend ClipSource As Range
        Friend ClipIsCut As Boolean
        Friend ClipText As String
        Friend LastFind As FindArgs
        Private _cutCopyMode As Object = False
        Private ReadOnly _workbooks As Workbooks
        Private ReadOnly _windows As WindowList
        Private ReadOnly _wsf As WorksheetFunction
        Private ReadOnly _commandBars As New Microsoft.Office.Core.CommandBars()

        Public Sub New()
            _workbooks = New Workbooks(Me)
            _windows = New WindowList(Me)
            _wsf = New WorksheetFunction()
        End Sub

        Friend ReadOnly Property App As Application
            Get
                Return DirectCast(Me, Application)
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return App
            End Get
        End Property

        Public ReadOnly Property Parent As Object
            Get
                Return Me
            End Get
        End Property

        ''' <summary>Application("A1"): a range of the active sheet.</summary>
        Default Public ReadOnly Property Item(Cell1 As Object) As Range
            Get
                Return Range(Cell1)
            End Get
        End Property

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return _workbooks
            End Get
        End Property

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return ActiveBook
            End Get
        End Property

        ''' <summary>
        ''' Excel's ThisWorkbook is the workbook holding the running code; here it is whichever
        ''' workbook is active, so it changes when another workbook is activated.
        ''' </summary>
        Public ReadOnly Property ThisWorkbook As Workbook
            Get
                Return ActiveBook
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                If ActiveBook Is Nothing Then Return Nothing
                Return ActiveBook.ActiveWs
            End Get
        End Property

        Friend ReadOnly Property ActiveWs As Worksheet
            Get
                If ActiveBook Is Nothing Then Throw ComException("No workbook is open.")
                Return ActiveBook.ActiveWs
            End Get
        End Property

        Public ReadOnly Property Selection As Object
            Get
                If ActiveBook Is Nothing Then Return Nothing
                Dim ws = ActiveBook.ActiveWs
                If ws.SelectedObject IsNot Nothing Then Return ws.SelectedObject
                Return ws.SelectionRange
            End Get
        End Property

        Public ReadOnly Property ActiveCell As Range
            Get
                If ActiveBook Is Nothing Then Return Nothing
                Return ActiveWs.ActiveCellRange
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                If ActiveBook Is Nothing Then Return Nothing
                Return ActiveBook.Window
            End Get
        End Property

        Public ReadOnly Property ActiveChart As Chart
            Get
                If ActiveBook Is Nothing Then Return Nothing
                Return ActiveWs.ActiveChartObj
            End Get
        End Property

        Public ReadOnly Property Windows As WindowList
            Get
                Return _windows
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return ActiveBook?.Sheets
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return ActiveBook?.Worksheets
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return ActiveWs.Cells
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return ActiveWs.Rows
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return ActiveWs.Columns
            End Get
        End Property

        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Return ActiveWs.Range(Cell1, Cell2)
            End Get
        End Property

        Public ReadOnly Property WorksheetFunction As WorksheetFunction
            Get
                Return _wsf
            End Get
        End Property

        Public ReadOnly Property CommandBars As Microsoft.Office.Core.CommandBars
            Get
                Return _commandBars
            End Get
        End Property

        Public ReadOnly Property ErrorCheckingOptions As New ErrorCheckingOptions()
        Public ReadOnly Property RecentFiles As New RecentFiles()

        ''' <summary>False, xlCopy or xlCut. Setting it clears the copied range.</summary>
        Public Property CutCopyMode As Object
            Get
                Return _cutCopyMode
            End Get
            Set(value As Object)
                _cutCopyMode = False
                ClipSource = Nothing
                ClipText = Nothing
            End Set
        End Property

        Friend Sub SetClip(source As Range, cut As Boolean)
            ClipSource = source
            ClipIsCut = cut
            _cutCopyMode = If(cut, CObj(XlCutCopyMode.xlCut), CObj(XlCutCopyMode.xlCopy))
            ClipText = source.ToTabText()
            Try
                System.Windows.Forms.Clipboard.SetText(If(ClipText = "", " ", ClipText))
            Catch
            End Try
        End Sub

        Public Property DisplayAlerts As Boolean = True
        Public Property ScreenUpdating As Boolean = True
        Public Property EnableEvents As Boolean = True
        Public Property Interactive As Boolean = True
        ''' <summary>
        ''' Excel started through New Application() is hidden until Visible is set, but this stub
        ''' starts with Visible True.
        ''' </summary>
        Public Property Visible As Boolean = True
        Public Property DisplayFormulaBar As Boolean = True
        Public Property DisplayStatusBar As Boolean = True
        Public Property AskToUpdateLinks As Boolean = True
        Public Property Cursor As Object = XlMousePointer.xlDefault
        Public Property StatusBar As Object = False
        Public Property Calculation As Object = -4105
        Public Property AutomationSecurity As Object = Microsoft.Office.Core.MsoAutomationSecurity.msoAutomationSecurityLow
        Public Property Caption As String = "Microsoft Excel"
        Public Property UserName As String = Environment.UserName
        Public Property WindowState As Object = -4143
        Public ReadOnly Property Name As String = "Microsoft Excel"
        ''' <summary>
        ''' Version, Path, Hwnd and HinstancePtr are fixed values here: Path is the running
        ''' program's folder, not Excel's, and there is no window handle.
        ''' </summary>
        Public ReadOnly Property Version As String = "16.0"
        Public ReadOnly Property Path As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c)
        Public ReadOnly Property HinstancePtr As Object = IntPtr.Zero
        Public ReadOnly Property Hwnd As Integer = 0

        ''' <summary>
        ''' Each workbook is closed without saving and without the prompt Excel shows for unsaved
        ''' changes.
        ''' </summary>
        Public Sub Quit()
            For Each wb In WorkbookList.ToArray()
                wb.Close(False)
            Next
        End Sub

        ''' <summary>
        ''' Calculate does nothing here; Excel recalculates all open workbooks.
        ''' </summary>
        Public Sub Calculate()
        End Sub

        ''' <summary>Shows the prompt in the Visual Basic runtime's input box, the selection's address as its
        ''' default. Type 8 gives the range typed (of the active sheet, or of the sheet named before "!"),
        ''' any other type the text; Cancel or an empty box gives False.</summary>
        Public Function InputBox(Prompt As Object, Optional Title As Object = Nothing, Optional [Default] As Object = Nothing, Optional Left As Object = Nothing, Optional Top As Object = Nothing, Optional HelpFile As Object = Nothing, Optional HelpContextID As Object = Nothing, Optional Type As Object = Nothing) As Object
            ' Default, Left, Top and the help arguments are ignored, so the box always proposes
            ' the selection's address, and types other than 8 come back as text without the
            ' conversion Excel applies, for example to a number for type 1.
            Dim text = Microsoft.VisualBasic.Interaction.InputBox(CStr(Prompt), If(IsMissing(Title), "Input", CStr(Title)), ActiveWs.SelectionRange.Address())
            If text = "" Then Return False
            If Opt(Type, 2) <> 8 Then Return text
            Dim bang = text.LastIndexOf("!"c)
            Dim ws As Worksheet = If(bang < 0, ActiveWs, ActiveBook.Worksheets(text.Substring(0, bang).Trim("'"c)))
            Return ws.Range(text.Substring(bang + 1))
        End Function

        ''' <summary>
        ''' Excel raises an error when the ranges lie on different sheets; here sheets are not
        ''' compared and every area is taken as lying on Arg1's sheet.
        ''' </summary>
        Public Function Union(Arg1 As Range, Arg2 As Range, ParamArray Args As Object()) As Range
            Dim areas As New List(Of Area)(Arg1.Areas_)
            areas.AddRange(Arg2.Areas_)
            For Each a In Args
                If TypeOf a Is Range Then areas.AddRange(CType(a, Range).Areas_)
            Next
            Return New Range(Arg1.Ws, areas)
        End Function

        ''' <summary>
        ''' As in Union, the ranges' sheets are not compared here, where Excel raises an error for
        ''' ranges on different sheets.
        ''' </summary>
        Public Function Intersect(Arg1 As Range, Arg2 As Range, ParamArray Args As Object()) As Range
            Dim cur = Arg1.Areas_
            Dim others As New List(Of Range) From {Arg2}
            For Each a In Args
                If TypeOf a Is Range Then others.Add(CType(a, Range))
            Next
            For Each o In others
                Dim nxt As New List(Of Area)
                For Each a In cur
                    For Each b In o.Areas_
                        Dim r1 = Math.Max(a.R1, b.R1), r2 = Math.Min(a.R2, b.R2), c1 = Math.Max(a.C1, b.C1), c2 = Math.Min(a.C2, b.C2)
                        If r1 <= r2 AndAlso c1 <= c2 Then nxt.Add(New Area(r1, c1, r2, c2))
                    Next
                Next
                cur = nxt
            Next
            If cur.Count = 0 Then Return Nothing
            Return New Range(Arg1.Ws, cur)
        End Function

        ''' <summary>
        ''' Only a Range reference has an effect; a reference given as text is ignored and Scroll
        ''' never scrolls, unlike Excel.
        ''' </summary>
        Public Sub [Goto](Optional Reference As Object = Nothing, Optional Scroll As Object = Nothing)
            If TypeOf Reference Is Range Then CType(Reference, Range).Select()
        End Sub

        ''' <summary>
        ''' Wait returns at once instead of pausing until the given time as Excel does.
        ''' </summary>
        Public Function Wait(Time As Object) As Boolean
            Return True
        End Function

        Friend Sub Activate(wb As Workbook)
            ActiveBook = wb
        End Sub

        Friend Sub Remove(wb As Workbook)
            WorkbookList.Remove(wb)
            If ActiveBook Is wb Then ActiveBook = If(WorkbookList.Count > 0, WorkbookList(WorkbookList.Count - 1), Nothing)
        End Sub
    End Class

    ''' <summary>The Excel application: New Application() starts with no workbook open.</summary>
    Public Class Application
        Inherits _Application
    End Class

    <DefaultMember("Item")>
    Public Class Workbooks
        Implements IEnumerable
        Private ReadOnly app As _Application

        Friend Sub New(app As _Application)
            Me.app = app
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return app.App
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Workbook
            Get
                If TypeOf Index Is String Then
                    Dim n = CStr(Index)
                    For Each wb In app.WorkbookList
                        If String.Equals(wb.Name, n, StringComparison.OrdinalIgnoreCase) OrElse
                           String.Equals(System.IO.Path.GetFileNameWithoutExtension(wb.Name), n, StringComparison.OrdinalIgnoreCase) Then Return wb
                    Next
                    Throw ComException("Subscript out of range")
                End If
                Return app.WorkbookList(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return app.WorkbookList.Count
            End Get
        End Property

        ''' <summary>A new workbook with one sheet, Book1, Book2, ...; it becomes active.</summary>
        Public Function Add(Optional Template As Object = Nothing) As Workbook
            Dim wb As Workbook
            If Not IsMissing(Template) AndAlso TypeOf Template Is String Then
                wb = New Workbook(app, CStr(Template), True)
            Else
                app.BookCounter += 1
                wb = New Workbook(app, "Book" & app.BookCounter)
            End If
            app.WorkbookList.Add(wb)
            app.Activate(wb)
            Return wb
        End Function

        ''' <summary>Reads an .xlsx (or .csv) file into a new active workbook.</summary>
        Public Function Open(Filename As Object, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing, Optional Format As Object = Nothing, Optional Password As Object = Nothing, Optional WriteResPassword As Object = Nothing, Optional IgnoreReadOnlyRecommended As Object = Nothing, Optional Origin As Object = Nothing, Optional Delimiter As Object = Nothing, Optional Editable As Object = Nothing, Optional Notify As Object = Nothing, Optional Converter As Object = Nothing, Optional AddToMru As Object = Nothing, Optional Local As Object = Nothing, Optional CorruptLoad As Object = Nothing) As Workbook
            ' Besides ReadOnly and AddToMru, every argument is ignored, including Password and
            ' Delimiter.
            Dim f = CStr(Filename)
            For Each open In app.WorkbookList
                If String.Equals(open.FullName, f, StringComparison.OrdinalIgnoreCase) Then
                    open.Activate()
                    app.RecentFiles.Add(f, AddToMru)
                    Return open
                End If
            Next
            Dim wb As New Workbook(app, f, False)
            wb.IsReadOnly = OptBool([ReadOnly], False)
            app.WorkbookList.Add(wb)
            app.Activate(wb)
            app.RecentFiles.Add(f, AddToMru)
            Return wb
        End Function

        Public Sub Close()
            For Each wb In app.WorkbookList.ToArray()
                wb.Close(False)
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return app.WorkbookList.ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary>Application.Windows (named apart from Excel's "Windows" so that the add-in's
    ''' Windows.Forms.X names keep resolving to System.Windows.Forms).</summary>
    <DefaultMember("Item")>
    Public Class WindowList
        Implements IEnumerable
        Private ReadOnly app As _Application

        Friend Sub New(app As _Application)
            Me.app = app
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Window
            Get
                If TypeOf Index Is String Then
                    Dim n = CStr(Index)
                    For Each wb In app.WorkbookList
                        If String.Equals(wb.Window.Caption, n, StringComparison.OrdinalIgnoreCase) OrElse
                           String.Equals(System.IO.Path.GetFileNameWithoutExtension(wb.Name), n, StringComparison.OrdinalIgnoreCase) Then Return wb.Window
                    Next
                    Throw ComException("Subscript out of range")
                End If
                ' Each workbook has exactly one window here, so Windows counts workbooks; Excel
                ' can open several windows on one workbook.
                Return app.WorkbookList(CInt(Index) - 1).Window
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return app.WorkbookList.Count
            End Get
        End Property

        ''' <summary>
        ''' Arrange does nothing and returns True; Excel rearranges its windows.
        ''' </summary>
        Public Function Arrange(Optional ArrangeStyle As Object = Nothing, Optional ActiveWorkbook As Object = Nothing, Optional SyncHorizontal As Object = Nothing, Optional SyncVertical As Object = Nothing) As Object
            Return True
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim l As New List(Of Window)
            For Each wb In app.WorkbookList
                l.Add(wb.Window)
            Next
            Return l.GetEnumerator()
        End Function
    End Class

    ''' <summary>A workbook's window: freeze panes go to the active sheet's view.</summary>
    Public Class Window
        Private ReadOnly wb As Workbook

        Friend Sub New(wb As Workbook)
            Me.wb = wb
        End Sub

        Public ReadOnly Property Caption As Object
            Get
                Return wb.Name
            End Get
        End Property

        ''' <summary>Split and freeze state belongs to the active sheet's view.</summary>
        Public Property SplitRow As Integer
            Get
                Return wb.ActiveWs.SplitRow
            End Get
            Set(value As Integer)
                wb.ActiveWs.SplitRow = value
            End Set
        End Property

        Public Property SplitColumn As Integer
            Get
                Return wb.ActiveWs.SplitColumn
            End Get
            Set(value As Integer)
                wb.ActiveWs.SplitColumn = value
            End Set
        End Property
        Public Property DisplayGridlines As Boolean = True
        Public Property DisplayHeadings As Boolean = True
        Public Property DisplayWorkbookTabs As Boolean = True
        Public Property Zoom As Object = 100
        Public Property ScrollRow As Integer = 1
        Public Property ScrollColumn As Integer = 1
        Public Property WindowState As Object = -4143
        Public Property Visible As Boolean = True
        Public Property Split As Boolean

        Public Property FreezePanes As Boolean
            Get
                Return wb.ActiveWs.Frozen
            End Get
            Set(value As Boolean)
                Dim ws = wb.ActiveWs
                ws.Frozen = value
                If value Then
                    Dim rows = SplitRow, cols = SplitColumn
                    ' With no split set, the freeze falls at the active cell counted from row 1
                    ' and column 1, while Excel counts from the window's top-left visible cell, so
                    ' ScrollRow and ScrollColumn play no part here.
                    If rows = 0 AndAlso cols = 0 Then
                        Dim ac = ws.ActiveCellRange
                        rows = ac.Row - 1 : cols = ac.Column - 1
                    End If
                    ws.XL.SheetView.Freeze(rows, cols)
                Else
                    ws.XL.SheetView.FreezeRows(0)
                    ws.XL.SheetView.FreezeColumns(0)
                    SplitRow = 0 : SplitColumn = 0
                End If
            End Set
        End Property

        Public ReadOnly Property SelectedSheets As Sheets
            Get
                ' Only the active sheet is returned, even where Excel would include every sheet of
                ' a grouped selection.
                Return New Sheets(wb, New List(Of Worksheet) From {wb.ActiveWs})
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return wb.ActiveWs
            End Get
        End Property

        Public ReadOnly Property ActiveCell As Range
            Get
                Return wb.ActiveWs.ActiveCellRange
            End Get
        End Property

        Public Function Activate() As Object
            wb.Activate()
            Return True
        End Function

        Public Function Close(Optional SaveChanges As Object = Nothing, Optional Filename As Object = Nothing, Optional RouteWorkbook As Object = Nothing) As Boolean
            wb.Close(SaveChanges, Filename)
            Return True
        End Function

        Public Function ScrollWorkbookTabs(Optional Sheets As Object = Nothing, Optional Position As Object = Nothing) As Object
            Return True
        End Function
    End Class

    Public Class ErrorCheckingOptions
        Public Property NumberAsText As Boolean = True
        Public Property BackgroundChecking As Boolean = True
        Public Property TextDate As Boolean = True
        Public Property InconsistentFormula As Boolean = True
    End Class

    ''' <summary>The workbooks opened or saved in this Excel, most recent first.</summary>
    <DefaultMember("Item")>
    Public Class RecentFiles
        Private ReadOnly files As New List(Of RecentFile)

        Default Public ReadOnly Property Item(Index As Object) As RecentFile
            Get
                Return files(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return files.Count
            End Get
        End Property

        Friend Sub Add(path As String, AddToMru As Object)
            If Not OptBool(AddToMru, True) Then Return
            files.RemoveAll(Function(f) String.Equals(f.Name, path, StringComparison.OrdinalIgnoreCase))
            files.Insert(0, New RecentFile With {.Name = path})
        End Sub
    End Class

    Public Class RecentFile
        Public Property Name As String
    End Class

End Namespace
