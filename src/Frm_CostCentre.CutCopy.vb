' Moves up to four worksheet columns in the active Excel sheet, and drives the visibility and
' contents of the form's voucher-type and primary-group controls. CutCopy copies the first four
' entries of Ary_ListOfCC into CC_Parent through CC_Parent3. For each one it finds a label cell by
' its literal name and another cell by its stored value, then cuts the label's column and inserts
' it before the value's column. The four moves run in a fixed order, and each searches afresh from
' A1 because every earlier move shifts columns. The event handlers toggle controls, reload the
' voucher-type list, and record the primary-group choice in DB_PriGrp_Status as text.
Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

#Region "Variable Declaraion"

#End Region

    Private Sub CutCopy()
        ' Each index is read in its own Try, so a list shorter than four leaves the unassigned
        ' CC_Parent variables at whatever they held before; with two entries, CC_Parent and
        ' CC_Parent1 are set while indexes 2 and 3 throw and are swallowed.
        Try
            CC_Parent = Ary_ListOfCC(0)
        Catch ex As Exception

        End Try

        Try
            CC_Parent1 = Ary_ListOfCC(1)
        Catch ex As Exception

        End Try
        Try
            CC_Parent2 = Ary_ListOfCC(2)
        Catch ex As Exception

        End Try
        Try
            CC_Parent3 = Ary_ListOfCC(3)
        Catch ex As Exception

        End Try


        ' Each of the four moves has its own Try. If either Find matches nothing, calling Select
        ' on the Nothing result throws, that move is skipped with no column changed, and the next
        ' move still runs.
        Try

            ' Alerts and screen redraws are switched off before the selection-driven searches and
            ' the cut-and-insert, and each block sets them again at its start.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' Selecting A1 makes it the ActiveCell, which the Find below uses as its After point.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            ' The whole match keeps this label search from stopping on a cell holding CC_Parent1,
            ' CC_Parent2 or CC_Parent3, since each of those contains the text CC_Parent.
            With Globals.ThisAddIn.Application.ActiveSheet.Cells
                ' The search starts after A1 and goes row by row, so A1 itself is checked last. It
                ' matches the whole formula and ignores case, so the first cell anywhere whose
                ' formula is exactly the text wins.
                .Find(What:="CC_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt _
                    :=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:= _
                    Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, _
                    MatchCase:=False, SearchFormat:=False).Select()
            End With
            Dim Str_Address As String = Nothing
            Dim Str_Address1 As String = Nothing
            ' The Find result is read back through Selection, so the label cell's address comes
            ' from the selection that Find's Select made, not from a returned range.
            Str_Address = Globals.ThisAddIn.Application.Selection.Address
            Str_Address1 = REMOVEALPHA(Str_Address)
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            With Globals.ThisAddIn.Application.ActiveSheet.Cells
                ' This second search looks for the stored value of CC_Parent rather than the
                ' literal name, and uses a part match, so the first cell by rows whose formula
                ' merely contains that value is taken.
                .Find(What:=CC_Parent, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt _
                    :=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:= _
                    Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, _
                    MatchCase:=False, SearchFormat:=False).Select()
            End With
            Dim Str_AddressPrimary As String = Nothing
            Dim Str_AddressPrimary1 As String = Nothing
            Str_AddressPrimary = Globals.ThisAddIn.Application.Selection.Address
            Str_AddressPrimary1 = REMOVEALPHA(Str_AddressPrimary)
            ' The label cell's column is cut and inserted in front of the value cell's column,
            ' shifting that column and those after it to the right; for example, if the two
            ' references name columns D and B, D's contents land in B and the old B moves to C.
            Globals.ThisAddIn.Application.ActiveSheet.Columns(Str_Address1 & ":" & Str_Address1).Select()
            Globals.ThisAddIn.Application.Selection.Cut()
            Globals.ThisAddIn.Application.ActiveSheet.Columns(Str_AddressPrimary1 & ":" & Str_AddressPrimary1).Select()
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight)
            Globals.ThisAddIn.Application.Range("A2").Select()
        Catch ex As Exception

        End Try

        ' The second move repeats the first for CC_Parent1, except that its label search uses a
        ' part match instead of a whole match. It runs after the first move, so both of its
        ' searches see columns already in their shifted positions.
        Try

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            With Globals.ThisAddIn.Application.ActiveSheet.Cells
                .Find(What:="CC_Parent1", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt _
                    :=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:= _
                    Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, _
                    MatchCase:=False, SearchFormat:=False).Select()
            End With
            Dim Str_Address As String = Nothing
            Dim Str_Address1 As String = Nothing
            Str_Address = Globals.ThisAddIn.Application.Selection.Address
            Str_Address1 = REMOVEALPHA(Str_Address)
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            With Globals.ThisAddIn.Application.ActiveSheet.Cells
                .Find(What:=CC_Parent1, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt _
                    :=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:= _
                    Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, _
                    MatchCase:=False, SearchFormat:=False).Select()
            End With
            Dim Str_Address_1 As String = Nothing
            Dim Str_Address1_1 As String = Nothing
            Str_Address_1 = Globals.ThisAddIn.Application.Selection.Address
            Str_Address1_1 = REMOVEALPHA(Str_Address_1)
            ' The column cut here is the one holding the CC_Parent1 label, and the insert target
            ' comes from Str_Address1_1, the column of the cell containing CC_Parent1's value.
            Globals.ThisAddIn.Application.ActiveSheet.Columns(Str_Address1 & ":" & Str_Address1).Select()
            Globals.ThisAddIn.Application.Selection.Cut()
            Globals.ThisAddIn.Application.ActiveSheet.Columns(Str_Address1_1 & ":" & Str_Address1_1).Select()
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight)
            Globals.ThisAddIn.Application.Range("A2").Select()


        Catch ex As Exception

        End Try

        ' Third move, for CC_Parent2, using the same two-search pattern; it sees the sheet as left
        ' by the first two moves.
        Try


            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            With Globals.ThisAddIn.Application.ActiveSheet.Cells
                .Find(What:="CC_Parent2", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt _
                    :=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:= _
                    Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, _
                    MatchCase:=False, SearchFormat:=False).Select()
            End With
            Dim Str_Address As String = Nothing
            Dim Str_Address1 As String = Nothing
            Str_Address = Globals.ThisAddIn.Application.Selection.Address
            Str_Address1 = REMOVEALPHA(Str_Address)
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            With Globals.ThisAddIn.Application.ActiveSheet.Cells
                .Find(What:=CC_Parent2, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt _
                    :=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:= _
                    Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, _
                    MatchCase:=False, SearchFormat:=False).Select()
            End With
            Dim Str_Address_2 As String = Nothing
            Dim Str_Address1_2 As String = Nothing
            Str_Address_2 = Globals.ThisAddIn.Application.Selection.Address
            Str_Address1_2 = REMOVEALPHA(Str_Address_2)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(Str_Address1 & ":" & Str_Address1).Select()
            Globals.ThisAddIn.Application.Selection.Cut()
            Globals.ThisAddIn.Application.ActiveSheet.Columns(Str_Address1_2 & ":" & Str_Address1_2).Select()
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight)
            Globals.ThisAddIn.Application.Range("A2").Select()

        Catch ex As Exception

        End Try


        ' Fourth and last move, for CC_Parent3. If Ary_ListOfCC had fewer than four entries, the
        ' value searched for here is whatever CC_Parent3 held before this call.
        Try

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            With Globals.ThisAddIn.Application.ActiveSheet.Cells
                .Find(What:="CC_Parent3", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt _
                    :=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:= _
                    Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, _
                    MatchCase:=False, SearchFormat:=False).Select()
            End With
            Dim Str_Address As String = Nothing
            Dim Str_Address1 As String = Nothing
            Str_Address = Globals.ThisAddIn.Application.Selection.Address
            Str_Address1 = REMOVEALPHA(Str_Address)
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            With Globals.ThisAddIn.Application.ActiveSheet.Cells
                .Find(What:=CC_Parent3, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt _
                    :=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:= _
                    Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, _
                    MatchCase:=False, SearchFormat:=False).Select()
            End With
            Dim Str_Address_3 As String = Nothing
            Dim Str_Address1_3 As String = Nothing
            Str_Address_3 = Globals.ThisAddIn.Application.Selection.Address
            Str_Address1_3 = REMOVEALPHA(Str_Address_3)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(Str_Address1 & ":" & Str_Address1).Select()
            Globals.ThisAddIn.Application.Selection.Cut()
            Globals.ThisAddIn.Application.ActiveSheet.Columns(Str_Address1_3 & ":" & Str_Address1_3).Select()
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight)
            Globals.ThisAddIn.Application.Range("A2").Select()

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' The If and ElseIf cover both states, and CheckedChanged fires on both checking and
    ''' unchecking, so the voucher-type list and its select-all box are hidden exactly while the All
    ''' option is checked.
    ''' </summary>
    Private Sub Rb_Ext_All_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ext_All.CheckedChanged
        If Rb_Ext_All.Checked = True Then
            Chk_Ext_VchType.Visible = False
            Chk_Ext_SelectAll.Visible = False
        ElseIf Rb_Ext_All.Checked = False Then
            Chk_Ext_VchType.Visible = True
            Chk_Ext_SelectAll.Visible = True

        End If
    End Sub

    ''' <summary>
    ''' This runs both when the option becomes checked and when it becomes unchecked, so the
    ''' voucher-type list is emptied and reloaded by SpecificVchTypeIn_ExtractTab on every toggle.
    ''' Clearing first means the list holds only what that reload adds, and a swallowed exception
    ''' can leave it empty.
    ''' </summary>
    Private Sub Rb_Ext_Select_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ext_Select.CheckedChanged
        Try
            Chk_Ext_VchType.Items.Clear()
            SpecificVchTypeIn_ExtractTab()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Ticking the box passes the voucher-type list to SelectAll and unticking passes it to
    ''' UnSelectAll, so the whole list follows the box's state each time it changes.
    ''' </summary>
    Private Sub Chk_Ext_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Ext_SelectAll.CheckedChanged
        Try
            If Chk_Ext_SelectAll.Checked = True Then
                SelectAll(Chk_Ext_VchType)
            Else
                UnSelectAll(Chk_Ext_VchType)
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' DB_PriGrp_Status records the choice as the text True or False rather than as a Boolean, so
    ''' code that reads it gets a string.
    ''' </summary>
    Private Sub Chk_PrimaryGroup_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PrimaryGroup.CheckedChanged
        Try
            ' If LoadPrimaryGroup throws, the catch swallows the exception. The radio buttons then
            ' stay as they were and DB_PriGrp_Status keeps its earlier value, even though the
            ' combo box has already been made visible.
            If Chk_PrimaryGroup.Checked = True Then
                Cb_PrimaryGroupList.Visible = True
                LoadPrimaryGroup()
                ' Choosing a primary group clears the Group, Ledger and Containing radio buttons,
                ' so none of those options stays selected alongside it.
                Rb_Group.Checked = False
                Rb_Ledger.Checked = False
                Rb_Containing.Checked = False
                DB_PriGrp_Status = "True"
            ElseIf Chk_PrimaryGroup.Checked = False Then
                Cb_PrimaryGroupList.Visible = False
                DB_PriGrp_Status = "False"
            End If
        Catch ex As Exception

        End Try
    End Sub


End Class
