' Handles the form-view button of the single-row conversion form. It checks that the required
' inputs and converted data are present, runs PreviewData, then copies each row of dtPreview,
' field by field, into the grid of a new preview form. Each cell copy sits in its own Try, so a
' column missing from dtPreview or a value that fails to parse leaves only that cell empty.
' Cost-centre and bill-wise values also set flags on the preview form; those flags decide whether
' those header captions turn red alongside a fixed set of columns. After the modal preview closes,
' the workbook is saved and the final sheet's voucher numbers are checked for duplicates, with
' closeform, IsOptionalValue and dtPreview shared with the rest of the class.
Partial Public Class Frm_ServiceConvertData_SingleRow
    Inherits System.Windows.Forms.Form


    Private Sub btn_FormView_Click(sender As Object, e As EventArgs) Handles btn_FormView.Click
        Try
            ' The flag is reset before each preview and is read again only after the preview
            ' dialog has closed. If it is True at that point, this form closes as well.
            closeform = False

            Try
                '******Check Validations Start******
                If rb_ImportBankStatement.Checked = True And txt_BrowsePath.Text = "" Then
                    MessageBox.Show(Me, "Please import the bank statement.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' The bank name, start cell and end row are checked in that order, so only the
                ' first empty field gets an error marker on each click.
                If txt_BankName.Text = "" Then
                    Me.ErrorProvider1.SetError(txt_BankName, "Enter/Select the Bank Name.")
                    Exit Sub
                ElseIf txt_CellAddress.Text = "" Then
                    Me.ErrorProvider1.SetError(txt_CellAddress, "Enter the Starting cell address of the data.")
                    Exit Sub
                ElseIf txt_EndRow.Text = "" Then
                    Me.ErrorProvider1.SetError(txt_EndRow, "Enter the Ending cell address of the data.")
                    Exit Sub
                ElseIf TabControl1.SelectedTab.Name = "Input" Then
                    MessageBox.Show(Me, "Please click on convert data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf TabControl1.SelectedTab.Name = "TabPage2" Then
                    ' On TabPage2, an empty template-structure grid means there is nothing to
                    ' preview.
                    If dgv_BankStatementTemplateStructure.Rows.Count = 0 Then
                        MessageBox.Show(Me, "No data available to preview.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If
                '******Check Validations End******
                ProgressBar2.Visible = True
                Try
                    ' This only ever sets IsOptionalValue to True. An unchecked box leaves
                    ' whatever value the field already holds.
                    If Chk_ISOptional.Checked Then
                        IsOptionalValue = True
                    End If
                Catch ex As Exception
                End Try
                '****** Call the procedure to be converted your data start ******
                Call PreviewData()
                '****** Call the procedure to be converted your data End ******
                '****** Geneate the converted data into corresponding grid at the preview form start ******
                Dim objpreview = New Frm_ServiceJvSinglerow_Preview
                ' The preview form receives the statistics grid itself, not a copy of its rows.
                objpreview.DataGridView1 = dgv_Statistics
                If chk_AutoNumbering.Checked = True Then
                    objpreview.AutoNum = True
                Else
                    objpreview.AutoNum = False
                End If
                ' dtpreviewdata and BankName are assigned before LedgerColforExcel runs, so that
                ' call sees the data and bank name of this click.
                objpreview.dtpreviewdata = dtPreview
                objpreview.BankName = txt_BankName.Text
                objpreview.LedgerColforExcel()
                Dim NoOfRows As Integer = 0

                NoOfRows = 1
                ' Maximum equals the row count, but the loop below assigns n, so the bar ends at
                ' count minus one. For example, 5 rows end the bar at 4 of 5. With zero rows, both
                ' Maximum and Value are 0.
                ProgressBar2.Maximum = dtPreview.Rows.Count
                ProgressBar2.Value = ProgressBar2.Minimum
                ' All grid rows are added up front so that Rows(n) exists for every index n the
                ' copy loop writes to. For example, 3 data rows give preview rows 0, 1 and 2.
                For i = 0 To dtPreview.Rows.Count - 1
                    objpreview.dgv_PreviewData.Rows.Add()
                Next
                Dim count As Integer = 0
                For n = 0 To dtPreview.Rows.Count - 1
                    count = count + 1
                    Try
                        ' DataRow.Item throws when the named column does not exist. The
                        ' surrounding Try then skips just this field and moves on to the next.
                        If dtPreview.Rows(n).Item("SlNo").ToString <> "" Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("SlNo").Value = dtPreview.Rows(n).Item("SlNo").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("Date").ToString <> "" Then
                            ' The text is converted to a Date, and a new Date is built from its
                            ' year, month and day to drop any time part. For example, a value at
                            ' 14:30 becomes midnight of the same day before it is formatted with
                            ' SystemDateFormat. A conversion that throws leaves TrDate empty.
                            Dim datevalue As Date = CurrentDate_For_Date_format(dtPreview.Rows(n).Item("Date").ToString)
                            Dim trdate As Date = New Date(datevalue.Year, datevalue.Month, datevalue.Day).Date
                            objpreview.dgv_PreviewData.Rows(n).Cells("TrDate").Value = trdate.ToString(SystemDateFormat)
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' A ledger name taken from the data is locked against editing in the
                        ' preview. The fallback from CorrLedgerName stays editable and is used
                        ' only when a corresponding-ledger option is chosen. Otherwise the cell is
                        ' left empty.
                        If dtPreview.Rows(n).Item("LedgerName").ToString <> "" Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("Led_Name").Value = dtPreview.Rows(n).Item("LedgerName").ToString
                            objpreview.dgv_PreviewData.Rows(n).Cells("Led_Name").ReadOnly = True
                        Else
                            ' Or evaluates both checkbox and radio states; either one being
                            ' checked is enough to use the corresponding ledger.
                            If chk_AddCorrLedger.Checked = True Or rb_CorrespondingColumn.Checked = True Then
                                objpreview.dgv_PreviewData.Rows(n).Cells("Led_Name").Value = dtPreview.Rows(n).Item("CorrLedgerName").ToString
                            End If
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        If dtPreview.Rows(n).Item("VchType").ToString <> "" Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("VchType").Value = dtPreview.Rows(n).Item("VchType").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("VchNumber").ToString <> "" Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("VchNumber").Value = dtPreview.Rows(n).Item("VchNumber").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("Debit").ToString <> "" Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("Debit").Value = dtPreview.Rows(n).Item("Debit").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("Credit").ToString <> "" Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("Credit").Value = dtPreview.Rows(n).Item("Credit").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' Unlike the other fields, the transaction type is copied even when it is
                        ' empty.
                        objpreview.dgv_PreviewData.Rows(n).Cells("TransType").Value = dtPreview.Rows(n).Item("Trans Type(Cheque/Others)").ToString
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("Narration").ToString <> "" Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("Narration").Value = dtPreview.Rows(n).Item("Narration").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' This uses the same date normalisation as TrDate. If the conversion
                        ' throws, the cell stays Nothing, and the later Value Date block writes
                        ' the raw text instead.
                        If dtPreview.Rows(n).Item("Value Date").ToString <> "" Then
                            Dim datevalue As Date = CurrentDate_For_Date_format(dtPreview.Rows(n).Item("Value Date").ToString)
                            Dim trdate As Date = New Date(datevalue.Year, datevalue.Month, datevalue.Day).Date
                            objpreview.dgv_PreviewData.Rows(n).Cells("ValueDate").Value = trdate.ToString(SystemDateFormat)
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("Cheque No").ToString <> "" Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("ChequeNo").Value = dtPreview.Rows(n).Item("Cheque No").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' Sales Ref No fills ReferenceNo here and SalesRefNo further down, so both
                        ' cells carry the same value.
                        If dtPreview.Rows(n).Item("Sales Ref No").ToString <> "" Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("ReferenceNo").Value = dtPreview.Rows(n).Item("Sales Ref No").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' In Visual Basic, comparing a string with Nothing treats Nothing as an
                        ' empty string, so these <> Nothing tests behave the same as the <> ""
                        ' tests above.
                        If dtPreview.Rows(n).Item("Place Of Supply").ToString <> Nothing Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("PlaceOfSupply").Value = dtPreview.Rows(n).Item("Place Of Supply").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("Party Name").ToString <> Nothing Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("PartyLedgerName").Value = dtPreview.Rows(n).Item("Party Name").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("Buyer Name").ToString <> Nothing Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("BuyerName").Value = dtPreview.Rows(n).Item("Buyer Name").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' This is a fallback for rows whose Value Date text could not be
                        ' converted: the unformatted text is used only when the earlier block left
                        ' the cell unset.
                        If dtPreview.Rows(n).Item("Value Date").ToString <> Nothing AndAlso objpreview.dgv_PreviewData.Rows(n).Cells("ValueDate").Value Is Nothing Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("ValueDate").Value = dtPreview.Rows(n).Item("Value Date").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("Sales Ref No").ToString <> Nothing Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("SalesRefNo").Value = dtPreview.Rows(n).Item("Sales Ref No").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("Entered By").ToString <> Nothing Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("EnteredBy").Value = dtPreview.Rows(n).Item("Entered By").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' Inst No runs after Cheque No and writes to the same ChequeNo cell. When
                        ' both are present, the instrument number wins.
                        If dtPreview.Rows(n).Item("Inst No").ToString <> Nothing Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("ChequeNo").Value = dtPreview.Rows(n).Item("Inst No").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("Bill Due Date").ToString <> Nothing Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("BillDueDate").Value = dtPreview.Rows(n).Item("Bill Due Date").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    '*********************************************************************
                    Try
                        ' The GST, tax, address and location fields below are copied as text,
                        ' without any conversion.
                        If dtPreview.Rows(n).Item("GSTIN").ToString <> Nothing Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("GSTIN").Value = dtPreview.Rows(n).Item("GSTIN").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("GST Registration Type").ToString <> Nothing Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("GSTRegisterationType").Value = dtPreview.Rows(n).Item("GST Registration Type").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("PAN").ToString <> Nothing Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("PAN").Value = dtPreview.Rows(n).Item("PAN").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("VAT TIN No").ToString <> Nothing Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("VATTINNo").Value = dtPreview.Rows(n).Item("VAT TIN No").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("CST No").ToString <> Nothing Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("CSTNo").Value = dtPreview.Rows(n).Item("CST No").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("Address1").ToString <> Nothing Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("Address").Value = dtPreview.Rows(n).Item("Address1").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("Country").ToString <> Nothing Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("Country").Value = dtPreview.Rows(n).Item("Country").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("State Name").ToString <> Nothing Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("StateName").Value = dtPreview.Rows(n).Item("State Name").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' Place Of Supply is written a second time with the same value, so the
                        ' result matches the earlier write.
                        If dtPreview.Rows(n).Item("Place Of Supply").ToString <> Nothing Then
                            objpreview.dgv_PreviewData.Rows(n).Cells("PlaceOfSupply").Value = dtPreview.Rows(n).Item("Place Of Supply").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    '****************CostCategory and CostCenter
                    Try
                        ' Any non-empty cost value in any row sets CCAvailable. Nothing in this
                        ' loop clears it, so one row is enough to mark cost data as present for
                        ' the whole preview.
                        If dtPreview.Rows(n).Item("Cost Category").ToString <> Nothing Then
                            objpreview.CCAvailable = True
                            objpreview.dgv_PreviewData.Rows(n).Cells("CostCategory").Value = dtPreview.Rows(n).Item("Cost Category").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("Cost Centre").ToString <> Nothing Then
                            objpreview.CCAvailable = True
                            objpreview.dgv_PreviewData.Rows(n).Cells("CostCentre").Value = dtPreview.Rows(n).Item("Cost Centre").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("CC Debit").ToString <> Nothing Then
                            objpreview.CCAvailable = True
                            objpreview.dgv_PreviewData.Rows(n).Cells("CCDebit").Value = dtPreview.Rows(n).Item("CC Debit").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("CC Credit").ToString <> Nothing Then
                            objpreview.CCAvailable = True
                            objpreview.dgv_PreviewData.Rows(n).Cells("CCCredit").Value = dtPreview.Rows(n).Item("CC Credit").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    '***************BillWise Details
                    Try
                        ' BWAvailable works the same way: a single non-empty bill-wise field in
                        ' any row turns it on for the preview.
                        If dtPreview.Rows(n).Item("Bill Type").ToString <> Nothing Then
                            objpreview.BWAvailable = True
                            objpreview.dgv_PreviewData.Rows(n).Cells("BillType").Value = dtPreview.Rows(n).Item("Bill Type").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("Ref Name").ToString <> Nothing Then
                            objpreview.BWAvailable = True
                            objpreview.dgv_PreviewData.Rows(n).Cells("RefName").Value = dtPreview.Rows(n).Item("Ref Name").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("Credit Period").ToString <> Nothing Then
                            objpreview.BWAvailable = True
                            objpreview.dgv_PreviewData.Rows(n).Cells("CreditPeriod").Value = dtPreview.Rows(n).Item("Credit Period").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("BW Debit").ToString <> Nothing Then
                            objpreview.BWAvailable = True
                            objpreview.dgv_PreviewData.Rows(n).Cells("BWDebit").Value = dtPreview.Rows(n).Item("BW Debit").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(n).Item("BW Credit").ToString <> Nothing Then
                            objpreview.BWAvailable = True
                            objpreview.dgv_PreviewData.Rows(n).Cells("BWCredit").Value = dtPreview.Rows(n).Item("BW Credit").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    ' The bar is advanced once per row, after all of that row's fields have been
                    ' handled.
                    ProgressBar2.Value = n
                    UpdatePBar2()
                Next

                Try
                    With objpreview.dgv_PreviewData
                        ' These header captions turn red on every preview, whatever the data
                        ' contains. If a named column is absent, the shared Try stops the
                        ' remaining recolouring in this block.
                        .Columns("SlNo").HeaderCell.Style.ForeColor = System.Drawing.Color.Red
                        .Columns("TrDate").HeaderCell.Style.ForeColor = System.Drawing.Color.Red
                        .Columns("VchType").HeaderCell.Style.ForeColor = System.Drawing.Color.Red
                        .Columns("VchNumber").HeaderCell.Style.ForeColor = System.Drawing.Color.Red
                        .Columns("Debit").HeaderCell.Style.ForeColor = System.Drawing.Color.Red
                        .Columns("Credit").HeaderCell.Style.ForeColor = System.Drawing.Color.Red
                        .Columns("TransType").HeaderCell.Style.ForeColor = System.Drawing.Color.Red
                        .Columns("Led_Name").HeaderCell.Style.ForeColor = System.Drawing.Color.Red
                    End With
                Catch ex As Exception

                End Try
                Try
                    ' The cost-centre headers are highlighted only when at least one row supplied
                    ' a cost value.
                    If objpreview.CCAvailable = True Then
                        With objpreview.dgv_PreviewData
                            .Columns("CostCategory").HeaderCell.Style.ForeColor = System.Drawing.Color.Red
                            .Columns("CostCentre").HeaderCell.Style.ForeColor = System.Drawing.Color.Red
                            .Columns("CCDebit").HeaderCell.Style.ForeColor = System.Drawing.Color.Red
                            .Columns("CCCredit").HeaderCell.Style.ForeColor = System.Drawing.Color.Red
                        End With
                    End If
                Catch ex As Exception

                End Try
                Try
                    ' The bill-wise headers follow the same rule, using BWAvailable.
                    If objpreview.BWAvailable = True Then
                        With objpreview.dgv_PreviewData
                            .Columns("BillType").HeaderCell.Style.ForeColor = System.Drawing.Color.Red
                            .Columns("RefName").HeaderCell.Style.ForeColor = System.Drawing.Color.Red
                            .Columns("BWDebit").HeaderCell.Style.ForeColor = System.Drawing.Color.Red
                            .Columns("BWCredit").HeaderCell.Style.ForeColor = System.Drawing.Color.Red
                            .Columns("CreditPeriod").HeaderCell.Style.ForeColor = System.Drawing.Color.Red
                        End With
                    End If
                Catch ex As Exception

                End Try
                ProgressBar2.Visible = False
                ' Excel screen updating and alerts are turned back on before the modal preview
                ' opens, so the workbook redraws and shows prompts while the user works in it.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                ' ShowDialog blocks until the preview closes. Dispose then releases it before
                ' closeform is read.
                objpreview.ShowDialog()
                objpreview.Dispose()
                ' Me.Close does not end this sub, so the sheet selection, workbook save and
                ' duplicate check below still run after the form closes.
                If closeform = True Then
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Me.Close()
                End If
                '****** Geneate the converted data into corresponding grid at the preview form End ******
            Catch ex As Exception
            End Try
            ' This block runs even if building the preview failed, because the preceding Catch
            ' swallows that exception silently.
            Try
                Try
                    ' If the final sheet cannot be selected, the error is ignored and the save
                    ' below still targets the active workbook.
                    Globals.ThisAddIn.Application.Worksheets(GlobalVariable1.finalsheetname).Select()
                Catch ex As Exception

                End Try
                ' The workbook is saved before the duplicate check, so the check reads the sheet
                ' as it was just saved.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                If Duplicate_Voucher_Number_Validation(GlobalVariable1.finalsheetname) = False Then
                    Exit Sub
                End If
            Catch ex As Exception
                ' Failures from the save or the duplicate check are the only errors in this
                ' handler that are reported to the user; all the others are swallowed.
                MessageBox.Show(Me, ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>False when a voucher number of the voucher sheet is used by more than one voucher.</summary>
    Private Function Duplicate_Voucher_Number_Validation(ByVal sheetName As String) As Boolean
        ' The sheet name is passed through unchanged, and the shared voucher-sheet routine does
        ' the actual comparison of voucher numbers.
        Return AccountingVoucherSheets.NoDuplicateVoucherNumbers(sheetName)
    End Function

End Class
