' Formats the active Excel worksheet, strips unwanted columns, then tidies up and closes the form.
' Amount columns get comma style and right alignment, and in "Column-Wise" mode a due-date column
' N is built from columns A and M and headed. Optional columns are then deleted by their row-1
' header whenever the matching checkbox on the form is unchecked. Each step sits in its own Try
' with an empty Catch, so a failure skips only the rest of that block and the next block still
' runs. The method ends by stopping the progress bar, deleting a temporary XML file, calling
' EmpCol and HormoniseColName, and closing the form.
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    Private Sub Optimise_Code6()
        Try


            ' Each pair selects columns and then styles Selection, so the Select must come first
            ' or the style lands on whatever was selected before.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Globals.ThisAddIn.Application.ActiveSheet.Columns("K:L").EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Globals.ThisAddIn.Application.ActiveSheet.Columns("O:P").EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Globals.ThisAddIn.Application.ActiveSheet.Columns("S:T").EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

        Catch ex As Exception
        End Try
        ' Kept in a separate Try so alignment is still applied if a style step above failed.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("K:L").EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Columns("O:P").EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Columns("S:T").EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
        Catch ex As Exception
        End Try

        Try
            ' AutoFilter with no arguments toggles the filter on the region around A1, turning it
            ' on if off and off if on.
            Globals.ThisAddIn.Application.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception
        End Try

        Try
            If GlobalVariable1.DB_DisplayResults = "Column-Wise" Then
                Dim lastRow As Integer = 0
                ' Rows.Count of UsedRange gives the last row only when the used range starts at
                ' row 1, e.g. data in rows 1 to 200 gives 200 and fills N2:N200.
                lastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count ' find last row
                Globals.ThisAddIn.Application.Range("N2").Select
                ' In R1C1 notation RC[-13] is column A and RC[-1] is column M of the same row, so
                ' N = A + M + 1; for A = 45000 and M = 30, N2 holds 45031.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=+RC[-13]+RC[-1]+1"
                Globals.ThisAddIn.Application.Range("N2").Select
                ' AutoFill copies the relative formula down, so every row adds its own A and M.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("N2:N" & lastRow)) ' autofill
                Globals.ThisAddIn.Application.Range("N2:N" & lastRow).Select
                Globals.ThisAddIn.Application.Range("A1").Select
                ' Field 13 is column M within A:N, and the criterion "=" matches blank cells, so
                ' only rows with an empty M stay visible.
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$N$" & lastRow).AutoFilter(Field:=13, Criteria1:="=") ' delete exist value
                Globals.ThisAddIn.Application.Range("N2").Select
                ' End(xlDown) extends the selection from N2 to the last cell before the first
                ' blank in N.
                Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.Selection.ClearContents
                Globals.ThisAddIn.Application.Range("A1").Select
                Globals.ThisAddIn.Application.Columns("N:N").Select
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
                Globals.ThisAddIn.Application.Range("A1").Select
                ' This second toggle turns off the filter set above.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            End If
        Catch ex As Exception
        End Try

        Try
            If GlobalVariable1.DB_DisplayResults = "Column-Wise" Then
                ' Headers are written only in "Column-Wise" mode, after the formula steps.
                Globals.ThisAddIn.Application.Range("M1").Value = "CreditPeriod"
                Globals.ThisAddIn.Application.Range("N1").Value = "DueDate"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("M:N").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            End If
        Catch ex As Exception
        End Try

        ' Runs in every mode, so column N gets the date format even when it was not built above.
        Try
            Globals.ThisAddIn.Application.Range("A1").Select
            Globals.ThisAddIn.Application.Columns("N:N").Select
            Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
            Globals.ThisAddIn.Application.Range("A1").Select
        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Columns are scanned from 50 down to 1 because deleting a column shifts those to its
            ' right one place left, and those have already been checked; headers past column 50
            ' are never examined.
            Dim R As Integer = 50
            Do
                ' An unchecked box means its columns are removed; the If blocks run in order on
                ' the same R, so after one delete the next test sees the column that moved into R,
                ' e.g. Narration at 10 and Parent at 11 are both removed in one pass.
                If M_Chk_CC_Parent.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, R).Value = "CC_Parent" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(R).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, R).Value = "CC_Parent1" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(R).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, R).Value = "CC_Parent2" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(R).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, R).Value = "CC_Parent3" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(R).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                End If
                If M_Chk_PartyName1.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, R).Value = "PartyLedgerName" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(R).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                End If

                If M_Chk_Narration1.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, R).Value = "Narration" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(R).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                End If

                If M_Chk_Ext_PriGrp.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, R).Value = "PrimaryGroup" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(R).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                End If


                If M_Chk_Ext_Parent.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, R).Value = "Parent" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(R).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                End If
                R -= 1
            Loop Until R < 1
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        ' Outside any Try, so the progress bar is ended whatever happened above, unless this call
        ' itself throws.
        GlobalVariable1.EndProgressBar()

        Try
            ' The file is deleted only if it exists; any I/O error is ignored.
            If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML") = True Then
                System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
            End If
        Catch ex As Exception
        End Try
        Try
            ' Both calls share one Try, so if EmpCol throws, HormoniseColName is skipped.
            EmpCol()
            GlobalVariable1.HormoniseColName()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        ' Closing the form is the last step, after the sheet is left with A1 selected.
        Close()
    End Sub
End Class
