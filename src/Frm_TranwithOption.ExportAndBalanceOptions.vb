' Handles the export and balance options on this form: it switches between the XML export and
' XML-to-Excel panels, fills path boxes from folder and file pickers, and deletes blank rows from
' the active sheet before saving the workbook. It also keeps each balance "show" box paired with
' its "greater than zero" filter box. Clearing a show box clears its filter, and checking a filter
' checks its show box, so a filter is never left on for a column that is hidden.
Imports System.Data.OleDb
Imports System.Xml
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports System.Windows.Forms.VisualStyles
Imports Microsoft.Office.Interop.Word
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Data.SqlClient

Partial Public Class Frm_TranwithOption
    Inherits System.Windows.Forms.Form

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim Frm As New Frm_TCAAT_TipOftheDay
        Frm.ShowDialog()
    End Sub
    Private Sub EmptyRows()

        ' Keeps the user's alert setting so the Finally block can restore it whether the save
        ' succeeds or fails.
        Dim prevAlerts As Boolean = Globals.ThisAddIn.Application.DisplayAlerts
        Try
            Dim avRows As Long, crnt As Long
            avRows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            ' Walks upward so a deletion only shifts rows already checked. If rows 3 and 4 were
            ' both empty and the loop went downward, deleting row 3 would move row 4 into row 3,
            ' and the next step would skip it.
            For crnt = avRows To 1 Step -1
                ' CountA returns zero only when no cell in the row holds a value of any kind,
                ' including text and error values.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Rows(crnt)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(crnt).EntireRow.Delete
                End If
            Next crnt
            ' Alerts are turned off just before saving so Excel does not stop to ask the user
            ' about the save.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception
            ' Any failure, whether during deletion or saving, is shown to the user rather than
            ' raised, and rows already deleted stay deleted.
            System.Windows.Forms.MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Globals.ThisAddIn.Application.DisplayAlerts = prevAlerts
        End Try
    End Sub

    ''' <summary>
    ''' Switching radio buttons raises CheckedChanged on both of them, so acting only while Checked
    ''' is true lets the newly selected one decide which panel shows.
    ''' </summary>
    Private Sub Rb_ExportInXML_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_ExportInXML.CheckedChanged
        If Rb_ExportInXML.Checked = True Then
            Grp_ExportInXML.Visible = True
            Grp_ExportXMLToExcel.Visible = False
        End If
    End Sub

    Private Sub Rb_ExportXMLToExcel_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_ExportXMLToExcel.CheckedChanged
        If Rb_ExportXMLToExcel.Checked = True Then
            Grp_ExportInXML.Visible = False
            Grp_ExportXMLToExcel.Visible = True
        End If
    End Sub

    Private Sub Btn_SelectPath_Click(sender As Object, e As EventArgs) Handles Btn_SelectPath.Click
        Try
            If FolderBrowserDialog1.ShowDialog = DialogResult.OK Then
                Txt_ExistingLocation.Text = FolderBrowserDialog1.SelectedPath
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnBrowsXML_Click(sender As Object, e As EventArgs) Handles btnBrowsXML.Click
        Using openFileDialog As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
            ' RestoreDirectory puts the process's current directory back after the dialog closes,
            ' so browsing does not change relative paths used elsewhere.
            openFileDialog.RestoreDirectory = True
            openFileDialog.Filter = "XML Files(*.xml)|*.xml"

            If openFileDialog.ShowDialog() = DialogResult.OK Then
                tbxml.Text = openFileDialog.FileName
            End If
        End Using
    End Sub

    ''' <summary>
    ''' These pairings cannot loop: this handler only reacts to unchecking and the filter handler
    ''' only reacts to checking, so each change triggers at most one reply that takes no further
    ''' action.
    ''' </summary>
    Private Sub Chk_ShowOpBal_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ShowOpBal.CheckedChanged
        If Chk_ShowOpBal.Checked = False Then
            Chk_OBGreaterthenZero.Checked = False
        End If
    End Sub

    Private Sub Chk_ShowTrans_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ShowTrans.CheckedChanged
        If Chk_ShowTrans.Checked = False Then
            Chk_TransGreaterThenZero.Checked = False
        End If
    End Sub

    Private Sub Chk_ShowClBal_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ShowClBal.CheckedChanged
        If Chk_ShowClBal.Checked = False Then
            Chk_ClosingBalanceGreaterZero.Checked = False
        End If
    End Sub

    Private Sub Chk_OBGreaterthenZero_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_OBGreaterthenZero.CheckedChanged
        Try
            If Chk_OBGreaterthenZero.Checked = True Then
                Chk_ShowOpBal.Checked = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_TransGreaterThenZero_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TransGreaterThenZero.CheckedChanged
        Try
            If Chk_TransGreaterThenZero.Checked = True Then
                Chk_ShowTrans.Checked = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_ClosingBalanceGreaterZero_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ClosingBalanceGreaterZero.CheckedChanged
        Try
            If Chk_ClosingBalanceGreaterZero.Checked = True Then
                Chk_ShowClBal.Checked = True
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
