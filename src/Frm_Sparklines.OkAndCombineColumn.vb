' Handles the sparklines dialog in an Excel add-in. The OK button can first fold a chosen debit
' column and credit column of the active sheet into one signed total column, then adds sparklines
' and restores Excel's alert and screen-update settings. CombineColumn and Combine_Multiple_Column
' follow one scheme: find each chosen header in row 1, append a new header after the used range,
' write one signed value per data row into that column, then save the workbook and close the form.
' Both keep their positions and counts in class-level fields that are set on each call. The
' remaining handlers show or hide option groups or open help.
Imports System.Convert
Imports System.Drawing.Image
Imports System.Drawing.Imaging.ColorMatrix
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports WINCER_PF

Partial Public Class Frm_Sparklines
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the OK action in a fixed order: template bookkeeping, range check, optional column
    ''' combining, sparklines, then cleanup. DisplayAlerts and ScreenUpdating are switched off
    ''' before the work and switched back on in the empty-range exit, on the normal end and in the
    ''' outer Catch.
    ''' </summary>
    Private Sub btn_ok_Click(sender As Object, e As EventArgs) Handles btn_ok.Click
        Try

            ' The status flags are compared and set as the string "True", not as Booleans. Any
            ' error from the template update is ignored, so the dialog's main work still runs.
            If GlobalVariable1.SavedTemplate_UpdateStatus = "True" Then
                GlobalVariable1.SavedTemplate_ModifiedStatus = "True"
                GlobalVariable1.Delete_SavedTemplate_SelectedRow()
            End If
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' An empty range box stops here before the sheet is changed. The two Excel settings
            ' are put back first because Exit Sub skips the later restore lines.
            If txt_selectRange.Text = "" Then
                MessageBox.Show("Please select range to add sparklines", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            ' Combining runs before sparklines are added. A failure inside either combine routine
            ' is swallowed here, so sparklines are still added to the sheet as it then stands. If
            ' both options are checked, both routines run in this order.
            Try
                If rad_OptionCombine.Checked = True Then
                    CombineColumn()
                End If
                If Chk_CombineMultipleDrCr.Checked = True Then
                    Multiple_Col2Combine()
                End If
            Catch ex As Exception

            End Try
            processThread.Show("Adding Sparklines...Please wait...")
            AddSparkLines()

            ' Any failure in this block is ignored, and A1 is selected again on the next line
            ' either way.
            Try
                Dim aa As Integer = 0
                aa = Globals.ThisAddIn.Application.ActiveSheet.Rows.Count + 1
                Globals.ThisAddIn.Application.Rows(aa & ":" & aa).Select()
                Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch
            End Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' EndPrb runs only on this success path. The outer Catch below restores the two Excel
            ' settings without calling it.
            GlobalVariable1.EndPrb()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub

    Private Sub btn_Help_Click(sender As Object, e As EventArgs) Handles btn_Help.Click
        ' Opens the Sparklines.html topic inside the help file whose path is held in
        ' GlobalVariable1.
        Help.ShowHelp(Me, GlobalVariable1.TCAAT_gReHelpFile, HelpNavigator.Topic, "Sparklines.html")
    End Sub

    ''' <summary>
    ''' Only the checked case is handled, so unchecking this button leaves both group boxes as they
    ''' were.
    ''' </summary>
    Private Sub rb_SparkLine_CheckedChanged(sender As Object, e As EventArgs) Handles rb_SparkLine.CheckedChanged
        If rb_SparkLine.Checked = True Then
            Grp_Sparklines.Visible = True
            grp_chart.Visible = False
        End If
    End Sub
    Private Sub rad_OptionCombine_Click(sender As Object, e As EventArgs) Handles rad_OptionCombine.Click
        If rad_OptionCombine.Checked = True Then
            Grp_Combine_Column.Visible = True
        Else
            Grp_Combine_Column.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Builds the combined column from the two headers chosen in the combo boxes. It works on the
    ''' active sheet's used range as it stands on entry: row and column hold its row and column
    ''' counts, and data rows run from 2 to row.
    ''' </summary>
    Private Sub CombineColumn()
        row = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
        column = Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count
        ' If either combo has no selection, SelectedItem is Nothing and ToString throws;
        ' btn_ok_Click's Try swallows that. When both names match, nothing is written and the form
        ' stays open with an error mark on the debit combo, because this branch never reaches
        ' Me.Close.
        If cmb_DebitColumn.SelectedItem.ToString = cmb_CreditColumn.SelectedItem.ToString Then
            GlobalVariable1.EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True

            Globals.ThisAddIn.Application.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault
            ErrorProvider1.SetError(cmb_DebitColumn, "Both the Selected Debit and Credit column is Same")
        Else
            ' With 10 used columns, minus debit gives MinusCol 9 and OtherCol 10, and minus credit
            ' gives MinusCol 10 and OtherCol 9. If neither radio button is checked, MinusCol keeps
            ' its earlier value.
            If Rb_minusdebit.Checked = True Then    'MinusCol is Debit so OtherCol is Credit
                MinusCol = column - 1
            ElseIf Rb_minuscredit.Checked = True Then   'MinusCol is Credit so OtherCol is Debit
                MinusCol = column
            End If
            If MinusCol = column Then
                OtherCol = column - 1
            Else
                OtherCol = column
            End If

            Try
                Dim strDRCrColumn_listofFldName As String = GlobalVariable1.CheckListOfFieldName("DR_CR")
                ' The new header goes one column past the used column count, so with 10 columns
                ' starting at A it lands in column 11. Re-reading the used range afterwards then
                ' gives totalCol 11, the column every row total is written to.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).value = strDRCrColumn_listofFldName
                totalCol = Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count
                debitCol = cmb_DebitColumn.SelectedItem.ToString
                creditCol = cmb_CreditColumn.SelectedItem.ToString
                For j = 1 To column
                    ' The header match ignores case and takes the first hit. An empty header cell
                    ' reads as "" and is passed over.
                    If LCase(CStr(Globals.ThisAddIn.Application.ActiveSheet.cells(1, j).value)) = LCase(debitCol) Then
                        d_n = j
                        Exit For
                    End If
                Next
                'Put the credit column number found
                For j = 1 To column
                    If LCase(CStr(Globals.ThisAddIn.Application.ActiveSheet.cells(1, j).value)) = LCase(creditCol) Then
                        c_n = j
                        Exit For
                    End If
                Next

                'DP_Cr, Debit or Credit As selected by the user in case of opposite column, add the total column.
                For i = 2 To row
                    ' Amounts are held as Double, so decimals are kept on read (12.5 stays 12.5)
                    ' and an empty cell reads as 0. Text that is not a number throws outside the
                    ' inner Try and ends the whole loop without saving.
                    Dim dr, cr As Double
                    ' Row i is read at the header positions found above. A header that is not
                    ' found leaves its position unchanged from whatever it held before this call.
                    dr = Globals.ThisAddIn.Application.Cells(i, d_n).value
                    cr = Globals.ThisAddIn.Application.Cells(i, c_n).value
                    Try
                        'MinusCol is Debit so OtherCol is Credit
                        If Rb_minusdebit.Checked = True Then
                            ' With dr 100, cr 40 this writes -60; dr 0, cr 40 writes 40; dr 100, cr
                            ' 0 writes "-100", which Excel stores as -100. Both zero writes 0.
                            If dr <> 0 And cr <> 0 Then
                                ' An error here is swallowed by the inner Catch and leaves that
                                ' row's total cell as it was.
                                Dim dr_cr_total As Double = cr - dr
                                Globals.ThisAddIn.Application.Cells(i, totalCol).value = dr_cr_total
                            ElseIf dr = 0 Then
                                Globals.ThisAddIn.Application.Cells(i, totalCol).value = cr
                            Else
                                ' Here cr is 0 and dr is not. A debit that is already negative,
                                ' say -30, is written as -30 unchanged instead of getting a second
                                ' minus sign.
                                If dr < 0 Then
                                    Globals.ThisAddIn.Application.Cells(i, totalCol).value = dr
                                Else
                                    Globals.ThisAddIn.Application.Cells(i, totalCol).value = "-" & dr
                                End If
                            End If
                        ElseIf Rb_minuscredit.Checked = True Then 'MinusCol is Credit so OtherCol is Debit
                            ' Same rules with the roles swapped: cr 40, dr 100 writes 60; cr 0,
                            ' dr 100 writes 100; cr 40, dr 0 writes -40.
                            If cr <> 0 And dr <> 0 Then
                                Dim cr_dr_total As Double = dr - cr
                                Globals.ThisAddIn.Application.Cells(i, totalCol).value = cr_dr_total
                            ElseIf cr = 0 Then
                                Globals.ThisAddIn.Application.Cells(i, totalCol).value = dr
                            Else
                                ' This mirrors the debit case: cr -30 with dr 0 writes -30 as it
                                ' is.
                                If cr < 0 Then
                                    Globals.ThisAddIn.Application.Cells(i, totalCol).value = cr
                                Else
                                    Globals.ThisAddIn.Application.Cells(i, totalCol).value = "-" & cr
                                End If

                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Next i
                ' The workbook is saved once, after every row has been processed.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Me.Close()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            ' This runs after the success path and after the error message, so the form closes
            ' even when the combine failed.
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same signed-total scheme as CombineColumn, driven by the debitCol1 and creditCol1
    ''' header names, the second pair of minus radio buttons and its own set of fields. It has no
    ''' same-column check. If both names match, d_n1 equals c_n1, so under minus debit a row with a
    ''' nonzero value x gets x - x = 0.
    ''' </summary>
    Private Sub Combine_Multiple_Column()
        row1 = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
        column1 = Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count
        If Rb_minusdebit1.Checked = True Then    'MinusCol is Debit so OtherCol is Credit
            MinusCol1 = column1 - 1
        ElseIf Rb_minuscredit1.Checked = True Then   'MinusCol is Credit so OtherCol is Debit
            MinusCol1 = column1
        End If
        If MinusCol1 = column1 Then
            OtherCol1 = column1 - 1
        Else
            OtherCol1 = column1
        End If
        Try
            ' The new header joins the two names, so "Debit" and "Credit" produce the header
            ' "Debit_Credit".
            Dim StrComabine_DRCR As String = debitCol1 & "_" & creditCol1
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, column1 + 1).value = StrComabine_DRCR
            totalCol1 = Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count
            'Put the debit column number
            For j = 1 To column1
                If LCase(CStr(Globals.ThisAddIn.Application.ActiveSheet.cells(1, j).value)) = LCase(debitCol1) Then
                    d_n1 = j
                    Exit For
                End If
            Next
            'Put the credit column number found
            For j = 1 To column1
                If LCase(CStr(Globals.ThisAddIn.Application.ActiveSheet.cells(1, j).value)) = LCase(creditCol1) Then
                    c_n1 = j
                    Exit For
                End If
            Next

            'DP_Cr, Debit or Credit As selected by the user in case of opposite column, add the total column.
            For i = 2 To row1
                Dim dr1, cr1 As Double
                ' These reads are outside the inner Try. A non-numeric cell in either column
                ' therefore drops into the outer Catch, shows its message and skips the save.
                dr1 = Globals.ThisAddIn.Application.Cells(i, d_n1).value
                cr1 = Globals.ThisAddIn.Application.Cells(i, c_n1).value
                Try
                    'MinusCol is Debit so OtherCol is Credit
                    If Rb_minusdebit1.Checked = True Then
                        ' As in CombineColumn, dr1 100 with cr1 40 writes -60, and dr1 0 with cr1
                        ' 40 writes 40.
                        If dr1 <> 0 And cr1 <> 0 Then
                            Dim dr_cr_total1 As Double = cr1 - dr1
                            Globals.ThisAddIn.Application.Cells(i, totalCol1).value = dr_cr_total1
                        ElseIf dr1 = 0 Then
                            Globals.ThisAddIn.Application.Cells(i, totalCol1).value = cr1
                        Else
                            If dr1 < 0 Then
                                Globals.ThisAddIn.Application.Cells(i, totalCol1).value = dr1
                            Else
                                Globals.ThisAddIn.Application.Cells(i, totalCol1).value = "-" & dr1
                            End If
                        End If
                    ElseIf Rb_minuscredit1.Checked = True Then 'MinusCol is Credit so OtherCol is Debit
                        If cr1 <> 0 And dr1 <> 0 Then
                            Dim cr_dr_total1 As Double = dr1 - cr1
                            Globals.ThisAddIn.Application.Cells(i, totalCol1).value = cr_dr_total1
                        ElseIf cr1 = 0 Then
                            Globals.ThisAddIn.Application.Cells(i, totalCol1).value = dr1
                        Else
                            If cr1 < 0 Then
                                Globals.ThisAddIn.Application.Cells(i, totalCol1).value = cr1
                            Else
                                Globals.ThisAddIn.Application.Cells(i, totalCol1).value = "-" & cr1
                            End If

                        End If
                    End If
                Catch ex As Exception

                End Try
            Next i
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the multiple-column options only while the box is checked. btn_ok_Click reads the same
    ''' checkbox to decide whether to run the multiple-column combine.
    ''' </summary>
    Private Sub Chk_CombineMultipleDrCr_Click(sender As Object, e As EventArgs) Handles Chk_CombineMultipleDrCr.Click
        If Chk_CombineMultipleDrCr.Checked = True Then
            Grp_Combine_MultipleCol.Visible = True
        Else
            Grp_Combine_MultipleCol.Visible = False
        End If
    End Sub

End Class
