' Removes columns from the active Excel sheet. One routine drops columns with no filled cells, and
' the other drops columns whose only filled cell is in row 1. Both scan right to left from the
' used range's last column and show any exception in a message box.
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Data.OleDb

Partial Public Class Frm_PurcReg_Basic
    Inherits System.Windows.Forms.Form

#Region "Delete & Blank Column"

    Private Sub TL_DeleteColumn()
        Try
            Dim ColmID, K As Long
            ' This is the index of the last used column: a used range starting at column 3 with 4
            ' columns gives 3 + 4 - 1 = 6.
            ColmID = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1
            ' The loop runs backwards so that deleting a column does not shift columns not yet
            ' checked into an index already passed.
            For K = ColmID To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(K)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(K).EntireColumn.Delete()
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub TL_BlankColumn()
        Try
            Dim K As Long
            Dim ColmID As Long
            ColmID = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1
            For K = ColmID To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(K)) = 1 Then
                    ' The column has exactly one filled cell, so a non-empty row 1 means that cell
                    ' is the header.
                    If Not Globals.ThisAddIn.Application.ActiveSheet.cells(1, K).value Is Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(K).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

#End Region


End Class
