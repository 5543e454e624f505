' Runs a Windows Forms dialog in an Excel add-in that sets up pattern checks on worksheet columns,
' with one option group for each of PAN, TAN, GSTIN, Aadhaar and a free-form "Others" layout. On
' load it records the active workbook name and fills the column pickers from the shared lists
' gCFStr, gCFNum, gCFDate and gCFOrderFields. The radio-button handlers show one option group at a
' time, and paired checkbox handlers keep a select-all box in step with its ten member boxes. For
' "Others", each Add click checks a position range against the default format, appends a row to
' Dgv_Others, and rebuilds the final pattern from scratch by replaying every row.
' PatternShiftBefore moves each row's positions to allow for length changes made by earlier rows.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Data.OleDb
Imports Microsoft.Office.Core

Partial Public Class Frm_PANValidation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears the shared modified flag, which is a string and not a Boolean, then closes the form.
    ''' Excel alerts and screen updating are switched back on afterwards, so Excel warns and
    ''' repaints normally once the dialog is gone.
    ''' </summary>
    Private Sub Btn_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Close.Click
        SavedTemplate_ModifiedStatus = "False"

        Me.Close()
        GC.Collect()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

    ''' <summary>
    ''' Opens the fixed topic page inside the help file named by TCAAT_gReHelpFile, with this form
    ''' as the owner window.
    ''' </summary>
    Private Sub Btn_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Help.Click
        Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "ValidatePatterns.html")

    End Sub

    ''' <summary>
    ''' Runs once when the form loads, before the user can act. It stores the active workbook's name
    ''' in Cp and fills every column picker, so the other handlers can assume the lists are
    ''' populated.
    ''' </summary>
    Private Sub Frm_PANValidation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Cp = Globals.ThisAddIn.Application.ActiveWorkbook.Name
        ' The flag is compared as the string "True", so only that exact text preselects the
        ' Excel-sheet source option.
        If eLambda_Status = "True" Then
            Me.Rb_ExcelSheet.Checked = True
        End If

        ' The first select-state flag that is true decides the tip. Only the two TCAAT flags give
        ' "Patterns"; every other branch, and the fallback, gives "Validate Patterns".
        If eCAAT_Pro_SelectState = True Then
            QuickTip = "Validate Patterns"
        ElseIf TCAAT_Pro_SelectState = True Then
            QuickTip = "Patterns"
        ElseIf eCAAT_BI_SelectState = True Then
            QuickTip = "Validate Patterns"
        ElseIf eCAAT_TS_SelectState = True Then
            QuickTip = "Validate Patterns"
        ElseIf TCAAT_SelectState = True Then
            QuickTip = "Patterns"
        ElseIf SCAAT_SelectState = True Then
            QuickTip = "Validate Patterns"
        ElseIf AutoTCAAT_SelectState = True Then
            QuickTip = "Validate Patterns"
        Else
            QuickTip = "Validate Patterns"
        End If

        ' Any exception in this block is swallowed, and it also skips the rest of the block, so
        ' the pickers after the failing step stay unfilled.
        Try

            AryVerifyPattern.Clear()
            AryVerifyPattern1.Clear()
            AryVerifyPattern2.Clear()
            ' Each of these four pickers gets a placeholder first, so the SelectedIndex = 0 calls
            ' below leave the placeholder showing and no column chosen.
            Me.Cbo_PanField.Items.Add("--Please Select Column Name--")
            Me.Cbo_TanFields.Items.Add("--Please Select Column Name--")
            Me.Cbo_OtherField.Items.Add("--Please Select Column Name--")
            Me.Cbo_GSTINField.Items.Add("--Please Select Column Name--")
            For i As Integer = 0 To gCFStr.Count - 1
                Me.Cbo_PanField.Items.Add(gCFStr(i).ToString())

            Next
            Me.Cbo_PanField.SelectedIndex = 0

            For i As Integer = 0 To gCFStr.Count - 1
                Me.Cbo_TanFields.Items.Add(gCFStr(i).ToString())

            Next
            Me.Cbo_TanFields.SelectedIndex = 0

            For i As Integer = 0 To gCFStr.Count - 1
                Me.Cbo_OtherField.Items.Add(gCFStr(i).ToString())

            Next
            Me.Cbo_OtherField.SelectedIndex = 0

            For i As Integer = 0 To gCFStr.Count - 1
                Me.Cbo_GSTINField.Items.Add(gCFStr(i).ToString())

            Next
            Me.Cbo_GSTINField.SelectedIndex = 0

            ' The Aadhaar picker has no placeholder and lists numeric, then text, then date
            ' columns, so index 0 is the first available column. If all three lists are empty,
            ' SelectedIndex = 0 throws and the catch absorbs it.
            For i As Integer = 0 To gCFNum.Count - 1
                Me.Cbo_Aadhaar.Items.Add(gCFNum(i).ToString())
            Next
            For i As Integer = 0 To gCFStr.Count - 1
                Me.Cbo_Aadhaar.Items.Add(gCFStr(i).ToString())
            Next
            For k = 0 To gCFDate.Count - 1
                Me.Cbo_Aadhaar.Items.Add(gCFDate(k).ToString())
            Next
            Me.Cbo_Aadhaar.SelectedIndex = 0
        Catch ex As Exception
        End Try

        Try

            For i As Integer = 0 To gCFOrderFields.Count - 1
                Me.Lst_SelInputFld.Items.Add(gCFOrderFields(i).ToString())
            Next
            ' Checking the select-all box starts the input-field list in its all-selected state.
            Me.Chk_LstSelFldSelAll.Checked = True

        Catch ex As Exception

        End Try
        ' Removes the third tab page (index 2) each time the form loads, so the designer must
        ' supply at least three pages.
        Me.TabControl1.TabPages.RemoveAt(2)

        ' Needs Cbo_StateCode to already hold at least one item, because this line is outside any
        ' Try.
        Me.Cbo_StateCode.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Shows only the PAN group and makes the view-pattern button available. The sibling radio
    ''' handlers follow the same show-one, hide-the-rest scheme.
    ''' </summary>
    Private Sub RB_PAN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_PAN.CheckedChanged
        If RB_PAN.Checked Then
            Btn_ViewPattern.Visible = True
            Grp_PAN.Visible = True
            Grp_TAN.Visible = False
            Grp_Others.Visible = False
            Grp_GSTIN.Visible = False
            Grp_Aadhaar.Visible = False
        End If


    End Sub

    ''' <summary>
    ''' Bound to Click and not CheckedChanged, so the code that sets ChkBox1_SelectAll.Checked in
    ''' the member-box handler does not call this again and start a loop.
    ''' </summary>
    Private Sub ChkBox1_SelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkBox1_SelectAll.Click
        If ChkBox1_SelectAll.Checked = True Then
            Me.Chk_C.Checked = True
            Me.Chk_P.Checked = True
            Me.Chk_H.Checked = True
            Me.Chk_F.Checked = True
            Me.Chk_A.Checked = True
            Me.Chk_T.Checked = True
            Me.Chk_B.Checked = True
            Me.Chk_L.Checked = True
            Me.Chk_J.Checked = True
            Me.Chk_G.Checked = True
        Else
            Me.Chk_C.Checked = False
            Me.Chk_P.Checked = False
            Me.Chk_H.Checked = False
            Me.Chk_F.Checked = False
            Me.Chk_A.Checked = False
            Me.Chk_T.Checked = False
            Me.Chk_B.Checked = False
            Me.Chk_L.Checked = False
            Me.Chk_J.Checked = False
            Me.Chk_G.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Runs on a user click of any of the ten member boxes and ticks the select-all box only when
    ''' all ten are ticked. Because it is bound to Click, the bulk changes made by the select-all
    ''' handler do not trigger it.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_C.Click, Chk_P.Click, Chk_H.Click, Chk_F.Click, Chk_A.Click, Chk_T.Click, Chk_B.Click, Chk_L.Click, Chk_J.Click, Chk_G.Click
        If Chk_C.Checked = True And Chk_P.Checked = True And Chk_H.Checked = True And Chk_F.Checked = True And Chk_A.Checked = True And Chk_T.Checked = True And Chk_B.Checked = True And Chk_L.Checked = True And Chk_J.Checked = True And Chk_G.Checked = True Then
            ChkBox1_SelectAll.Checked = True
        Else
            ChkBox1_SelectAll.Checked = False
        End If
    End Sub
    Private Sub Rb_GSTIN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_GSTIN.CheckedChanged
        If Rb_GSTIN.Checked Then
            Btn_ViewPattern.Visible = True
            Grp_PAN.Visible = False
            Grp_TAN.Visible = False
            Grp_Others.Visible = False
            Grp_GSTIN.Visible = True
            Grp_Aadhaar.Visible = False
        End If


    End Sub

    ''' <summary>
    ''' Applies the same select-all scheme to the second set of ten boxes whose names end in 1,
    ''' using Chk_Select as their master box.
    ''' </summary>
    Private Sub Chk_Select_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Chk_Select.Checked = True Then
            Me.Chk_C1.Checked = True
            Me.Chk_P1.Checked = True
            Me.Chk_H1.Checked = True
            Me.Chk_F1.Checked = True
            Me.Chk_A1.Checked = True
            Me.Chk_T1.Checked = True
            Me.Chk_B1.Checked = True
            Me.Chk_L1.Checked = True
            Me.Chk_J1.Checked = True
            Me.Chk_G1.Checked = True
        Else
            Me.Chk_C1.Checked = False
            Me.Chk_P1.Checked = False
            Me.Chk_H1.Checked = False
            Me.Chk_F1.Checked = False
            Me.Chk_A1.Checked = False
            Me.Chk_T1.Checked = False
            Me.Chk_B1.Checked = False
            Me.Chk_L1.Checked = False
            Me.Chk_J1.Checked = False
            Me.Chk_G1.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Ticks Chk_Select only when all ten boxes in the second set are ticked, and clears it
    ''' otherwise.
    ''' </summary>
    Private Sub Chk_Select_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Chk_C1.Checked = True And Chk_P1.Checked = True And Chk_H1.Checked = True And Chk_F1.Checked = True And Chk_A1.Checked = True And Chk_T1.Checked = True And Chk_B1.Checked = True And Chk_L1.Checked = True And Chk_J1.Checked = True And Chk_G1.Checked = True Then
            Chk_Select.Checked = True
        Else
            Chk_Select.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Unlike the other type options, this one leaves Btn_ViewPattern at whatever visibility the
    ''' last choice gave it.
    ''' </summary>
    Private Sub Rb_Aadhaar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_Aadhaar.CheckedChanged
        If Rb_Aadhaar.Checked Then
            Grp_PAN.Visible = False
            Grp_TAN.Visible = False
            Grp_Others.Visible = False
            Grp_GSTIN.Visible = False
            Grp_Aadhaar.Visible = True
        End If
    End Sub
    Private Sub RB_TAN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_TAN.CheckedChanged
        If RB_TAN.Checked Then

            Btn_ViewPattern.Visible = True
            Grp_TAN.Visible = True
            Grp_PAN.Visible = False
            Grp_Others.Visible = False
            Grp_GSTIN.Visible = False
            Grp_Aadhaar.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' "All" hides the city/state filter box and its label. The "Specified" handler below shows
    ''' them again and puts the cursor in the box.
    ''' </summary>
    Private Sub RB1_All_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB1_All.CheckedChanged
        If RB1_All.Checked Then
            Txt_TanCityState.Visible = False
            Label11.Visible = False
        End If
    End Sub

    Private Sub RB2_Specified_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB2_Specified.CheckedChanged
        If RB2_Specified.Checked Then
            Label11.Visible = True
            Txt_TanCityState.Visible = True
            Txt_TanCityState.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same all-or-specified toggle as above, applied to the deductor filter box and Label12.
    ''' </summary>
    Private Sub RBtn1_All_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBtn1_All.CheckedChanged
        If RBtn1_All.Checked Then
            Txt_TanDeductor.Visible = False
            Label12.Visible = False
        End If
    End Sub

    Private Sub RBtn2_Specified_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBtn2_Specified.CheckedChanged
        If RBtn2_Specified.Checked Then
            Label12.Visible = True
            Txt_TanDeductor.Visible = True
            Txt_TanDeductor.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Lets through only backspace (code 8) and the ASCII letters A-Z (65-90) and a-z (97-122).
    ''' VB's And binds tighter than Or, so the test reads as the lowercase range or the uppercase
    ''' range. Setting Handled drops any other key.
    ''' </summary>
    Private Sub TextBox1_KeyPress_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Txt_TanCityState.KeyPress
        If Asc(e.KeyChar) <> 8 Then
            If Not (Asc(e.KeyChar) >= 97 And Asc(e.KeyChar) <= 122 Or Asc(e.KeyChar) >= 65 And Asc(e.KeyChar) <= 90) Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Txt_TanDeductor.KeyPress
        If Asc(e.KeyChar) <> 8 Then
            If Not (Asc(e.KeyChar) >= 97 And Asc(e.KeyChar) <= 122 Or Asc(e.KeyChar) >= 65 And Asc(e.KeyChar) <= 90) Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub RB_Others_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Others.CheckedChanged
        If RB_Others.Checked Then
            Btn_ViewPattern.Visible = False
            Grp_Others.Visible = True
            Grp_TAN.Visible = False
            Grp_PAN.Visible = False
            Grp_GSTIN.Visible = False
            Grp_Aadhaar.Visible = False


        End If

    End Sub


    ''' <summary>
    ''' Sets the length cap from the character-count spinner on every keystroke, then applies the
    ''' same letters-and-backspace filter, so digits cannot go into the default format.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Txt_OthersDefaultFormat.KeyPress
        Me.Txt_OthersDefaultFormat.MaxLength = Nud_OtherNoOFChar.Value
        If Asc(e.KeyChar) <> 8 Then
            If Not (Asc(e.KeyChar) >= 97 And Asc(e.KeyChar) <= 122 Or Asc(e.KeyChar) >= 65 And Asc(e.KeyChar) <= 90) Then
                e.Handled = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' Adds one position rule for the "Others" layout and regenerates the final pattern. Every
    ''' check runs before the grid changes, so a rejected input leaves the existing rows untouched.
    ''' </summary>
    Private Sub Btn_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Add.Click

        Dim str As String
        str = Txt_OthersDefaultFormat.Text
        If str Is Nothing Or Len(str.Trim()) = 0 Then

            MessageBox.Show("Please enter the default Format.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' While no rows exist, the final format is set to the default before the pattern-value check.
        ' This way it shows at least the default format even if that check stops the add.
        If Dgv_Others.RowCount = 0 Then Txt_FinalFormat.Text = str
        ' Without a value there is nothing to write into the chosen range, so the add stops here.
        If Txt_OthersValue.Text = Nothing Or Len(Txt_OthersValue.Text.Trim()) = 0 Then

            MessageBox.Show("Please enter the pattern value for specified position.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If


        Dim StartPos As Integer
        Dim EndPos As Integer
        Dim CountPos As Integer

        StartPos = Nud_OtherStartPos.Value
        EndPos = Nud_OtherEndPos.Value
        ' The check rejects a reversed range, or one past the end of the default format, before any
        ' row is added. The rebuild loop relies on start <= end for its Remove count.
        If EndPos < StartPos Or EndPos > Len(str) Then

            MessageBox.Show("Specified Start and End Position is incorrect.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            Exit Sub
        End If

        ' The number of characters the range covers. For example, a start of 3 and an end of 5
        ' give 3.
        CountPos = EndPos - StartPos + 1

        ' In Multiple mode the value can be any length, because it becomes a bracketed set. Only
        ' Single mode must match the range width exactly.
        If RBtn_Multiple.Checked = True Then

        ElseIf RBtn_Single.Checked = True Then

            If Len(Txt_OthersValue.Text) <> CountPos Then

                MessageBox.Show("Specified pattern does not match the given length.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

        End If
        ' Grid columns are start, end, value and kind. The kind strings "Single", "Multiple" and
        ' "None" must match those tested in the rebuild loop and in PatternShiftBefore.
        Dgv_Others.Rows.Add()
        Dgv_Others.Rows(Dgv_Others.RowCount - 1).Cells(0).Value = StartPos

        Dgv_Others.Rows(Dgv_Others.RowCount - 1).Cells(1).Value = EndPos
        Dgv_Others.Rows(Dgv_Others.RowCount - 1).Cells(2).Value = Txt_OthersValue.Text
        ' When the range is wider than one character, the Single/Multiple buttons are hidden but
        ' keep their checked state, so the kind recorded here still follows whichever was last
        ' checked.
        If RBtn_Single.Checked = True Then
            Dgv_Others.Rows(Dgv_Others.RowCount - 1).Cells(3).Value = "Single"
        ElseIf RBtn_Multiple.Checked = True Then
            Dgv_Others.Rows(Dgv_Others.RowCount - 1).Cells(3).Value = "Multiple"
        Else
            Dgv_Others.Rows(Dgv_Others.RowCount - 1).Cells(3).Value = "None"
        End If

        Txt_OthersValue.Text = ""
        ' After a row is added, the range moves on to begin just after the previous end. For
        ' example, with 10 characters and a row 3..4, the next range is 5..5. Once the end
        ' reaches the character count, the range is left as it is.
        If Nud_OtherEndPos.Value < Nud_OtherNoOFChar.Value Then

            Nud_OtherStartPos.Value = Nud_OtherEndPos.Value + 1
            Nud_OtherEndPos.Value = Nud_OtherEndPos.Value + 1

        End If

        ' The pattern is rebuilt from the default format on every add, replaying every grid row in
        ' grid order. Positions in the grid are 1-based and are converted to 0-based string
        ' indexes here, shifted by any length change from earlier rows placed before them.
        Dim strPattern As String
        strPattern = str
        For i = 0 To Dgv_Others.RowCount - 1
            ' As a worked example, take the default "ABCDEFGH" with row 0 at 1..1 Multiple "PQ"
            ' and then row 1 at 3..4 Single "XY". Row 0 turns "A" into "[PQ]", giving
            ' "[PQ]BCDEFGH". Row 1 is shifted by 3, so "CD" at index 5 becomes "XY", giving
            ' "[PQ]BXYEFGH".
            If Dgv_Others.Rows(i).Cells(3).Value = "Multiple" Then
                Dim inputSp As String = Dgv_Others.Rows(i).Cells(0).Value - 1 + PatternShiftBefore(i)
                Dim inputEp As String = Dgv_Others.Rows(i).Cells(1).Value - 1 + PatternShiftBefore(i)
                Dim inputVal As String = Dgv_Others.Rows(i).Cells(2).Value
                strPattern = strPattern.Remove(inputSp, inputEp - inputSp + 1)
                ' Multiple wraps the value in square brackets, which adds 2 characters beyond the
                ' value's own length. PatternShiftBefore counts these 2 characters.
                strPattern = strPattern.Insert(inputSp, "[" & inputVal & "]")

            ElseIf Dgv_Others.Rows(i).Cells(3).Value = "Single" Then
                Dim inputSp As String = Dgv_Others.Rows(i).Cells(0).Value - 1 + PatternShiftBefore(i)
                Dim inputEp As String = Dgv_Others.Rows(i).Cells(1).Value - 1 + PatternShiftBefore(i)
                Dim inputVal As String = Dgv_Others.Rows(i).Cells(2).Value

                strPattern = strPattern.Remove(inputSp, inputEp - inputSp + 1)
                strPattern = strPattern.Insert(inputSp, inputVal)

            ElseIf Dgv_Others.Rows(i).Cells(3).Value = "None" Then
                Dim inputSp As String = Dgv_Others.Rows(i).Cells(0).Value - 1 + PatternShiftBefore(i)
                Dim inputEp As String = Dgv_Others.Rows(i).Cells(1).Value - 1 + PatternShiftBefore(i)
                Dim inputVal As String = Dgv_Others.Rows(i).Cells(2).Value

                strPattern = strPattern.Remove(inputSp, inputEp - inputSp + 1)
                strPattern = strPattern.Insert(inputSp, inputVal)

            End If

        Next
        Txt_FinalFormat.Text = strPattern

    End Sub

    ''' <summary>
    ''' Returns how far a row's 0-based positions have moved because of earlier grid rows. It adds
    ''' up, for each earlier row that starts strictly before this one, the inserted length minus the
    ''' width it replaced. Rows that start at or after this row's start do not move it.
    ''' </summary>
    Private Function PatternShiftBefore(ByVal rowIndex As Integer) As Integer
        Dim shift As Integer = 0
        For j As Integer = 0 To rowIndex - 1
            If Dgv_Others.Rows(j).Cells(0).Value < Dgv_Others.Rows(rowIndex).Cells(0).Value Then
                Dim width As Integer = Dgv_Others.Rows(j).Cells(1).Value - Dgv_Others.Rows(j).Cells(0).Value + 1
                Dim insertedLen As Integer = CStr(Dgv_Others.Rows(j).Cells(2).Value).Length
                ' The bracket pair added for Multiple rows counts toward the inserted length. For
                ' example, "PQ" over a 1-character range adds 4 - 1 = 3.
                If Dgv_Others.Rows(j).Cells(3).Value = "Multiple" Then insertedLen += 2
                shift += insertedLen - width
            End If
        Next
        Return shift
    End Function

    ''' <summary>
    ''' Keeps the default-format length and both position spinners capped at the chosen character
    ''' count. Lowering a NumericUpDown's Maximum below its current Value pulls the Value down to
    ''' the new maximum.
    ''' </summary>
    Private Sub NumericUpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Nud_OtherNoOFChar.ValueChanged
        Me.Txt_OthersDefaultFormat.MaxLength = Nud_OtherNoOFChar.Value
        Nud_OtherStartPos.Maximum = Nud_OtherNoOFChar.Value
        Nud_OtherEndPos.Maximum = Nud_OtherNoOFChar.Value
    End Sub

    ''' <summary>
    ''' Offers the Single/Multiple choice only when the range is one character wide. It runs only
    ''' when the end position changes, not the start.
    ''' </summary>
    Private Sub Nud_OtherEndPos_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Nud_OtherEndPos.ValueChanged
        If Nud_OtherStartPos.Value = Nud_OtherEndPos.Value Then
            RBtn_Single.Visible = True
            RBtn_Multiple.Visible = True
        Else
            RBtn_Single.Visible = False
            RBtn_Multiple.Visible = False
        End If

        ' Caps the value box at the range width. If end is below start, the width is negative and
        ' the MaxLength setter throws; the catch then keeps the previous limit.
        Try
            Dim NoOfChar As Integer = Nud_OtherEndPos.Value - Nud_OtherStartPos.Value + 1
            Txt_OthersValue.MaxLength = NoOfChar
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' A single-character rule accepts exactly one character in the value box.
    ''' </summary>
    Private Sub RBtn_Single_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBtn_Single.CheckedChanged
        If RBtn_Single.Checked = True Then
            Txt_OthersValue.MaxLength = 1
        End If

    End Sub

    ''' <summary>
    ''' Bound to the Click of both buttons. Choosing Multiple raises the value limit to 30, while
    ''' the Single limit comes from the CheckedChanged handler above.
    ''' </summary>
    Private Sub RBtn_Multiple_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBtn_Single.Click, RBtn_Multiple.Click
        If RBtn_Multiple.Checked = True Then
            Txt_OthersValue.MaxLength = 30
        ElseIf RBtn_Single.Checked = True Then
        End If


    End Sub

End Class
