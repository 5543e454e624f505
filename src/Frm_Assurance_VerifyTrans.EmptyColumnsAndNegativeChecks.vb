' Cleans the active Excel sheet through the add-in's application object and ties each
' negative-check option on the form to its daily-breakups option. Row and column cleanup removes
' entries whose cells are all empty; one variant instead removes columns holding only a row-1
' header. Each sheet loop runs from the highest index down to 1, so a deletion never shifts an
' entry still to be visited. Exceptions are swallowed, so a failed scan leaves the sheet partly
' cleaned.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Windows.Forms.DataVisualization.Charting
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Word
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports Microsoft.Win32
Imports Microsoft.Win32.TaskScheduler
Imports Mixpanel
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Data.OleDb
Imports System.Security.AccessControl
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    Private Sub EmpRow()
        Try
            Dim lIntToNum As Long, lIntDltCnt As Long
            ' The last used row is the first used row plus the row count minus one. For example, a
            ' used range starting at row 3 with 10 rows gives 12, and rows 12 down to 1 are
            ' scanned.
            lIntToNum = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            For lIntDltCnt = lIntToNum To 1 Step -1
                ' CountA counts non-empty cells, so 0 means the whole row is blank.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(lIntDltCnt)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(lIntDltCnt).entirerow.delete
                End If
            Next
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' EndPrb runs on both the normal and the exception path.
            Call EndPrb()
        Catch ex As Exception
            Call EndPrb()
        End Try
    End Sub

    Private Sub TL_DeleteColumn()
        Try
            Dim lIntToNum As Long, lIntDltCnt As Long
            ' The starting index is the used-range column count, not offset by the used range's
            ' first column.
            lIntToNum = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

            For lIntDltCnt = lIntToNum To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(lIntDltCnt)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(lIntDltCnt).EntireColumn.Delete()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TL_BlankColumn()
        Try
            Dim lIntToNum As Long, lIntDltCnt As Long
            lIntToNum = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

            For lIntDltCnt = lIntToNum To 1 Step -1
                ' Exactly one non-empty cell, and that cell is in row 1, means a header with no
                ' data. A column with only "Qty" in row 1 is deleted; one with a lone value in row
                ' 5 is kept.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(lIntDltCnt)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, lIntDltCnt).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(lIntDltCnt).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Del_EmpCol()
        Try
            Dim lIntToNum As Long, lIntDltCnt As Long
            lIntToNum = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            For lIntDltCnt = lIntToNum To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(lIntDltCnt)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(lIntDltCnt).EntireColumn.Delete()
                End If
            Next
            ' Leaves the selection at A1 after the deletions.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Chk_Negativeledger_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Negativeledger.CheckedChanged
        If Chk_Negativeledger.Checked Then
            Chk_NegLedgerDlyBrkUps.Enabled = True
        Else
            Chk_NegLedgerDlyBrkUps.Enabled = False
            ' Unchecking also clears the dependent box so a disabled option cannot stay checked.
            Chk_NegLedgerDlyBrkUps.Checked = False
        End If
    End Sub

    Private Sub Chk_NegativeStock_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_NegativeStock.CheckedChanged
        If Chk_NegativeStock.Checked Then
            Chk_NegStockDlyBrkUps.Enabled = True
        Else
            Chk_NegStockDlyBrkUps.Enabled = False
            Chk_NegStockDlyBrkUps.Checked = False
        End If
    End Sub

End Class
