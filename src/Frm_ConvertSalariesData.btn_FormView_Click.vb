' Builds and shows a voucher preview for the converted salary data. The handler checks the form's
' options and tab, calls PreviewData, then copies each row of dtPreview into a new
' Frm_PreviewSalary grid one field at a time, colours required headers red and shows that form
' modally. Afterwards it turns Excel screen updating and alerts back on, may close this form,
' selects finalsheetname, saves the active workbook and runs the duplicate voucher number check.
' It relies on fields shared across this partial class: closeform, IsOptionalValue, dtPreview and
' finalsheetname.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Office
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_ConvertSalariesData
    Inherits System.Windows.Forms.Form

    Private Sub btn_FormView_Click(sender As Object, e As EventArgs) Handles btn_FormView.Click
        ' Reset on every click, so the Me.Close check after the dialog reacts only to a value set
        ' while this click is running.
        closeform = False
        Try

            ' And evaluates both operands, which is harmless here. Each check ends with Exit Sub,
            ' so no preview is built, the later save block is skipped and the workbook is not
            ' saved.
            If (rb_ImportBankStatement.Checked = True And txt_BrowsePath.Text = "") Then
                MessageBox.Show("Please import the Sales format.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            ElseIf TabControl1.SelectedTab.Name = "Input" Then
                MessageBox.Show("Please click on convert data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The empty-grid check applies only when TabPage2 is the selected tab; other non-Input
            ' tabs go straight on to PreviewData.
            If TabControl1.SelectedTab.Name = "TabPage2" Then
                If dgv_SalesData.Rows.Count = 0 Then
                    MessageBox.Show("No data available to preview.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            Try
                ' IsOptionalValue is set to True here but never set back to False in this method,
                ' so clearing the checkbox on a later click leaves it True.
                If Chk_ISOptional.Checked = True Then
                    IsOptionalValue = True
                End If
            Catch ex As Exception

            End Try

            ' The row count check below runs after PreviewData, so an empty dtPreview stops before
            ' any preview form state is filled in.
            Call PreviewData()
            If dtPreview.Rows.Count = 0 Then
                MessageBox.Show("No data available. Please select correct options to preview vouchers", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End If
            EndPrb()

            ProgressBar1.Visible = True

            Dim VchCount As Integer
            VchCount = 0
            Dim frm As New Frm_PreviewSalary

            ' The preview form gets a reference to this form's statistics grid, not a copy of its
            ' rows.
            frm.DataGridView1 = dgv_Statistics
            frm.CCAvailable = False
            frm.salariesOrJvs = "Salaries"
            ' Columns 7 to 10 are chosen by position, so they depend on the column order defined
            ' in Frm_PreviewSalary.
            frm.dgv_PreviewData.Columns(7).Visible = True
            frm.dgv_PreviewData.Columns(8).Visible = True
            frm.dgv_PreviewData.Columns(9).Visible = True
            frm.dgv_PreviewData.Columns(10).Visible = True

            If chk_LoadTallyData.Checked = True Then
                frm.Loadtallydata = True
            Else
                frm.Loadtallydata = False
            End If
            frm.dtpreviewdata = dtPreview

            ' Tally mode calls LoadLedgers, and the row loop later checks ledger names against
            ' frm.ListofLedgers. Manual mode calls LedgerColforExcel instead, and no ledger
            ' membership check is made.
            If chk_LoadTallyData.Checked = True Then
                frm.rb_LoadTallyData.Checked = True
                frm.LoadLedgers()
            Else
                frm.rb_Manual.Checked = True
                frm.LedgerColforExcel()
            End If

            Try
                ' The company name is copied as the preview file name; any failure is ignored and
                ' the field keeps its default.
                frm.txt_FileName.Text = txt_CompanyName.Text
            Catch ex As Exception

            End Try

            VchCount = 0
            VchCount = VchCount + 1
            ' The bar is set to i, which runs from 0 to Count - 1, so it stops one step short of
            ' Maximum before it is hidden.
            ProgressBar1.Maximum = dtPreview.Rows.Count
            ' Blank rows are added first, so grid row i lines up with dtPreview row i when each
            ' field is written below.
            For i = 0 To dtPreview.Rows.Count - 1
                frm.dgv_PreviewData.Rows.Add()
            Next
            Dim Bi As Integer = 0
            For i As Integer = 0 To dtPreview.Rows.Count - 1
                Bi = Bi + 1
                ' Each field has its own Try, so a missing column or a bad value leaves only that
                ' cell empty and the copy goes on. A DBNull value gives "" from ToString, so null
                ' fields are skipped too.
                Try
                    If (dtPreview.Rows(i)("SlNo").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("SlNo").Value = dtPreview.Rows(i)("SlNo").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("Date").ToString() <> "") Then
                        Dim dte As Date
                        ' The text is parsed by CurrentDate_For_Date_format, rebuilt from year,
                        ' month and day to drop any time part, and written back as text in
                        ' SystemDateFormat. A value that cannot be parsed leaves TrDate empty.
                        dte = CurrentDate_For_Date_format(dtPreview.Rows(i)("Date").ToString())
                        Dim ss As Date
                        ss = New Date(dte.Year, dte.Month, dte.Day).Date
                        frm.dgv_PreviewData.Rows(i).Cells("TrDate").Value = CDate(ss).ToString(SystemDateFormat)
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("LedgerName").ToString() <> "") Then
                        ' This reads the preview form's radio button, not chk_LoadTallyData, so
                        ' the switch to manual mode below changes how the rows after this one are
                        ' handled.
                        If frm.rb_LoadTallyData.Checked = True Then
                            ' For a ledger missing from the Tally list, the user is told, the
                            ' preview form is switched to manual entry, and the name is still
                            ' written so the row is not lost. Because rb_LoadTallyData is checked
                            ' in code at 66, it clears only if both buttons share a container;
                            ' otherwise the message can repeat for each missing ledger.
                            If frm.ListofLedgers.Contains(dtPreview.Rows(i)("LedgerName").ToString()) Then
                                frm.dgv_PreviewData.Rows(i).Cells("Led_Name").Value = dtPreview.Rows(i)("LedgerName").ToString()
                            Else
                                MessageBox.Show("Ledgers not available in Tally. Please make sure the ledgers are created.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                frm.rb_Manual.Checked = True
                                frm.dgv_PreviewData.Rows(i).Cells("Led_Name").Value = dtPreview.Rows(i)("LedgerName").ToString()

                            End If
                        Else
                            frm.dgv_PreviewData.Rows(i).Cells("Led_Name").Value = dtPreview.Rows(i)("LedgerName").ToString()
                        End If
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("VchType").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("VchType").Value = dtPreview.Rows(i)("VchType").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("VchNumber").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("VchNumber").Value = dtPreview.Rows(i)("VchNumber").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("Debit").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("Debit").Value = Convert.ToDouble(dtPreview.Rows(i)("Debit").ToString())
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("Credit").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("Credit").Value = Convert.ToDouble(dtPreview.Rows(i)("Credit").ToString())
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' Any row with any cost value (category, centre, CC debit or CC credit) sets
                    ' CCAvailable. Nothing in this loop clears it, so one such row is enough to
                    ' mark the cost headers at 365.
                    If (dtPreview.Rows(i)("CostCategory").ToString() <> "") Then
                        frm.CCAvailable = True
                        frm.dgv_PreviewData.Rows(i).Cells("CostCategory").Value = dtPreview.Rows(i)("CostCategory").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("CostCentre").ToString() <> "") Then
                        frm.CCAvailable = True
                        frm.dgv_PreviewData.Rows(i).Cells("CostCentre").Value = dtPreview.Rows(i)("CostCentre").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("CC_Debit").ToString() <> "") Then
                        frm.CCAvailable = True
                        frm.dgv_PreviewData.Rows(i).Cells("CC_Debit").Value = Convert.ToDouble(dtPreview.Rows(i)("CC_Debit").ToString())
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("CC_Credit").ToString() <> "") Then
                        frm.CCAvailable = True
                        frm.dgv_PreviewData.Rows(i).Cells("CC_Credit").Value = Convert.ToDouble(dtPreview.Rows(i)("CC_Credit").ToString())
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("Narration").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("Narration").Value = dtPreview.Rows(i)("Narration").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("LedgerWiseNarration").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("LedgerWiseNarration").Value = dtPreview.Rows(i)("LedgerWiseNarration").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' Sales Ref No is written to ReferenceNo here and again to SalesRefNo at 227,
                    ' so both columns hold the same text.
                    If (dtPreview.Rows(i)("Sales Ref No").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("ReferenceNo").Value = dtPreview.Rows(i)("Sales Ref No").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' Place Of Supply is written here and again at 302 with the same value. The
                    ' second write gives the same result.
                    If (dtPreview.Rows(i)("Place Of Supply").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("PlaceOfSupply").Value = dtPreview.Rows(i)("Place Of Supply").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("Trans Type").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("TransType").Value = dtPreview.Rows(i)("Trans Type").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("Party Name").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("PartyLedgerName").Value = dtPreview.Rows(i)("Party Name").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("Buyer Name").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("BuyerName").Value = dtPreview.Rows(i)("Buyer Name").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' Value Date and Bill Due Date are normalised the same way as Date at 97. Each
                    ' has its own Try, so a bad date clears only its own cell.
                    If (dtPreview.Rows(i)("Value Date").ToString() <> "") Then
                        Dim dte As Date
                        dte = CurrentDate_For_Date_format(dtPreview.Rows(i)("Value Date").ToString())
                        Dim ss As Date
                        ss = New Date(dte.Year, dte.Month, dte.Day).Date
                        frm.dgv_PreviewData.Rows(i).Cells("ValueDate").Value = CDate(ss).ToString(SystemDateFormat)
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("Sales Ref No").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("SalesRefNo").Value = dtPreview.Rows(i)("Sales Ref No").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("Entered By").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("EnteredBy").Value = dtPreview.Rows(i)("Entered By").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' The Inst No column of the source table fills the ChequeNo column of the
                    ' preview grid.
                    If (dtPreview.Rows(i)("Inst No").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("ChequeNo").Value = dtPreview.Rows(i)("Inst No").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("Bill Due Date").ToString() <> "") Then
                        Dim dte As Date
                        dte = CurrentDate_For_Date_format(dtPreview.Rows(i)("Bill Due Date").ToString())
                        Dim ss As Date
                        ss = New Date(dte.Year, dte.Month, dte.Day).Date
                        frm.dgv_PreviewData.Rows(i).Cells("BillDueDate").Value = CDate(ss).ToString(SystemDateFormat)
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("GSTIN").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("GSTIN").Value = dtPreview.Rows(i)("GSTIN").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' A row without a registration type gets "Unknown".
                    frm.dgv_PreviewData.Rows(i).Cells("GSTRegisterationType").Value = If(dtPreview.Rows(i)("GST Registration Type").ToString() <> "", dtPreview.Rows(i)("GST Registration Type").ToString(), "Unknown")
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("PAN").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("PAN").Value = dtPreview.Rows(i)("PAN").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("VAT TIN No").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("VATTINNo").Value = dtPreview.Rows(i)("VAT TIN No").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("CST No").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("CSTNo").Value = dtPreview.Rows(i)("CST No").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("Address1").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("Address").Value = dtPreview.Rows(i)("Address1").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("Country").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("Country").Value = dtPreview.Rows(i)("Country").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("State Name").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("StateName").Value = dtPreview.Rows(i)("State Name").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("Place Of Supply").ToString() <> "") Then
                        frm.dgv_PreviewData.Rows(i).Cells("PlaceOfSupply").Value = dtPreview.Rows(i)("Place Of Supply").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' Bill Type, Ref Name, Credit Period, BW Debit and BW Credit each set
                    ' BWAvailable the same way CCAvailable is set above. This decides the header
                    ' colouring at 375.
                    If (dtPreview.Rows(i)("Bill Type").ToString() <> "") Then
                        frm.BWAvailable = True
                        frm.dgv_PreviewData.Rows(i).Cells("BillType").Value = dtPreview.Rows(i)("Bill Type").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("Ref Name").ToString() <> "") Then
                        frm.BWAvailable = True
                        frm.dgv_PreviewData.Rows(i).Cells("RefName").Value = dtPreview.Rows(i)("Ref Name").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("Credit Period").ToString() <> "") Then
                        frm.BWAvailable = True
                        frm.dgv_PreviewData.Rows(i).Cells("CreditPeriod").Value = dtPreview.Rows(i)("Credit Period").ToString()
                    End If
                Catch ex As Exception
                End Try
                Try
                    If (dtPreview.Rows(i)("BW Debit").ToString() <> "") Then
                        frm.BWAvailable = True
                        ' BW Debit and BW Credit are stored as text, unlike Debit, Credit and the
                        ' CC amounts, which are converted to Double first.
                        frm.dgv_PreviewData.Rows(i).Cells("BWDebit").Value = dtPreview.Rows(i)("BW Debit").ToString()
                    End If
                Catch ex As Exception
                End Try

                Try
                    If (dtPreview.Rows(i)("BW Credit").ToString() <> "") Then
                        frm.BWAvailable = True
                        frm.dgv_PreviewData.Rows(i).Cells("BWCredit").Value = dtPreview.Rows(i)("BW Credit").ToString()
                    End If
                Catch ex As Exception

                End Try

                ' The bar is moved once per row after all of that row's fields are copied.
                ProgressBar1.Value = i
                UpdatePBar()

            Next

            'Update the column color
            Try
                ' All the header colours share one Try, so if one column name is missing from the
                ' grid, the headers after it in this block keep their default colour.
                frm.dgv_PreviewData.Columns("SlNo").HeaderCell.Style.ForeColor = Color.Red
                frm.dgv_PreviewData.Columns("TrDate").HeaderCell.Style.ForeColor = Color.Red
                frm.dgv_PreviewData.Columns("VchType").HeaderCell.Style.ForeColor = Color.Red
                frm.dgv_PreviewData.Columns("VchNumber").HeaderCell.Style.ForeColor = Color.Red
                frm.dgv_PreviewData.Columns("Debit").HeaderCell.Style.ForeColor = Color.Red
                frm.dgv_PreviewData.Columns("Credit").HeaderCell.Style.ForeColor = Color.Red
                frm.dgv_PreviewData.Columns("TransType").HeaderCell.Style.ForeColor = Color.Red
                frm.dgv_PreviewData.Columns("Led_Name").HeaderCell.Style.ForeColor = Color.Red
            Catch ex As Exception

            End Try

            Try
                ' The cost headers are marked only when at least one row had a cost value, as
                ' tracked by CCAvailable in the loop.
                If frm.CCAvailable = True Then
                    frm.dgv_PreviewData.Columns("CostCategory").HeaderCell.Style.ForeColor = Color.Red
                    frm.dgv_PreviewData.Columns("CostCentre").HeaderCell.Style.ForeColor = Color.Red
                    frm.dgv_PreviewData.Columns("CC_Debit").HeaderCell.Style.ForeColor = Color.Red
                    frm.dgv_PreviewData.Columns("CC_Credit").HeaderCell.Style.ForeColor = Color.Red
                End If
            Catch ex As Exception

            End Try
            Try
                ' The bill-wise headers are marked only when BWAvailable was set by some row. A
                ' missing column name skips the rest of this block.
                If frm.BWAvailable = True Then
                    frm.dgv_PreviewData.Columns("BillType").HeaderCell.Style.ForeColor = Color.Red
                    frm.dgv_PreviewData.Columns("RefName").HeaderCell.Style.ForeColor = Color.Red
                    frm.dgv_PreviewData.Columns("BWDebit").HeaderCell.Style.ForeColor = Color.Red
                    frm.dgv_PreviewData.Columns("BWCredit").HeaderCell.Style.ForeColor = Color.Red
                    frm.dgv_PreviewData.Columns("CreditPeriod").HeaderCell.Style.ForeColor = Color.Red
                End If
            Catch ex As Exception

            End Try
            ProgressBar1.Visible = False

            ' ShowDialog blocks until the preview form closes, so the lines below run only after
            ' the user is done with the preview.
            frm.ShowDialog()
            ' Screen updating and alerts are turned back on whether or not this form closes, and
            ' set again inside the If below.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' closeform was reset to False at the start of this click, so this form closes only if
            ' closeform was set to True while the dialog was open.
            If closeform = True Then
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Me.Close()
            End If

        Catch ex As Exception
        End Try
        ' This block runs after the main Try ends normally or after an exception there. An Exit
        ' Sub above leaves the method first, so the save is skipped.
        Try
            Try
                ' The result sheet is selected so it is active when the workbook is saved. If the
                ' sheet is missing, the error is ignored and the save still runs.
                Globals.ThisAddIn.Application.Worksheets(finalsheetname).Select()
            Catch ex As Exception

            End Try

            ' The workbook is saved before the duplicate check, so it is written even when
            ' duplicate voucher numbers are then found.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            ' The result only decides an early Exit Sub, and nothing follows it, so either result
            ' ends the handler the same way.
            Dim isImportSales As Boolean = Duplicate_Voucher_Number_Validation(finalsheetname)
            If isImportSales = False Then
                Exit Sub
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>False when a voucher number of the voucher sheet is used by more than one voucher.</summary>
    Private Function Duplicate_Voucher_Number_Validation(ByVal sheetName As String) As Boolean
        ' The result of the shared duplicate check is returned as is for the named sheet.
        Return AccountingVoucherSheets.NoDuplicateVoucherNumbers(sheetName)
    End Function

End Class
