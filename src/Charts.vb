' Dialog that charts two chosen columns of the active worksheet in Excel. On load it records the
' active sheet's name and offers that data's field names for the X and Y axes, plus a fixed list
' of chart-type labels. On OK, getXYAxis finds both headers in row 1 and adds a new sheet after
' the source, named from the two fields. It then has PasteRangeinNewSheet copy the source's used
' range into that sheet, and returns the two full source columns as one range. btn_ok_Click embeds
' a chart on the new sheet, maps the label to an XlChartType, titles and positions the chart, and
' closes the form; the sheetname and TitleName fields carry getXYAxis's results to the other
' methods, so it must run first.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

''' <summary>
''' Field values last for one dialog: FirstSName is set once on load, while xAxis, yAxis, TitleName
''' and sheetname are overwritten on each getXYAxis call.
''' </summary>
Public Class Charts
    Dim rng As Excel.Range
    Dim chrtType As String
    Dim xAxis As String
    Dim yAxis As String
    ''' <summary>
    ''' Name of the sheet getXYAxis creates; it is set there and read by PasteRangeinNewSheet and
    ''' btn_ok_Click to address that sheet, so it only holds a usable name after getXYAxis has run.
    ''' </summary>
    Dim sheetname As String = Nothing
    Dim TitleName As String
    ''' <summary>
    ''' Recorded once on load, so the header lookup, the copy and the chart range all use that sheet
    ''' regardless of which sheet is active when OK is pressed.
    ''' </summary>
    Dim FirstSName As String
    Dim optAll As Boolean
    ''' <summary>
    ''' Sets the tip category from the mode flags, where only the BI flag gives "General". It then
    ''' fills both axis lists with the same field names and fills the chart-type list.
    ''' </summary>
    Private Sub Charts_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If eCAAT_BI_SelectState = True Then
            QuickTip = "General"
        ElseIf eCAAT_TS_SelectState = True Then
            QuickTip = "Charts"
        ElseIf SCAAT_SelectState = True Then
            QuickTip = "Charts"
        Else
            QuickTip = "Charts"
        End If
        Try
            FirstSName = objExcel.ActiveSheet.Name
            ' The ordered list is used when both lists have the same count or gCFAllFields is
            ' empty; otherwise every name in gCFAllFields is offered. Both combos get identical
            ' items, so indexes 0 and 1 preselect the first two fields on the two axes.
            If gCFAllFields.Count = gCFOrderFields.Count Then
                For k As Integer = 0 To gCFOrderFields.Count - 1
                    cb_xAxis.Items.Add(gCFOrderFields(k))
                    cb_yAxis.Items.Add(gCFOrderFields(k))
                Next
            Else
                If gCFAllFields.Count = 0 Then
                    For k As Integer = 0 To gCFOrderFields.Count - 1
                        cb_xAxis.Items.Add(gCFOrderFields(k))
                        cb_yAxis.Items.Add(gCFOrderFields(k))
                    Next
                Else
                    For k As Integer = 0 To gCFAllFields.Count - 1
                        cb_xAxis.Items.Add(gCFAllFields(k))
                        cb_yAxis.Items.Add(gCFAllFields(k))
                    Next
                End If
            End If
            AddchartTypes()
            cb_xAxis.SelectedIndex = 0
            ' Needs at least two fields. With fewer, this throws and the empty Catch swallows it;
            ' the chart type list has already been filled by then.
            cb_yAxis.SelectedIndex = 1
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Each label added here is the key btn_ok_Click's Select Case compares against, text for text,
    ''' including spellings such as "100 % Stacked Cone" and "3d Pyramid". A label changed here must
    ''' be changed there as well. The order only affects the display and which entry is the default.
    ''' </summary>
    Protected Sub AddchartTypes()
        'Bar
        Me.cb_ChartType.Items.Add("Clustered Column Chart")
        Me.cb_ChartType.Items.Add("3D Clustered Column")
        Me.cb_ChartType.Items.Add("Stacked Column")
        Me.cb_ChartType.Items.Add("3D Stacked Column")
        Me.cb_ChartType.Items.Add("100% Stacked Column")
        Me.cb_ChartType.Items.Add("3D 100% Stacked Column")
        Me.cb_ChartType.Items.Add("3D Column Chart")


        Me.cb_ChartType.Items.Add("Clustered Bar Chart")
        Me.cb_ChartType.Items.Add("3D Clustered Bar Chart")
        Me.cb_ChartType.Items.Add("Stacked Bar")
        Me.cb_ChartType.Items.Add("3D Stacked Bar")

        Me.cb_ChartType.Items.Add("100% Stacked Bar")
        Me.cb_ChartType.Items.Add("3D 100% Stacked Bar")

        'Line
        Me.cb_ChartType.Items.Add("Line")
        Me.cb_ChartType.Items.Add("Stacked Line")
        Me.cb_ChartType.Items.Add("100% Stacked Line")
        Me.cb_ChartType.Items.Add("Line with Markers")
        Me.cb_ChartType.Items.Add("Stacked Line with Markers")
        Me.cb_ChartType.Items.Add("100% Stacked Line with Marker")
        Me.cb_ChartType.Items.Add("3D Line")

        'Area
        Me.cb_ChartType.Items.Add("Area")
        Me.cb_ChartType.Items.Add("Stacked Area")
        Me.cb_ChartType.Items.Add("100% Stacked Area")
        Me.cb_ChartType.Items.Add("3D Area")
        Me.cb_ChartType.Items.Add("3D Stacked Area")
        Me.cb_ChartType.Items.Add("3D 100% Stacked Area")


        'Cylinder
        Me.cb_ChartType.Items.Add("Clustered Cylinder")
        Me.cb_ChartType.Items.Add("Stacked Cylinder")
        Me.cb_ChartType.Items.Add("100% Stacked Cylinder")
        Me.cb_ChartType.Items.Add("3D cylinder")

        'Cone
        Me.cb_ChartType.Items.Add("Clustered Cone")
        Me.cb_ChartType.Items.Add("Stacked Cone")
        Me.cb_ChartType.Items.Add("100 % Stacked Cone")
        Me.cb_ChartType.Items.Add("3D Cone")

        'Pyramid
        Me.cb_ChartType.Items.Add("Clustered Pyramid")
        Me.cb_ChartType.Items.Add("Stacked Pyramid")
        Me.cb_ChartType.Items.Add("100% Stacked Pyramid")
        Me.cb_ChartType.Items.Add("3d Pyramid")

        'Pie
        Me.cb_ChartType.Items.Add("Pie")
        Me.cb_ChartType.Items.Add("3D Pie")
        Me.cb_ChartType.Items.Add("Pie of Pie")
        Me.cb_ChartType.Items.Add("Exploded Pie")
        Me.cb_ChartType.Items.Add("3D Exploded Pie")
        Me.cb_ChartType.Items.Add("Bar of Pie")

        'horizontal
        Me.cb_ChartType.Items.Add("Clustered Horizontal Cylinder")
        Me.cb_ChartType.Items.Add("Stacked Horizontal Cylinder")
        Me.cb_ChartType.Items.Add("100% Stacked Horizontal Cylinder")

        Me.cb_ChartType.Items.Add("Clustered Horizontal Cone")
        Me.cb_ChartType.Items.Add("Stacked Horizontal Cone")
        Me.cb_ChartType.Items.Add("100% Stacked Horizontal Cone")

        Me.cb_ChartType.Items.Add("Clustered Horizontal Pyramid")
        Me.cb_ChartType.Items.Add("Stacked Horizontal Pyramid")
        Me.cb_ChartType.Items.Add("100% Stacked Horizontal Pyramid")

        'Doughnut
        Me.cb_ChartType.Items.Add("Doughnut")
        Me.cb_ChartType.Items.Add("Exploded Doughnut")

        'Bubble
        Me.cb_ChartType.Items.Add("Bubble")
        Me.cb_ChartType.Items.Add("3D Bubble")

        'Radar
        Me.cb_ChartType.Items.Add("Radar")
        Me.cb_ChartType.Items.Add("Radar with Markers")
        Me.cb_ChartType.Items.Add("Filled Radar")

        'Scatter
        Me.cb_ChartType.Items.Add("Scatter with Markers")
        Me.cb_ChartType.Items.Add("Scatter with Smooth lines and Markers")
        Me.cb_ChartType.Items.Add("Scatter with Smooth lines")
        Me.cb_ChartType.Items.Add("Scatter with Straight lines and markers")
        Me.cb_ChartType.Items.Add("Scatter with Straight lines")
        ' Makes "Clustered Column Chart" the default choice.
        Me.cb_ChartType.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Builds the chart from the current selections; any error stops the remaining steps and is
    ''' shown in a message box.
    ''' </summary>
    Private Sub btn_ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ok.Click
        Try
            Me.chrtType = cb_ChartType.SelectedItem.ToString()
            ' Must come before any use of sheetname, because getXYAxis creates and names the
            ' target sheet and sets sheetname and TitleName. A header not found in row 1 throws
            ' from Match before any sheet is added, and the Catch below reports it.
            Dim rng As Range = getXYAxis(FirstSName)
            Dim xlSheets As Excel.Sheets = Globals.ThisAddIn.Application.Worksheets
            xlSheets(sheetname).Activate()
            Dim AppXlChart As Excel.Chart
            Dim AppXlCharts As Excel.ChartObjects = xlSheets(sheetname).ChartObjects
            ' Left 10, top 80, width 300, height 250, in points; the position is replaced once the
            ' chart is built.
            Dim AppXlChartobject As Excel.ChartObject = AppXlCharts.Add(10, 80, 300, 250)
            AppXlChart = AppXlChartobject.Chart
            Dim myChartRange As Excel.Range = rng
            Try
                ' The range lies on the source sheet, so the chart on the new sheet plots the
                ' original columns, not the pasted copy. A failure here is ignored, and the type
                ' and title are still applied to the chart as it stands.
                AppXlChart.SetSourceData(myChartRange)
            Catch ex As Exception

            End Try

            ' A label with no matching Case leaves the chart type Excel gave the chart when it was
            ' added.
            Select Case chrtType
                Case "Pie"
                    AppXlChart.ChartType = Excel.XlChartType.xlPie
                Case "Line"
                    AppXlChart.ChartType = Excel.XlChartType.xlLine
                Case "Doughnut"
                    AppXlChart.ChartType = Excel.XlChartType.xlDoughnut
                Case "Bubble"
                    AppXlChart.ChartType = Excel.XlChartType.xlBubble
                Case "Clustered Column Chart"
                    AppXlChart.ChartType = Excel.XlChartType.xlColumnClustered
                Case "Clustered Bar Chart"
                    AppXlChart.ChartType = Excel.XlChartType.xlBarClustered
                Case "3D Clustered Bar Chart"
                    AppXlChart.ChartType = Excel.XlChartType.xl3DBarClustered
                Case "3D Column Chart"
                    AppXlChart.ChartType = Excel.XlChartType.xl3DColumn
                Case "Stacked Column"
                    AppXlChart.ChartType = Excel.XlChartType.xlColumnStacked
                Case "100% Stacked Column"
                    AppXlChart.ChartType = Excel.XlChartType.xlColumnStacked100
                Case "3D Clustered Column"
                    AppXlChart.ChartType = Excel.XlChartType.xl3DColumnClustered
                Case "3D Stacked Column"
                    AppXlChart.ChartType = Excel.XlChartType.xl3DColumnStacked
                Case "3D 100% Stacked Column"
                    AppXlChart.ChartType = Excel.XlChartType.xl3DColumnStacked100
                Case "Stacked Bar"
                    AppXlChart.ChartType = Excel.XlChartType.xlBarStacked
                Case "3D Stacked Bar"
                    AppXlChart.ChartType = Excel.XlChartType.xl3DBarStacked
                Case "100% Stacked Bar"
                    AppXlChart.ChartType = Excel.XlChartType.xlBarStacked100
                Case "3D 100% Stacked Bar"
                    AppXlChart.ChartType = Excel.XlChartType.xl3DBarStacked100
                Case "Stacked Line"
                    AppXlChart.ChartType = Excel.XlChartType.xlLineStacked
                Case "100% Stacked Line"
                    AppXlChart.ChartType = Excel.XlChartType.xlLineStacked100
                Case "Line with Markers"
                    AppXlChart.ChartType = Excel.XlChartType.xlLineMarkers
                Case "Stacked Line with Markers"
                    AppXlChart.ChartType = Excel.XlChartType.xlLineMarkersStacked
                Case "100% Stacked Line with Marker"
                    AppXlChart.ChartType = Excel.XlChartType.xlLineMarkersStacked100
                Case "3D Line"
                    AppXlChart.ChartType = Excel.XlChartType.xl3DLine
                Case "Area"
                    AppXlChart.ChartType = Excel.XlChartType.xlArea
                Case "Stacked Area"
                    AppXlChart.ChartType = Excel.XlChartType.xlAreaStacked
                Case "100% Stacked Area"
                    AppXlChart.ChartType = Excel.XlChartType.xlAreaStacked100
                Case "3D Area"
                    AppXlChart.ChartType = Excel.XlChartType.xl3DArea
                Case "3D Stacked Area"
                    AppXlChart.ChartType = Excel.XlChartType.xl3DAreaStacked
                Case "3D 100% Stacked Area"
                    AppXlChart.ChartType = Excel.XlChartType.xl3DAreaStacked100
                Case "3D Pie"
                    AppXlChart.ChartType = Excel.XlChartType.xl3DPie
                Case "Clustered Cylinder"
                    AppXlChart.ChartType = Excel.XlChartType.xlCylinderColClustered
                Case "Stacked Cylinder"
                    AppXlChart.ChartType = Excel.XlChartType.xlCylinderColStacked
                Case "100% Stacked Cylinder"
                    AppXlChart.ChartType = Excel.XlChartType.xlCylinderColStacked100
                Case "3D cylinder"
                    AppXlChart.ChartType = Excel.XlChartType.xlCylinderCol
                Case "Clustered Cone"
                    AppXlChart.ChartType = Excel.XlChartType.xlConeColClustered
                Case "Stacked Cone"
                    AppXlChart.ChartType = Excel.XlChartType.xlConeColStacked
                Case "100 % Stacked Cone"
                    AppXlChart.ChartType = Excel.XlChartType.xlConeColStacked100
                Case "3D Cone"
                    AppXlChart.ChartType = Excel.XlChartType.xlConeCol
                Case "Clustered Pyramid"
                    AppXlChart.ChartType = Excel.XlChartType.xlPyramidColClustered
                Case "Stacked Pyramid"
                    AppXlChart.ChartType = Excel.XlChartType.xlPyramidColStacked
                Case "100% Stacked Pyramid"
                    AppXlChart.ChartType = Excel.XlChartType.xlPyramidColStacked100
                Case "3d Pyramid"
                    AppXlChart.ChartType = Excel.XlChartType.xlPyramidCol
                Case "Pie of Pie"
                    AppXlChart.ChartType = Excel.XlChartType.xlPieOfPie
                Case "Exploded Pie"
                    AppXlChart.ChartType = Excel.XlChartType.xlPieExploded
                Case "3D Exploded Pie"
                    AppXlChart.ChartType = Excel.XlChartType.xl3DPieExploded
                Case "Bar of Pie"
                    AppXlChart.ChartType = Excel.XlChartType.xlBarOfPie
                Case "Clustered Horizontal Cylinder"
                    AppXlChart.ChartType = Excel.XlChartType.xlCylinderBarClustered
                Case "Stacked Horizontal Cylinder"
                    AppXlChart.ChartType = Excel.XlChartType.xlCylinderBarStacked
                Case "100% Stacked Horizontal Cylinder"
                    AppXlChart.ChartType = Excel.XlChartType.xlCylinderBarStacked100
                Case "Clustered Horizontal Cone"
                    AppXlChart.ChartType = Excel.XlChartType.xlConeBarClustered
                Case "Stacked Horizontal Cone"

                    AppXlChart.ChartType = Excel.XlChartType.xlConeBarStacked
                Case "100% Stacked Horizontal Cone"
                    AppXlChart.ChartType = Excel.XlChartType.xlConeBarStacked100
                Case "Clustered Horizontal Pyramid"
                    AppXlChart.ChartType = Excel.XlChartType.xlPyramidBarClustered
                Case "Stacked Horizontal Pyramid"
                    AppXlChart.ChartType = Excel.XlChartType.xlPyramidBarStacked
                Case "100% Stacked Horizontal Pyramid"
                    AppXlChart.ChartType = Excel.XlChartType.xlPyramidBarStacked100
                Case "Exploded Doughnut"
                    AppXlChart.ChartType = Excel.XlChartType.xlDoughnutExploded
                Case "3D Bubble"
                    AppXlChart.ChartType = Excel.XlChartType.xlBubble3DEffect
                Case "Radar"
                    AppXlChart.ChartType = Excel.XlChartType.xlRadar
                Case "Radar with Markers"
                    AppXlChart.ChartType = Excel.XlChartType.xlRadarMarkers
                Case "Filled Radar"
                    AppXlChart.ChartType = Excel.XlChartType.xlRadarFilled
                Case "Scatter with Markers"
                    AppXlChart.ChartType = Excel.XlChartType.xlXYScatter
                Case "Scatter with Smooth lines and Markers"
                    AppXlChart.ChartType = Excel.XlChartType.xlXYScatterSmooth
                Case "Scatter with Smooth lines"
                    AppXlChart.ChartType = Excel.XlChartType.xlXYScatterSmoothNoMarkers
                Case "Scatter with Straight lines and markers"
                    AppXlChart.ChartType = Excel.XlChartType.xlXYScatterLines
                Case "Scatter with Straight lines"
                    AppXlChart.ChartType = Excel.XlChartType.xlXYScatterLinesNoMarkers
            End Select
            ' The title element must exist before its text can be set; the text is the "X & Y"
            ' string built in getXYAxis.
            AppXlChart.SetElement(Microsoft.Office.Core.MsoChartElementType.msoElementChartTitleAboveChart)
            AppXlChart.ChartTitle.Text = TitleName
            ' ChartObjects(1) is the first chart on the new sheet, which is the one just added
            ' when the sheet holds no other chart. These two lines move its top-left corner to
            ' column H, row 6.
            xlSheets(sheetname).ChartObjects(1).Left = xlSheets(sheetname).Columns(8).Left
            xlSheets(sheetname).ChartObjects(1).Top = xlSheets(sheetname).Rows(6).Top
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' Runs whether or not anything above failed; any error is shown in a message first.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Reads both axis selections, finds their columns in the given sheet's header row, creates and
    ''' names the output sheet, fills it with a copy of the source data and returns the two source
    ''' columns as one range. It leaves the source sheet selected.
    ''' </summary>
    Protected Function getXYAxis(ByVal sheet As String) As Excel.Range

        Me.xAxis = cb_xAxis.SelectedItem.ToString()
        Me.yAxis = cb_yAxis.SelectedItem.ToString()
        ' Match with 0 is an exact match over row 1, so the 1-based position equals the column
        ' number: a header in the third cell gives 3. No match raises an error out of this
        ' function.
        Dim xcol As Object = Globals.ThisAddIn.Application.WorksheetFunction.Match(xAxis, Globals.ThisAddIn.Application.Sheets(sheet).Rows(1), 0)
        Dim ycol As Object = Globals.ThisAddIn.Application.WorksheetFunction.Match(yAxis, Globals.ThisAddIn.Application.Sheets(sheet).Rows(1), 0)
        ' For example, "Date" and "Amount" give the title "Date & Amount" and the sheet name
        ' "Date_Amount". Excel caps sheet names at 31 characters, so a longer pair falls back to
        ' the Y field name alone.
        TitleName = xAxis & " & " & yAxis
        sheetname = xAxis & "_" & yAxis
        If Len(sheetname) > 31 Then
            sheetname = yAxis
        End If
        ' The sheet is added after the source sheet and becomes active, which the ActiveSheet
        ' renames below rely on.
        Globals.ThisAddIn.Application.Sheets.Add(, Globals.ThisAddIn.Application.Sheets(sheet))
        Try
            sheetname = sheetname
            Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
        Catch ex As Exception
            ' A taken or rejected name gets "_" and the current second (0–59) appended, e.g.
            ' "Date_Amount_42". If that is also rejected, the new sheet keeps its default name.
            sheetname = sheetname & "_" & Now.Second
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
            Catch ex2 As Exception
                ' Reading the name back keeps sheetname pointing at the new sheet, so the paste
                ' and btn_ok_Click can still find it.
                sheetname = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
        End Try
        ' Relies on sheetname having just been set to the new sheet's name.
        PasteRangeinNewSheet(FirstSName)

        ' The Cells and Range calls below are unqualified, so they refer to the active sheet;
        ' selecting the source sheet first makes them address its columns rather than the new
        ' sheet's.
        Globals.ThisAddIn.Application.Worksheets(sheet).Select
        Dim rowCount As Object = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
        Dim act As Object = Globals.ThisAddIn.Application.Worksheets(sheet).Select
        ' Each column runs from the header row to rowCount. For example, xcol 2, ycol 5 and 100
        ' used rows give B1:B100 and E1:E100, which Union joins into one two-area range with
        ' headers included.
        Dim Range1 As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(1, xcol), Globals.ThisAddIn.Application.Cells(rowCount, xcol))
        Dim Range2 As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(1, ycol), Globals.ThisAddIn.Application.Cells(rowCount, ycol))
        Dim Rng As Excel.Range = Globals.ThisAddIn.Application.Union(Range1, Range2)
        act = Nothing
        Return Rng
    End Function
    ''' <summary>
    ''' Closes the form without changing the workbook.
    ''' </summary>
    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Copies the named sheet's used range to cell A1 of the sheet named by sheetname, autofits the
    ''' columns, and then clears the copy mode. Alerts and screen updating are off while this runs
    ''' and are switched back on at the end.
    ''' </summary>
    Protected Sub PasteRangeinNewSheet(ByVal sheet As String)
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim myref As Excel.Range = Globals.ThisAddIn.Application.Sheets(sheet).UsedRange
        myref.Copy()
        ' Selecting the sheet makes the unqualified Cells and Columns calls below act on the
        ' destination sheet.
        Globals.ThisAddIn.Application.Sheets(sheetname).Select
        Globals.ThisAddIn.Application.Cells(1, 1).PasteSpecial()
        Globals.ThisAddIn.Application.Columns.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub


    ''' <summary>
    ''' SCAAT mode takes precedence; otherwise the BI flag, then the TS flag, chooses the help file,
    ''' and gReHelpFile is the fallback. Every branch opens the same topic.
    ''' </summary>
    Private Sub Btn_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Help.Click
        If SCAAT_SelectState = True Then
            Help.ShowHelp(Me, sCAAT_gReHelpFile, HelpNavigator.Topic, "Charts.html")
        Else
            If eCAAT_BI_SelectState = True Then
                Help.ShowHelp(Me, gReHelpFile_BI, HelpNavigator.Topic, "Charts.html")
            ElseIf eCAAT_TS_SelectState = True Then
                Help.ShowHelp(Me, gReHelpFile_TS, HelpNavigator.Topic, "Charts.html")
            Else
                Help.ShowHelp(Me, gReHelpFile, HelpNavigator.Topic, "Charts.html")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the tip dialog modally, so this form waits until it is closed.
    ''' </summary>
    Private Sub Btn_QuickTip_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_QuickTip.Click
        Dim obj As New Frm_TCAAT_TipOftheDay
        obj.ShowDialog()
    End Sub
End Class
