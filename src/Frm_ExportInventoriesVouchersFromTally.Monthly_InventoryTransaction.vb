' Runs a month-by-month inventory export over one April-to-March financial year into the active
' Excel workbook. The routine checks the year box and the checked group, ledger and other list
' selections, shows a month-picker dialog, and then handles each month flagged "Yes". For each
' such month it sets the shared StartingYear, EndingYear and Monthly_ShtName fields, calls
' Monthly_Transaction, Del_EmpCol and EmpRow, and saves the workbook. Each month runs in its own
' Try block, so a failure in one month does not stop the later months. It finishes by sorting the
' active sheet on column B and restoring Excel's alerts and screen updating.
Imports Microsoft.Office.Interop

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    Private Sub Monthly_InventoryTransaction()
        ' Alerts and screen redraws stay off for the whole run, so the repeated saves and sheet
        ' edits neither prompt nor redraw; they are switched back on only on the cancel path and
        ' at the very end.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Both fields get the same fixed values on every call, whatever the user has selected.
        GFName = "Monthly_Inventory"
        Opt_Monthly = "Day Book"
        ' Only a blank or whitespace-only year is rejected here; the text is not checked to be
        ' numeric.
        If Trim(Txt_FinYear.Text) = "" Then
            MessageBox.Show("Please enter Fin. Year Beginning", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If


        ' Collects the text of every checked item into GrpSel; the list must be non-empty only
        ' when Rb_Group1 is selected.
        For i = 0 To Chk_Grpledger1.Items.Count - 1
            If Chk_Grpledger1.GetItemChecked(i) Then
                GrpSel.Add(Chk_Grpledger1.Items.Item(i).ToString)
            End If
        Next

        If Rb_Group1.Checked = True And GrpSel.Count = 0 Then
            MessageBox.Show("Please select Ledger name to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Same collection for LedSel, which must be non-empty only when Rb_Ledger1 is selected.
        For i = 0 To Chk_SelectLedger1.Items.Count - 1
            If Chk_SelectLedger1.GetItemChecked(i) Then
                LedSel.Add(Chk_SelectLedger1.Items.Item(i).ToString)
            End If
        Next

        If Rb_Ledger1.Checked = True And LedSel.Count = 0 Then
            MessageBox.Show("Please select Ledger name to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' ConSel is filled the same way but has no emptiness check, so having no checked items is
        ' accepted.
        For i = 0 To Chlb_Conledger1.Items.Count - 1
            If Chlb_Conledger1.GetItemChecked(i) Then
                ConSel.Add(Chlb_Conledger1.Items.Item(i).ToString)
            End If
        Next

        ' The progress bar is stopped before the modal month dialog opens, and STartProgressBar
        ' restarts it only if the dialog was not cancelled.
        EndProgressBar()
        Try
            ' Mon_Cancel and the Mon_* month flags tested below are read only after this modal
            ' dialog returns; if opening it throws, the exception is ignored and the flags are
            ' used as they already stand.
            Dim Frm As New Frm_DB_Monthly
            Frm.ShowDialog()
        Catch ex As Exception
        End Try
        Try
            ' On cancel the form closes and the Excel settings are restored before returning, so
            ' no month is exported.
            If Mon_Cancel = "Yes" Then
                Me.Close()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True

                Exit Sub
            End If
        Catch ex As Exception
        End Try

        STartProgressBar()
        ' TotalSht is emptied so that it lists only the months processed in this run, in
        ' April-to-March order.
        TotalSht.Clear()


        Try
            ' Every selected month follows the same sequence: add its label, start its progress
            ' indicator, set the date range and sheet name, run Monthly_Transaction, tidy up with
            ' Del_EmpCol and EmpRow, save, then stop the progress bar. With a year of 2023, April
            ' covers 01-Apr-2023 to 30-Apr-2023.
            If Mon_Apr = "Yes" Then
                TotalSht.Add("Month_Apr")
                StartAprProgress()
                StartingYear = "01-Apr-" & Txt_FinYear.Text & ""
                EndingYear = "30-Apr-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_April"
                Monthly_Transaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()
            End If
        Catch ex As Exception
        End Try
        Try
            If Mon_May = "Yes" Then
                TotalSht.Add("Month_May")
                StartMayProgress()
                StartingYear = "01-May-" & Txt_FinYear.Text & ""
                EndingYear = "31-May-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_May"
                Monthly_Transaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()
            End If
        Catch ex As Exception
        End Try
        Try
            If Mon_June = "Yes" Then
                TotalSht.Add("Month_June")
                StartJunProgress()
                StartingYear = "01-Jun-" & Txt_FinYear.Text & ""
                EndingYear = "30-Jun-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_June"
                Monthly_Transaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()
            End If
        Catch ex As Exception
        End Try
        Try
            If Mon_July = "Yes" Then
                TotalSht.Add("Month_Jul")
                StartJulProgress()
                StartingYear = "01-Jul-" & Txt_FinYear.Text & ""
                EndingYear = "31-Jul-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_July"
                Monthly_Transaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()
            End If
        Catch ex As Exception
        End Try
        Try
            If Mon_Aug = "Yes" Then
                TotalSht.Add("Month_Aug")
                StartAugProgress()
                StartingYear = "01-Aug-" & Txt_FinYear.Text & ""
                EndingYear = "31-Aug-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_Aug"
                Monthly_Transaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()
            End If
        Catch ex As Exception
        End Try
        Try
            If Mon_Sep = "Yes" Then
                TotalSht.Add("Month_Sep")
                StartSepProgress()
                StartingYear = "01-Sep-" & Txt_FinYear.Text & ""
                EndingYear = "30-Sep-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_Sep"
                Monthly_Transaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()
            End If
        Catch ex As Exception
        End Try
        Try
            If Mon_Oct = "Yes" Then
                TotalSht.Add("Month_Oct")
                StartOctProgress()
                StartingYear = "01-Oct-" & Txt_FinYear.Text & ""
                EndingYear = "31-Oct-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_Oct"
                Monthly_Transaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()
            End If
        Catch ex As Exception
        End Try
        Try
            If Mon_Nov = "Yes" Then
                TotalSht.Add("Month_Nov")
                StartNovProgress()
                StartingYear = "01-Nov-" & Txt_FinYear.Text & ""
                EndingYear = "30-Nov-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_Nov"
                Monthly_Transaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()
            End If
        Catch ex As Exception
        End Try
        Try
            If Mon_Dec = "Yes" Then
                TotalSht.Add("Month_Dec")
                StartDecProgress()
                StartingYear = "01-Dec-" & Txt_FinYear.Text & ""
                EndingYear = "31-Dec-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_Dec"
                Monthly_Transaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()
            End If
        Catch ex As Exception
        End Try

        Try
            ' January to March fall in the next calendar year. Txt_FinYear.Text + 1 converts the
            ' text to a number before adding, so "2023" gives 01-Jan-2024 to 31-Jan-2024. If the
            ' text cannot be converted, this block throws and the month is skipped.
            If Mon_Jan = "Yes" Then
                TotalSht.Add("Month_Jan")
                StartJanProgress()
                StartingYear = "01-Jan-" & Txt_FinYear.Text + 1 & ""
                EndingYear = "31-Jan-" & Txt_FinYear.Text + 1 & ""
                Monthly_ShtName = "Mon_Jan"
                Monthly_Transaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()
            End If
        Catch ex As Exception
        End Try

        Try
            If Mon_Feb = "Yes" Then
                TotalSht.Add("Month_Feb")
                StartFebProgress()
                StartingYear = "01-Feb-" & Txt_FinYear.Text + 1 & ""
                ' February ends on the 29th when the next year divides by 4 and on the 28th
                ' otherwise. A year of 2023 gives 2024 Mod 4 = 0, so 29-Feb-2024; a year of 2022
                ' gives 2023 Mod 4 = 3, so 28-Feb-2023.
                EndingYear = If((Txt_FinYear.Text + 1) Mod 4 = 0, "29", "28") & "-Feb-" & Txt_FinYear.Text + 1 & ""
                Monthly_ShtName = "Mon_Feb"
                Monthly_Transaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()
            End If
        Catch ex As Exception
        End Try
        Try
            If Mon_Mar = "Yes" Then
                TotalSht.Add("Month_Mar")
                StartMarProgress()
                StartingYear = "01-Mar-" & Txt_FinYear.Text + 1 & ""
                EndingYear = "31-Mar-" & Txt_FinYear.Text + 1 & ""
                Monthly_ShtName = "Mon_March"
                Monthly_Transaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()
            End If
        Catch ex As Exception
        End Try
        Try
            ' After all the months are done, EmpRow runs once more and the columns are autofitted
            ' on whichever sheet is active at that point.
            EmpRow()
            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()
        Catch ex As Exception
        End Try

        Try
            Dim XL_ComBnk As String = Nothing
            ' The sort is aimed at the active sheet by name. A1:XFD1048576 covers the whole sheet,
            ' and Header = xlYes keeps row 1 in place while the other rows are ordered by column
            ' B, ascending.
            XL_ComBnk = Globals.ThisAddIn.Application.ActiveSheet.Name
            Globals.ThisAddIn.Application.Range("B2").Select()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(XL_ComBnk).Sort.SortFields.Clear()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(XL_ComBnk).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("B2"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(XL_ComBnk).Sort
                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
            Globals.ThisAddIn.Application.Range("A1").Select()
        Catch ex As Exception
        End Try

        ' The progress bar is stopped once more here, since the last month's stop is skipped if
        ' that month threw.
        EndProgressBar()

        ' The form closes before alerts and screen updating are restored; this is the normal end
        ' of a run that was not cancelled.
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

End Class
