' Applies the chart type picked in lstChartType to Chart1 and sets up the series, chart area and
' title to match, taking data-column names from CboXAxis and CboYAxis. One Select Case branch sets
' the ChartType of both series, binds Series1's X and Y members, and adds type-specific custom
' properties. Those property values come from three shared list boxes, lstLabelStyle,
' LstDoughNutRadius and lstDrawingStyle, and each list means something different for each chart
' type. After the branch, shared steps index Series1, sort it by Y and style both axis scroll
' bars. Settings are written onto the existing chart and never reset, so anything a branch leaves
' unset keeps the value an earlier call gave it.
Partial Class FrmNavigate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every lookup by name assumes the chart already holds series Series1 and Series2 and a chart
    ''' area named Default. A missing name makes the collection indexer throw. The exception lands
    ''' in the empty Catch, which skips every later step of the Try block, including the sort and
    ''' the scroll-bar styling.
    ''' </summary>
    Private Sub ChartTypeCases()
        Try
            ' The wait cursor is reset at the end of the method, outside the Try, so it is
            ' restored even when a branch throws.
            Me.Cursor = Cursors.WaitCursor
            ' Paired with EndProgressBar after the Try block; because the Catch takes every
            ' exception, that call runs even if this call or any branch throws.
            GlobalVariable1.STartProgressBar()

            ' Matching is on the exact text of the list. Text that matches no Case runs no branch,
            ' but the legend, indexing, sort and scroll-bar steps after End Select still run
            ' against whatever setup the chart already has.
            Select Case lstChartType.Text

                Case "Bar"
                    ' Series2 gets the same chart type in every branch so both series draw alike,
                    ' but only Series1's data members and custom properties are set in this
                    ' method.
                    Chart1.Series("Series1").ChartType = DataVisualization.Charting.SeriesChartType.Bar
                    Chart1.Series("Series2").ChartType = DataVisualization.Charting.SeriesChartType.Bar
                    ' Only this branch calls ToString on the selected items; the other branches
                    ' hand SelectedItem, an Object, straight to the String property and rely on
                    ' implicit conversion. With no selection, ToString throws here and the method
                    ' ends through the Catch.
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem.ToString()
                    ' Bar is the only branch that sets indexing itself; the shared steps after the
                    ' Select set it again for every type.
                    Chart1.Series("Series1").IsXValueIndexed = True
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem.ToString()
                    title1.Text = "3D Bar chart."
                    Chart1.ChartAreas("Default").AxisX.IsMarginVisible = False
                    ' Bar and Cylinder never set Enable3D, so whether they draw in 3D depends on
                    ' what an earlier call left. Right-angle axes give a 3D view with no
                    ' perspective.
                    Chart1.ChartAreas("Default").Area3DStyle.IsRightAngleAxes = True

                Case "Cylinder"
                    Chart1.Series("Series1").ChartType = DataVisualization.Charting.SeriesChartType.Bar
                    Chart1.Series("Series2").ChartType = DataVisualization.Charting.SeriesChartType.Bar
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                    title1.Text = "3D Cylinder chart."
                    Chart1.ChartAreas("Default").AxisX.IsMarginVisible = False
                    Chart1.ChartAreas("Default").Area3DStyle.IsRightAngleAxes = True
                    ' Custom properties written through the indexer stay on Series1 until
                    ' overwritten, so a later call that picks Bar still carries this DrawingStyle
                    ' value.
                    Chart1.Series("Series1")("DrawingStyle") = "Cylinder" ' Draw as a cylinder.


                Case "Point"
                    Chart1.Series("Series1").ChartType = DataVisualization.Charting.SeriesChartType.Point
                    Chart1.Series("Series2").ChartType = DataVisualization.Charting.SeriesChartType.Point
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                    Chart1.Series("Series1").IsValueShownAsLabel = True
                    Chart1.Series("Series1")("LabelStyle") = "Center"
                    Dim doughnutradius_point As Short

                    ' CInt parses the list text and rounds, so "8" gives a marker size of 8. Text
                    ' that is not a number throws, and a result outside -32768 to 32767 overflows
                    ' the narrowing into the Short; both end in the Catch.
                    doughnutradius_point = CInt(LstDoughNutRadius.SelectedItem.ToString())
                    Chart1.Series("Series1").MarkerSize = doughnutradius_point
                    Dim MarkerstyleValue As Integer
                    ' Maps the full item text, such as "MarkerStyle.Circle", to the MarkerStyle
                    ' enum values Square 1, Circle 2, Diamond 3, Triangle 4 and Cross 5. When
                    ' nothing matches, the Integer keeps its default of 0, which is
                    ' MarkerStyle.None, so no markers are drawn.
                    If lstLabelStyle.SelectedItem = "MarkerStyle.Circle" Then
                        MarkerstyleValue = 2
                    ElseIf lstLabelStyle.SelectedItem = "MarkerStyle.Cross" Then
                        MarkerstyleValue = 5
                    ElseIf lstLabelStyle.SelectedItem = "MarkerStyle.Square" Then
                        MarkerstyleValue = 1
                    ElseIf lstLabelStyle.SelectedItem = "MarkerStyle.Diamond" Then
                        MarkerstyleValue = 3
                    ElseIf lstLabelStyle.SelectedItem = "MarkerStyle.Triangle" Then
                        MarkerstyleValue = 4
                    End If
                    ' The Integer is converted to the MarkerStyle enum implicitly on assignment.
                    Chart1.Series("Series1").MarkerStyle = MarkerstyleValue
                    Chart1.ChartAreas("Default").Area3DStyle.Enable3D = True
                    title1.Text = "3D Point chart."

                Case "Bubble"
                    Chart1.Series("Series1").ChartType = DataVisualization.Charting.SeriesChartType.Bubble
                    Chart1.Series("Series2").ChartType = DataVisualization.Charting.SeriesChartType.Bubble
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                    Dim MarkerstyleValues As Integer
                    ' Same text-to-value table as the Point branch, with the same fallback to 0
                    ' when no item matches.
                    If lstLabelStyle.SelectedItem = "MarkerStyle.Circle" Then
                        MarkerstyleValues = 2
                    ElseIf lstLabelStyle.SelectedItem = "MarkerStyle.Cross" Then
                        MarkerstyleValues = 5
                    ElseIf lstLabelStyle.SelectedItem = "MarkerStyle.Square" Then
                        MarkerstyleValues = 1
                    ElseIf lstLabelStyle.SelectedItem = "MarkerStyle.Diamond" Then
                        MarkerstyleValues = 3
                    ElseIf lstLabelStyle.SelectedItem = "MarkerStyle.Triangle" Then
                        MarkerstyleValues = 4
                    End If
                    Chart1.Series("Series1").MarkerStyle = MarkerstyleValues
                    Dim doughnutradiuss As Short

                    ' Same Short narrowing and the same failure cases as the Point branch, but
                    ' here the number becomes the BubbleMaxSize custom property rather than a
                    ' marker size.
                    doughnutradiuss = CInt(LstDoughNutRadius.SelectedItem.ToString())
                    ' CInt widens the Short back, and the Integer is stored as the property's
                    ' string form, so 20 becomes "20".
                    Chart1.Series("Series1")("BubbleMaxSize") = CInt(doughnutradiuss)
                    Chart1.Series("Series1")("BubbleUseSizeForLabel") = "true"
                    Chart1.ChartAreas("Default").Area3DStyle.Enable3D = True
                    title1.Text = "3D Bubble chart."

                Case "Line"
                    ' Line, Spline, StepLine, FastLine and Column follow one pattern: value labels
                    ' on, X-axis margin on and 3D on. They differ only in ChartType and title.
                    Chart1.Series("Series1").ChartType = DataVisualization.Charting.SeriesChartType.Line
                    Chart1.Series("Series2").ChartType = DataVisualization.Charting.SeriesChartType.Line
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                    Chart1.Series("Series1").IsValueShownAsLabel = True
                    Chart1.ChartAreas("Default").AxisX.IsMarginVisible = True
                    Chart1.ChartAreas("Default").Area3DStyle.Enable3D = True
                    title1.Text = "3D Line chart."

                Case "Spline"
                    Chart1.Series("Series1").ChartType = DataVisualization.Charting.SeriesChartType.Spline
                    Chart1.Series("Series2").ChartType = DataVisualization.Charting.SeriesChartType.Spline
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                    Chart1.Series("Series1").IsValueShownAsLabel = True
                    Chart1.ChartAreas("Default").AxisX.IsMarginVisible = True
                    Chart1.ChartAreas("Default").Area3DStyle.Enable3D = True
                    title1.Text = "3D Spline chart."

                Case "Area"
                    Chart1.Series("Series1").ChartType = DataVisualization.Charting.SeriesChartType.Area
                    Chart1.Series("Series2").ChartType = DataVisualization.Charting.SeriesChartType.Area

                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                    ' Area and SplineArea both use a tension of 0.6 for Series1.
                    Chart1.Series("Series1")("LineTension") = "0.6"
                    Chart1.ChartAreas("Default").AxisX.IsMarginVisible = False
                    Chart1.ChartAreas("Default").Area3DStyle.Enable3D = True
                    ' Assigning CustomProperties as a whole string replaces Series1's entire
                    ' custom-property list with this one entry. The indexer writes elsewhere add
                    ' or change only one key.
                    Chart1.Series("Series1").CustomProperties = "ShowMarkerLines=true"
                    title1.Text = "3D Area chart."

                Case "SplineArea"
                    Chart1.Series("Series1").ChartType = DataVisualization.Charting.SeriesChartType.SplineArea

                    Chart1.Series("Series2").ChartType = DataVisualization.Charting.SeriesChartType.SplineArea

                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                    Chart1.Series("Series1")("LineTension") = "0.6"
                    Chart1.ChartAreas("Default").AxisX.IsMarginVisible = False
                    Chart1.ChartAreas("Default").Area3DStyle.Enable3D = True
                    ' SplineArea writes ShowMarkerLines through the indexer, so the LineTension
                    ' set just above stays alongside it.
                    Chart1.Series("Series1")("ShowMarkerLines") = "true"
                    title1.Text = "3D SplineArea chart."

                Case "Doughnut"
                    Chart1.Series("Series1").ChartType = DataVisualization.Charting.SeriesChartType.Doughnut
                    Chart1.Series("Series2").ChartType = DataVisualization.Charting.SeriesChartType.Doughnut
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem

                    ' For Doughnut and Pie, the lstLabelStyle text is copied verbatim as
                    ' PieLabelStyle, so the list items must be values the chart library accepts
                    ' for that property.
                    Chart1.Series("Series1")("PieLabelStyle") = lstLabelStyle.SelectedItem.ToString()

                    Dim doughnutradius As String

                    ' Passed on as text with no numeric conversion, unlike the Point and Bubble
                    ' branches that read the same list.
                    doughnutradius = LstDoughNutRadius.SelectedItem.ToString()
                    Chart1.Series("Series1")("DoughnutRadius") = doughnutradius

                    Chart1.ChartAreas("Default").Area3DStyle.Enable3D = True
                    title1.Text = "3D Doughnut chart."
                Case "Pie"
                    ' When both combos name the same column, a message box appears, but the branch
                    ' carries on and binds that column to both X and Y.
                    If CboXAxis.SelectedItem.ToString() = CboYAxis.SelectedItem.ToString() Then

                        MessageBox.Show("", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    ' Pie is the only branch that gives Series1 its own legend.
                    Chart1.Series("Series1").ChartType = DataVisualization.Charting.SeriesChartType.Pie
                    Chart1.Series("Series2").ChartType = DataVisualization.Charting.SeriesChartType.Pie
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                    Chart1.Series("Series1")("PieLabelStyle") = lstLabelStyle.SelectedItem.ToString()
                    Chart1.Series("Series1").IsValueShownAsLabel = True

                    ' The FindByName check lets this branch run again and again; adding a second
                    ' legend with an existing name would make the collection throw.
                    If Chart1.Legends.FindByName("Legend2") Is Nothing Then
                        Chart1.Legends.Add(New DataVisualization.Charting.Legend("Legend2"))
                    End If
                    ' Dock The Legend 2 To Chart Area
                    Chart1.Legends("Legend2").DockedToChartArea = "Default"
                    ' Bind Series To Legend 2
                    Chart1.Series("Series1").Legend = "Legend2"
                    Chart1.Series("Series1").IsVisibleInLegend = True

                    Chart1.ChartAreas("Default").Area3DStyle.Enable3D = True
                    title1.Text = "3D Pie chart."


                Case "Polar"
                    Chart1.Series("Series1").ChartType = DataVisualization.Charting.SeriesChartType.Polar
                    Chart1.Series("Series2").ChartType = DataVisualization.Charting.SeriesChartType.Polar
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                    ' Polar and Radar reuse the three lists: lstLabelStyle supplies the drawing
                    ' style, LstDoughNutRadius the area drawing style and lstDrawingStyle the
                    ' circular label style. All are passed as text without checks.
                    Chart1.Series("Series1")("PolarDrawingStyle") = lstLabelStyle.SelectedItem.ToString() ' PolygonPoint
                    Chart1.Series("Series1")("AreaDrawingStyle") = LstDoughNutRadius.SelectedItem.ToString() 'Polygon
                    Chart1.Series("Series1")("CircularLabelsStyle") = lstDrawingStyle.SelectedItem.ToString() 'Radial

                    Chart1.ChartAreas("Default").Area3DStyle.Enable3D = True
                    title1.Text = "3D Polar chart."

                Case "Radar"
                    Chart1.Series("Series1").ChartType = DataVisualization.Charting.SeriesChartType.Radar
                    Chart1.Series("Series2").ChartType = DataVisualization.Charting.SeriesChartType.Radar
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                    ' The same list-to-property assignment as the Polar branch, with the Radar
                    ' drawing-style key.
                    Chart1.Series("Series1")("RadarDrawingStyle") = lstLabelStyle.SelectedItem.ToString() ' PolygonPoint
                    Chart1.Series("Series1")("AreaDrawingStyle") = LstDoughNutRadius.SelectedItem.ToString() 'Polygon
                    Chart1.Series("Series1")("CircularLabelsStyle") = lstDrawingStyle.SelectedItem.ToString() ' Radial

                    Chart1.ChartAreas("Default").Area3DStyle.Enable3D = True
                    title1.Text = "3D Radar chart."


                Case "Funnel"
                    Chart1.Series("Series1").ChartType = DataVisualization.Charting.SeriesChartType.Funnel
                    Chart1.Series("Series2").ChartType = DataVisualization.Charting.SeriesChartType.Funnel
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem

                    Chart1.Series("Series1").IsValueShownAsLabel = True
                    ' In Funnel, lstLabelStyle sets the funnel shape style, LstDoughNutRadius the
                    ' label style, and lstDrawingStyle the 3D drawing style further down.
                    Chart1.Series("Series1")("FunnelStyle") = lstLabelStyle.SelectedItem.ToString()

                    Chart1.Series("Series1")("FunnelLabelStyle") = LstDoughNutRadius.SelectedItem.ToString()

                    Chart1.Series("Series1")("FunnelOutsideLabelPlacement") = "Left"
                    ' For a fractional value, Convert.ToInt32 rounds to the nearest integer and
                    ' sends halves to the even one: 2.5 gives 2 and 3.5 gives 4.
                    Dim numValue As Integer = Convert.ToInt32(Funnel1.Value)
                    ' The Integer becomes the property's string implicitly. Funnel1 also supplies
                    ' the gap for the Pyramid branch.
                    Chart1.Series("Series1")("FunnelPointGap") = numValue
                    ' A minimum height of 1 keeps very small points drawn as at least a thin
                    ' slice.
                    Chart1.Series("Series1")("FunnelMinPointHeight") = "1"

                    ' Enable 3D.
                    Chart1.ChartAreas("Default").Area3DStyle.Enable3D = True
                    ' Set drawing
                    ' styles
                    Chart1.Series("Series1")("Funnel3DRotationAngle") = "7"
                    ' The rotation angle is fixed at 7 while the 3D drawing style comes from the
                    ' list.
                    Chart1.Series("Series1")("Funnel3DDrawingStyle") = lstDrawingStyle.SelectedItem.ToString()
                    title1.Text = "3D Funnel chart."

                Case "Pyramid"
                    Chart1.Series("Series1").ChartType = DataVisualization.Charting.SeriesChartType.Pyramid
                    Chart1.Series("Series2").ChartType = DataVisualization.Charting.SeriesChartType.Pyramid
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                    Chart1.Series("Series1").IsValueShownAsLabel = True
                    ' The height style is fixed here, while the value type and label style come
                    ' from lstLabelStyle and LstDoughNutRadius.
                    Chart1.Series("Series1")("PyramidStyle") = "YIsHeight"
                    Chart1.Series("Series1")("PyramidValueType") = lstLabelStyle.SelectedItem.ToString()
                    Chart1.Series("Series1")("PyramidLabelStyle") = LstDoughNutRadius.SelectedItem.ToString()

                    Chart1.Series("Series1")("PyramidOutsideLabelPlacement") = "Left"
                    ' Each Case block is its own scope in Visual Basic, so reusing the name
                    ' numValue from the Funnel branch does not clash.
                    Dim numValue As Integer = Convert.ToInt32(Funnel1.Value)
                    Chart1.Series("Series1")("PyramidPointGap") = numValue
                    Chart1.Series("Series1")("PyramidMinPointHeight") = "1"
                    ' Enable 3D.
                    Chart1.ChartAreas("Default").Area3DStyle.Enable3D = True
                    ' Set drawing
                    ' styles
                    Chart1.Series("Series1")("Pyramid3DRotationAngle") = "7"
                    ' Same fixed angle of 7 and list-driven 3D drawing style as Funnel.
                    Chart1.Series("Series1")("Pyramid3DDrawingStyle") = lstDrawingStyle.SelectedItem.ToString()
                    title1.Text = "3D Pyramid chart."


                Case "Range"
                    Chart1.Series("Series1").ChartType = DataVisualization.Charting.SeriesChartType.Range
                    Chart1.Series("Series2").ChartType = DataVisualization.Charting.SeriesChartType.Range
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                    Chart1.Series("Series1")("LineTension") = "0.5"
                    Chart1.ChartAreas("Default").AxisX.IsMarginVisible = False
                    ' Whole-string assignment, as in the Area branch, which replaces the
                    ' LineTension written just above; the spaces around the equals sign are part
                    ' of the stored text.
                    Chart1.Series("Series1").CustomProperties = "ShowMarkerLines = true"
                    Chart1.ChartAreas("Default").Area3DStyle.Enable3D = True
                    Chart1.ChartAreas("Default").Area3DStyle.LightStyle = DataVisualization.Charting.LightStyle.Simplistic
                    ' Perspective only takes effect because right-angle axes are turned off on the
                    ' next line. These 3D settings stay in place for later types that do not set
                    ' them.
                    Chart1.ChartAreas("Default").Area3DStyle.Perspective = 10
                    Chart1.ChartAreas("Default").Area3DStyle.IsRightAngleAxes = False
                    title1.Text = "3D Range chart."
                Case "SplineRange"
                    Chart1.Series("Series1").ChartType = DataVisualization.Charting.SeriesChartType.SplineRange
                    Chart1.Series("Series2").ChartType = DataVisualization.Charting.SeriesChartType.SplineRange
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                    Chart1.Series("Series1")("LineTension") = "0.5"
                    Chart1.ChartAreas("Default").AxisX.IsMarginVisible = False
                    ' Show lines on markers.
                    Chart1.Series("Series1")("ShowMarkerLines") = "true"
                    ' SplineRange sets the same lighting, perspective and axis settings as Range,
                    ' but keeps LineTension because it writes ShowMarkerLines through the indexer.
                    Chart1.ChartAreas("Default").Area3DStyle.Enable3D = True
                    Chart1.ChartAreas("Default").Area3DStyle.LightStyle = DataVisualization.Charting.LightStyle.Simplistic
                    Chart1.ChartAreas("Default").Area3DStyle.Perspective = 10
                    Chart1.ChartAreas("Default").Area3DStyle.IsRightAngleAxes = False
                    title1.Text = "3D SplineRange chart."

                Case "StepLine"
                    Chart1.Series("Series1").ChartType = DataVisualization.Charting.SeriesChartType.StepLine
                    Chart1.Series("Series2").ChartType = DataVisualization.Charting.SeriesChartType.StepLine
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                    Chart1.Series("Series1").IsValueShownAsLabel = True
                    Chart1.ChartAreas("Default").AxisX.IsMarginVisible = True
                    Chart1.ChartAreas("Default").Area3DStyle.Enable3D = True
                    title1.Text = "3D StepLine chart."

                Case "FastLine"
                    Chart1.Series("Series1").ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                    Chart1.Series("Series2").ChartType = DataVisualization.Charting.SeriesChartType.FastLine
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                    Chart1.Series("Series1").IsValueShownAsLabel = True
                    Chart1.ChartAreas("Default").AxisX.IsMarginVisible = True
                    Chart1.ChartAreas("Default").Area3DStyle.Enable3D = True
                    title1.Text = "3D FastLine chart."

                Case "Column"
                    Chart1.Series("Series1").ChartType = DataVisualization.Charting.SeriesChartType.Column
                    Chart1.Series("Series2").ChartType = DataVisualization.Charting.SeriesChartType.Column
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                    Chart1.Series("Series1").IsValueShownAsLabel = True
                    Chart1.ChartAreas("Default").AxisX.IsMarginVisible = True
                    Chart1.ChartAreas("Default").Area3DStyle.Enable3D = True
                    title1.Text = "3D Column chart."
            End Select

            ' The string "true" converts implicitly to Boolean True. This runs for every type, so
            ' a legend entry for Series1 is turned back on after any branch.
            Chart1.Series("Series1").IsVisibleInLegend = "true"


            ' With indexing on, points are placed at positions 1, 2, 3 in collection order rather
            ' than at their X values, so the sort below decides the horizontal order.
            Chart1.Series("Series1").IsXValueIndexed = True
            ' Sorts only Series1's points by their first Y value, smallest first. For example,
            ' points with Y 30, 10 and 20 are drawn as 10, 20, 30 at positions 1, 2, 3. Series2
            ' keeps its order.
            Chart1.DataManipulator.Sort(DataVisualization.Charting.PointSortOrder.Ascending, "Y", "Series1")


            ' A 15-pixel bar with small-scroll buttons and a light grey background, used when the
            ' X axis view is zoomed.
            Chart1.ChartAreas("Default").AxisX.ScrollBar.Size = 15.0
            Chart1.ChartAreas("Default").AxisX.ScrollBar.ButtonStyle = DataVisualization.Charting.ScrollBarButtonStyles.SmallScroll
            Chart1.ChartAreas("Default").AxisX.ScrollBar.BackColor = Drawing.Color.LightGray


            ' The Y axis scroll bar gets the same size, buttons and color as the X axis so both
            ' match.
            Chart1.ChartAreas("Default").AxisY.ScrollBar.Size = 15.0
            Chart1.ChartAreas("Default").AxisY.ScrollBar.ButtonStyle = DataVisualization.Charting.ScrollBarButtonStyles.SmallScroll
            Chart1.ChartAreas("Default").AxisY.ScrollBar.BackColor = Drawing.Color.LightGray


        Catch

        End Try
        ' Runs once the Try block exits, normally or through the Catch, closing the call made at
        ' the start.
        GlobalVariable1.EndProgressBar()

        ' Restores the normal cursor after the busy period, matching the wait cursor set at the
        ' start.
        Me.Cursor = Cursors.Default
    End Sub

End Class
