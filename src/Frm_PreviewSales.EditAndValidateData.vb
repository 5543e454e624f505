' Edits and validates the rows of the sales preview grid before they are written to Excel or
' posted to the accounting program. Switching to live data checks each voucher type and ledger
' name in the grid against lists loaded from the accounting program, highlights missing entries,
' and replaces matched ledger names with the program's own spelling. Switching back rebuilds those
' columns as plain text. Separate checks flag empty mandatory cells and vouchers whose debits and
' credits differ, and keep their counts in form-level fields. The export button writes the grid
' through AddDataToExcel into the current workbook, into a new saved workbook, or on into the
' accounting program, and restores Excel's ScreenUpdating and DisplayAlerts settings afterwards.
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Web
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools
Imports WINCER_PF

Partial Public Class Frm_PreviewSales
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs both when the option is checked and when it is unchecked. Checked means validate
    ''' against the accounting program; unchecked means rebuild the columns for manual entry. The
    ''' grid values are captured first so they can be written back row by row after the columns are
    ''' rebuilt. Every path that leaves early calls EndPrb first, so the progress window opened
    ''' below is closed.
    ''' </summary>
    Private Sub rb_LoadTallyData_CheckedChanged(sender As Object, e As EventArgs) Handles rb_LoadTallyData.CheckedChanged

        processThread.Show("Loading...Please wait")
        Dim VchTypeCol As String
        Dim LedNameCol As String


        Dim listofLed As New List(Of String)
        Dim ListOfPM As New List(Of Object)
        Dim LedgersNtAvailable As List(Of String)
        Dim VchtypesNtavailable As List(Of String)

        Dim UpdatedListofLed As List(Of Object)

        Try
            ' If the column is missing, the Try leaves ListOfPM empty and the later loops do
            ' nothing. A Nothing cell, such as the grid's new row, makes ToString throw later; the
            ' per-row Try blocks skip that row.
            ListOfPM = dgv_PreviewData.Rows.Cast(Of DataGridViewRow).Select(Function(row) row.Cells("Led_Name").Value).ToList()
        Catch ex As Exception
        End Try

        Dim List_Of_VchType As New List(Of Object)

        Try
            ' Index r of this list matches grid row r because both are built from the same Rows
            ' collection in order. The write-back loops rely on this.
            List_Of_VchType = dgv_PreviewData.Rows.Cast(Of DataGridViewRow).Select(Function(row) row.Cells("VchType").Value).ToList()
        Catch ex As Exception
        End Try

        Dim CntLedgerTypeAvailable, CntLedgerTypeUNAvailable As Integer
        Dim CntVchTypeAvailable, CntVchTypeNtAvailable As Integer

        CntLedgerTypeAvailable = 0
        CntLedgerTypeUNAvailable = 0

        CntVchTypeAvailable = 0
        CntVchTypeNtAvailable = 0

        If rb_LoadTallyData.Checked = True Then

            Try
                GlobalVariable1.CheckIfTallyOpen()

                ' When the program is not reachable, the manual option is selected instead. If
                ' both radio buttons share a group, this unchecks the current option and raises
                ' this handler again. Exit Try then skips validation and falls through to the
                ' final write-back and EndPrb.
                If GlobalVariable1.TallyNtOpen = "Yes" Then
                    rb_Manual.Checked = True
                    Exit Try
                End If

                ' The loop below tests against ListofVoucherTypes, so that list has to be loaded
                ' before it runs.
                LoadVoucherTypes()


                For trow As Integer = 0 To List_Of_VchType.Count - 1

                    Try

                        ' Voucher types must match exactly, including case and spaces. Ledger
                        ' names below are trimmed and lower-cased before they are compared.
                        If ListofVoucherTypes.Contains(List_Of_VchType(trow).ToString()) Then
                            CntVchTypeAvailable = CntVchTypeAvailable + 1
                            dgv_PreviewData.Rows(trow).Cells("VchType").Style.BackColor = ColorTranslator.FromHtml("#ffffff")

                            NoreloadVoucherTypes = False
                        Else
                            CntVchTypeNtAvailable = CntVchTypeNtAvailable + 1
                            dgv_PreviewData.Rows(trow).Cells("VchType").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                            dgv_PreviewData.Rows(trow).Cells("VchType").ToolTipText = "Ledger Not available in Tally."
                        End If


                        Continue For
                    Catch ex As Exception

                    End Try

                Next


                ' One missing voucher type stops the whole load. The highlights stay, the
                ' create-ledgers controls appear, and the ledger check below is never reached.
                If CntVchTypeNtAvailable > 0 Then
                    MessageBox.Show("The Voucher Types which are highlighted are not available in Tally." _
                                    & "Please create the Voucher types in Tally and connect to Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Question)


                    ' The flag is set before the manual option is checked. The re-entered
                    ' unchecked branch then sees it and skips VoucherColforExcel, which would
                    ' otherwise drop the highlighted column.
                    NoreloadVoucherTypes = True
                    rb_Manual.Checked = True
                    grp_CreateLedgers.Visible = True
                    btn_CreateLedgers.Visible = True

                    GlobalVariable1.EndPrb()
                    Exit Sub

                End If

                ' The values are written back right after the voucher column is rebuilt, using the
                ' positional match with the grid rows.
                AddVoucherTypesCol()

                Try
                    For r As Integer = 0 To List_Of_VchType.Count - 1

                        Try

                            Dim iStr = List_Of_VchType(r).ToString()
                            dgv_PreviewData.Rows(r).Cells("VchType").Value = iStr
                        Catch ex As Exception
                        End Try

                    Next
                Catch ex As Exception
                End Try


                btn_CreateLedgers.Visible = True


                ' The ledger loop reads listOfledgerstoTest and ListofLedgers by the same index.
                ' LoadLedgers has to fill both lists in the same order.
                LoadLedgers()


                For r As Integer = 0 To ListOfPM.Count - 1

                    Try
                        ' The grid value is trimmed and lower-cased before lookup, so " Cash A/c "
                        ' is looked up as "cash a/c". A match counts as available, and its entry
                        ' in ListOfPM is then swapped for the name at the same index in
                        ' ListofLedgers.
                        If listOfledgerstoTest.Contains(LCase(Trim(ListOfPM(r).ToString()))) Then
                            CntLedgerTypeAvailable = CntLedgerTypeAvailable + 1
                            dgv_PreviewData.Rows(r).Cells("Led_Name").Style.BackColor = ColorTranslator.FromHtml("#ffffff")

                            Try
                                ' IndexOf returns the first match. If the test list holds a name
                                ' twice, both grid rows get the spelling stored at the first
                                ' position.
                                Dim ledgersrt As Integer = listOfledgerstoTest.IndexOf(LCase(Trim(ListOfPM(r).ToString())))

                                Dim iStrValue = ListofLedgers(ledgersrt).ToString()
                                ListOfPM(r) = iStrValue


                            Catch ex As Exception

                            End Try
                        Else

                            CntLedgerTypeUNAvailable = CntLedgerTypeUNAvailable + 1
                            dgv_PreviewData.Rows(r).Cells("Led_Name").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                            dgv_PreviewData.Rows(r).Cells("Led_Name").ToolTipText = "Ledger Not available in Tally."
                        End If
                        Continue For
                    Catch ex As Exception
                    End Try

                Next

                ' Handled like the voucher-type failure. Noreloadledgers is set before the manual
                ' switch, so the re-entered handler exits before LedgerColforExcel and before the
                ' write-back, and the highlighted ledger cells keep their colour.
                If CntLedgerTypeUNAvailable > 0 Then
                    MessageBox.Show("The LedgerNames which are highlighted are not available in Tally." _
                                    & "Please create the ledgers in Tally and connect to Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Question)


                    Noreloadledgers = True
                    rb_Manual.Checked = True
                    grp_CreateLedgers.Visible = True
                    btn_CreateLedgers.Visible = True

                    GlobalVariable1.EndPrb()

                    Exit Sub
                Else

                    ' The ledger column is rebuilt only when every ledger name was found. The
                    ' final loop then fills it with the substituted spellings from ListOfPM.
                    addLedgcolumn()

                End If

            Catch ex As Exception
                ' An error anywhere in validation restores screen updating. Execution then
                ' continues to the final write-back and EndPrb.
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
        Else
            If NoreloadVoucherTypes = True Then
                GlobalVariable1.EndPrb()

            Else

                GlobalVariable1.EndPrb()


                ' VoucherColforExcel removes the VchType column and inserts an empty text column,
                ' so the loop below refills it from the captured values.
                VoucherColforExcel()
            End If

            Try
                For t As Integer = 0 To List_Of_VchType.Count - 1

                    Try
                        Dim iStr = List_Of_VchType(t).ToString()
                        dgv_PreviewData.Rows(t).Cells("VchType").Value = iStr
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try

            ' When a ledger failure has just occurred, the method exits here. Led_Name keeps its
            ' highlighted cells and the write-back at the end is skipped.
            If Noreloadledgers = True Then
                GlobalVariable1.EndPrb()
                Exit Sub
            Else

                GlobalVariable1.EndPrb()

                LedgerColforExcel()

            End If
        End If

        ' On the checked path this writes the substituted ledger spellings. On the unchecked path
        ' it restores the values captured before LedgerColforExcel rebuilt the column.
        Try
            For r As Integer = 0 To ListOfPM.Count - 1
                Try
                    Dim iStr = ListOfPM(r).ToString()
                    dgv_PreviewData.Rows(r).Cells("Led_Name").Value = iStr
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try

        GlobalVariable1.EndPrb()

    End Sub

    ''' <summary>
    ''' Replaces the VchType column with a plain editable text column at position 3. Removing a
    ''' column that does not exist is ignored. The old values are lost, so callers write them back
    ''' afterwards. Sorting is turned off, so the row order that the positional write-back and the
    ''' debit/credit grouping rely on cannot be changed from the header.
    ''' </summary>
    Sub VoucherColforExcel()
        Try
            dgv_PreviewData.Columns.Remove("VchType")
        Catch ex As Exception

        End Try

        Dim combobox As New DataGridViewTextBoxColumn
        combobox.HeaderText = "VchType"
        combobox.Name = "VchType"
        ' Insert sets the column's place in the collection and DisplayIndex sets where it appears
        ' on screen. Both use 3, so the two orders agree.
        Me.dgv_PreviewData.Columns.Insert(3, combobox)
        dgv_PreviewData.Columns("VchType").Width = 200
        dgv_PreviewData.Columns("VchType").DisplayIndex = 3

        dgv_PreviewData.Columns("VchType").HeaderCell.Style.ForeColor = Color.Red
        dgv_PreviewData.Columns("VchType").SortMode = DataGridViewColumnSortMode.NotSortable

        Exit Sub

    End Sub

    ''' <summary>
    ''' Opens the ledger creation form modally and disposes it once it closes.
    ''' </summary>
    Private Sub btn_CreateLedgers_Click(sender As Object, e As EventArgs) Handles btn_CreateLedgers.Click
        Dim oInstance = New Frm_AlterLedgersNew
        oInstance.Text = "Create Ledgers"
        oInstance.Type = "Create"
        oInstance.Grp_ImportTo.Enabled = True
        oInstance.ShowDialog()
        oInstance.Dispose()
    End Sub

    ''' <summary>
    ''' Removes each selected row. An exception, for example from trying to remove the grid's
    ''' uncommitted new row, ends the loop without a message.
    ''' </summary>
    Private Sub btn_DeleteUnwantedRows_Click(sender As Object, e As EventArgs) Handles btn_DeleteUnwantedRows.Click
        Try
            For Each row As DataGridViewRow In dgv_PreviewData.SelectedRows
                dgv_PreviewData.Rows.Remove(row)

            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Editing can only be switched on here. Nothing in this method turns the grid back to
    ''' read-only.
    ''' </summary>
    Private Sub Btn_EditData_Click(sender As Object, e As EventArgs) Handles Btn_EditData.Click
        If editModeOn = False Then
            editModeOn = True
            dgv_PreviewData.ReadOnly = False
            MessageBox.Show("The data in the table can be edited now(Right click to insert/delete/copy/paste rows).", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Opens the voucher detail form at the current row. If there is no current row, CurrentRow is
    ''' Nothing, the call throws, and the catch swallows the error. The optional-section flags are
    ''' passed on only when they are True.
    ''' </summary>
    Private Sub btn_View_Click(sender As Object, e As EventArgs) Handles btn_View.Click
        Try
            Dim oInstance = New Frm_SalesVchFormView

            oInstance.BankName = BankName

            If rb_LoadTallyData.Checked = True Then
                oInstance.TallyDataConn = True
            Else
                oInstance.TallyDataConn = False
            End If
            oInstance.dgv_SalesVchData = dgv_PreviewData
            oInstance.Indx = dgv_PreviewData.CurrentRow.Index

            If CCAvailable = True Then
                oInstance.CCAvailable = True
            End If

            If BWAvailable = True Then
                oInstance.BWAvailable = True
            End If

            If InventoriesAvailable = True Then
                oInstance.InvAvailable = True
            End If
            oInstance.ShowDialog()
            oInstance.Dispose()
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' The dialog result is not checked. On Cancel, the text box and savePAth receive whatever
    ''' SelectedPath already held.
    ''' </summary>
    Private Sub btn_BrowseForFolder_Click(sender As Object, e As EventArgs) Handles btn_BrowseForFolder.Click

        FolderBrowserDialog1.ShowDialog()

        txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
        savePAth = txt_FolderPath.Text

    End Sub

    ''' <summary>
    ''' Three outcomes depend on the options: write into the current workbook, write into a new
    ''' workbook saved at a chosen path, or write and then post to the accounting program.
    ''' </summary>
    Private Sub btn_Edit_Click_1(sender As Object, e As EventArgs) Handles btn_Edit.Click
        Try


            If RB_Excelsheet.Checked = True Then


                If rb_CurrentWorkbook.Checked = True Then


                    AddDataToExcel()

                    GlobalVariable1.EndPrb()


                    Dim a As Integer

                    ' MessageBox.Show returns a DialogResult, which is stored as an Integer and
                    ' compared with DialogResult.Yes below.
                    a = MessageBox.Show("Data has been exported to excel. Do yo want to open the file?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question)


                    Select Case a
                        Case DialogResult.Yes
                            ' closeform is set before Me.Close so that close handling elsewhere
                            ' can see the form is closing after a finished export.
                            GlobalVariable1.closeform = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Me.Close()
                        Case Else
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                    End Select


                Else
                    ' Both the folder and the file name are required before anything is created.
                    If txt_FolderPath.Text = "" Then
                        MessageBox.Show("Please select the folder path to save the file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    ElseIf txt_FileName.Text = "" Then
                        MessageBox.Show("Please enter the file name to save the file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If


                    ' Alerts are off so SaveAs does not prompt. Both settings are restored after
                    ' the user answers, or if the file already exists.
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Dim Name As String
                    Dim pathforexport As String

                    Name = txt_FileName.Text
                    ' Every character except letters and digits is stripped, so "Sales Apr-24"
                    ' becomes "SalesApr24.xlsx" in the chosen folder.
                    newFileName = Regex.Replace(Name, "[^A-Za-z0-9]", "")
                    pathforexport = txt_FolderPath.Text & "\" & newFileName & ".xlsx"


                    ' The settings turned off above are restored on this early exit too, so Excel
                    ' is not left with alerts and screen updating disabled.
                    If File.Exists(pathforexport) Then
                        MessageBox.Show("The file name already exists in the selected path. Please select a different file name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Exit Sub
                    End If

                    ' The new workbook is added and saved at pathforexport before AddDataToExcel
                    ' runs, so it is the active workbook when the data is written.
                    Globals.ThisAddIn.Application.Workbooks.Add()

                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(pathforexport)


                    AddDataToExcel()

                    GlobalVariable1.EndPrb()


                    Dim a As Integer

                    a = MessageBox.Show("Data has been exported to excel. Do yo want to open the file?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question)


                    Select Case a
                        Case DialogResult.Yes
                            GlobalVariable1.closeform = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Me.Close()


                        Case Else
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                    End Select
                End If
            Else
                ' Push data to Tally

                Try
                    ' The grid is written to a sheet first. ImportAccVouchers_NEw then posts
                    ' whatever sheet is active, so this order is required.
                    AddDataToExcel()

                    ImportAccVouchers_NEw()

                    GlobalVariable1.EndPrb()

                    ' The form closes only on success. On failure the error is shown and the form
                    ' stays open.
                    Me.Close()
                Catch ex As Exception
                    GlobalVariable1.EndPrb()
                    MessageBox.Show("Data could not be imported to Tally. " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If

            ' Runs after every branch that does not exit early, including after Me.Close.
            GlobalVariable1.RemoveEmptyColumns()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Resets MandatoryInvalidCnt and adds one for each empty required cell. A row missing both its
    ''' date and its voucher number adds 2. The grid's new row is skipped.
    ''' </summary>
    Protected Sub ValidateMandatoryFields()
        Try
            MandatoryInvalidCnt = 0

            For Each row As DataGridViewRow In dgv_PreviewData.Rows
                If row.IsNewRow Then Continue For
                ' Date and voucher number go through Convert.ToString, so non-string values such
                ' as dates and numbers can be compared with an empty string.
                If row.Cells("TrDate").Value Is Nothing Or Convert.ToString(row.Cells("TrDate").Value) = "" Then
                    MandatoryInvalidCnt = MandatoryInvalidCnt + 1
                    row.Cells("TrDate").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                    row.Cells("TrDate").ToolTipText = "Mandatory data."

                End If

                If row.Cells("Led_Name").Value Is Nothing Or row.Cells("Led_Name").Value = "" Then

                    MandatoryInvalidCnt = MandatoryInvalidCnt + 1
                    row.Cells("Led_Name").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                    row.Cells("Led_Name").ToolTipText = "Mandatory data."

                End If

                If row.Cells("VchType").Value Is Nothing Or row.Cells("VchType").Value = "" Then
                    MandatoryInvalidCnt = MandatoryInvalidCnt + 1
                    row.Cells("VchType").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                    row.Cells("VchType").ToolTipText = "Mandatory data."

                End If

                If row.Cells("VchNumber").Value Is Nothing Or Convert.ToString(row.Cells("VchNumber").Value) = "" Then
                    MandatoryInvalidCnt = MandatoryInvalidCnt + 1
                    row.Cells("VchNumber").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                    row.Cells("VchNumber").ToolTipText = "Mandatory data."

                End If

            Next
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Treats consecutive rows with the same SlNo as one voucher and sums their Debit and Credit.
    ''' At the last row of each run, unequal totals highlight every row of that voucher and add 1 to
    ''' DebitCreditValid, which therefore counts unbalanced vouchers. For SlNo 1,1,2 with debits
    ''' 100,0,50 and credits 0,100,40, voucher 1 balances and voucher 2 does not, giving 1.
    ''' </summary>
    Protected Sub ValidateDebitAndCredit()
        Try
            DebitCreditValid = 0 'false

            Dim srNOGridData As Integer 'Gridview

            Dim rowIndx As Integer
            Dim Df1, Df2 As Decimal
            Df1 = 0
            Df2 = 0
            Dim rowIndxList As New List(Of Integer)

            For rowIndx = 0 To dgv_PreviewData.Rows.Count - 1 'Gridview


                Try

                    ' Only adjacent rows are grouped. The same SlNo appearing again after a
                    ' different one is treated as a separate voucher.
                    If rowIndx + 1 < dgv_PreviewData.Rows.Count AndAlso dgv_PreviewData.Rows(rowIndx).Cells("SlNo").Value = dgv_PreviewData.Rows(rowIndx + 1).Cells("SlNo").Value Then
                        rowIndxList.Add(rowIndx)

                        Try
                            ' An amount that cannot be converted is skipped by its own Try, so it
                            ' adds nothing to the total.
                            Df1 += Convert.ToDecimal(dgv_PreviewData.Rows(rowIndx).Cells("Debit").Value)
                        Catch ex As Exception
                        End Try
                        Try
                            Df2 += Convert.ToDecimal(dgv_PreviewData.Rows(rowIndx).Cells("Credit").Value)
                        Catch ex As Exception
                        End Try

                    Else
                        rowIndxList.Add(rowIndx)

                        Try
                            Df1 += Convert.ToDecimal(dgv_PreviewData.Rows(rowIndx).Cells("Debit").Value)
                        Catch ex As Exception
                        End Try
                        Try
                            Df2 += Convert.ToDecimal(dgv_PreviewData.Rows(rowIndx).Cells("Credit").Value)
                        Catch ex As Exception
                        End Try

                        Dim strDebit As String = "#FF000000" 'black
                        strDebit = "#ffc0c0"

                        Dim strCredit As String = "#FF000000" 'black
                        strCredit = "#ffc0c0"

                        ' Totals are compared exactly as Decimal, so any difference, even 0.01,
                        ' marks the voucher as unbalanced.
                        If (Df1 = Df2) Then


                            Df1 = 0
                            Df2 = 0
                            rowIndxList.Clear()
                        Else

                            DebitCreditValid = DebitCreditValid + 1


                            For c = 0 To rowIndxList.Count - 1 'Rowloop
                                dgv_PreviewData.Rows(rowIndxList(c)).Cells("Debit").Style.BackColor = ColorTranslator.FromHtml(strDebit)
                                dgv_PreviewData.Rows(rowIndxList(c)).Cells("Debit").ToolTipText = "Debit & Credit does not Tally"


                                dgv_PreviewData.Rows(rowIndxList(c)).Cells("Credit").Style.BackColor = ColorTranslator.FromHtml(strCredit)
                                dgv_PreviewData.Rows(rowIndxList(c)).Cells("Credit").ToolTipText = "Debit & Credit does not Tally"

                            Next


                            Df1 = 0
                            Df2 = 0

                            rowIndxList.Clear()
                        End If
                    End If

                Catch ex As Exception

                End Try

            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes the grid into a new timestamped workbook, then runs the shared accounting-voucher
    ''' validation on the saved sheet.
    ''' </summary>
    Protected Sub ValidateOtherData_New()
        Try
            Dim path As String
            path = FolderBrowserDialog1.SelectedPath

            processThread.Show("Validating data with tally...Please wait")

            Dim fileName As String

            ' The bank name is reduced to letters and digits. The file name follows the pattern
            ' name_Validated_dd_MMM_yyyy_HH_mm_ss.xlsx, so each run creates a separate file in the
            ' user's BankStatements folder under pfFolderPath.
            fileName = Regex.Replace(BankName, "[^A-Za-z0-9]", "")


            newFileName = fileName & "_Validated_" & Date.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xlsx"
            str = GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName() & "\" & "BankStatements" & "\" & newFileName


            Globals.ThisAddIn.Application.Workbooks.Add()

            ' The workbook is saved under its final path before the data is added, so
            ' AddDataToExcel writes into it as the active workbook.
            Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(str)


            AddDataToExcel()

            ' These global settings are assigned before ValidateAccountingVouchers is called.
            ' sheetnameSaved is read only after AddDataToExcel has run.
            GlobalVariable1.Validate_VchType = "All VchType"
            GlobalVariable1.Inv_Validate_VchType = "All VchType"

            GlobalVariable1.bankstatementformat = True
            GlobalFunctions.ValidateAccountingVouchers(sheetnameSaved)


            GlobalVariable1.EndPrb()
        Catch ex As Exception
            ' The progress window is closed on both the success and the error path.
            GlobalVariable1.EndPrb()
            MessageBox.Show("Data could not be validated. " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>Imports the voucher sheet just written (the active sheet) into the accounting program.</summary>
    Private Sub ImportAccVouchers_NEw()
        ' ActiveSheet is read when the call is made. The export path calls this right after
        ' AddDataToExcel, so the sheet just written is the one posted.
        AccountingVoucherSheets.PostAccountingVoucherSheet(Globals.ThisAddIn.Application.ActiveSheet.Name)
    End Sub

End Class
