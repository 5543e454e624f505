' Formats the active Excel worksheet after the cost-centre results have been written to it, and
' then closes the form. Optimise_Code12 applies date, comma and alignment formats to fixed
' columns. In column-wise mode it also builds a due-date column N from columns A and M, using a
' temporary filter on blank M values. It then deletes columns by their header text when the
' matching checkbox is unchecked, ends the progress bar, removes a temporary XML file, and calls
' EmpCol and GlobalVariable1.HormoniseColName. Each block sits in its own Try with an empty Catch,
' so a failing step is skipped silently and the later steps still run.
Imports Microsoft.Office.Interop
Imports Excel = Microsoft.Office.Interop.Excel
Imports ExcelApp = Microsoft.Office.Interop.Excel.Application
Imports WINCER_GRD
Imports System.Xml
Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    Private Sub Optimise_Code12()

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
        Catch ex As Exception
        End Try

        Try
            With Globals.ThisAddIn.Application
                ' Comma style goes on four fixed column pairs, E:F, K:L, O:P and S:T, so it
                ' depends on the sheet's column layout and not on header names.
                .ActiveSheet.Columns("E:F").EntireColumn.Select()
                .Selection.Style = "Comma"
                .ActiveSheet.Columns("K:L").EntireColumn.Select()
                .Selection.Style = "Comma"
                .ActiveSheet.Columns("O:P").EntireColumn.Select()
                .Selection.Style = "Comma"
                .ActiveSheet.Columns("S:T").EntireColumn.Select()
                .Selection.Style = "Comma"
            End With
        Catch ex As Exception
        End Try

        Try
            With Globals.ThisAddIn.Application
                ' Only K:L, O:P and S:T are right-aligned here; E:F keeps its default alignment.
                .ActiveSheet.Columns("K:L").EntireColumn.Select()
                .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                .ActiveSheet.Columns("O:P").EntireColumn.Select()
                .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                .ActiveSheet.Columns("S:T").EntireColumn.Select()
                .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            End With
        Catch ex As Exception
        End Try

        Try
            ' With no arguments, AutoFilter toggles the filter on the region around A1.
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try

        Try
            If GlobalVariable1.DB_DisplayResults = "Column-Wise" Then
                Dim lastRow As Integer = 0
                ' UsedRange.Rows.Count gives the last row only when the used range starts at row
                ' 1; that count sets how far the formula is filled.
                lastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                'Start of Add Due Date Coulmn
                Globals.ThisAddIn.Application.Range("N2").Select()
                ' RC[-13] from column N is column A and RC[-1] is column M, so the due date is A +
                ' M + 1. For example, a serial date of 45000 in A and a credit period of 30 in M
                ' give 45031.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=+RC[-13]+RC[-1]+1"

                Globals.ThisAddIn.Application.Range("N2").Select()
                ' AutoFill copies the relative formula down to lastRow, and each row adds its own
                ' A and M values.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("N2:N" & lastRow & ""))
                Globals.ThisAddIn.Application.Range("N2:N" & lastRow & "").Select()

                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Field 13 of the range A:N is column M, and the criterion "=" filters for rows
                ' where the credit period is blank.
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$N$" & lastRow & "").AutoFilter(Field:=13, Criteria1:="=")
                Globals.ThisAddIn.Application.Range("N2").Select()
                ' The range runs from N2 down to the last contiguous non-empty cell in N, and then
                ' its contents are cleared.
                Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.Range("A1").Select()

                Globals.ThisAddIn.Application.Columns("N:N").Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' The second no-argument AutoFilter call toggles the filter off again, which
                ' removes the blank-M filter.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            End If
        Catch ex As Exception
        End Try

        Try
            If GlobalVariable1.DB_DisplayResults = "Column-Wise" Then
                ' The headers are written after the fill, and they label the credit period in M
                ' and the computed due date in N.
                Globals.ThisAddIn.Application.Range("M1").Value = "CreditPeriod"
                Globals.ThisAddIn.Application.Range("N1").Value = "DueDate"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("M:N").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            End If
        Catch ex As Exception
        End Try

        Try
            ' This reformats column N as dates in every display mode, not only in column-wise
            ' mode.
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.Columns("N:N").Select()
            Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
            Globals.ThisAddIn.Application.Range("A1").Select()
        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' The loop variable is a column index. It walks columns 50 down to 1, so deleting a
            ' column shifts only columns that have already been checked. Headers beyond column 50
            ' are never examined.
            For iRow As Integer = 50 To 1 Step -1
                If M_Chk_CC_Parent.Checked = False Then
                    ' After a deletion, Cells(1, iRow) holds the column that moved in from the
                    ' right, so the later header tests in the same pass look at that shifted
                    ' column.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iRow).Value = "CC_Parent" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(iRow).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iRow).Value = "CC_Parent1" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(iRow).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iRow).Value = "CC_Parent2" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(iRow).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iRow).Value = "CC_Parent3" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(iRow).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If

                If M_Chk_PartyName1.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iRow).Value = "PartyLedgerName" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(iRow).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If

                If M_Chk_Narration1.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iRow).Value = "Narration" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(iRow).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If

                If M_Chk_Ext_PriGrp.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iRow).Value = "PrimaryGroup" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(iRow).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If

                If M_Chk_Ext_Parent.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iRow).Value = "Parent" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(iRow).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If

            Next
        Catch ex As Exception
        End Try
        ' This runs outside any Try, so an error here or in EndProgressBar leaves the method
        ' before the file cleanup and before the form closes.
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        GlobalVariable1.EndProgressBar()

        Try
            ' This deletes the temporary XML file under pfFolderPath if it exists, and a failure
            ' to delete it is ignored.
            If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
        Catch ex As Exception
        End Try

        Try
            ' Both calls share one Try, so an exception in EmpCol skips HormoniseColName.
            Call EmpCol()
            Call GlobalVariable1.HormoniseColName()
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        ' The form closes only after every formatting step above has run or been skipped.
        Me.Close()

    End Sub
End Class
