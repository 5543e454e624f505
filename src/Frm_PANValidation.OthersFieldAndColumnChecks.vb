' The form's remaining handlers cover the "others" field settings, select-all toggles and dialog
' launchers, plus two operations on the active Excel sheet through the add-in's Application
' object. Choosing a field finds its sheet column by its position in gCFOrderFields. The first
' non-empty data value in that column becomes a C/N/S pattern, which fills the default format and
' the character count. NonNumeric saves an "_undo" copy of the workbook into
' UndoFileLocation/UndoFileName, then rewrites each selected cell through REMOVENUMERICAadhar.
' EmptyColumn deletes columns whose only content is a row-1 header.
Imports System.IO
Imports Microsoft.Office.Interop
Imports PRISAREX_GRD
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Partial Public Class Frm_PANValidation
    Inherits Form

    ''' <summary>
    ''' In multiple mode the length is read before the pressed key is added. At odd lengths 1 to 21
    ''' a comma is appended and the caret moved to the end, so typing after "A" yields "A," followed
    ''' by the new key. At even lengths 2 to 22 a trim of the last character is tried, and any
    ''' exception is discarded.
    ''' </summary>
    Private Sub Txt_OthersValue_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Txt_OthersValue.KeyPress
        If RBtn_Multiple.Checked Then
            If Len(Txt_OthersValue.Text) = 1 Or Len(Txt_OthersValue.Text) = 3 Or Len(Txt_OthersValue.Text) = 5 Or Len(Txt_OthersValue.Text) = 7 Or Len(Txt_OthersValue.Text) = 9 Or Len(Txt_OthersValue.Text) = 11 Or Len(Txt_OthersValue.Text) = 13 Or Len(Txt_OthersValue.Text) = 15 Or Len(Txt_OthersValue.Text) = 17 Or Len(Txt_OthersValue.Text) = 19 Or Len(Txt_OthersValue.Text) = 21 Then
                Txt_OthersValue.Text = Txt_OthersValue.Text.Insert(Txt_OthersValue.TextLength, ",")
                Txt_OthersValue.SelectionStart = Txt_OthersValue.TextLength
            ElseIf Len(Txt_OthersValue.Text) = 2 Or Len(Txt_OthersValue.Text) = 4 Or Len(Txt_OthersValue.Text) = 6 Or Len(Txt_OthersValue.Text) = 8 Or Len(Txt_OthersValue.Text) = 10 Or Len(Txt_OthersValue.Text) = 12 Or Len(Txt_OthersValue.Text) = 14 Or Len(Txt_OthersValue.Text) = 16 Or Len(Txt_OthersValue.Text) = 18 Or Len(Txt_OthersValue.Text) = 20 Or Len(Txt_OthersValue.Text) = 22 Then
                Try
                    Txt_OthersValue.Text = Mid(Txt_OthersValue.Text, 0, (Txt_OthersValue.TextLength - 1))
                Catch ex As Exception

                End Try
            Else
            End If
        End If
    End Sub
    ''' <summary>
    ''' The Single/Multiple choice is offered only when start and end positions are equal, that is,
    ''' a one-character range.
    ''' </summary>
    Private Sub Nud_OtherStartPos_ValueChanged(sender As Object, e As EventArgs) Handles Nud_OtherStartPos.ValueChanged
        If Nud_OtherStartPos.Value = Nud_OtherEndPos.Value Then
            RBtn_Single.Visible = True
            RBtn_Multiple.Visible = True
        Else
            RBtn_Single.Visible = False
            RBtn_Multiple.Visible = False
        End If
    End Sub
    Private Sub Cbo_OtherField_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_OtherField.SelectedIndexChanged
        Dim Rno As Object
        Rno = "[" & Cbo_OtherField.SelectedItem & "]"
        ' This count is the upper bound for the downward scan of the chosen column.
        Dim RowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            Dim alphaOnlyPattern As String = "^[a-zA-Z]"
            Dim numericOnlyPattern As String = "^[0-9]"
            Dim blnk As String = " "
            Dim DefaultFormat As String = Nothing
            Dim DataValue As String = Nothing
            ' Scanning starts at row 2, so the row-1 header is never used as sample data.
            Dim Row As Int32 = 2
            ' The field's index in gCFOrderFields plus one is its sheet column, so item 0 maps to
            ' column A.
            For j = 0 To gCFOrderFields.Count - 1
                If gCFOrderFields.Item(j) = Cbo_OtherField.SelectedItem.ToString Then
                    Do
                        ' DBNull and empty-text cells are skipped. Once the row passes the
                        ' used-row count, the handler exits and leaves the current format
                        ' unchanged.
                        If Globals.ThisAddIn.Application.ActiveSheet().Cells(Row, (j + 1)).Value Is System.DBNull.Value Or Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet().Cells(Row, (j + 1)).Value) = "" Then
                            Row = Row + 1
                            ' If no value is found up to the last used row, the method leaves
                            ' without changing the format.
                            If Row > RowCount Then
                                Dim FieldVal As String = Cbo_OtherField.SelectedItem.ToString
                                Exit Sub
                            End If
                        Else
                            Exit Do
                        End If
                    Loop
                    DataValue = Globals.ThisAddIn.Application.ActiveSheet().Cells(Row, (j + 1)).Value
                End If
            Next
            ' If no entry in gCFOrderFields matched, DataValue is still Nothing. The conversion
            ' then throws, and the Catch clears the format text.
            Dim SplittedValue As Char() = DataValue.ToString
            For l = 0 To SplittedValue.Count() - 1
                Dim str As String = Nothing
                str = SplittedValue(l)
                Dim alphaBool As Match = Regex.Match(str, alphaOnlyPattern)
                Dim numericBool As Match = Regex.Match(str, numericOnlyPattern)
                ' Each character is classified on its own: letters give C, digits give N and
                ' anything else gives S, so "AB12-" becomes "CCNNS".
                If alphaBool.Success = True Then
                    DefaultFormat += "C"
                ElseIf numericBool.Success = True Then
                    DefaultFormat += "N"
                Else
                    DefaultFormat += "S"
                End If
            Next
            Txt_OthersDefaultFormat.Text = DefaultFormat
            ' The character count follows the pattern length, e.g. 5 for "CCNNS".
            Nud_OtherNoOFChar.Value = Txt_OthersDefaultFormat.TextLength
            Btn_Ok.Enabled = True
        Catch
            Txt_OthersDefaultFormat.Text = Nothing
        End Try
    End Sub
    Private Sub Chk_LstSelFldSelAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LstSelFldSelAll.CheckedChanged
        If Chk_LstSelFldSelAll.Checked = True Then
            SelectAll(Lst_SelInputFld)
        Else
            UnSelectAll(Lst_SelInputFld)
        End If
    End Sub
    ''' <summary>
    ''' The dialog is modal, so gSoAPAnalyticalFilter is read only after it closes. Whatever the
    ''' dialog left in that global becomes the condition text.
    ''' </summary>
    Private Sub CmdFX_Click(sender As Object, e As EventArgs) Handles CmdFX.Click
        Dim Loadfrm As New FrmAnaliticalFilter
        Loadfrm.ShowDialog()
        txtCondition.Text = gSoAPAnalyticalFilter
    End Sub
    Private Sub NonNumeric()
        Dim Resultstring As String = Nothing
        UndoFileLocation = Nothing
        UndoFileName = Nothing
        Try
            Dim CurntBooklocation As String = Nothing
            CurntBooklocation = Globals.ThisAddIn.Application.ActiveWorkbook.Path
            UndoFileName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            ' The name is split into its base name and its extension, e.g. "Data.xlsx"
            ' gives "Data_undo.xlsx" in the same folder.
            Dim Filename() As String = {Path.GetFileNameWithoutExtension(Globals.ThisAddIn.Application.ActiveWorkbook.Name.ToString), Path.GetExtension(Globals.ThisAddIn.Application.ActiveWorkbook.Name.ToString).TrimStart("."c)}
            Filename(0) += "_undo"
            ' Any earlier undo file is deleted first, so SaveCopyAs writes the copy under the same
            ' name, e.g. "Data.xlsx" gives "Data_undo.xlsx".
            File.Delete(CurntBooklocation & "\" & Filename(0) & "." & Filename(1))
            UndoFileLocation = CurntBooklocation & "\" & Filename(0) & "." & Filename(1) & ""
            Globals.ThisAddIn.Application.ActiveWorkbook.SaveCopyAs(UndoFileLocation)
        Catch ex As Exception
            ' If the copy fails, both undo globals are cleared, so no undo location is recorded
            ' for this run.
            UndoFileLocation = Nothing
            UndoFileName = Nothing
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            StartPrB()
            Dim SL_NO As Integer = 1
            Dim RICount As Integer
            Dim ICount As Integer
            RICount = Globals.ThisAddIn.Application.Selection.Rows.Count()
            ICount = Globals.ThisAddIn.Application.Selection.Columns.Count()
            Dim ActiveColumn As Long = Globals.ThisAddIn.Application.ActiveCell.Column
            ' 1048576 is the row count of a whole worksheet column. When an entire column is
            ' selected, the used-range row count is used instead so empty rows are not walked.
            If RICount = 1048576 Then
                RICount = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
            End If
            SL_NO = Globals.ThisAddIn.Application.ActiveCell.Row
            For i = 1 To RICount
                For j = 1 To ICount
                    ' With the active cell in row 1, the first pass bumps i to 2 and the later
                    ' columns of that pass see i=2. The header row is therefore skipped: with 10
                    ' used rows and column A selected, rows 2 to 10 are rewritten.
                    If i = 1 And SL_NO = 1 Then
                        i = i + 1
                        Dim SelectedValue = Globals.ThisAddIn.Application.Selection.cells(i, j)
                        Try
                            ' The leading apostrophe makes Excel store the result as text. A
                            ' failure on one cell is ignored, and the loop moves on.
                            SelectedValue.value = "'" & REMOVENUMERICAadhar(Globals.ThisAddIn.Application.Selection.cells(i, j).value)
                        Catch ex As Exception
                        End Try
                        SelectedValue = Nothing
                    Else
                        Dim SelectedValue = Globals.ThisAddIn.Application.Selection.cells(i, j)
                        Try
                            SelectedValue.value = "'" & REMOVENUMERICAadhar(Globals.ThisAddIn.Application.Selection.cells(i, j).value)
                        Catch ex As Exception
                        End Try
                        SelectedValue = Nothing
                    End If
                Next
            Next
            ' Selecting A1 leaves the sheet in a known position before the progress bar is closed.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            EndPrb()
        Catch ex As Exception
            EndPrb()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub EmptyColumn()
        ' Alerts are turned off so the column deletions do not raise confirmation prompts.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim Columncount As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ' Columns are visited right to left, so deleting one does not shift the columns still
            ' to be checked.
            For x As Long = Columncount To 1 Step -1
                ' CountA of 1 means exactly one non-empty cell. The next check requires that cell
                ' to be in row 1, so only header-only columns are deleted.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(x)) = 1.0# Then
                    If Not Globals.ThisAddIn.Application.ActiveSheet.cells(1, x).value Is Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(x).EntireColumn.Delete()
                    End If
                Else
                    'No Action
                End If
            Next
            ' After the deletions, the remaining columns are autofitted. Any error skips the rest
            ' of the work, but alerts and screen updating are still restored.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        ' All nine category check boxes follow the select-all box, so unchecking it clears every
        ' one.
        If Chk_SelectAll.Checked = True Then
            Chk_Normal.Checked = True
            Chk_TaxCollector.Checked = True
            Chk_TaxDeductor.Checked = True
            Chk_NonResidentForeigntaxpayers.Checked = True
            Chk_InputServiceDistributor.Checked = True
            Chk_UnBodies.Checked = True
            Chk_OtherNotofiedPersons.Checked = True
            Chk_TaxReturnPreparer.Checked = True
            Chk_TemporaryID.Checked = True
        Else
            Chk_Normal.Checked = False
            Chk_TaxCollector.Checked = False
            Chk_TaxDeductor.Checked = False
            Chk_NonResidentForeigntaxpayers.Checked = False
            Chk_InputServiceDistributor.Checked = False
            Chk_UnBodies.Checked = False
            Chk_OtherNotofiedPersons.Checked = False
            Chk_TaxReturnPreparer.Checked = False
            Chk_TemporaryID.Checked = False
        End If
    End Sub

    Private Sub Rb_Select_StateCode_Click(sender As Object, e As EventArgs) Handles Rb_Select_StateCode.Click
        Try
            ' The state-code dialog opens only when the click leaves the button checked, and it is
            ' shown modally.
            If Rb_Select_StateCode.Checked = True Then
                Dim FrmStateCode As New Frm_StateCode
                FrmStateCode.ShowDialog()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Rb_Select_Assess_Type_Click(sender As Object, e As EventArgs) Handles Rb_Select_Assess_Type.Click
        Try
            ' Like the state-code choice, the assessee-type dialog opens modally only when the
            ' button ends up checked.
            If Rb_Select_Assess_Type.Checked = True Then
                Dim FrmAssess As New Frm_AssesseeType
                FrmAssess.ShowDialog()
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
