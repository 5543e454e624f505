' Clears empty rows and columns from the active sheet of the Excel host that the add-in runs in.
' Each routine walks from the last used index down to 1, so deleting a row or column never shifts
' one that still has to be checked. EmpRow drops rows with no values and then calls EndPrb whether
' or not the scan throws. The column routines drop either fully empty columns or, in EmpCol,
' columns whose only value sits in row 1. Any exception stops the scan and is swallowed.
Imports System.Data.SqlClient
Imports WINCER_PF
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports System.Data.SqlTypes
Imports WINCER_GRD

Imports System.Drawing
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports T_CAAT.Frm_IncomeExpenditure
Imports System.Management
Imports Excel = Microsoft.Office.Interop.Excel
Imports Word = Microsoft.Office.Interop.Word
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports office = Microsoft.Office.Core

Imports WINCER_Tab.CustomTabControl
Imports System.ComponentModel.DataAnnotations
Imports System.Data.OleDb
Imports System.Security.Cryptography


Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports Microsoft.Office.Tools.Excel.Extensions
Imports Microsoft.Office.Tools.Common


Imports System.Runtime.Serialization.Formatters.Binary
Imports Mixpanel

Imports System.Data.DataTableExtensions
Imports System.Data.SqlTypes.SqlString
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Newtonsoft.Json

Imports System.Drawing.Color
Imports System.Drawing.Drawing2D
Imports System.Reflection.Emit
Imports System.Numerics
Imports System.Math
Imports System.Runtime.InteropServices.Marshal
Imports T_CAAT.CL_Withholding_Tax_Details
Imports Microsoft.Win32.TaskScheduler


Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Microsoft.Office.Interop.Word

Imports System.Drawing.Printing
Imports Microsoft.Office.Interop.Excel.XlBordersIndex
Imports Microsoft.Office.Interop.Excel.XlPaperSize
Imports Microsoft.Office.Interop.Excel.XlOrientation
Imports System.Windows.Interop


Partial Public Class Frm_IncomeExpenditure_Monthly
    Inherits System.Windows.Forms.Form


#Region "Details of PL Validation"
    Private Sub EmpRow()
        Try

            Dim Ben_lr As Long, Ben_Lr1 As Long
            ' The last used row is the used range's first row plus its row count minus one; a used
            ' range starting at row 3 with 10 rows gives 12.
            Ben_lr = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1

            For Ben_Lr1 = Ben_lr To 1 Step -1

                ' CountA counts every non-empty cell in the entire row, so zero means the row
                ' holds no values or formulas.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(Ben_Lr1)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(Ben_Lr1).entirerow.delete
                End If


            Next

            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.DisplayAlerts = True

            EndPrb()
        Catch ex As Exception
            ' EndPrb runs on the error path too, so it is reached even when a row delete throws
            ' part way through.
            EndPrb()
        End Try
    End Sub

    Private Sub EmpCol()
        Try

            Dim Ben_lr As Long, Ben_Lr1 As Long
            ' This is the number of columns in the used range, and the loop treats it as the
            ' highest column index to check.
            Ben_lr = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

            For Ben_Lr1 = Ben_lr To 1 Step -1

                ' A count of exactly 1 together with a non-empty row-1 cell means the column's
                ' only value is in row 1. For example, a header with nothing below it is deleted.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(Ben_Lr1)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, Ben_Lr1).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Ben_Lr1).EntireColumn.Delete
                    End If
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub

    Private Sub Del_EmpCol()
        Try

            Dim Ben_lr As Long, Ben_Lr1 As Long
            Ben_lr = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count


            For Ben_Lr1 = Ben_lr To 1 Step -1

                ' Only columns with no values at all are removed, including an empty row-1 cell.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(Ben_Lr1)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(Ben_Lr1).EntireColumn.Delete
                End If
            Next


        Catch ex As Exception

        End Try
    End Sub

    Private Sub TL_DeleteColumn()
        Try

            Dim Ben_lr As Long, Ben_Lr1 As Long
            Ben_lr = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

            For Ben_Lr1 = Ben_lr To 1 Step -1

                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(Ben_Lr1)) = 0 Then
                    ' The rule is the same as in Del_EmpCol. A delete that throws silently ends
                    ' the scan for the remaining columns.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(Ben_Lr1).EntireColumn.Delete
                End If
            Next

        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
