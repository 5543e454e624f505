' Finishes a cost-centre report that is already on the active Excel sheet, then closes the form.
' Amount column pairs get the Comma style and right alignment. In column-wise mode, column N is
' filled with a due-date formula built from columns A and M, and the two columns are relabelled.
' Columns whose headers match unticked checkboxes are deleted, a temporary XML file is removed,
' and two helpers run before the close. Each stage sits in its own Try that swallows errors, so a
' failure in one stage does not stop the later ones.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Security.Cryptography
Imports System.Management
Imports System.Xml
Imports System.Math
Imports System.Data.SqlClient
Imports System.IO
Imports Microsoft.Win32.TaskScheduler
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml.Serialization
Imports Microsoft
Imports System.Xml.XPath
Imports System.Runtime.ExceptionServices
Imports System.Windows.Forms.VisualStyles
Imports System.Globalization.CultureInfo
Imports System.Data.Common
Imports System.Reflection.Emit
Imports System.Security
Imports System.Runtime
Imports Newtonsoft.Json

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The letter-based formatting and formulas run before any column is deleted, because a
    ''' deletion shifts every column to its right and would move the data away from the hard-coded
    ''' letters.
    ''' </summary>
    Private Sub Optimise_Code18()

        Try
            '***** FORMAT ALL COLUMN ******'
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
            ' Comma is Excel's built-in number style, which shows thousands separators and two
            ' decimals.
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Columns("K:L").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Globals.ThisAddIn.Application.ActiveSheet.Columns("O:P").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Globals.ThisAddIn.Application.ActiveSheet.Columns("S:T").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("K:L").EntireColumn.Select()
            ' Column E:F gets the Comma style but not this right alignment; only K:L, O:P and S:T
            ' are aligned.
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Columns("O:P").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Columns("S:T").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' AutoFilter with no arguments toggles the filter on the region around A1. The call at
            ' the end of the column-wise block toggles it again.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try

        Try
            If GlobalVariable1.DB_DisplayResults = "Column-Wise" Then
                Dim totrowcount1 As Integer = 0
                ' The used range's row count serves as the last data row, so the fill is correct
                ' only if the used range starts in row 1. For example, a header plus 99 rows gives
                ' 100 and a fill of N2:N100.
                totrowcount1 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.Range("N2").Select()
                ' In R1C1 notation from column N, RC[-13] is column A and RC[-1] is column M, so N
                ' is A plus M plus one. For example, a date in A2 of Jan 1 and 30 in M2 give the
                ' serial for Feb 1.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=+RC[-13]+RC[-1]+1"

                Globals.ThisAddIn.Application.Range("N2").Select()
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("N2:N" & totrowcount1 & ""))
                Globals.ThisAddIn.Application.Range("N2:N" & totrowcount1 & "").Select()

                Globals.ThisAddIn.Application.Range("A1").Select()

                ' Field 13 of A:N is column M, and the criterion "=" shows only rows where M is
                ' blank.
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$N$" & totrowcount1 & "").AutoFilter(Field:=13, Criteria1:="=")

                Globals.ThisAddIn.Application.Range("N2").Select()
                ' The selection runs from N2 down to the last filled cell before the first gap,
                ' and its contents are then cleared while the blank-M filter is on.
                Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Columns("N:N").Select()
                ' The formula yields a date serial, so this format makes the column read as a
                ' date.
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            End If
        Catch ex As Exception

        End Try


        Try
            If GlobalVariable1.DB_DisplayResults = "Column-Wise" Then
                ' The labels are written after the fill, which starts at row 2, so the formula
                ' never reaches the header row.
                Globals.ThisAddIn.Application.Range("M1").Value() = "CreditPeriod"
                Globals.ThisAddIn.Application.Range("N1").Value() = "DueDate"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("M:N").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            End If
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' Redraw and confirmation prompts are turned off for the column deletions below.
            Globals.ThisAddIn.Application.DisplayAlerts = False


            ' Columns are scanned from 50 down to 1 so that deleting one shifts only columns
            ' already visited. Headers beyond column 50 are never checked.
            Dim colIndex As Integer = 50
            Do While colIndex >= 1

                ' Each unticked checkbox removes every column in the scan whose row-1 header
                ' equals one of its names.
                If M_Chk_CC_Parent.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colIndex).Value = "CC_Parent" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(colIndex).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colIndex).Value = "CC_Parent1" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(colIndex).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colIndex).Value = "CC_Parent2" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(colIndex).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colIndex).Value = "CC_Parent3" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(colIndex).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If

                If M_Chk_PartyName1.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colIndex).Value = "PartyLedgerName" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(colIndex).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If

                If M_Chk_Narration1.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colIndex).Value = "Narration" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(colIndex).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If

                If M_Chk_Ext_PriGrp.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colIndex).Value = "PrimaryGroup" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(colIndex).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If

                If M_Chk_Ext_Parent.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colIndex).Value = "Parent" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(colIndex).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If

                colIndex = colIndex - 1
            Loop

        Catch ex As Exception

        End Try
        ' The cursor is returned to A1 so the sheet opens at its top-left corner.
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

        GlobalVariable1.EndProgressBar()
        Try
            ' The XML file under pfFolderPath is deleted only if it exists, and any error from the
            ' delete is ignored.
            If File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception

        End Try
        Try
            ' These helpers run after the deletions, so they see only the columns that remain.
            EmpCol()
            GlobalVariable1.HormoniseColName()
        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

        ' The form closes only after every stage has run, whichever ones failed.
        Me.Close()

    End Sub


End Class
