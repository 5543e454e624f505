' Finishes the layout of a report already written to the active Excel worksheet, working through
' the add-in's Application object. It applies number styles, alignment and a bold centred header
' row. In column-wise display mode it then derives a value in column N from columns A and M and
' clears it on rows where M is empty. Next it deletes optional columns whose header matches an
' unchecked box on the form, removes a scratch XML file and calls EmpCol and HormoniseColName.
' Most steps sit in their own Try block that discards errors, so a failure in one still lets the
' later steps run.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32
Imports Microsoft.Win32.TaskScheduler
Imports Mixpanel
Imports Newtonsoft.Json
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Imports System.Management
Imports System.Xml
Imports WINCER_GRD.GRD
Imports WINCER_PF.NewFunctions
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects the report sheet to be active with its columns in their starting order, because
    ''' ranges are addressed by fixed letters until the deletion loop near the end.
    ''' </summary>
    Private Sub Optimise_Code3()

        ' An error on any pair skips the remaining pairs in this block, but the alignment block
        ' below still runs.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Columns("K:L").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Columns("O:P").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Columns("S:T").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception
        End Try

        ' Only three of the four comma-styled pairs are right-aligned; E:F keeps its existing
        ' alignment.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("K:L").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Columns("O:P").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Columns("S:T").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
        Catch ex As Exception
        End Try


        Try
            ' AutoFilter with no arguments toggles filtering on the region around A1, so the
            ' result depends on whether a filter was already on.
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try

        ' These header-row formats lie outside any Try, so an exception here ends the method
        ' before EndProgressBar and every later step.
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

        Try
            HormoniseColName()
        Catch ex As Exception
        End Try

        EndProgressBar()

        Try
            If DB_DisplayResults = "Column-Wise" Then

                Dim ws_rowcount As Integer = 0

                ' UsedRange.Rows.Count matches the last row only when the used range starts at row
                ' 1; it sets the end of the fill below.
                ws_rowcount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.Range("N2").Select()
                ' In R1C1 form, RC[-13] from column N is column A and RC[-1] is column M, so N = A
                ' + M + 1; for example, A = 45000 and M = 30 give 45031, which the date format
                ' applied below displays as a date.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=+RC[-13]+RC[-1]+1"

                Globals.ThisAddIn.Application.Range("N2").Select()
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("N2:N" & ws_rowcount & ""))


                Globals.ThisAddIn.Application.Range("N2:N" & ws_rowcount & "").Select()
                Globals.ThisAddIn.Application.Range("A1").Select()


                ' Field 13 is column M within A:N, and the criterion "=" leaves visible only the
                ' rows whose M cell is empty.
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$N$" & ws_rowcount & "").AutoFilter(Field:=13, Criteria1:="=")

                Globals.ThisAddIn.Application.Range("N2").Select()
                ' End(xlDown) extends the selection from N2 to the last filled cell before a gap,
                ' and ClearContents then empties that block.
                Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()

                Globals.ThisAddIn.Application.Selection.ClearContents()

                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Columns("N:N").Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' With the filter on M in place, AutoFilter without arguments removes it and shows
                ' all rows again.
                Globals.ThisAddIn.Application.Selection.AutoFilter()

            End If

        Catch ex As Exception
        End Try

        Try
            If DB_DisplayResults = "Column-Wise" Then
                ' These header texts replace whatever the export put in M1 and N1, and they are
                ' set only in column-wise mode.
                Globals.ThisAddIn.Application.Range("M1").Value = "CreditPeriod"
                Globals.ThisAddIn.Application.Range("N1").Value = "DueDate"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("M:N").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            End If

        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' Runs in both display modes, so N is date-formatted even when no due-date formula was
            ' written.
            Globals.ThisAddIn.Application.Columns("N:N").Select()
            Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
            Globals.ThisAddIn.Application.Range("A1").Select()
        Catch ex As Exception
        End Try

        Try

            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            ' Screen updating and alerts stay switched off when this method returns.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Columns are walked from 50 down to 1, so a deletion shifts only columns that have
            ' already been checked; headers beyond column 50 are never examined.
            For i As Integer = 50 To 1 Step -1

                ' Each unchecked option deletes every column whose row-1 header exactly matches
                ' one of its names, and a checked option keeps them.
                If Not (M_Chk_CC_Parent.Checked) Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "CC_Parent" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "CC_Parent1" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "CC_Parent2" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "CC_Parent3" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If


                End If
                If Not (M_Chk_PartyName1.Checked) Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "PartyLedgerName" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If

                End If

                If Not (M_Chk_Narration1.Checked) Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Narration" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If

                If Not (M_Chk_Ext_PriGrp.Checked) Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "PrimaryGroup" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If

                End If
                If Not (M_Chk_Ext_Parent.Checked) Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Parent" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If
            Next

        Catch ex As Exception
        End Try
        Try
            ' Removes the scratch XML file when it exists, and a missing file is skipped without
            ' error.
            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

        Catch ex As Exception

        End Try


        Try
            ' Both calls share one Try, so an error in EmpCol skips the second HormoniseColName,
            ' which otherwise runs again on the reduced set of columns.
            EmpCol()
            HormoniseColName()

        Catch ex As Exception
        End Try

    End Sub

End Class
