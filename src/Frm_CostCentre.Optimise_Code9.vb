' Formats the active Excel worksheet after a result set has been written to it. It sets a date
' format on column A, applies comma style and right alignment to pairs of amount columns, and
' toggles an autofilter. In column-wise display it also builds a due-date column N from columns A
' and M. It then deletes optional columns whose checkboxes on the form are cleared, styles the
' header row, ends the progress bar, removes a temporary XML file and calls EmpCol and
' HormoniseColName. Every step acts on Selection, so each assignment depends on the Select just
' before it; most stages sit in their own Try so one failure does not stop the rest.
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.DataTable
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Data
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Microsoft.Win32
Imports System.Data.DataRowView

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    Private Sub Optimise_Code9()
        ' Errors are swallowed here and in the other empty Catch blocks, so a failed format leaves
        ' the sheet partly formatted without any message.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            Globals.ThisAddIn.Application.Selection.NumberFormat = "dd/mm/yyyy"
        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
            ' Comma style is applied to whole columns, header cells included; E:F gets the style
            ' but, unlike the other pairs, no right alignment below.
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Globals.ThisAddIn.Application.ActiveSheet.Columns("K:L").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            'R1
            Globals.ThisAddIn.Application.ActiveSheet.Columns("O:P").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            'R2
            Globals.ThisAddIn.Application.ActiveSheet.Columns("S:T").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception
        End Try

        Try
            'H1
            Globals.ThisAddIn.Application.ActiveSheet.Columns("K:L").EntireColumn.Select()
            ' Only K:L, O:P and S:T are right aligned here; M:N is aligned later and only in
            ' column-wise mode.
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

            'H2
            Globals.ThisAddIn.Application.ActiveSheet.Columns("O:P").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

            'H3
            Globals.ThisAddIn.Application.ActiveSheet.Columns("S:T").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.Range("A1").Select()

            ' Called without arguments, AutoFilter toggles the filter arrows on the region around
            ' A1, so the result depends on whether a filter already exists.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try

        Try
            If (DB_DisplayResults = "Column-Wise") Then
                Dim I As Integer = 0
                ' UsedRange row count equals the last row only when the used range starts at row
                ' 1; it sets how far the formula is filled.
                I = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.Range("N2").Select()
                ' In R1C1 terms from column N (14), RC[-13] is column A and RC[-1] is column M, so
                ' N = A + M + 1; for example A = 45000 (a date serial) and M = 30 give 45031.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=+RC[-13]+RC[-1]+1"
                Globals.ThisAddIn.Application.Range("N2").Select()
                ' Relative references let AutoFill repeat the same A+M+1 pattern on every row down
                ' to row I.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("N2:N" & I & ""))
                Globals.ThisAddIn.Application.Range("N2:N" & I & "").Select()
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Field 13 is column M and criterion "=" matches blank cells, so only rows with an
                ' empty credit period stay visible.
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$N$" & I & "").AutoFilter(Field:=13, Criteria1:="=")
                Globals.ThisAddIn.Application.Range("N2").Select()
                ' End(xlDown) stops at the last non-empty cell below N2, so the cleared block runs
                ' from N2 down to that cell.
                Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()

                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Columns("N:N").Select()
                ' N gets a month-first format while column A keeps the day-first format set at the
                ' top.
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' This second toggle removes the filter applied above, so the sheet is no longer
                ' filtered.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            End If
        Catch ex As Exception
        End Try
        Try
            If (DB_DisplayResults = "Column-Wise") Then
                ' Headers are written after the fill, which starts at row 2, so the formula never
                ' overwrites them.
                Globals.ThisAddIn.Application.Range("M1").Value = "CreditPeriod"
                Globals.ThisAddIn.Application.Range("N1").Value = "DueDate"

                Globals.ThisAddIn.Application.ActiveSheet.Columns("M:N").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
            End If

        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.Columns("N:N").Select()
            ' Runs in every display mode, so column N is date-formatted even when it was not built
            ' here.
            Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
            Globals.ThisAddIn.Application.Range("A1").Select()
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Columns are scanned from 50 down to 1; deleting column cnt shifts only the columns
            ' to its right, which have already been checked, so no column is skipped. Headers past
            ' column 50 are never examined.
            Dim cnt As Integer = 50
            Do
                ' Each cleared checkbox removes columns whose row-1 header exactly matches one of
                ' its names; a checked box leaves them in place.
                If M_Chk_CC_Parent.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, cnt).Value = "CC_Parent" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(cnt).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, cnt).Value = "CC_Parent1" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(cnt).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, cnt).Value = "CC_Parent2" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(cnt).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, cnt).Value = "CC_Parent3" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(cnt).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If

                End If
                If M_Chk_PartyName1.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, cnt).Value = "PartyLedgerName" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(cnt).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If
                If M_Chk_Narration1.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, cnt).Value = "Narration" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(cnt).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If

                If M_Chk_Ext_PriGrp.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, cnt).Value = "PrimaryGroup" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(cnt).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If
                If M_Chk_Ext_Parent.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, cnt).Value = "Parent" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(cnt).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If
                cnt = cnt - 1
            Loop Until cnt < 1
        Catch ex As Exception
        End Try

        ' The header styling below sits outside any Try, so an exception here reaches the caller
        ' and EndProgressBar is not called.
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

        ' The progress bar ends before the temporary file is removed and the follow-up routines
        ' run.
        EndProgressBar()
        Try
            ' Deletion is attempted only when the file exists under pfFolderPath; any I/O error is
            ' ignored.
            If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception

        End Try
        Try
            ' These two calls run on the sheet after the column deletions, so they see the final
            ' column layout.
            EmpCol()
            HormoniseColName()
        Catch ex As Exception
        End Try
        ' Reselecting A1 leaves the cursor at the top-left once formatting is done.
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

    End Sub

End Class
