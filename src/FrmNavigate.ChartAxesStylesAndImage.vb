' Binds the chart's single series, "Series1", to the columns picked in the X and Y combo boxes,
' and rebuilds styling through ChartTypeCases when a style control changes. It also applies 3D
' inclination and rotation, animates the chart on two timers, and exports the rendered chart to a
' file or the clipboard. The handlers share the Incl, Rot and angle fields. The timers are started
' only by a successful pass through the Y-axis handler. Even then, they change nothing unless
' ChkRotate is checked and the chart type matches one they handle.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Imaging
Imports System.IO
Partial Public Class FrmNavigate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every listed chart type gets the same X/Y binding. A chart type whose text matches no case
    ''' leaves the old binding in place, but the legend, indexing and sort steps after the Select
    ''' still run. Any exception, such as a missing "Series1", is discarded, so the chart simply
    ''' keeps its previous state.
    ''' </summary>
    Private Sub CboXAxis_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboXAxis.SelectedIndexChanged
        Try

            ' Matching is on the displayed text of lstChartType, so a renamed list entry silently
            ' falls through every case.
            Select Case lstChartType.Text
                Case "Bar"
                    ' XValueMember and YValueMembers name data-source columns, and the chart reads
                    ' them when it is data-bound. SelectedItem is converted to a string implicitly
                    ' here.
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Cylinder"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Point"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Bubble"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Line"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Spline"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Area"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "SplineArea"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Doughnut"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Pie"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Polar"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Funnel"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Pyramid"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Range"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "SplineRange"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "StepLine"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "FastLine"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Column"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
            End Select
            ' The string "true" is converted to Boolean True by Visual Basic's implicit
            ' conversion.
            Chart1.Series("Series1").IsVisibleInLegend = "true"
            ' With indexed X values, points are spaced evenly by position and the X value serves
            ' only as a label. This lets the Y sort below reorder the drawing order.
            Chart1.Series("Series1").IsXValueIndexed = True
            ' Sorts Series1 by Y ascending. Combined with indexing, Y values 5, 2 and 9 are drawn
            ' left to right as 2, 5 and 9.
            Chart1.DataManipulator.Sort(DataVisualization.Charting.PointSortOrder.Ascending, "Y", "Series1")
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Performs the same binding as the X-axis handler, but first rejects a pair in which both axes
    ''' name the same column, and it also starts the animation timers.
    ''' </summary>
    Private Sub CboYAxis_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboYAxis.SelectedIndexChanged
        Try
            ' If either combo box has no selection, ToString throws. The Catch swallows the
            ' exception, and execution continues to the timer starts below.
            If CboXAxis.SelectedItem.ToString = CboYAxis.SelectedItem.ToString Then
                MessageBox.Show("Both X & Y axis is Same", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Exit Sub leaves before the timers are started, so a same-column choice does not
                ' begin the animation.
                Exit Sub
            End If

            Select Case lstChartType.Text
                Case "Bar"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Cylinder"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Point"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Bubble"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Line"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Spline"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Area"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "SplineArea"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Doughnut"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Pie"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Polar"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Funnel"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Pyramid"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Range"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "SplineRange"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "StepLine"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "FastLine"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
                Case "Column"
                    Chart1.Series("Series1").XValueMember = CboXAxis.SelectedItem
                    Chart1.Series("Series1").YValueMembers = CboYAxis.SelectedItem
            End Select
            Chart1.Series("Series1").IsVisibleInLegend = "true"
            Chart1.Series("Series1").IsXValueIndexed = True
            Chart1.DataManipulator.Sort(DataVisualization.Charting.PointSortOrder.Ascending, "Y", "Series1")
        Catch
        End Try
        ' The timers are started after every Y change, including one whose binding failed inside
        ' the Try. Starting an already running timer leaves it running.
        Timer1.Start()
        Timer2.Start()
    End Sub


    ''' <summary>
    ''' Label style, doughnut radius, drawing style and funnel changes all go through
    ''' ChartTypeCases, so the chart styling is rebuilt from the current state of every control
    ''' rather than patched one property at a time.
    ''' </summary>
    Private Sub lstLabelStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstLabelStyle.SelectedIndexChanged
        ChartTypeCases()
    End Sub

    Private Sub LstDoughNutRadius_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LstDoughNutRadius.SelectedIndexChanged
        Call ChartTypeCases()
    End Sub

    Private Sub lstDrawingStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstDrawingStyle.SelectedIndexChanged
        Call ChartTypeCases()
    End Sub

    Private Sub Funnel1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Funnel1.ValueChanged
        Call ChartTypeCases()
    End Sub

    Private Sub Inclination_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Inclination.ValueChanged
        ' The value wraps to the opposite end once it passes the limits, so 91 becomes -90 and -91
        ' becomes 90. The control itself keeps showing 91 or -91.
        Incl = Convert.ToInt32(Inclination.Value)
        If Incl > 90 Then Incl = -90
        If Incl < -90 Then Incl = 90

        Try
            ' Area3DStyle.Inclination accepts -90 to 90. Any failure, including a missing
            ' "Default" chart area, is ignored.
            Chart1.ChartAreas("Default").Area3DStyle.Inclination = Incl
        Catch
        End Try

    End Sub

    Private Sub Rotation_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rotation.ValueChanged
        ' Rotation wraps the same way over -180 to 180, so 181 becomes -180 and -181 becomes 180.
        ' The control is not updated to match.
        Rot = Convert.ToInt32(Rotation.Value)
        If Rot > 180 Then Rot = -180
        If Rot < -180 Then Rot = 180

        Try
            Chart1.ChartAreas("Default").Area3DStyle.Rotation = Rot
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Spins Area and SplineArea charts 3 degrees per tick. Other chart types are left alone, even
    ''' when ChkRotate is checked.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        If ChkRotate.Checked Then
            Select Case lstChartType.Text
                Case "Area"
                    Try
                        ' From 177, the next tick gives 180. The tick after that sees 180, which
                        ' is above 177, and jumps to -180, so the value never leaves the -180 to
                        ' 180 range.
                        If Chart1.ChartAreas(0).Area3DStyle.Rotation <= 177 Then
                            ' This handler addresses the chart area by index 0, whereas the slider
                            ' handlers use the name "Default".
                            Chart1.ChartAreas(0).Area3DStyle.Rotation += 3
                        Else
                            Chart1.ChartAreas(0).Area3DStyle.Rotation = -180
                        End If
                    Catch
                    End Try
                Case "SplineArea"
                    Try
                        If Chart1.ChartAreas(0).Area3DStyle.Rotation <= 177 Then
                            Chart1.ChartAreas(0).Area3DStyle.Rotation += 3
                        Else
                            Chart1.ChartAreas(0).Area3DStyle.Rotation = -180
                        End If
                    Catch
                    End Try
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Turns Pie and Doughnut charts by 1 degree per tick through the PieStartAngle custom
    ''' property. Both chart types share the single angle field, so switching between them continues
    ''' from the current angle.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        If ChkRotate.Checked Then
            Select Case lstChartType.Text
                Case "Doughnut"
                    angle += 1

                    ' Resetting at 360 keeps the angle within 0 to 359. For example, 359 becomes
                    ' 360 on the next tick and is reset to 0.
                    If angle >= 360 Then
                        angle = 0
                    End If

                    ' Custom properties take string values, so the angle is passed as its text
                    ' form.
                    Chart1.Series("Series1")("PieStartAngle") = angle.ToString()
                Case "Pie"
                    angle += 1

                    If angle >= 360 Then
                        angle = 0
                    End If

                    Chart1.Series("Series1")("PieStartAngle") = angle.ToString()

            End Select
        End If

    End Sub
    ''' <summary>
    ''' Asks for a file name and saves the rendered chart. The image format comes from the end of
    ''' the chosen name, not from the selected filter.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Bmp is the fallback when the name ends in none of the checked endings, for example a
        ' name picked under "All files" with another extension.
        Dim ChartImageType As ChartImageFormat = ChartImageFormat.Bmp

        ' Open save file dialog
        Dim saveFileDialog1 As New SaveFileDialog()

        saveFileDialog1.Filter = "Bitmap (*.bmp)|*.bmp|JPEG (*.jpg)|*.jpg|PNG (*.png)|*.png|EMF (*.emf)|*.emf|GIF (*.gif)|*.gif|TIFF (*.tif)|*.tif|All files (*.*)|*.*"
        ' FilterIndex is 1-based, so 2 preselects the JPEG entry.
        saveFileDialog1.FilterIndex = 2
        saveFileDialog1.RestoreDirectory = True

        ' Cancelling the dialog leaves the chart and the disk untouched.
        If saveFileDialog1.ShowDialog() = DialogResult.OK Then
            ' Set image format based on file extension
            If saveFileDialog1.FileName.EndsWith("bmp", StringComparison.OrdinalIgnoreCase) Then
                ChartImageType = ChartImageFormat.Bmp
            ElseIf saveFileDialog1.FileName.EndsWith("jpg", StringComparison.OrdinalIgnoreCase) OrElse saveFileDialog1.FileName.EndsWith("jpeg", StringComparison.OrdinalIgnoreCase) Then
                ChartImageType = ChartImageFormat.Jpeg
            ElseIf saveFileDialog1.FileName.EndsWith("emf", StringComparison.OrdinalIgnoreCase) Then
                ChartImageType = ChartImageFormat.Emf
            ElseIf saveFileDialog1.FileName.EndsWith("gif", StringComparison.OrdinalIgnoreCase) Then
                ChartImageType = ChartImageFormat.Gif
            ElseIf saveFileDialog1.FileName.EndsWith("png", StringComparison.OrdinalIgnoreCase) Then
                ChartImageType = ChartImageFormat.Png
            ElseIf saveFileDialog1.FileName.EndsWith("tif", StringComparison.OrdinalIgnoreCase) Then
                ChartImageType = ChartImageFormat.Tiff
            ElseIf saveFileDialog1.FileName.EndsWith("svg", StringComparison.OrdinalIgnoreCase) Then
                ChartImageType = ChartImageFormat.Jpeg
            End If

            ' Save chart
            Chart1.SaveImage(saveFileDialog1.FileName, ChartImageType)
        End If
    End Sub



    ''' <summary>
    ''' Copies the current chart to the clipboard as a bitmap, rendering it through a memory stream
    ''' instead of a file.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim MyMemoryStream As New System.IO.MemoryStream()
        ' This overload takes the System.Drawing.Imaging ImageFormat rather than ChartImageFormat.
        Chart1.SaveImage(MyMemoryStream, ImageFormat.Bmp)

        Dim MyImage As New Bitmap(MyMemoryStream)
        ' Passing True asks for the clipboard data to remain available after the application
        ' exits, which is why the bitmap can be disposed immediately afterwards.
        Clipboard.SetDataObject(MyImage, True)
        MyImage.Dispose()
    End Sub


End Class
