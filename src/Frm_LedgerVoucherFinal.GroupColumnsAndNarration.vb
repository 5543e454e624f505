' Reorders columns on the active Excel sheet through the add-in's Application object, keeps two
' sets of four checkboxes in step with an opening/closing balance checkbox, and empties dash-only
' cells under the Narration header. ReArrangeColumns reads two of the _Ext checkboxes to decide
' how many columns starting at D to move in front of column C. The eight CheckedChanged handlers
' form two groups, and every handler in a group runs the same test, so the outcome depends only on
' the final box states and not on which box changed. Both sheet routines act through Selection,
' swallow any exception inside their Try, and end with A2 selected when they succeed.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Moves two columns (D:E) when both boxes are checked, only D when exactly one is checked, and
    ''' nothing when neither is. For example, with both checked, old D and E become C and D, and old
    ''' C shifts right to E.
    ''' </summary>
    Private Sub ReArrangeColumns()
        Try
            If Chk_LNParent_Ext.Checked = True And Chk_LNPrimaryGrp_Ext.Checked = True Then
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").Select()
                Globals.ThisAddIn.Application.Selection.Cut()
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                ' Inserting while the cut is pending pastes the cut columns at C and pushes the
                ' existing columns right. This relies on the Cut two lines above still being
                ' active, so no other copy or cut may run between these steps.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)
                ' Selecting A2 leaves the sheet with a known active cell after the move.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            ElseIf Chk_LNParent_Ext.Checked = True And Chk_LNPrimaryGrp_Ext.Checked = False Then
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
                Globals.ThisAddIn.Application.Selection.Cut()
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            ElseIf Chk_LNParent_Ext.Checked = False And Chk_LNPrimaryGrp_Ext.Checked = True Then
                ' Primary-group-only moves the same single column D as the parent-only branch.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
                Globals.ThisAddIn.Application.Selection.Cut()
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Clears Chk_OpBalClsBal1 if any of the four boxes is checked. When all four are clear, it
    ''' re-checks that box only if Chk_Ledgerwise1 is checked, and otherwise leaves it unchanged.
    ''' </summary>
    Private Sub Chk_LNParent_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LNParent.CheckedChanged
        If Chk_LNParent.Checked = True Or Chk_LNPrimaryGroup.Checked = True Or Chk_CLNParent.Checked = True Or Chk_CLNPrimaryGroup.Checked = True Then
            Chk_OpBalClsBal1.Checked = False
        ElseIf Chk_LNParent.Checked = False And Chk_LNPrimaryGroup.Checked = False And Chk_CLNParent.Checked = False And Chk_CLNPrimaryGroup.Checked = False Then
            If Chk_Ledgerwise1.Checked = True Then Chk_OpBalClsBal1.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Same rule as the parent handler, so that unticking the last of the four boxes, whichever it
    ''' is, can restore the balance box.
    ''' </summary>
    Private Sub Chk_LNPrimaryGroup_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LNPrimaryGroup.CheckedChanged
        If Chk_LNParent.Checked = True Or Chk_LNPrimaryGroup.Checked = True Or Chk_CLNParent.Checked = True Or Chk_CLNPrimaryGroup.Checked = True Then
            Chk_OpBalClsBal1.Checked = False
        ElseIf Chk_LNParent.Checked = False And Chk_LNPrimaryGroup.Checked = False And Chk_CLNParent.Checked = False And Chk_CLNPrimaryGroup.Checked = False Then
            If Chk_Ledgerwise1.Checked = True Then Chk_OpBalClsBal1.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Same four-box test, repeated so this box also drives Chk_OpBalClsBal1.
    ''' </summary>
    Private Sub Chk_CLNParent_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CLNParent.CheckedChanged
        If Chk_LNParent.Checked = True Or Chk_LNPrimaryGroup.Checked = True Or Chk_CLNParent.Checked = True Or Chk_CLNPrimaryGroup.Checked = True Then
            Chk_OpBalClsBal1.Checked = False
        ElseIf Chk_LNParent.Checked = False And Chk_LNPrimaryGroup.Checked = False And Chk_CLNParent.Checked = False And Chk_CLNPrimaryGroup.Checked = False Then
            If Chk_Ledgerwise1.Checked = True Then Chk_OpBalClsBal1.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Same four-box test; a change to any of the four re-evaluates all of them.
    ''' </summary>
    Private Sub Chk_CLNPrimaryGroup_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CLNPrimaryGroup.CheckedChanged
        If Chk_LNParent.Checked = True Or Chk_LNPrimaryGroup.Checked = True Or Chk_CLNParent.Checked = True Or Chk_CLNPrimaryGroup.Checked = True Then
            Chk_OpBalClsBal1.Checked = False
        ElseIf Chk_LNParent.Checked = False And Chk_LNPrimaryGroup.Checked = False And Chk_CLNParent.Checked = False And Chk_CLNPrimaryGroup.Checked = False Then
            If Chk_Ledgerwise1.Checked = True Then Chk_OpBalClsBal1.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the non-Ext group, but uses the _Ext boxes, Chk_OBCB and Chk_Ledgerwise.
    ''' </summary>
    Private Sub Chk_LNParent_Ext_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LNParent_Ext.CheckedChanged
        If Chk_LNParent_Ext.Checked = True Or Chk_LNPrimaryGrp_Ext.Checked = True Or Chk_CLN_Parent_Ext.Checked = True Or Chk_CLN_PrimaryGrp_Ext.Checked = True Then
            Chk_OBCB.Checked = False
        ElseIf Chk_LNParent_Ext.Checked = False And Chk_LNPrimaryGrp_Ext.Checked = False And Chk_CLN_Parent_Ext.Checked = False And Chk_CLN_PrimaryGrp_Ext.Checked = False Then
            If Chk_Ledgerwise.Checked = True Then Chk_OBCB.Checked = True
        End If
    End Sub
    Private Sub Chk_LNPrimaryGrp_Ext_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LNPrimaryGrp_Ext.CheckedChanged
        If Chk_LNParent_Ext.Checked = True Or Chk_LNPrimaryGrp_Ext.Checked = True Or Chk_CLN_Parent_Ext.Checked = True Or Chk_CLN_PrimaryGrp_Ext.Checked = True Then
            Chk_OBCB.Checked = False
        ElseIf Chk_LNParent_Ext.Checked = False And Chk_LNPrimaryGrp_Ext.Checked = False And Chk_CLN_Parent_Ext.Checked = False And Chk_CLN_PrimaryGrp_Ext.Checked = False Then
            If Chk_Ledgerwise.Checked = True Then Chk_OBCB.Checked = True
        End If
    End Sub
    Private Sub Chk_CLN_Parent_Ext_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CLN_Parent_Ext.CheckedChanged
        If Chk_LNParent_Ext.Checked = True Or Chk_LNPrimaryGrp_Ext.Checked = True Or Chk_CLN_Parent_Ext.Checked = True Or Chk_CLN_PrimaryGrp_Ext.Checked = True Then
            Chk_OBCB.Checked = False
        ElseIf Chk_LNParent_Ext.Checked = False And Chk_LNPrimaryGrp_Ext.Checked = False And Chk_CLN_Parent_Ext.Checked = False And Chk_CLN_PrimaryGrp_Ext.Checked = False Then
            If Chk_Ledgerwise.Checked = True Then Chk_OBCB.Checked = True
        End If
    End Sub
    Private Sub Chk_CLN_PrimaryGrp_Ext_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CLN_PrimaryGrp_Ext.CheckedChanged
        If Chk_LNParent_Ext.Checked = True Or Chk_LNPrimaryGrp_Ext.Checked = True Or Chk_CLN_Parent_Ext.Checked = True Or Chk_CLN_PrimaryGrp_Ext.Checked = True Then
            Chk_OBCB.Checked = False
        ElseIf Chk_LNParent_Ext.Checked = False And Chk_LNPrimaryGrp_Ext.Checked = False And Chk_CLN_Parent_Ext.Checked = False And Chk_CLN_PrimaryGrp_Ext.Checked = False Then
            If Chk_Ledgerwise.Checked = True Then Chk_OBCB.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Finds the Narration header in row 1 and blanks every cell in that column whose whole value
    ''' is a single dash.
    ''' </summary>
    Private Sub CheckNarrationStatus()
        ' Selecting row 1 restricts the Find below to the header row. This line sits outside the
        ' Try, so a failure here is not swallowed.
        Globals.ThisAddIn.Application.Rows("1:1").Select
        Dim OpBalCol As String
        Try
            ' If no header matches, Find returns Nothing and calling Select on it throws. The
            ' catch then skips the column replace.
            Globals.ThisAddIn.Application.Selection.Find(What:="Narration", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
            OpBalCol = Globals.ThisAddIn.Application.Selection.Address
            ' The value returned here is used on the next line as both ends of a Columns range, so
            ' it must be the column letters of the found cell's address.
            OpBalCol = GlobalVariable1.REMOVEALPHA(OpBalCol)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(OpBalCol & ":" & OpBalCol).Select
            ' xlWhole means only cells that contain exactly "-" are emptied, while a value such as
            ' "A-1" is left untouched.
            Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
        Catch ex As Exception

        End Try
    End Sub
End Class
