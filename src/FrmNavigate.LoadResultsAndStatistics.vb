' Loads query results into the navigation form's grid and summarises whichever column the user
' picks. FillDataset runs a command against either a fixed Access database or the workbook path
' held in s. BuildResultsReport copies the first result table into an all-string table whose first
' row repeats the source column names, and binds it through DataSetResultsBindingSource. A
' column-header click stores that column's Tag in Tag4Navigate and its index in ColumnIndex, and
' ShowStatistics reads both to pick text, date or numeric statistics. Cell painting draws
' PercentageOf columns with a gradient and runs the first statistics pass once, guarded by
' IsPaintingDone.
Imports System.Data.OleDb

Partial Public Class FrmNavigate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared As Object, so PintaDegradado is bound only at run time; if Bar is Nothing the call
    ''' throws and the paint handler's empty Catch falls back to normal painting.
    ''' </summary>
    Private Bar As Object

    ''' <summary>
    ''' Runs on every cell repaint, so each step here repeats many times while scrolling or
    ''' resizing.
    ''' </summary>
    Private Sub DataGridView1_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DataGridView1.CellPainting

        DataGridFilterExtender1.FilterTextVisible = False
        Try
            ' Header cells report index -1, so only data cells reach the percentage painting.
            If e.ColumnIndex >= 0 AndAlso e.RowIndex >= 0 Then
                ' "PercentageOf" is exactly 12 characters, so any column named with that prefix
                ' matches. Shorter names make Substring throw, and the empty Catch leaves those
                ' cells to default painting.
                If DataGridView1.Columns(e.ColumnIndex).Name.Substring(0, 12) = "PercentageOf" Then
                    ' For example, "PercentageOfSales" is shown as "%_Sales".
                    DataGridView1.Columns(e.ColumnIndex).HeaderText = DataGridView1.Columns(e.ColumnIndex).Name.Replace("PercentageOf", "%_")
                    ' A new random colour is taken on every call, so the gradient colour changes
                    ' with each repaint.
                    Bar.PintaDegradado(RandomRGBColor, e, e.Value)
                    ' Setting Handled stops the grid's own painting so it does not draw over the
                    ' gradient.
                    e.Handled = True
                    DataGridView1.Columns(e.ColumnIndex).DefaultCellStyle.Format = "f2"
                End If
            End If
        Catch
        End Try

        UpDateMyStatus()

        ' The statistics run once, on the first paint after Tag4Navigate is set. Later updates
        ' come from header clicks.
        If Not IsPaintingDone Then
            If Tag4Navigate <> Nothing Then
                ShowStatistics()
            End If
            IsPaintingDone = True
        End If

    End Sub

    ''' <summary>
    ''' Next(0, 15) returns 0 to 14, so QBColor index 15 is never picked. QBColor gives a value with
    ''' no alpha byte, and subtracting 16777216 makes the top byte 0xFF. For example, index 0 gives
    ''' -16777216, which is opaque black.
    ''' </summary>
    Public Function RandomQBColor() As System.Drawing.Color

        Dim colorIndex As Integer = m_Rnd.Next(0, 15)
        Dim resultColor As Color = Color.FromArgb(QBColor(colorIndex) - 16777216)
        Return resultColor

    End Function

    ''' <summary>
    ''' Each channel comes from Next(0, 255), so it ranges from 0 to 254; alpha 255 keeps the colour
    ''' opaque.
    ''' </summary>
    Public Function RandomRGBColor() As System.Drawing.Color

        Dim alphaTransparency As Integer = 255
        Dim resultColor As Color = Color.FromArgb(alphaTransparency, m_Rnd.Next(0, 255), m_Rnd.Next(0, 255), m_Rnd.Next(0, 255))
        Return resultColor

    End Function

    ''' <summary>
    ''' A Nothing array adds no parameters. OleDb binds parameters by position, so the array order
    ''' must match the placeholders in the command text.
    ''' </summary>
    Private Sub AssignParameters(ByVal cmd As OleDbCommand, ByVal cmdParameters() As OleDbParameter)
        If cmdParameters Is Nothing Then Return
        For Each parm As OleDbParameter In cmdParameters
            cmd.Parameters.Add(parm)
        Next
    End Sub

    ''' <summary>
    ''' Returns a DataSet in every handled case, and an empty one when the command fails.
    ''' ValidateQry tells the caller whether the fill succeeded. A failure in Open happens before
    ''' the Try, so it reaches the caller with ValidateQry unchanged.
    ''' </summary>
    Public Function FillDataset(ByVal cmd As String, ByVal cmdType As CommandType, Optional ByVal parameters() As OleDbParameter = Nothing) As DataSet

        Dim ds As New DataSet

        Dim cmnd As OleDbCommand = Nothing
        Dim da As OleDbDataAdapter = Nothing

        Dim Cycle As OleDbConnection
        ' Demo mode and the listed GFName analyses read the fixed Access database. Every other
        ' analysis reads the workbook at s, whose first row supplies the column names (HDR=YES).
        If GREeCAATDemo = True Then
            Cycle = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
        Else
            If GFName = "NumGaps" Or GFName = "DateGaps" Or GFName = "Periodicity" Or GFName = "CharGaps" Or GFName = "RandomSampling" Or GFName = "DateDifference" Or GFName = "Consolidate Report" Then
                Cycle = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            Else
                Cycle = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
            End If
        End If

        Cycle.Open()
        Try
            cmnd = New OleDbCommand(cmd, Cycle)
            cmnd.CommandType = cmdType
            ' Allows long analyses up to 300 seconds before the command times out.
            cmnd.CommandTimeout = 300
            AssignParameters(cmnd, parameters)

            da = New OleDbDataAdapter(cmnd)
            da.Fill(ds)
            ValidateQry = True
        Catch xcp As OleDbException
            ' Only OleDbException is caught here; other exceptions pass through after the Finally
            ' block runs.
            ValidateQry = False
        Finally
            ' Errors raised while disposing are ignored, so cleanup never hides the fill result.
            Try
                If Not (Cycle Is Nothing) Then Cycle.Dispose()
                If Not (cmnd Is Nothing) Then cmnd.Dispose()
                If Not (da Is Nothing) Then da.Dispose()
            Catch exx As Exception
            End Try
        End Try

        Return ds

    End Function

    Private Sub FrmNavigate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        NumericSettings(2.0F, False)

        ' For SameSimilarity in Details mode, extraction starts as soon as the form loads, without
        ' a click.
        If GFName = "SameSimilarity" Then
            If gRePeriodType = "Details" Then
                ClickOnExtractButton()
            End If
        End If

    End Sub

    Private Sub FrmResults_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

    End Sub

    ''' <summary>
    ''' Produces one string column per source column, named DataColumn1 to DataColumnN. Row 0 holds
    ''' the source column names, followed by every source row as text. For example, columns Id and
    ''' Amount with 2 rows become a 3-row table whose first row is "Id", "Amount". If ds has no
    ''' table, each Try swallows the error and the grid binds to a single empty row.
    ''' </summary>
    Private Sub BuildResultsReport(ByRef ds As DataSet)

        Dim newStores As New DataSet("NewStores")
        newStores.CaseSensitive = False
        newStores.Namespace = "http://www.results.example/"
        newStores.Prefix = "cbkss"
        Dim tblStores As DataTable = newStores.Tables.Add("Stores")
        Dim rowStores As DataRow

        With tblStores

            Try
                For i As Integer = 1 To ds.Tables(0).Columns.Count
                    .Columns.Add("DataColumn" & i, GetType(System.String))

                Next
            Catch : End Try

        End With

        rowStores = tblStores.NewRow()
        Try
            For i As Integer = 1 To ds.Tables(0).Columns.Count

                With rowStores
                    ' The lookup uses "Datacolumn" while the column was added as "DataColumn".
                    ' This still resolves because DataTable column lookup falls back to a
                    ' case-insensitive match.
                    .Item("Datacolumn" & i) = ds.Tables(0).Columns(i - 1).ColumnName
                End With

            Next
        Catch : End Try

        tblStores.Rows.Add(rowStores)

        Try
            For j As Integer = 0 To ds.Tables(0).Rows.Count - 1
                rowStores = tblStores.NewRow()

                With rowStores

                    For i As Integer = 1 To ds.Tables(0).Columns.Count
                        ' Values go through ToString, so DBNull becomes an empty string and
                        ' numbers lose their type for grid sorting.
                        .Item("Datacolumn" & i) = ds.Tables(0).Rows(j)(ds.Tables(0).Columns(i - 1).ColumnName).ToString
                    Next

                End With

                tblStores.Rows.Add(rowStores)
            Next
        Catch : End Try

        ' Binding the DefaultView lets the grid sort and filter through the view without changing
        ' the table.
        DataSetResultsBindingSource.DataSource = newStores.Tables(0).DefaultView

    End Sub


    Private Sub AddMyHandlers()

        Try

            AddHandler DataGridView1.CellPainting, AddressOf DataGridView1_CellPainting
            AddHandler MenuSelectAll.Click, AddressOf MenuSelectAll_Click
            AddHandler MenuClose.Click, AddressOf MenuClose_Click
            AddHandler MenuSaveAs.Click, AddressOf MenuSaveAs_Click
            AddHandler MenuCopy.Click, AddressOf MenuCopy_Click
            AddHandler Mnu_Print.Click, AddressOf Mnu_Print_Click
            AddHandler DataGridView1.ColumnHeaderMouseClick, AddressOf DataGridView1_ColumnHeaderMouseClick

        Catch ex As Exception
            ' Wiring errors are only written to the console, and the form carries on.
            Console.WriteLine(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Relies on ColumnIndex and Tag4Navigate having been set first, normally by a header click.
    ''' Columns whose names contain Date or Day return with no statistics, which matches the header
    ''' click making them unsortable.
    ''' </summary>
    Public Sub ShowStatistics()

        Dim mySum As Double = 0
        Dim myAverage As Double = 0
        Dim myNCount As Double = 0
        Dim myNTotal As Double = 0
        Dim myMin As Double = 0
        Dim myMax As Double = 0
        Dim myDMin As Double = 0
        Dim myDMax As Double = 0
        Dim okJan As Integer = 0
        Dim okFeb As Integer = 0
        Dim okMar As Integer = 0
        Dim okApr As Integer = 0
        Dim okMay As Integer = 0
        Dim okJun As Integer = 0
        Dim okJul As Integer = 0
        Dim okAug As Integer = 0
        Dim okSep As Integer = 0
        Dim okOct As Integer = 0
        Dim okNov As Integer = 0
        Dim okDec As Integer = 0

        Dim CName = DataGridView1.Columns(ColumnIndex).Name

        If CName.Contains("Date") = True Or CName.Contains("Day") = True Then Exit Sub

        ' The Tag may hold a short code or a full type name; both forms choose the same branch.
        Select Case Tag4Navigate
            Case "S", "System.String", "System.Boolean", "System.Byte", "System.Char"

                With lblStat

                    .Text = Nothing

                    Try
                        Dim sMax As Object
                        Dim sMin As Object
                        Try
                            sMax = DataGridView1.Rows(0).Cells(CName).Value
                        Catch : sMax = 0 : End Try

                        Try
                            sMin = DataGridView1.Rows(0).Cells(CName).Value
                        Catch : sMin = 0 : End Try

                        Dim xLoopCounter As Integer
                        Dim x As Object
                        Dim y As Object
                        For xLoopCounter = 0 To DataGridView1.RowCount - 1
                            Try
                                x = DataGridView1.Rows(xLoopCounter).Cells(CName).Value

                                ' Comparing with Nothing in Visual Basic treats Nothing as an
                                ' empty string, so empty text and DBNull (whose ToString is empty)
                                ' count as null. A cell whose Value is Nothing throws on ToString
                                ' and is counted as null through the Catch.
                                If x.ToString = Nothing Then
                                    y = 0
                                Else
                                    y = 1
                                End If
                            Catch xcp As Exception
                                x = 0
                                y = 0
                            End Try

                            myNTotal += y

                            If Not (IsNothing(x.ToString)) Then
                                ' Max and min use string comparison, so "9" ranks above "10".
                                ' Empty cells also take part, so a column with blanks can report
                                ' an empty minimum.
                                If sMax.ToString > x.ToString Then
                                Else
                                    sMax = x.ToString
                                End If
                                If sMin.ToString < x.ToString Then
                                Else
                                    sMin = x.ToString
                                End If
                            End If

                        Next

                        ' myNTotal is turned into text and converted back to a number. For
                        ' example, 10 rows with 7 non-empty cells give 3 nulls.
                        myNCount = DataGridView1.Rows.Count - myNTotal.ToString

                        ' The "#,#" format prints nothing for zero, so a count of 0 shows as
                        ' blank.
                        .Text = "Count Of Null Values:   " & myNCount.ToString("#,#") & "                             Count of Non-Null Values:   " & myNTotal.ToString("#,#") & "                          Maximum Value:  " & sMax.ToString & "            Minimum Value:     " & sMin.ToString & "" : .Visible = True
                    Catch
                    End Try
                End With

                Exit Sub

            ' Numeric types have no code here; they leave the Select and use the numeric block
            ' below, as does Case Else.
            Case "N", "c", "System.Decimal", "System.Double", "System.Int16", "System.Int32", "System.Int64", "System.SByte", "System.Single", "System.UInt16", "System.UInt32", "System.UInt64"

            Case "D", "System.DateTime", "System.TimeSpan"

                lblStat.Text = Nothing

                Dim iXLoopCounter As Integer

                Dim maxDate As DateTime
                Dim minDate As DateTime

                Dim myDate As DateTime
                Dim myRows As Double

                Try
                    Try
                        minDate = CDate(DataGridView1.Rows(0).Cells(CName).Value.ToString)

                    Catch : minDate = Today : End Try

                    Try
                        maxDate = CDate(DataGridView1.Rows(0).Cells(CName).Value)

                    Catch : maxDate = Today : End Try

                    For iXLoopCounter = 0 To DataGridView1.RowCount - 1

                        Try
                            ' Cells that CDate cannot read are skipped and are not counted.
                            myDate = CDate(DataGridView1.Rows(iXLoopCounter).Cells(CName).Value)
                            myRows = 1
                        Catch xcp As Exception
                            myDate = Today
                            myRows = 0
                            Continue For
                        End Try

                        ' myAverage counts the parsed dates, so while it is still 0 the first
                        ' readable date seeds both min and max, replacing the first-row guess.
                        If myAverage = 0 Then
                            minDate = myDate
                            maxDate = myDate
                        End If

                        ' Months are found by English month names in the formatted date. Under a
                        ' culture with other month names, no monthly counter increases.
                        If myDate.ToString("dd MMMM yyyy").Contains("January") Then
                            okJan += 1
                        ElseIf myDate.ToString("dd MMMM yyyy").Contains("February") Then
                            okFeb += 1
                        ElseIf myDate.ToString("dd MMMM yyyy").Contains("March") Then
                            okMar += 1
                        ElseIf myDate.ToString("dd MMMM yyyy").Contains("April") Then
                            okApr += 1
                        ElseIf myDate.ToString("dd MMMM yyyy").Contains("May") Then
                            okMay += 1
                        ElseIf myDate.ToString("dd MMMM yyyy").Contains("June") Then
                            okJun += 1
                        ElseIf myDate.ToString("dd MMMM yyyy").Contains("July") Then
                            okJul += 1
                        ElseIf myDate.ToString("dd MMMM yyyy").Contains("August") Then
                            okAug += 1
                        ElseIf myDate.ToString("dd MMMM yyyy").Contains("September") Then
                            okSep += 1
                        ElseIf myDate.ToString("dd MMMM yyyy").Contains("October") Then
                            okOct += 1
                        ElseIf myDate.ToString("dd MMMM yyyy").Contains("November") Then
                            okNov += 1
                        ElseIf myDate.ToString("dd MMMM yyyy").Contains("December") Then
                            okDec += 1
                        End If

                        myAverage += myRows

                        ' A date on the same day as the current minimum also replaces it; only
                        ' strictly later dates leave minDate unchanged.
                        If DateDiff(DateInterval.Day, minDate, myDate) > 0 Then
                        Else
                            minDate = myDate
                        End If

                        If DateDiff(DateInterval.Day, maxDate, myDate) < 0 Then
                        Else
                            maxDate = myDate
                        End If

                    Next

                    ' Date results are written to lblRecords, not lblStat.
                    lblRecords.Text = "     Count: " & myAverage.ToString("#,#") & "     Min: " & minDate.ToString("dd MMMM yyyy") & "        Max: " & maxDate.ToString("dd MMMM yyyy") & "    Populations in Jan: " & okJan.ToString("#,#") & "    Feb: " & okFeb.ToString("#,#") & "    March: " & okMar.ToString("#,#") & "    April: " & okApr.ToString("#,#") & "    May: " & okMay.ToString("#,#") & "    June: " & okJun.ToString("#,#") & "    July: " & okJul.ToString("#,#") & "    August: " & okAug.ToString("#,#") & "    September: " & okSep.ToString("#,#") & "    October: " & okOct.ToString("#,#") & "    November: " & okNov.ToString("#,#") & "    December: " & okDec.ToString("#,#")
                    lblStat.Visible = True

                Catch ex As Exception
                End Try

                Exit Sub

            Case Else
        End Select

        With lblStat

            .Text = Nothing

            Try
                Dim SVariable As Double
                Dim rVariable As Double
                Dim myYVariable As Double

                Try
                    SVariable = DataGridView1.Rows(0).Cells(CName).Value

                Catch : SVariable = 0 : End Try

                Try
                    rVariable = DataGridView1.Rows(0).Cells(CName).Value

                Catch : rVariable = 0 : End Try

                Dim xLoopCounter As Integer
                Dim x As Double
                Dim y As Double
                For xLoopCounter = 0 To DataGridView1.RowCount - 1

                    Try
                        ' Assigning Value to a Double converts it implicitly. DBNull or
                        ' non-numeric text throws, and that row is skipped.
                        x = DataGridView1.Rows(xLoopCounter).Cells(CName).Value

                        y = 1

                    Catch xcp As Exception
                        x = 0
                        y = 0
                        Continue For
                    End Try

                    ' mySum counts accepted rows, so the first numeric row seeds max and min
                    ' regardless of the row-0 guess.
                    If mySum = 0 Then
                        SVariable = x
                        rVariable = x
                    End If

                    myYVariable += x
                    mySum += y

                    If SVariable <= x Then SVariable = x
                    If rVariable >= x Then rVariable = x

                Next

                ' For values 2, 4 and 9: count 3, sum 15, max 9, min 2, average 5. With no numeric
                ' rows, 0/0 gives NaN, CDec throws, and the Catch leaves the label empty.
                myAverage = CDec(myYVariable / mySum)

                myAverage = Math.Round(CDec(myAverage), 2)

                If CName.Contains("PercentageOf") = True Then myYVariable = Math.Round(myYVariable)

                ' "#,#" shows whole numbers only, so an average of 5.67 displays as 6 and a zero
                ' sum displays blank.
                .Text = "                             Count: " & mySum.ToString("#,#") & "             Sum: " & myYVariable.ToString("#,#") & "             Max: " & SVariable.ToString("#,#") & "            Min: " & rVariable.ToString("#,#") & "            Avg: " & myAverage.ToString("#,#") : .Visible = True
            Catch
            End Try

        End With

    End Sub

    Private Sub DataGridView1_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.ColumnHeaderMouseClick
        ' Date and Day columns are made unsortable on every click; all other columns are reset to
        ' automatic sorting.
        For Each column As DataGridViewColumn In DataGridView1.Columns
            If column.Name.Contains("Date") = True Or column.Name.Contains("Day") = True Then
                column.SortMode = DataGridViewColumnSortMode.NotSortable
            Else
                column.SortMode = DataGridViewColumnSortMode.Automatic
            End If
        Next

        With DataGridView1
            .AllowUserToAddRows = False
            .MultiSelect = False
        End With

        DataGridView1.Columns(e.ColumnIndex).Selected = True

        ' These two values are the inputs that ShowStatistics reads for the clicked column.
        Tag4Navigate = DataGridView1.Columns(e.ColumnIndex).Tag
        ColumnIndex = e.ColumnIndex

        ShowStatistics()

    End Sub

    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick

    End Sub

    ''' <summary>
    ''' ReleaseComObject throws for objects that are not COM objects, and the Catch absorbs that.
    ''' GC.Collect then runs in every case.
    ''' </summary>
    Private Sub releaseObject(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

End Class
