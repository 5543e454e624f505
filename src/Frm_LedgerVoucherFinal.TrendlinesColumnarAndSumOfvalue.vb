' Keeps the trendline and columnar check boxes mutually exclusive and trims leading spaces from
' column E of the active Excel sheet. Checking one box clears and disables the other, and
' unchecking it enables the other again. Checking trendlines also sets two shared flags and opens
' the trendline dialog modally. CalculatingSumOfvalue selects column E from row 2 down to the
' used-range row count, then writes each non-empty cell back without its leading spaces.
Imports System.Data.OleDb
Imports System.Diagnostics.Eventing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Security.Policy
Imports System.Windows
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Mixpanel
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms.DataVisualization.Charting.Series
Imports System.Windows.Forms.DataVisualization.Charting.DataPoint
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Windows.Forms.DataVisualization.Charting.ChartArea
Imports System.Windows.Forms.DataVisualization.Charting.Legend
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports Microsoft.Office
Imports Microsoft.Office.Core
Imports System.Net.Http
Imports T_CAAT.CommonClass
Imports System.Globalization.CultureInfo
Imports Microsoft.Win32.TaskScheduler
Imports System.CodeDom
Imports System.CodeDom.Compiler
Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    Friend WithEvents Chk_Trendlines As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Columnar As System.Windows.Forms.CheckBox

    Private Sub Chk_Trendlines_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Trendlines.CheckedChanged
        If Chk_Trendlines.Checked = True Then

            ' Unchecking the columnar box raises its CheckedChanged handler, whose Else branch
            ' enables this already checked box.
            Chk_Columnar.Checked = False
            Chk_Columnar.Enabled = False
            Try
                ' Both flags are set as the string "True" before the dialog opens, and unchecking
                ' the box does not reset them here.
                TCAAT_TrendlineStatus = "True"
                DB_TrendLineStatus = "True"
                Try
                    Dim FrmTrendline = New Frm_Trendline
                    FrmTrendline.ShowDialog()
                Catch ex As Exception

                End Try

            Catch ex As Exception

            End Try

        Else

            ' Reached only on uncheck, so columnar can be chosen again.
            Chk_Columnar.Enabled = True

        End If
    End Sub


    Private Sub Chk_Columnar_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Columnar.CheckedChanged

        If Chk_Columnar.Checked = True Then

            Chk_Trendlines.Checked = False
            Chk_Trendlines.Enabled = False
            ' Checking columnar also clears Chk_OBCB, but that box stays enabled.
            Chk_OBCB.Checked = False

        Else
            Chk_Trendlines.Enabled = True
        End If

    End Sub

    Private Sub CalculatingSumOfvalue()
        Dim rowcount As String

        ' The count is kept as a string because it is joined into the range address below.
        rowcount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count



        Globals.ThisAddIn.Application.Range("E2:E" & rowcount & "").Select()


        Try
            Dim rowcount1 As Integer = Globals.ThisAddIn.Application.Selection.Rows.Count
            Dim columncount1 As Integer = Globals.ThisAddIn.Application.Selection.Columns.Count


            ' 1048576 is the row count of a whole worksheet column, so a full-column selection is
            ' cut down to the used-range row count.
            If rowcount1 = 1048576 Then
                rowcount1 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            End If

            Dim row_index As Integer
            ' The first branch below runs only when the active cell is in row 1.
            row_index = Globals.ThisAddIn.Application.ActiveCell.Row


            For row = 1 To rowcount1
                For col = 1 To columncount1

                    If row = 1 And row_index = 1 Then
                        Dim Result_1 As Object
                        ' Raising the loop variable skips the selection's first row. With one
                        ' column, row 1 becomes 2, cell (2,1) is trimmed, and the outer loop then
                        ' goes on to row 3.
                        row = row + 1
                        Result_1 = Globals.ThisAddIn.Application.Selection.Cells(row, col)
                        Dim cellValue_1 As String = Result_1.Value
                        ' In VB, comparing a String with Nothing is also True for "", so blank
                        ' cells are left untouched.
                        If cellValue_1 = Nothing Then

                        Else

                            cellValue_1 = cellValue_1.TrimStart(" ")
                            cellValue_1 = cellValue_1.TrimStart("")

                            Result_1 = Globals.ThisAddIn.Application.Selection.Cells(row, col)
                            Result_1.Value = cellValue_1
                        End If
                    Else
                        Dim Result1 As Object
                        Result1 = Globals.ThisAddIn.Application.Selection.Cells(row, col)
                        Dim cellValue As String = Result1.Value
                        If cellValue = Nothing Then

                        Else

                            cellValue = cellValue.TrimStart(" ")
                            cellValue = cellValue.TrimStart("")

                            Result1 = Globals.ThisAddIn.Application.Selection.Cells(row, col)
                            Result1.Value = cellValue
                        End If
                    End If

                Next
            Next

        Catch ex As Exception
            ' Any failure stops the loop, so cells already trimmed stay changed.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub




End Class
