' Cleans up the active Excel worksheet for the audit summary report through the add-in's
' Application object. Depending on two checkboxes, it finds the Parent and PrimaryGroup headers in
' row 1 and deletes their columns. It also blanks cells holding exactly #N/A, drops columns and
' rows with no values, and finally saves the workbook. Every step acts on whatever sheet is active
' and moves the selection.
Imports Microsoft.Office.Interop
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A header column is deleted only when its checkbox is cleared.
    ''' </summary>
    Private Sub Delete_ParentAndPrimaryGroup()
        Try
            Dim Adr As String
            If Not Chk_Parent.Checked Then
                ' Selecting row 1 limits Find to the header row, matched as a whole cell and
                ' without regard to case.
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select() 'Reset
                ' If the header is absent, Find returns Nothing and Select throws, so the empty
                ' Catch skips every later step, including the PrimaryGroup check.
                Globals.ThisAddIn.Application.Selection.Find(What:="Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:= _
                    Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:= _
                    Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:= _
                    Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase _
                    :=False, SearchFormat:=False).Select()
                Adr = Globals.ThisAddIn.Application.Selection.Address
                Adr = REMOVEALPHA(Adr)

                ' The converted address serves as both ends of the range, so exactly one column is
                ' removed.
                Globals.ThisAddIn.Application.ActiveSheet.Columns(Adr & ":" & Adr).EntireColumn.Delete()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select() 'Reset

                ' AutoFilter toggles, so calling it twice restores the previous on/off state while
                ' clearing any applied criteria.
                Globals.ThisAddIn.Application.Selection.AutoFilter() 'Reset
                Globals.ThisAddIn.Application.Selection.AutoFilter() 'Reset
            End If
            If Not Chk_PrimaryGroup.Checked Then
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select() 'Reset
                ' The search is repeated rather than reusing a position, because deleting Parent
                ' may have shifted this column left.
                Globals.ThisAddIn.Application.Selection.Find(What:="PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:= _
                    Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:= _
                    Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:= _
                    Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase _
                    :=False, SearchFormat:=False).Select()
                Adr = Globals.ThisAddIn.Application.Selection.Address
                Adr = REMOVEALPHA(Adr)

                Globals.ThisAddIn.Application.ActiveSheet.Columns(Adr & ":" & Adr).EntireColumn.Delete()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select() 'Reset

                Globals.ThisAddIn.Application.Selection.AutoFilter() 'Reset
                Globals.ThisAddIn.Application.Selection.AutoFilter() 'Reset
            End If
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select() 'Reset

            Globals.ThisAddIn.Application.Selection.AutoFilter() 'Reset
            Globals.ThisAddIn.Application.Selection.AutoFilter() 'Reset
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select() 'Reset
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' There is no Try block here, so a failed replace reaches the caller.
    ''' </summary>
    Private Sub RemoveNotApplicable()
        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
        Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt _
           :=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase _
            :=False, SearchFormat:=False, ReplaceFormat:=False)

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select() 'Reset
    End Sub
    Private Sub Del_EmpCol()
        Try
            Dim iCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            Dim i As Long
            ' Columns are scanned from last to first, so a deletion only shifts columns already
            ' checked. For example, with 5 columns and column 3 empty, columns 5 and 4 are tested
            ' before column 3 is removed.
            For i = iCount To 1 Step -1
                ' A CountA of zero means the column has no non-empty cells.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 0.0F Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    Private Sub EmptyRows()
        Try
            Dim iCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Dim i As Long
            For i = iCount To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Rows(i)) = 0.0F Then
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(i).EntireRow.Delete
                End If
            Next
            ' Alerts are switched off so the save raises no prompt, and they stay off afterwards.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveWorkbook.Save
        Catch ex As Exception
            ' Unlike the other steps, errors here are shown to the user.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
    End Sub
End Class
