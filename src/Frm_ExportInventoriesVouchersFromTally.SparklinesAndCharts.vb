' Keeps the sparkline and chart option groups on the export form in step with their parent
' checkboxes, and builds sparklines and chart sheets in the Excel workbook through
' Globals.ThisAddIn. The sparkline routine works on whatever sheet is active. The chart routine
' reads a named columnar sheet, copies its item names and last twelve columns to a new sheet, and
' charts them there. It returns the row count and the new sheet name through ByRef arguments,
' which the two wrappers bind to per-sheet fields. Because the copy takes the last twelve columns,
' it reads the months whether or not the three sparkline columns were inserted first.
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32.TaskScheduler
Imports Microsoft.Win32.TaskScheduler.V1
Imports Mixpanel
Imports Newtonsoft.Json
Imports System.IO.Path
Imports WINCER_Tab.CustomTabControl
Imports System.Threading.Thread
Imports WINCER_GRD
Imports System.Management
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Security.Cryptography
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    Private Sub Chk_AddSparkline_CBQty_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_AddSparkline_CBQty.CheckedChanged
        ' The group stays shown while either sparkline source box is ticked. Any change to either
        ' box resets the kinds, so Lines becomes the only ticked kind even if the user had picked
        ' another before.
        If Chk_AddSparkline_CBQty.Checked = False And Chk_AddSparkline_CBValue.Checked = False Then
            Grp_Sparklines.Visible = False
            Chk_Monthly_Lines.Checked = False
            Chk_Monthly_Columns.Checked = False
            Chk_Monthly_WinLoss.Checked = False
        Else
            Grp_Sparklines.Visible = True
            Chk_Monthly_Lines.Checked = True
            Chk_Monthly_Columns.Checked = False
            Chk_Monthly_WinLoss.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' This mirrors the quantity handler, and both must keep the same rules, because either one can
    ''' be the last box cleared.
    ''' </summary>
    Private Sub Chk_AddSparkline_CBValue_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_AddSparkline_CBValue.CheckedChanged
        If Chk_AddSparkline_CBValue.Checked = False And Chk_AddSparkline_CBQty.Checked = False Then
            Grp_Sparklines.Visible = False
            Chk_Monthly_Lines.Checked = False
            Chk_Monthly_Columns.Checked = False
            Chk_Monthly_WinLoss.Checked = False
        Else
            Grp_Sparklines.Visible = True
            Chk_Monthly_Lines.Checked = True
            Chk_Monthly_Columns.Checked = False
            Chk_Monthly_WinLoss.Checked = False
        End If
    End Sub

    Private Sub Chk_Chart4NettTrans_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Chart4NettTrans.CheckedChanged
        ' Charts follow the same pattern. The group is hidden and every kind cleared when neither
        ' box is ticked; otherwise Bar alone is ticked again on every change of either box.
        If Chk_Chart4NettTrans.Checked = False And Chk_Chart4PercTrans.Checked = False Then
            Grp_Charts.Visible = False
            Chk_Monthly_ColumnCluster.Checked = False
            Chk_Monthly_Pie.Checked = False
            Chk_Monthly_Line.Checked = False
            Chk_Monthly_Statistics.Checked = False
            Chk_Monthly_Bar.Checked = False
            Chk_Monthly_Radar.Checked = False

        Else
            Grp_Charts.Visible = True
            Chk_Monthly_ColumnCluster.Checked = False
            Chk_Monthly_Pie.Checked = False
            Chk_Monthly_Line.Checked = False
            Chk_Monthly_Statistics.Checked = False
            Chk_Monthly_Bar.Checked = True
            Chk_Monthly_Radar.Checked = False

        End If
    End Sub

    Private Sub Chk_Chart4PercTrans_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Chart4PercTrans.CheckedChanged
        If Chk_Chart4PercTrans.Checked = False And Chk_Chart4NettTrans.Checked = False Then
            Grp_Charts.Visible = False
            Chk_Monthly_ColumnCluster.Checked = False
            Chk_Monthly_Pie.Checked = False
            Chk_Monthly_Line.Checked = False
            Chk_Monthly_Statistics.Checked = False
            Chk_Monthly_Bar.Checked = False
            Chk_Monthly_Radar.Checked = False

        Else
            Grp_Charts.Visible = True
            Chk_Monthly_ColumnCluster.Checked = False
            Chk_Monthly_Pie.Checked = False
            Chk_Monthly_Line.Checked = False
            Chk_Monthly_Statistics.Checked = False
            Chk_Monthly_Bar.Checked = True
            Chk_Monthly_Radar.Checked = False

        End If
    End Sub

    ''' <summary>
    ''' Sparklines on the active columnar sheet (A item, B opening, C:N the twelve months): three
    ''' columns are put in at B:D, Lines, Columns and Win/Loss, each drawing every row's opening and
    ''' months (now E:Q). OK then deletes the kinds that were not ticked.
    ''' </summary>
    Private Sub Add_Sparklines_InvTrans()
        ' The used-range row count is read before the insert and taken as the last data row, with
        ' row 1 as headers. This holds only while the used range begins in row 1.
        Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        ' Shifting right moves the opening and months from B:N to E:Q, which is why every
        ' sparkline group reads E2:Q.
        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:D").Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight)
        Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Value = "Lines"
        Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Value = "Columns"
        Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Value = "WinLoss"
        ' With only a header row, the three columns and their captions stay but no sparklines are
        ' drawn.
        If LastRow < 2 Then Exit Sub
        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & LastRow).SparklineGroups.Add(Type:=Microsoft.Office.Interop.Excel.XlSparkType.xlSparkLine, SourceData:="E2:Q" & LastRow)
        Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & LastRow).SparklineGroups.Add(Type:=Microsoft.Office.Interop.Excel.XlSparkType.xlSparkColumn, SourceData:="E2:Q" & LastRow)
        ' The stacked-100 spark type is the one Excel shows as Win/Loss, so column D draws each
        ' value as up or down.
        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & LastRow).SparklineGroups.Add(Type:=Microsoft.Office.Interop.Excel.XlSparkType.xlSparkColumnStacked100, SourceData:="E2:Q" & LastRow)
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
    End Sub

    ''' <summary>Charts of the closing-quantity columnar sheet (ColumnarCBQty_ShtName).</summary>
    Private Sub Add_Chart4CBQty()
        ' The row count and the new sheet's name are written back through ByRef into
        ' ForChartRCnt_CBQty and ColumnarCBQty_ShtName4Charts.
        Add_Chart4Columnar(ColumnarCBQty_ShtName, "Chart_CBQty", ForChartRCnt_CBQty, ColumnarCBQty_ShtName4Charts)
    End Sub

    ''' <summary>Charts of the closing-value columnar sheet (ColumnarCBValue_ShtName).</summary>
    Private Sub Add_Chart4CBValue()
        Add_Chart4Columnar(ColumnarCBValue_ShtName, "Chart_CBValue", ForChartRCnt_CBValue, ColumnarCBValue_ShtName4Charts)
    End Sub

    ''' <summary>
    ''' Copies the item names and the twelve months (the last twelve columns) of a columnar sheet to a
    ''' new sheet after it, and charts them there, one chart per kind ticked under Charts. Statistics
    ''' adds each item's Total, Average, Minimum and Maximum beside the months.
    ''' </summary>
    Private Sub Add_Chart4Columnar(ColumnarSheet As String, BaseName As String, ByRef RowCnt As Integer, ByRef ChartSheet As String)
        ' Any exception ends the routine without a message, and a sheet that was already added
        ' remains in the workbook.
        Try
            Dim Src As Object = Globals.ThisAddIn.Application.Sheets(ColumnarSheet)
            ' RowCnt is stored before the checks, so the caller's field holds the source row count
            ' even when no sheet is made. ChartSheet changes only once a sheet exists.
            RowCnt = Src.UsedRange.Rows.Count
            Dim LastCol As Integer = Src.UsedRange.Columns.Count
            ' Thirteen columns is the least that holds an item column plus twelve months.
            If RowCnt < 2 Or LastCol < 13 Then Exit Sub
            ' The added sheet becomes the active one, which is why the next lines rename and use
            ' ActiveSheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Src)
            ChartSheet = GlobalVariable1.ListOfSheetNames(BaseName)
            Globals.ThisAddIn.Application.ActiveSheet.Name = ChartSheet
            Dim Sht As Object = Globals.ThisAddIn.Application.ActiveSheet
            Sht.Range("A1:A" & RowCnt).Value = Src.Range("A1:A" & RowCnt).Value
            ' With LastCol 14 (A item, B opening, C:N months) this copies columns 3 to 14, C:N,
            ' into B:M and leaves the opening out. Assigning .Value copies values only, not
            ' formulas.
            Sht.Range("B1:M" & RowCnt).Value = Src.Range(Src.Cells(1, LastCol - 11), Src.Cells(RowCnt, LastCol)).Value
            ' Quantities still carrying their unit ("12 Nos") are charted by their number.
            For Each Cell As Object In Sht.Range("B2:M" & RowCnt)
                ' Val reads up to the first non-numeric character, so "1,250 Kgs" becomes 1250
                ' once the comma is removed. Text with no leading number becomes 0.
                If TypeOf Cell.Value Is String Then Cell.Value = Val(CStr(Cell.Value).Replace(",", ""))
            Next
            If Chk_Monthly_Statistics.Checked = True Then
                Dim Heads() As String = {"Total", "Average", "Minimum", "Maximum"}
                Dim Funcs() As String = {"SUM", "AVERAGE", "MIN", "MAX"}
                For s As Integer = 0 To 3
                    Sht.Cells(1, 14 + s).Value = Heads(s)
                    For r As Integer = 2 To RowCnt
                        ' For example, row 5 gets =SUM(B5:M5), =AVERAGE(B5:M5) and so on in N:Q.
                        ' These are live formulas, so they follow later edits to the months.
                        Sht.Cells(r, 14 + s).Formula = "=" & Funcs(s) & "(B" & r & ":M" & r & ")"
                    Next
                Next
            End If
            Sht.Range("A1").EntireRow.Font.Bold = True
            Sht.Columns.AutoFit()

            ' The order of these checks sets the top-to-bottom order of the charts below the
            ' table. Statistics contributes a stacked column chart.
            Dim Kinds As New List(Of Object)
            If Chk_Monthly_Bar.Checked = True Then Kinds.Add(Microsoft.Office.Interop.Excel.XlChartType.xlBarClustered)
            If Chk_Monthly_ColumnCluster.Checked = True Then Kinds.Add(Microsoft.Office.Interop.Excel.XlChartType.xlColumnClustered)
            If Chk_Monthly_Line.Checked = True Then Kinds.Add(Microsoft.Office.Interop.Excel.XlChartType.xlLineMarkers)
            If Chk_Monthly_Pie.Checked = True Then Kinds.Add(Microsoft.Office.Interop.Excel.XlChartType.xlPie)
            If Chk_Monthly_Radar.Checked = True Then Kinds.Add(Microsoft.Office.Interop.Excel.XlChartType.xlRadar)
            If Chk_Monthly_Statistics.Checked = True Then Kinds.Add(Microsoft.Office.Interop.Excel.XlChartType.xlColumnStacked)
            ' Charts start two rows below the table, counting 15 points per row, so 20 rows gives
            ' 330 points. Each next chart sits 320 points lower: its 300-point height plus a
            ' 20-point gap.
            Dim ChartTop As Double = (RowCnt + 2) * 15
            For Each Kind As Object In Kinds
                Dim co As Object = Sht.ChartObjects.Add(10, ChartTop, 640, 300)
                co.Chart.ChartType = Kind
                ' The source is always A1:M, so the Statistics columns N:Q are never charted. The
                ' names in column A and the headers in row 1 label the data.
                co.Chart.SetSourceData(Source:=Sht.Range("A1:M" & RowCnt))
                co.Chart.HasTitle = True
                ' Every chart is titled with the source sheet's name, not the new sheet's name.
                co.Chart.ChartTitle.Text = ColumnarSheet
                ChartTop = ChartTop + 320
            Next
            Sht.Range("A1").Select()
        Catch ex As Exception
        End Try
    End Sub
End Class
