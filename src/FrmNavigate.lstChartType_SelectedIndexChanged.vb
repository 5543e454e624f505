' Sets up the chart-options panel of the navigation form. ModifyChartView fills the chart-type
' list based on how many rows the first table in cDs has, then fills the axis combos from
' DataGridView1's columns. Selecting the first chart type raises
' lstChartType_SelectedIndexChanged. That handler hides every option control through DisableCtrls,
' then shows and relabels the ones the chosen type uses. Three lists (lstLabelStyle,
' LstDoughNutRadius, lstDrawingStyle) are shared by all types and refilled each time, so what
' their items mean depends on the type. Their change handlers are detached while defaults are set,
' reattached once at the end, and then ChartTypeCases runs.
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class FrmNavigate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the panel to a blank state before a chart type shows its own controls. Chart1 and
    ''' CmdMagnify are not touched here, so each chart-type case must set CmdMagnify itself.
    ''' </summary>
    Private Sub DisableCtrls()
        Label2.Visible = False
        Label3.Visible = False
        Label4.Visible = False
        Label5.Visible = False
        GrpChart.Visible = False
        lstLabelStyle.Visible = False
        LstDoughNutRadius.Visible = False
        lstDrawingStyle.Visible = False
        ChkRotate.Visible = False
        Inclination.Visible = False
        Rotation.Visible = False
        Funnel1.Visible = False

    End Sub

    ''' <summary>
    ''' Rebuilds the chart-type list and the axis combos for the data currently loaded in cDs and
    ''' DataGridView1.
    ''' </summary>
    Private Sub ModifyChartView()
        Dim xCount As Integer

        ' Only table 0 is counted, so cDs must hold at least one table or this line throws.
        xCount = cDs.Tables(0).Rows.Count
        lstChartType.Items.Clear()

        ' With many rows, or when GFName is "Character Gaps", only 13 types are offered, leaving
        ' out Funnel, Pie, Doughnut, Radar and Pyramid. For example, 20 rows gives 13 types, 10
        ' rows with that name gives 13, and 10 rows otherwise gives 18. Or evaluates both sides,
        ' which has no effect here.
        If xCount >= 15 Or GFName = "Character Gaps" Then
            lstChartType.Items.Add("Bar")
            lstChartType.Items.Add("Cylinder")
            lstChartType.Items.Add("Point")
            lstChartType.Items.Add("Bubble")
            lstChartType.Items.Add("Line")
            lstChartType.Items.Add("Spline")
            lstChartType.Items.Add("Area")
            lstChartType.Items.Add("SplineArea")
            lstChartType.Items.Add("Range")
            lstChartType.Items.Add("SplineRange")
            lstChartType.Items.Add("StepLine")
            lstChartType.Items.Add("FastLine")
            lstChartType.Items.Add("Column")

        ElseIf xCount < 15 Then
            lstChartType.Items.Add("Bar")
            lstChartType.Items.Add("Funnel")
            lstChartType.Items.Add("Cylinder")
            lstChartType.Items.Add("Point")
            lstChartType.Items.Add("Bubble")
            lstChartType.Items.Add("Line")
            lstChartType.Items.Add("Spline")
            lstChartType.Items.Add("Area")
            lstChartType.Items.Add("SplineArea")
            lstChartType.Items.Add("Pie")
            lstChartType.Items.Add("Doughnut")
            lstChartType.Items.Add("Radar")
            lstChartType.Items.Add("Pyramid")
            lstChartType.Items.Add("Range")
            lstChartType.Items.Add("SplineRange")
            lstChartType.Items.Add("StepLine")
            lstChartType.Items.Add("FastLine")
            lstChartType.Items.Add("Column")

        End If
        ' Items.Clear left the index at -1, so assigning 0 raises SelectedIndexChanged and runs
        ' the handler for "Bar" right away. That handler therefore runs before the axis combos
        ' below are cleared and refilled.
        lstChartType.SelectedIndex = 0

        CboXAxis.Items.Clear()
        CboYAxis.Items.Clear()

        Dim x As DataGridViewColumn

        ' Numeric and other non-string columns can serve as either axis, while string columns are
        ' offered only for X. Every column must have a ValueType, because calling ToString on
        ' Nothing throws.
        For Each x In DataGridView1.Columns
            ' Compares the full type name, so only columns typed exactly as System.String are kept
            ' off the Y list.
            If x.ValueType.ToString = "System.String" Then
                CboXAxis.Items.Add(x.Name)
            Else
                CboXAxis.Items.Add(x.Name)
                CboYAxis.Items.Add(x.Name)

            End If
        Next

        ' With columns Name (String), Count and Gap (numeric), X lists all three and Y lists Count
        ' and Gap. X then selects Name and Y selects Gap. When Y has two or more items, X index 0
        ' can never be the same column as Y index 1.
        If CboYAxis.Items.Count > 1 Then
            CboXAxis.SelectedIndex = 0
            CboYAxis.SelectedIndex = 1
        ElseIf CboYAxis.Items.Count = 1 Then
            CboXAxis.SelectedIndex = 0
            CboYAxis.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Matches the selected text exactly. Text that matches no case leaves everything hidden by
    ''' DisableCtrls and keeps CmdMagnify's previous visibility. Handler rewiring and ChartTypeCases
    ''' still run afterwards.
    ''' </summary>
    Private Sub lstChartType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstChartType.SelectedIndexChanged
        Chart1.Visible = True
        DisableCtrls()
        Select Case lstChartType.Text
            ' Bar and Cylinder use the Rotation and Inclination controls, captioned by Label2 and
            ' Label3, and offer magnify.
            Case "Bar"
                GrpChart.Visible = True
                GrpChart.Text = "Bar"
                Label2.Visible = True
                Label3.Visible = True
                Label2.Text = "Rotate X"
                Label3.Text = "Rotate Y"
                Rotation.Visible = True
                Inclination.Visible = True
                CmdMagnify.Visible = True
            Case "Cylinder"
                GrpChart.Visible = True
                GrpChart.Text = "Cylinder"
                Label2.Visible = True
                Label3.Visible = True
                Label2.Text = "Rotate X"
                Label3.Text = "Rotate Y"
                Rotation.Visible = True
                Inclination.Visible = True
                CmdMagnify.Visible = True
            ' Point and Bubble reuse LstDoughNutRadius to hold marker sizes 5 to 20. lstLabelStyle
            ' holds marker shape names as plain strings.
            Case "Point"
                GrpChart.Visible = True
                GrpChart.Text = "Point"
                lstLabelStyle.Visible = True
                lstLabelStyle.Items.Clear()
                lstLabelStyle.Items.Add("MarkerStyle.Diamond")
                lstLabelStyle.Items.Add("MarkerStyle.Circle")
                lstLabelStyle.Items.Add("MarkerStyle.Cross")
                lstLabelStyle.Items.Add("MarkerStyle.Square")
                lstLabelStyle.Items.Add("MarkerStyle.Triangle")
                Label2.Visible = True
                Label2.Text = "Marker Shape"
                Label3.Visible = True
                Label3.Text = "Marker Size"
                LstDoughNutRadius.Visible = True
                LstDoughNutRadius.Items.Clear()
                LstDoughNutRadius.Items.Add("5")
                LstDoughNutRadius.Items.Add("10")
                LstDoughNutRadius.Items.Add("15")
                LstDoughNutRadius.Items.Add("20")
                ' No handlers are detached in this case, so setting these indexes runs any option
                ' handlers still attached from a previous call.
                LstDoughNutRadius.SelectedIndex = 0
                lstLabelStyle.SelectedIndex = 0
                CmdMagnify.Visible = True
            Case "Bubble"
                GrpChart.Visible = True
                GrpChart.Text = "Bubble"
                lstLabelStyle.Visible = True
                lstLabelStyle.Items.Clear()
                lstLabelStyle.Items.Add("MarkerStyle.Diamond")
                lstLabelStyle.Items.Add("MarkerStyle.Circle")
                lstLabelStyle.Items.Add("MarkerStyle.Cross")
                lstLabelStyle.Items.Add("MarkerStyle.Square")
                lstLabelStyle.Items.Add("MarkerStyle.Triangle")
                Label2.Visible = True
                Label2.Text = "Bubble Shape"
                Label3.Visible = True
                Label3.Text = "Bubble Size"
                LstDoughNutRadius.Visible = True
                LstDoughNutRadius.Items.Clear()
                LstDoughNutRadius.Items.Add("5")
                LstDoughNutRadius.Items.Add("10")
                LstDoughNutRadius.Items.Add("15")
                LstDoughNutRadius.Items.Add("20")
                LstDoughNutRadius.SelectedIndex = 0
                lstLabelStyle.SelectedIndex = 0
                CmdMagnify.Visible = True
            ' The line-family types and Column have no extra options, only the group caption and
            ' magnify.
            Case "Line"
                GrpChart.Visible = True
                GrpChart.Text = "Line"
                CmdMagnify.Visible = True
            Case "Spline"
                GrpChart.Visible = True
                GrpChart.Text = "Spline"
                CmdMagnify.Visible = True
            Case "Range"
                GrpChart.Visible = True
                GrpChart.Text = "Range"
                CmdMagnify.Visible = True
            Case "SplineRange"
                GrpChart.Visible = True
                GrpChart.Text = "SplineRange"
                CmdMagnify.Visible = True
            Case "StepLine"
                GrpChart.Visible = True
                GrpChart.Text = "StepLine"
                CmdMagnify.Visible = True
            Case "FastLine"
                GrpChart.Visible = True
                GrpChart.Text = "FastLine"
                CmdMagnify.Visible = True
            Case "Column"
                GrpChart.Visible = True
                GrpChart.Text = "Column"
                CmdMagnify.Visible = True
            ' ChkRotate is moved for each type: Y 34 here and in SplineArea, 62 in Pie, 91 in
            ' Doughnut. The caption label used for it changes between Label2, Label3 and Label4 to
            ' match.
            Case "Area"
                GrpChart.Visible = True
                GrpChart.Text = "Area"
                ChkRotate.Visible = True
                ChkRotate.Location = New Point(116, 34)
                Label2.Visible = True
                Label2.Text = "Rotate Chart"
                CmdMagnify.Visible = True
            Case "SplineArea"
                GrpChart.Visible = True
                GrpChart.Text = "SplineArea"
                ChkRotate.Visible = True
                ChkRotate.Location = New Point(116, 34)
                Label2.Visible = True
                Label2.Text = "Rotate Chart"
                CmdMagnify.Visible = True
            ' In Doughnut, lstLabelStyle holds label placement and LstDoughNutRadius holds radius
            ' values from 20 to 80.
            Case "Doughnut"
                GrpChart.Visible = True
                GrpChart.Text = "Doughnut"
                ChkRotate.Visible = True
                ChkRotate.Location = New Point(116, 91)
                Label4.Visible = True
                Label4.Text = "Rotate Chart"
                lstLabelStyle.Visible = True
                lstLabelStyle.Items.Clear()
                lstLabelStyle.Items.Add("Inside")
                lstLabelStyle.Items.Add("Outside")
                lstLabelStyle.Items.Add("Disabled")
                Label2.Visible = True
                Label2.Text = "Label Style"
                Label3.Visible = True
                Label3.Text = "Doughnut Radius"
                LstDoughNutRadius.Visible = True
                LstDoughNutRadius.Items.Clear()
                LstDoughNutRadius.Items.Add("20")
                LstDoughNutRadius.Items.Add("30")
                LstDoughNutRadius.Items.Add("40")
                LstDoughNutRadius.Items.Add("50")
                LstDoughNutRadius.Items.Add("60")
                LstDoughNutRadius.Items.Add("70")
                LstDoughNutRadius.Items.Add("80")
                ' Detaching first means that setting the default indexes below does not run the
                ' option handlers. They are attached again after the Select.
                RemoveHandler LstDoughNutRadius.SelectedIndexChanged, AddressOf LstDoughNutRadius_SelectedIndexChanged
                RemoveHandler lstLabelStyle.SelectedIndexChanged, AddressOf lstLabelStyle_SelectedIndexChanged
                LstDoughNutRadius.SelectedIndex = 0
                lstLabelStyle.SelectedIndex = 0
                ' Doughnut, Pie, Polar, Radar, Funnel and Pyramid all hide the magnify button.
                CmdMagnify.Visible = False
            Case "Pie"
                GrpChart.Visible = True
                GrpChart.Text = "Pie"
                ChkRotate.Visible = True
                ChkRotate.Location = New Point(116, 62)
                Label3.Visible = True
                Label3.Text = "Rotate Chart"
                lstLabelStyle.Visible = True
                lstLabelStyle.Items.Clear()
                lstLabelStyle.Items.Add("Inside")
                lstLabelStyle.Items.Add("Outside")
                lstLabelStyle.Items.Add("Disabled")
                Label2.Visible = True
                Label2.Text = "Label Style"
                ' Pie fills only lstLabelStyle, so that is the only handler it detaches.
                RemoveHandler lstLabelStyle.SelectedIndexChanged, AddressOf lstLabelStyle_SelectedIndexChanged
                lstLabelStyle.SelectedIndex = 0
                CmdMagnify.Visible = False
            ' Polar and Radar fill the three lists identically. lstLabelStyle holds marker or
            ' line, LstDoughNutRadius holds circle or polygon area style, and lstDrawingStyle
            ' holds the drawing style.
            Case "Polar"
                GrpChart.Visible = True
                GrpChart.Text = "Polar"
                lstLabelStyle.Visible = True
                lstLabelStyle.Items.Clear()
                lstLabelStyle.Items.Add("Marker")
                lstLabelStyle.Items.Add("Line")
                Label2.Visible = True
                Label2.Text = "Marker Style"
                Label3.Visible = True
                Label3.Text = "Area Drawing Style"
                LstDoughNutRadius.Visible = True
                LstDoughNutRadius.Items.Clear()
                LstDoughNutRadius.Items.Add("Circle")
                LstDoughNutRadius.Items.Add("Polygon")
                lstDrawingStyle.Visible = True
                lstDrawingStyle.Items.Clear()
                lstDrawingStyle.Items.Add("Circular")
                lstDrawingStyle.Items.Add("Radial")
                lstDrawingStyle.Items.Add("Horizontal")
                RemoveHandler LstDoughNutRadius.SelectedIndexChanged, AddressOf LstDoughNutRadius_SelectedIndexChanged
                RemoveHandler lstLabelStyle.SelectedIndexChanged, AddressOf lstLabelStyle_SelectedIndexChanged
                RemoveHandler lstDrawingStyle.SelectedIndexChanged, AddressOf lstDrawingStyle_SelectedIndexChanged
                LstDoughNutRadius.SelectedIndex = 0
                lstLabelStyle.SelectedIndex = 0
                lstDrawingStyle.SelectedIndex = 0
                Label5.Visible = True
                Label5.Text = "Drawing Style"
                CmdMagnify.Visible = False
            Case "Radar"
                GrpChart.Visible = True
                GrpChart.Text = "Radar"
                lstLabelStyle.Visible = True
                lstLabelStyle.Items.Clear()
                lstLabelStyle.Items.Add("Marker")
                lstLabelStyle.Items.Add("Line")
                Label2.Visible = True
                Label2.Text = "Marker Style"
                Label3.Visible = True
                Label3.Text = "Area Drawing Style"
                ' The order differs from Polar (Clear comes before Visible), but the resulting
                ' state is the same.
                LstDoughNutRadius.Items.Clear()
                LstDoughNutRadius.Visible = True
                LstDoughNutRadius.Items.Add("Circle")
                LstDoughNutRadius.Items.Add("Polygon")
                lstDrawingStyle.Items.Clear()
                lstDrawingStyle.Visible = True
                lstDrawingStyle.Items.Add("Circular")
                lstDrawingStyle.Items.Add("Radial")
                lstDrawingStyle.Items.Add("Horizontal")
                RemoveHandler LstDoughNutRadius.SelectedIndexChanged, AddressOf LstDoughNutRadius_SelectedIndexChanged
                RemoveHandler lstLabelStyle.SelectedIndexChanged, AddressOf lstLabelStyle_SelectedIndexChanged
                RemoveHandler lstDrawingStyle.SelectedIndexChanged, AddressOf lstDrawingStyle_SelectedIndexChanged
                LstDoughNutRadius.SelectedIndex = 0
                lstLabelStyle.SelectedIndex = 0
                lstDrawingStyle.SelectedIndex = 0
                Label5.Visible = True
                Label5.Text = "Drawing Style"
                CmdMagnify.Visible = False
            ' In Funnel and Pyramid, lstLabelStyle holds the type's main style. LstDoughNutRadius
            ' holds label placement and lstDrawingStyle holds the base shape. Funnel1, captioned
            ' by Label4, holds the gap.
            Case "Funnel"
                GrpChart.Visible = True
                GrpChart.Text = "Funnel"
                lstLabelStyle.Visible = True
                lstLabelStyle.Items.Clear()
                lstLabelStyle.Items.Add("YIsHeight")
                lstLabelStyle.Items.Add("YIsWidth")
                Label2.Visible = True
                Label2.Text = "Funnel Style"
                Label3.Visible = True
                Label3.Text = "Label Style"
                LstDoughNutRadius.Visible = True
                LstDoughNutRadius.Items.Clear()
                LstDoughNutRadius.Items.Add("Outside")
                LstDoughNutRadius.Items.Add("Inside")
                lstDrawingStyle.Visible = True
                lstDrawingStyle.Items.Clear()
                lstDrawingStyle.Items.Add("CircularBase")
                lstDrawingStyle.Items.Add("SquareBase")
                RemoveHandler LstDoughNutRadius.SelectedIndexChanged, AddressOf LstDoughNutRadius_SelectedIndexChanged
                RemoveHandler lstLabelStyle.SelectedIndexChanged, AddressOf lstLabelStyle_SelectedIndexChanged
                RemoveHandler lstDrawingStyle.SelectedIndexChanged, AddressOf lstDrawingStyle_SelectedIndexChanged
                LstDoughNutRadius.SelectedIndex = 0
                lstLabelStyle.SelectedIndex = 0
                lstDrawingStyle.SelectedIndex = 0
                Label4.Visible = True
                Label4.Text = "Funnel Gap"
                Label5.Visible = True
                Label5.Text = "Drawing Style"
                Funnel1.Visible = True
                ' Resets the gap to 0 whenever Funnel or Pyramid is selected again, so a gap
                ' chosen for one type does not carry over.
                Funnel1.Value = 0
                CmdMagnify.Visible = False
            ' Pyramid mirrors Funnel except that the first list offers Linear or Surface value
            ' types.
            Case "Pyramid"
                GrpChart.Visible = True
                GrpChart.Text = "Pyramid"
                lstLabelStyle.Visible = True
                lstLabelStyle.Items.Clear()
                lstLabelStyle.Items.Add("Linear")
                lstLabelStyle.Items.Add("Surface")
                Label2.Visible = True
                Label2.Text = "Value Type"
                Label3.Visible = True
                Label3.Text = "Labels Style"
                LstDoughNutRadius.Visible = True
                LstDoughNutRadius.Items.Clear()
                LstDoughNutRadius.Items.Add("Outside")
                LstDoughNutRadius.Items.Add("Inside")
                lstDrawingStyle.Visible = True
                lstDrawingStyle.Items.Clear()
                lstDrawingStyle.Items.Add("CircularBase")
                lstDrawingStyle.Items.Add("SquareBase")
                RemoveHandler LstDoughNutRadius.SelectedIndexChanged, AddressOf LstDoughNutRadius_SelectedIndexChanged
                RemoveHandler lstLabelStyle.SelectedIndexChanged, AddressOf lstLabelStyle_SelectedIndexChanged
                RemoveHandler lstDrawingStyle.SelectedIndexChanged, AddressOf lstDrawingStyle_SelectedIndexChanged
                LstDoughNutRadius.SelectedIndex = 0
                lstLabelStyle.SelectedIndex = 0
                lstDrawingStyle.SelectedIndex = 0
                Label4.Visible = True
                Label4.Text = "Pyramid Gap"
                Label5.Visible = True
                Label5.Text = "Drawing Style"
                Funnel1.Visible = True
                Funnel1.Value = 0
                CmdMagnify.Visible = False
        End Select
        ' RemoveHandler does nothing when the handler is not attached. Removing before adding
        ' therefore leaves exactly one subscription per list, whatever the case did, instead of
        ' adding another copy on each chart-type change.
        RemoveHandler LstDoughNutRadius.SelectedIndexChanged, AddressOf LstDoughNutRadius_SelectedIndexChanged
        RemoveHandler lstLabelStyle.SelectedIndexChanged, AddressOf lstLabelStyle_SelectedIndexChanged
        RemoveHandler lstDrawingStyle.SelectedIndexChanged, AddressOf lstDrawingStyle_SelectedIndexChanged
        AddHandler LstDoughNutRadius.SelectedIndexChanged, AddressOf LstDoughNutRadius_SelectedIndexChanged
        AddHandler lstLabelStyle.SelectedIndexChanged, AddressOf lstLabelStyle_SelectedIndexChanged
        AddHandler lstDrawingStyle.SelectedIndexChanged, AddressOf lstDrawingStyle_SelectedIndexChanged
        ' Runs only after each list has its default selection and its handlers are attached again.
        ChartTypeCases()
    End Sub

End Class
