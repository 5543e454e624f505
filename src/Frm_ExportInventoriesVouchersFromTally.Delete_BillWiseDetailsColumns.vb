' Tidies the active Excel worksheet after Tally voucher data has been exported into it.
' Delete_BillWiseDetailsColumns searches header row 1 for each bill-wise detail heading and
' deletes that column. If the user left the narration option unchecked, it also deletes the first
' column whose heading contains "Narration". Narration_Format clears narration cells that hold
' only a dash. Both routines work through Excel's Selection and ActiveCell, so each step depends
' on what the previous step selected.
Imports T_CAAT.GlobalVariable1

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel


Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These five grid columns carry the same names as the header texts that
    ''' Delete_BillWiseDetailsColumns looks for in the worksheet.
    ''' </summary>
    Friend WithEvents Bill_Type As DataGridViewTextBoxColumn
    Friend WithEvents Ref_Name As DataGridViewTextBoxColumn
    Friend WithEvents BW_Debit As DataGridViewTextBoxColumn
    Friend WithEvents BW_Credit As DataGridViewTextBoxColumn
    Friend WithEvents Credit_Period As DataGridViewTextBoxColumn

    ''' <summary>
    ''' The five headings are handled in separate Try blocks with empty Catch clauses, so a missing
    ''' heading or a failed delete skips only that column and the remaining searches still run. When
    ''' Find matches nothing it returns Nothing, and calling .Select on it raises the exception that
    ''' lands in the Catch. That column is then left in place, which is how wrongly named bill-wise
    ''' headings survive.
    ''' </summary>
    Private Sub Delete_BillWiseDetailsColumns()

        Dim L_Str As String

        'in tally details, preferably we are taking Bill wise details name as:
        'Bill_Type, Ref_name, BW_Debit, BW_Credit,Credit_Period
        ' but someone may use invalid bw details name, so if we fetched date properly then we will delete that column
        ' else we willl leave that column as it is.

        'below code is deleting CreditPeriod column
        Try
            ' Row 1 is selected again before every search because each earlier delete shifts the
            ' columns to the right of it leftwards. A column address found before a delete would
            ' therefore point to the wrong column afterwards.
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
            With Globals.ThisAddIn.Application.Selection
                ' xlWhole matches only a header cell whose entire text is Credit_Period, and
                ' MatchCase:=False ignores case. The .Select moves the selection onto the matched
                ' cell, so the next line reads its address.
                .Find(What:="Credit_Period", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas _
                   , LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, _
                    SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, _
                    SearchFormat:=False).Select
            End With
            L_Str = Globals.ThisAddIn.Application.Selection.Address
            ' The matched cell's address is passed through REMOVEALPHA. The result is used as both
            ' ends of the Columns range, so exactly one column is deleted.
            L_Str = REMOVEALPHA(L_Str)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(L_Str & ":" & L_Str).Delete
        Catch ex As Exception
        End Try

        'below code is deleting BW_Credit column
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
            With Globals.ThisAddIn.Application.Selection
                .Find(What:="BW_Credit", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas _
                   , LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, _
                    SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, _
                    SearchFormat:=False).Select
            End With
            L_Str = Globals.ThisAddIn.Application.Selection.Address
            L_Str = REMOVEALPHA(L_Str)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(L_Str & ":" & L_Str).Delete
        Catch ex As Exception
        End Try


        'below code is deleting BW_Debit column
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
            With Globals.ThisAddIn.Application.Selection
                .Find(What:="BW_Debit", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas _
                   , LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, _
                    SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, _
                    SearchFormat:=False).Select
            End With
            L_Str = Globals.ThisAddIn.Application.Selection.Address
            L_Str = REMOVEALPHA(L_Str)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(L_Str & ":" & L_Str).Delete
        Catch ex As Exception
        End Try


        'below code is deleting Ref_Name column
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
            With Globals.ThisAddIn.Application.Selection
                .Find(What:="Ref_Name", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas _
                   , LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, _
                    SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, _
                    SearchFormat:=False).Select
            End With
            L_Str = Globals.ThisAddIn.Application.Selection.Address
            L_Str = REMOVEALPHA(L_Str)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(L_Str & ":" & L_Str).Delete
        Catch ex As Exception
        End Try

        'below code is deleting Bill_Type column
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
            With Globals.ThisAddIn.Application.Selection
                .Find(What:="Bill_Type", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas _
                   , LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, _
                    SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, _
                    SearchFormat:=False).Select
            End With
            L_Str = Globals.ThisAddIn.Application.Selection.Address
            L_Str = REMOVEALPHA(L_Str)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(L_Str & ":" & L_Str).Delete
        Catch ex As Exception
        End Try

        ' below code becomes valid if Narration checkbox is unchecked
        Try
            ' Unlike the bill-wise searches, this search uses xlPart, so any row-1 heading that
            ' merely contains "Narration" matches, and only the first match is deleted.
            If Chk_Narration1.Checked = False Then
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                With Globals.ThisAddIn.Application.Selection
                    .Find(What:="Narration", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas _
                       , LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                        SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, _
                        SearchFormat:=False).Select
                End With
                L_Str = Globals.ThisAddIn.Application.Selection.Address
                L_Str = REMOVEALPHA(L_Str)
                Globals.ThisAddIn.Application.ActiveSheet.Columns(L_Str & ":" & L_Str).Delete
            End If
        Catch ex As Exception
        End Try

        ' Leaves the cursor on the first data cell instead of on whatever the last search
        ' selected.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
    End Sub
    ''' <summary>
    ''' Checks only header cells in columns 1 through 8, so a Narration heading further right is not
    ''' processed. Any error is swallowed silently.
    ''' </summary>
    Private Sub Narration_Format()

        'Removing - in narration
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Dim LoopVar As Integer, CellValue As String
            For LoopVar = 1 To 8
                CellValue = Nothing
                ' CellValue is reset on each pass so that a value left from an earlier column
                ' cannot carry into this comparison.
                CellValue = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, LoopVar).Value

                ' Only a header whose text equals "Narration" is treated as the narration column,
                ' which is stricter than the partial match used when deleting it.
                If CellValue = "Narration" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(LoopVar).Select
                    ' Because LookAt is xlWhole, only cells whose whole content is "-" are
                    ' emptied. For example, a cell holding "-" becomes blank, while "Paid-in cash"
                    ' keeps its dash.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=XlLookAt.xlWhole _
                                                  , SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False _
                                                  , SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Range("A1").Select()
                End If
            Next
            ' Resets the selection to A1 after the scan, including when no narration column was
            ' found.
            Globals.ThisAddIn.Application.Range("A1").Select()
        Catch ex As Exception

        End Try
    End Sub

End Class
