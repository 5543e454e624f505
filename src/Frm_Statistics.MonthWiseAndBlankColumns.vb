' Handles the statistics form's tip button and month-wise checkbox, each opening a modal dialog,
' and deletes every column on the active Excel sheet holding exactly one non-empty cell, except a
' "Sparklines" column, then saves the workbook.
Imports System.Data.SqlClient
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools.Excel.Extensions
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports Newtonsoft.Json.Linq
Imports WCF_MRD

Partial Class Frm_Statistics
    Inherits System.Windows.Forms.Form

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim Frm As New Frm_TCAAT_TipOftheDay
        Frm.ShowDialog()
        Frm.Dispose()
    End Sub

	Private Sub Chk_MonthWise_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_MonthWise.CheckedChanged
		' Only checking the box opens the dialog; unchecking does nothing.
		If Chk_MonthWise.Checked Then
			Dim frm As New Frm_AllVchMonthly
			frm.ShowDialog()
			frm.Dispose()
		End If
	End Sub

	Private Sub RemoveBlankColumns()
		Globals.ThisAddIn.Application.DisplayAlerts = False
		Globals.ThisAddIn.Application.ScreenUpdating = False
		Try
			Dim LastCol As Long
			LastCol = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
			' Walks right to left so deleting a column never shifts the indexes still to be
			' visited.
			For I As Long = LastCol To 1 Step -1
				' CountA of 1 means a single filled cell, such as a column with only a header.
				If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(I)) = 1 Then
					' A lone "Sparklines" heading keeps its column.
					If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = "Sparklines" Then
					Else
						Globals.ThisAddIn.Application.ActiveSheet.Columns(I).EntireColumn.Delete
					End If

				End If
			Next
		Catch ex As Exception
		End Try
		' Saves even when the loop fails partway, because the exception is swallowed.
		Globals.ThisAddIn.Application.ActiveWorkbook.Save()
	End Sub
End Class
