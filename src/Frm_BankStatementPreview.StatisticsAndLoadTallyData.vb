' Exports the statistics grid to a new Excel worksheet and handles the preview form's buttons and
' radio options for editing rows, creating ledgers and checking the previewed vouchers against
' Tally. The Tally path saves the ledger column and checks that Tally is running. It then
' validates each row's voucher type and ledger name against lists loaded from Tally, highlights
' misses and switches back to manual mode on any miss. When everything matches, the plain columns
' are replaced and the saved ledger text is written back. Capture and restore pair row i of the
' grid with item i of a saved list, so rows must keep their order in between.
Imports System.Math
Imports Microsoft.Office.Interop

Partial Public Class Frm_BankStatementPreview
    Inherits System.Windows.Forms.Form

#Region "Function to add the PreviewData to Excel "
    Public Sub AddDataToExcel_Statistics()

        Dim wshName As String = Nothing

        Try

            ' Stops Excel redrawing and showing prompts while the new sheet is added and filled.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            '========================================(To rename the excel sheet)========================================================================================

            Globals.ThisAddIn.Application.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count), , Microsoft.Office.Interop.Excel.XlSheetType.xlWorksheet)

            '================================To Change the Name of the SheetName=======================================================================================
            Try
                ' The new sheet is added after the last sheet and becomes the active one, so the
                ' rename targets it; if the lookup or rename fails, the sheet keeps Excel's
                ' default name.
                wshName = GlobalVariable1.ListOfSheetNames("Statistics")
                Globals.ThisAddIn.Application.ActiveSheet.Name = wshName
            Catch ex As Exception

            End Try

            '========================================( To place the dgv data to Excelsheet)============================================================================
            Dim dt1 As New DataTable()
            ' Copies DataGridView1 into a DataTable with one column per grid column, keyed by the
            ' column Name, so cells can be read by name in the write loop below.
            For Each column As DataGridViewColumn In Me.DataGridView1.Columns
                dt1.Columns.Add(column.Name)
                dt1.Columns(column.Name).Caption = column.HeaderText
            Next

            For Each row As DataGridViewRow In Me.DataGridView1.Rows
                Dim drNew As DataRow = dt1.NewRow()

                For Each col As DataColumn In dt1.Columns
                    ' Each cell is read by the DataTable column name, which matches the grid
                    ' column name set above.
                    drNew(col.ColumnName) = row.Cells(col.ColumnName).Value
                Next
                dt1.Rows.Add(drNew)
            Next
            Dim dt As DataTable = dt1

            Dim colCount As Integer
            Dim rowCount As Integer
            Dim col1 As Integer = 0
            Dim Dat As Date
            Dim Strin As String

            colCount = 0
            rowCount = 0
            Dat = Nothing
            Strin = Nothing

            'Making the 1: Row as Bold
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Font.Bold = True

            ' Rows are written from Excel row 2 (rowCount starts at 1, plus 1), so the first data
            ' row lands on row 2 until row 1 is deleted below.
            For Each dataRow As DataRow In dt.Rows

                rowCount = rowCount + 1
                colCount = 0

                For Each column As DataColumn In dt.Columns
                    Dat = Nothing
                    Strin = ""
                    colCount = colCount + 1
                    ' The first column's text picks the format for the whole row. A DBNull cell
                    ' reads as empty text.
                    If dataRow(0).ToString().Contains("Date") Then
                        ' The leading apostrophe makes Excel store the value as text, so date
                        ' strings keep their original form instead of being converted; every
                        ' column but the first is right-aligned.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(rowCount + 1, colCount) = "'" & dataRow(column.ColumnName).ToString
                        If colCount <> 1 Then
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(rowCount + 1, colCount).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        End If
                    ElseIf (dataRow(0).ToString().Contains("Debits") Or dataRow(0).ToString().Contains("Credits")) And Not dataRow(0).ToString().Contains("No.") Then
                        ' A row counts as an amount row when its first cell names Debits or
                        ' Credits but not a count; for example "No. of Debits" contains "No." and
                        ' falls through to the plain-text branch.
                        If colCount = 1 Then

                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(rowCount + 1, colCount).Value = dataRow(column.ColumnName)
                            Catch ex As Exception

                            End Try
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(rowCount + 1, colCount).NumberFormat = "0.00"
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(rowCount + 1, colCount).Style = "Comma"

                            Try
                                ' Thousands separators are removed so Excel can read the text as a
                                ' number, e.g. "1,234.50" becomes "1234.50" and is shown in Comma
                                ' style; a write failure leaves that cell empty.
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(rowCount + 1, colCount).Value = dataRow(column.ColumnName).ToString.Replace(",", "")
                            Catch ex As Exception
                            End Try
                        End If




                    Else
                        ' Any other row is written as plain text, one cell per column.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(rowCount + 1, colCount) = dataRow(column.ColumnName).ToString


                    End If

                Next
            Next
            ' Deleting the empty first row shifts everything up one row, so the data starts in row
            ' 1.
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)

            'For Autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()


        Catch exp As Exception
            ' Any failure while building the sheet is shown to the user as a message; the sheet
            ' may be left partly filled.
            MessageBox.Show(exp.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

    End Sub
#End Region

    Private Sub btn_BrowseForFolder_Click(sender As Object, e As EventArgs) Handles btn_BrowseForFolder.Click
        ' The path is only taken when the user confirms the dialog.
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
            ' The chosen folder is kept both in the text box and in savePAth.
            savePAth = txt_FolderPath.Text
        End If
    End Sub

    Private Sub Btn_EditData_Click(sender As Object, e As EventArgs) Handles Btn_EditData.Click
        ' Only switches edit mode on; once editModeOn is True, later clicks do nothing.
        If editModeOn = False Then
            editModeOn = True

            dgv_PreviewData.ReadOnly = False
            MessageBox.Show(Me, "The data in the table can be edited now(Right click to insert/delete/copy/paste rows).", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub

        End If


    End Sub

    Private Sub btn_DeleteUnwantedRows_Click(sender As Object, e As EventArgs) Handles btn_DeleteUnwantedRows.Click
        Try

            ' Each selected row is removed from the preview grid; any exception during removal is
            ' ignored.
            For Each row As DataGridViewRow In dgv_PreviewData.SelectedRows
                dgv_PreviewData.Rows.Remove(row)
            Next
        Catch ex As Exception

        End Try


    End Sub
#Region "Create Ledgersimplementation-warning messagebox-Input"
    Private Sub btn_CreateLedgers_Click(sender As Object, e As EventArgs) Handles btn_CreateLedgers.Click
        Dim AllLedgerNames As New List(Of String)()

        Try


            ' Saves each row's ledger text before the dialog opens, with an empty string for a
            ' null cell, so it can be put back after LoadLedgers runs.
            For Each row As DataGridViewRow In dgv_PreviewData.Rows
                Dim LedgerNames As String = Nothing
                Try
                    LedgerNames = row.Cells("Led_Name").Value.ToString()
                Catch ex As Exception
                    LedgerNames = ""
                End Try
                AllLedgerNames.Add(LedgerNames)
            Next
        Catch ex As Exception

        End Try

        Dim newfrm As New Frm_AlterLedgersNew
        newfrm.Text = "Create Ledgers"
        newfrm.Type = "Create"
        newfrm.Grp_ImportTo.Enabled = True
        ' Modal: the code below runs only after the Create Ledgers form closes.
        newfrm.ShowDialog()
        Me.Focus()

        LoadLedgers()

        For i As Integer = 0 To AllLedgerNames.Count - 1
            ' Restores the saved text by row index, which assumes the grid still has the same rows
            ' in the same order.
            dgv_PreviewData.Rows(i).Cells("Led_Name").Value = AllLedgerNames(i).ToString

        Next


    End Sub
#End Region
    Private Sub rb_Manual_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Manual.CheckedChanged
        ' Manual mode hides ledger creation and the new-workbook option and forces output to the
        ' current workbook.
        If rb_Manual.Checked = True Then
            grp_CreateLedgers.Visible = False
            rb_NewWorkbook.Visible = False
            rb_CurrentWB.Checked = True

        End If
    End Sub


    Private Sub rb_LoadTallyData_CheckedChanged(sender As Object, e As EventArgs) Handles rb_LoadTallyData.CheckedChanged


        Dim X_LowerAll As New List(Of String)()

        ' CheckedChanged fires on both check and uncheck; the work below runs only when the option
        ' becomes checked.
        If rb_LoadTallyData.Checked = True Then
            Try


                ' Saves every row's ledger text (empty for null) so it can be written back after
                ' the ledger column is replaced.
                For Each row As DataGridViewRow In dgv_PreviewData.Rows
                    Dim LedgerNames As String = Nothing
                    Try
                        LedgerNames = row.Cells("Led_Name").Value.ToString()
                    Catch ex As Exception
                        LedgerNames = ""
                    End Try
                    X_LowerAll.Add(LedgerNames)
                Next
            Catch ex As Exception

            End Try

            Dim DistLedNames As New List(Of String)()

            Dim X As New List(Of Object)()

            Try
                ' X holds the raw ledger cell values, one per row in grid order; if the column is
                ' missing, the query throws and X stays empty.
                X = (From row As DataGridViewRow In dgv_PreviewData.Rows
                     Select row.Cells("Led_Name").Value).ToList
            Catch ex As Exception

            End Try


            Dim DistVchtype As New List(Of Object)()
            Try
                ' Holds one voucher type value per grid row, not distinct values, so index i
                ' always refers to row i.
                DistVchtype = (From row As DataGridViewRow In dgv_PreviewData.Rows
                                Select row.Cells("VchType").Value).ToList
            Catch ex As Exception

            End Try


            Dim i As Integer = 0
            Dim VchCount As Integer = 0
            Dim LedgerCount As Integer = 0
            Dim VchValidCount As Integer = 0
            Dim VchInValidCount As Integer = 0
            If rb_LoadTallyData.Checked = True Then
                rb_NewWorkbook.Visible = True

                'Check Tally instance running
                Try
                    ' CheckIfTallyOpen sets TallyNtOpen; "Yes" means Tally is not reachable, so
                    ' the form drops back to manual mode and stops here.
                    GlobalVariable1.CheckIfTallyOpen()
                    If GlobalVariable1.TallyNtOpen = "Yes" Then
                        rb_Manual.Checked = True

                        Exit Sub
                    Else

                        '---------------------------
                        LoadVoucherTypes()
                        For i = 0 To DistVchtype.Count - 1

                            Try
                                ' A voucher type counts as valid only when ListofVoucherTypes
                                ' contains its exact text. A null cell throws on ToString and is
                                ' caught, so that row is neither counted nor coloured.
                                If (ListofVoucherTypes.Contains(DistVchtype(i).ToString())) = True Then
                                    VchValidCount = VchValidCount + 1
                                    dgv_PreviewData.Rows(i).Cells("VchType").Style.BackColor = System.Drawing.ColorTranslator.FromHtml("#ffffff")

                                    NoreloadVoucherTypes = False
                                Else
                                    VchInValidCount = VchInValidCount + 1
                                    dgv_PreviewData.Rows(i).Cells("VchType").Style.BackColor = System.Drawing.ColorTranslator.FromHtml("#ffc0c0")
                                    dgv_PreviewData.Rows(i).Cells("VchType").ToolTipText = "Voucher Type Not available in Tally."

                                End If
                            Catch ex As Exception

                            End Try
                        Next
                        ' Any single unknown voucher type stops the Tally path: the user is told,
                        ' the form returns to manual mode with ledger creation shown, and the
                        ' progress display is ended.
                        If VchInValidCount > 0 Then
                            MessageBox.Show("The Voucher Types which are highlighted are not available in Tally.Please create the Voucher types in Tally and connect to Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Question)
                            NoreloadVoucherTypes = True
                            rb_Manual.Checked = True
                            grp_CreateLedgers.Visible = True
                            btn_CreateLedgers.Visible = True
                            GlobalVariable1.EndPrb()

                            Exit Sub
                        Else

                            ' After the voucher type column is rebuilt, the saved value for each
                            ' row is written back by index.
                            AddVoucherTypesCol()

                            Try
                                For i = 0 To DistVchtype.Count - 1
                                    Try
                                        dgv_PreviewData.Rows(i).Cells("VchType").Value = DistVchtype(i).ToString
                                    Catch ex As Exception
                                    End Try
                                Next
                            Catch ex As Exception

                            End Try
                            btn_CreateLedgers.Visible = True
                            ' Ledger lists are loaded only after the voucher types pass, so ledger
                            ' checks never run while voucher types are still invalid.
                            LoadLedgers()

                            For i = 0 To X.Count - 1
                                Try
                                    ' Ledger names are matched trimmed and lower-cased against
                                    ' listOfledgerstoTest. For example, "  Cash " is looked up as
                                    ' "cash".
                                    If listOfledgerstoTest.Contains(LCase(Trim(X(i).ToString()))) Then
                                        LedgerCount = LedgerCount + 1
                                        dgv_PreviewData.Rows(i).Cells("Led_Name").Style.BackColor = System.Drawing.ColorTranslator.FromHtml("#ffffff")
                                        '------------------------------------
                                        Try
                                            Dim indexs As Integer = listOfledgerstoTest.IndexOf(LCase(Trim(X(i).ToString())))
                                            ' The match index is used in ListofLedgers, so the two
                                            ' lists must stay in the same order; the matched name
                                            ' replaces X(i), not the grid cell.
                                            Dim Coresspondingledgername As String = ListofLedgers(indexs).ToString
                                            X(i) = Coresspondingledgername

                                        Catch ex As Exception

                                        End Try
                                        '-----------------------------
                                    Else
                                        ' The voucher counter is reused for missing ledgers; it is
                                        ' zero here because this branch runs only when no voucher
                                        ' type was invalid.
                                        VchInValidCount = VchInValidCount + 1
                                        dgv_PreviewData.Rows(i).Cells("Led_Name").Style.BackColor = System.Drawing.ColorTranslator.FromHtml("#ffc0c0")
                                        dgv_PreviewData.Rows(i).Cells("Led_Name").ToolTipText = "Ledger Not available in Tally."


                                    End If
                                Catch ex As Exception

                                End Try
                            Next
                            ' Any unknown ledger stops the flow the same way as an unknown voucher
                            ' type and sets Noreloadledgers.
                            If VchInValidCount > 0 Then
                                MessageBox.Show("The LedgerNames which are highlighted are not available in Tally.Please create the ledgers in Tally and connect to Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Question)
                                Noreloadledgers = True
                                rb_Manual.Checked = True
                                grp_CreateLedgers.Visible = True
                                btn_CreateLedgers.Visible = True
                                GlobalVariable1.EndPrb()

                                Exit Sub
                            Else
                                ' When every ledger matches, the ledger column is swapped for a
                                ' drop-down of ledger names.
                                addLedgcolumn()

                            End If
                            '---------------------------
                        End If
                    End If

                Catch ex As Exception

                    ' Any unexpected failure on the Tally path turns Excel screen updating back on
                    ' and leaves the handler.
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
            Else

                txt_BankName.Visible = True

                LedgerColforExcel()
                VoucherColforExcel()
            End If

            If rb_LoadTallyData.Checked Then
                Try
                    For i = 0 To X_LowerAll.Count - 1
                        ' Puts the original ledger text saved at the start back into the rebuilt
                        ' column, row by row.
                        dgv_PreviewData.Rows(i).Cells("Led_Name").Value = X_LowerAll(i).ToString
                    Next
                Catch ex As Exception

                End Try

                If rb_LoadTallyData.Checked = False Then
                    Try

                        For i = 0 To X.Count - 1
                            dgv_PreviewData.Rows(i).Cells("VchType").Value = X(i).ToString
                        Next

                    Catch ex As Exception

                    End Try

                End If

                Try

                    ' Vouchers are numbered only when AutoNum is set; numbering errors are
                    ' ignored.
                    If AutoNum = True Then
                        AutoNumberVouchers()
                    End If
                Catch ex As Exception


                End Try


            End If


        End If




    End Sub

    'Replacement="LedgerName"
    Protected Sub addLedgcolumn()
        ' Removes any existing ledger column first, so the drop-down version is never added twice;
        ' a missing column is ignored.
        Try
            dgv_PreviewData.Columns.Remove("Led_Name")

        Catch ex As Exception

        End Try

        Dim ledcol As New DataGridViewComboBoxColumn
        ledcol.HeaderText = "LedgerName"
        ledcol.Name = "Led_Name"

        Dim AddLedT As New List(Of String)()
        ' Duplicates are dropped with the default case-sensitive comparison, so "Cash", "Cash" and
        ' "cash" give two items.
        AddLedT.AddRange(ListofLedgers.Distinct())

        For j As Integer = 0 To AddLedT.Count - 1
            ' Each name is added as a single drop-down item.
            ledcol.Items.AddRange(AddLedT(j))
        Next
        ' The new column goes in at index 2 with display index 2, so it takes the place of the
        ' removed column; it is not sortable and has a red header.
        dgv_PreviewData.Columns.Insert(2, ledcol)
        dgv_PreviewData.Columns("Led_Name").Width = 200
        dgv_PreviewData.Columns("Led_Name").DisplayIndex = 2
        dgv_PreviewData.Columns("Led_Name").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("Led_Name").HeaderCell.Style.ForeColor = Color.Red
    End Sub


End Class
