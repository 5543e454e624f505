' Pulls company records from a Tally ODBC data source into new Excel worksheets and reshapes each
' one into a list with labels in column A and values to their right. Rerun_CompanyInfo uses the
' shared GFName value to pick at most one of three Company-table exports: company info, enabled
' features or security features. It runs a separate StatutoryInformation export whenever
' Chk_StatutoryInfo is checked. Each export follows the same order: open an ADODB connection for
' the process bitness, open a client-side recordset, add and name a sheet, copy the rows in
' through an Excel QueryTable, close the connection, overwrite row 1 with readable labels,
' transpose the block and freeze column A. Screen updating and alerts stay off for the whole run,
' and the form closes itself at the end.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Data.OleDb
Imports WINCER_Tab
Imports System.ComponentModel
Imports T_CAAT.ExtensionMethods

Partial Public Class Frm_GeneralInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the export chosen by GFName and then the statutory export if its checkbox is ticked,
    ''' and finally closes the form. Nearly every step is wrapped in a Try whose catch is empty, so
    ''' a failure skips the rest of that Try block and control moves on to the next check. The early
    ''' Exit Sub paths after a failed query skip the Close and the restore of DisplayAlerts at the
    ''' bottom. They only turn ScreenUpdating back on.
    ''' </summary>
    Public Sub Rerun_CompanyInfo()
        ' Turned off before any Excel work so that the many Select, Replace and row-delete calls
        ' below do not redraw the screen or stop for prompts. Both settings are set back to True
        ' after Close at the end of the method.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Each of the three GFName branches assigns its own value back to GFName, so the
            ' string compares of the other two branches stay false and at most one of them runs
            ' per call.
            If GFName = "GeneralInfo_CompanyInfo" Then
                Try
                    Dim TList As String = Nothing
                    Dim objAdCon As Object
                    Dim objAdRs As Object
                    Dim qt As QueryTable

                    Dim KeyFind As String

                    ' The 23 fields here map one to one, in order, onto the labels written to row
                    ' 1 columns 1–23 below. Adding, removing or reordering a field means changing
                    ' the label block and the right-alignment row ranges applied after the
                    ' transpose.
                    TList = "$StartingFrom,$BooksFrom,$VatApplDate,$CompositeApplicableDate,$VATRegDate,$STRegDate,$CSTApplDate,$GSTApplicableDate,$AuditedUpto,$Name,$BasicCompanyFormalName,$Address,$EMail,$StateName,$PINCode,$PhoneNumber,$TANumber,$CountryName,$STOrgType,$ConnectName,$CompanyContactPerson,$CompanyContactNumber,$MobileNumbers"
                    STartProgressBar()

                    objAdCon = Nothing
                    objAdRs = Nothing

                    Try
                        ' The field list is stored in the shared gReSecFld. The statutory branch
                        ' later copies gReSecFld into ALgReSecFld for the activity log, so this
                        ' value reaches the log when both exports run in one call.
                        gReSecFld = TList
                    Catch ex As Exception
                    End Try

                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. ODBC DSNs
                        ' are registered separately per bitness, so the DSN name must match the
                        ' process. An open failure is swallowed here and surfaces at
                        ' Recordset.Open below, which then reports that Tally is not open.
                        If IntPtr.Size = 4 Then
                            objAdCon = CreateObject("ADODB.Connection") ' 32-bit process
                            objAdCon.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            objAdCon = CreateObject("ADODB.Connection") ' 64-bit process
                            objAdCon.Open("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As Exception
                    End Try

                    KeyFind = Nothing

                    ' Builds the where clause from the selected company name. Spaces and dots are
                    ' stripped and each single quote is doubled so it stays inside the quoted
                    ' literal: A.B Co's becomes where $Name='ABCo''s'. If the test fails, KeyFind
                    ' stays Nothing, the & concatenation treats it as empty, and the select has no
                    ' filter.
                    If (Tally_SelCompany <> Nothing) Then
                        KeyFind = Tally_SelCompany.Replace(" ", "")
                        KeyFind = KeyFind.Replace(".", "")
                        KeyFind = KeyFind.Replace("'", "''")
                        KeyFind = "where $Name='" + KeyFind + "'"
                    End If

                    Dim cntRP As Integer = 1
                    Try
                        ' CursorLocation 3 is adUseClient, and the Open arguments 1 and 3 are
                        ' adOpenKeyset and adLockOptimistic. Any failure in this block lands in
                        ' the catch, including one caused by the unopened connection above. The
                        ' catch stops the progress bar, shows the Tally message and leaves the
                        ' method.
                        objAdRs = CreateObject("ADODB.Recordset")
                        objAdRs.CursorLocation = 3
                        objAdRs.Open("Select " & TList & " from  Company " & KeyFind, objAdCon, 1, 3)

                        Try
                            ' HttpReplace runs after the open attempt on both the success path and
                            ' the failure path, each time with its own errors ignored.
                            HttpReplace()
                        Catch exc As Exception
                        End Try
                    Catch ex As Exception
                        Try
                            HttpReplace()
                        Catch obj As Exception
                        End Try

                        EndProgressBar()
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Exit Sub bypasses the restore at the bottom of the method, so screen
                        ' updating is turned back on here. The form stays open and DisplayAlerts
                        ' stays off on this path.
                        Globals.ThisAddIn.Application.ScreenUpdating = True

                        Exit Sub
                    End Try

                    ' GFName already holds this value inside this branch, so the assignment leaves
                    ' it unchanged and the features and security checks below stay false.
                    GFName = "GeneralInfo_CompanyInfo"

                    Try
                        HttpReplace()
                    Catch exCcs As Exception
                    End Try

                    ' Sheets.Add inserts a sheet before the active one and makes it active. Every
                    ' later ActiveSheet reference in this branch, including the QueryTable
                    ' destination, points at this new sheet.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                    Try
                        ' Renaming throws when the workbook already has a sheet with that name.
                        ' The fallback appends an underscore and the current millisecond (0–999),
                        ' for example CompanyInfo_427.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "CompanyInfo"
                    Catch exExcStk As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "CompanyInfo" & "_" & Now.Millisecond
                    End Try

                    Try
                        Delimiters()
                    Catch ex As Exception
                    End Try

                    ' The ADO recordset itself is the QueryTable connection, anchored at A1 of the
                    ' new sheet, which Worksheets(ActiveSheet.index) resolves to. Refresh writes
                    ' the recordset field names such as $StartingFrom into row 1 and one record
                    ' per row below.
                    qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objAdRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                    cDs = New DataSet
                    qt.Refresh()
                    ' The connection is closed only after Refresh has copied the rows onto the
                    ' sheet. Closing it before Refresh would leave the QueryTable with no open
                    ' source to read from.
                    objAdCon.Close

                    objAdCon = Nothing

                    Try
                        With Globals.ThisAddIn.Application
                            .DisplayAlerts = False
                            .Cells(1, 1).select

                            ' From A1, End(xlToRight) extends the selection to the last filled
                            ' header. The Replace below then strips the $ prefix from every field
                            ' name in that span.
                            .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select
                            .Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                           SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                           ReplaceFormat:=False)

                            ' Column n of row 1 labels field n of TList, so these labels must stay
                            ' in the same order as the field list.
                            .Cells(1, 1).value = "Starting From"
                            .Cells(1, 2).value = "Books From"
                            .Cells(1, 3).value = "VAT Applicable Date"
                            .Cells(1, 4).value = "Composite Applicable Date"
                            .Cells(1, 5).value = "VAT Register Date"
                            .Cells(1, 6).value = "ST Register Date"
                            .Cells(1, 7).value = "CST Register Date"
                            .Cells(1, 8).value = "GST Applicable From"
                            .Cells(1, 9).value = "Audited Upto"
                            .Cells(1, 10).value = "Name"
                            .Cells(1, 11).value = "Company Name"
                            .Cells(1, 12).value = "Address"
                            .Cells(1, 13).value = "Email"
                            .Cells(1, 14).value = "State"
                            .Cells(1, 15).value = "PIN"
                            .Cells(1, 16).value = "Phone No"
                            .Cells(1, 17).value = "TAN"
                            .Cells(1, 18).value = "Country Name"
                            .Cells(1, 19).value = "Type Of Entity"
                            .Cells(1, 20).value = "Connect Name"
                            .Cells(1, 21).value = "Contact Person"
                            .Cells(1, 22).value = "Contact Number"
                            .Cells(1, 23).value = "Mobile Numbers"

                            .ActiveSheet.Tab.ColorIndex = 33
                            .ActiveSheet.columns.autofit
                            .ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                            .ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            .ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            ' Row 1 is made bold before the transpose. Because PasteSpecial below
                            ' uses xlPasteAll, the formatting travels with the cells and the bold
                            ' labels end up in column A.
                            .ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                            .ActiveSheet.columns.autofit

                            'Copy data from row to column
                            Dim c_ind As Integer
                            ' c_ind is the first empty row below the query output. With one
                            ' matching company the sheet holds a header row and one record, so
                            ' UsedRange has 2 rows and c_ind = 3.
                            c_ind = .ActiveSheet.usedrange.rows.count + 1

                            .ActiveSheet.Range("A1").Select

                            'select the range to be copied
                            .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlDown)).Select
                            ' The selection grows from A1 down to the last filled row of column A,
                            ' then right to the last filled column. For 23 fields and one record
                            ' that is A1:W2.
                            .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select
                            .Selection.Copy

                            'select the range where it is to be pasted
                            .ActiveSheet.Range("A" & c_ind).Select

                            ' Transpose:=True turns the copied block on its side below the
                            ' original. A1:W2 pasted at A3 fills A3:B25, with the field labels in
                            ' column A and the values in column B.
                            .Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, _
            Transpose:=True)

                            'Delete the original rows above the transposed data
                            For i As Integer = c_ind - 1 To 1 Step -1
                                ' Rows are deleted from c_ind - 1 back to row 1, so only the
                                ' original header and record rows go. Counting down keeps each
                                ' index on an original row. Deleting row 1 first would shift the
                                ' transposed block up into the rows still to be deleted. With
                                ' c_ind = 3, rows 2 and 1 are removed and the list moves up to
                                ' A1:B23.
                                .ActiveSheet.Cells(i, 1).Entirerow.delete
                            Next

                            Try
                                ' After the transpose, row n holds field n. B1:B8 covers the
                                ' values from Starting From to GST Applicable From, B14 covers row
                                ' 14, and B21:B22 covers the contact person and contact number
                                ' rows. With a single value column, End(xlToRight) from column B
                                ' runs on to the sheet's last column, so the whole width of those
                                ' rows is right-aligned.
                                .ActiveSheet.Range("B1:B8").Select
                                .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select
                                .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                                .ActiveSheet.Range("B14").Select
                                .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select
                                .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                                .ActiveSheet.Range("B21:B22").Select
                                .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select
                                .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            Catch ex As Exception
                            End Try

                            .ActiveSheet.Range("A1").Select
                            With .ActiveWindow
                                ' SplitColumn 1 with SplitRow 0 freezes only column A. When
                                ' several companies were returned, the field labels stay in view
                                ' while scrolling across the value columns.
                                .SplitColumn = 1
                                .SplitRow = 0
                            End With
                            .ActiveWindow.FreezePanes = True
                            .ActiveSheet.columns.autofit
                        End With
                    Catch ex As Exception
                    End Try
                Catch ex As Exception

                End Try
            End If

            ' Selected when GFName names the features export. Unlike the CompanyInfo branch, it
            ' neither starts the progress bar nor builds KeyFind. It filters with TCmpName
            ' instead.
            If GFName = "GeneralInfo_CompanyFeatures" Then
                Try

                    Dim TList As String = Nothing

                    ' The 71 fields line up with the labels in row 1 columns 1–71. The last one,
                    ' $CompanyNumber, sits in the same data row as the flags, so it also goes
                    ' through the whole-cell Yes/No replacement below.
                    TList = "$IndianVat,$IsVATRegdDealer,$IsVATCompositeDealer,$IsAuditWorkingPaperOn,$IsAuditCategoryOn,$IsSecurityOn,$IsAccountingOn,$IsInventoryOn,$IsIntegrated,$IsBillWiseOn,$IsAllBillWiseOn,$IsCostCentresOn,$IsCostCategoryOn,$IsStockCategoryOn,$IsBatchWiseOn,$IsPerishableOn,$IsMultiGodownOn,$IsMultiCurrencyOn,$IsInvoicingOn,$IsRevJrnlOn,$IsRemindersOn,$IsDCNoteOn,$IsRejectionOn,$IsTrackingOn,$IsExciseOn,$IsChqPrintingOn,$DiffActualQty,$UseZeroEntries,$AddlAmount,$IsTallyAuditOn,$IsBudgetsOn,$IsPayrollOn,$IsTDSOn,$IsServiceTaxOn,$IsJobCostingOn,$IsTcsOn,$IsExciseReportsOn,$IsCompositeDealer,$IsBOMOn,$IsSalesOrdersOn,$IsPurcOrdersOn,$IsDiscountsOn,$CNoteAsInvoice,$UsePriceLevels,$IsInterestOn,$IsAdvInterestOn,$PurcAsInvoice,$UseAutoCost,$DNoteAsInvoice,$PLasIncomeExpense,$AllowinMobile,$IsIndentOn,$IsExciseMfgrTraderOn,$IsPayrollStatOn,$IsEntryTaxApplicable,$IsProprietorship,$IsYearWise,$IsMultiAddressOn,$IsEbankingOn,$IsJobWorkOn,$IsMaterialTransferOn,$IsCostTrackingOn,$IsDefPwdPolicyAltered,$IsBankingVchMigrated,$IsBeneficiaryCodeOn,$IsTransferModeOn,$IsBankingforCCOn,$IsImpBankDetailsOn,$IsApprovalOn,$IsDisallowInEduMode,$CompanyNumber"

                    Try
                        ' Same bitness-based DSN choice as in the CompanyInfo branch. An open
                        ' failure is swallowed and shows up at Recordset.Open below.
                        If IntPtr.Size = 4 Then
                            objAdCon = CreateObject("ADODB.Connection") ' 32-bit process
                            objAdCon.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            objAdCon = CreateObject("ADODB.Connection") ' 64-bit process
                            objAdCon.Open("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                    Try
                        objAdRs = CreateObject("ADODB.Recordset")
                        objAdRs.CursorLocation = 3
                        ' TCmpName is appended unchanged after the table name, where the
                        ' CompanyInfo branch appends KeyFind. Cursor location 3 and the Open
                        ' arguments 1 and 3 are the same client-side, keyset, optimistic settings
                        ' as above.
                        objAdRs.Open("Select " & TList & " from  Company " & TCmpName, objAdCon, 1, 3)

                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try

                    Catch ex As Exception
                        ' Unlike the calls around it, this HttpReplace has no Try of its own. If
                        ' it throws, control goes to the branch's outer catch and skips the
                        ' message, the ScreenUpdating restore and Exit Sub.
                        HttpReplace()
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        Exit Sub
                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                    GFName = "GeneralInfo_CompanyFeatures"

                    ' The new sheet becomes the active sheet that the QueryTable, the renaming and
                    ' all the formatting below act on.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "CompanyFeaturesEnabled"
                    Catch exExcStk As Exception
                        ' A name clash with an existing sheet falls back to a millisecond suffix,
                        ' for example CompanyFeaturesEnabled_83.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "CompanyFeaturesEnabled" & "_" & Now.Millisecond
                    End Try

                    Try
                        Delimiters()
                    Catch ex As Exception
                    End Try

                    ' Refresh writes the field names into row 1 and the records below it. The
                    ' connection is closed only after that copy is done.
                    qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objAdRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                    cDs = New DataSet
                    qt.Refresh()
                    objAdCon.Close

                    objAdCon = Nothing

                    Dim c_ind1 As Integer
                    Dim LastColumn As String
                    Dim LastColumn1 As String

                    Try
                        With Globals.ThisAddIn.Application

                            .DisplayAlerts = False

                            .Cells(1, 1).select
                            .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select

                            .Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                           SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                           ReplaceFormat:=False)

                            ' UsedRange.Address is absolute. For 71 fields and one record it is
                            ' $A$1:$BS$2. Replacing $A$1 with $A$2 gives $A$2:$BS$2, so the Yes/No
                            ' replacement covers only the data rows and leaves the header row
                            ' alone. With four records, $A$1:$BS$5 becomes $A$2:$BS$5.
                            LastColumn = .ActiveSheet.usedrange.address
                            LastColumn1 = LastColumn.Replace("$A$1", "$A$2")
                            .ActiveSheet.Range(LastColumn1).Select

                            ' xlWhole converts only cells that are exactly 1, -1 or 0, so values
                            ' such as 10 or 0.5 stay as they are. Because a cell must match
                            ' completely, the 1 and -1 searches never catch each other and the
                            ' order of the three calls does not matter. Both 1 and -1 become Yes.
                            .Selection.Replace(What:="1", Replacement:="Yes", LookAt:=XlLookAt.xlWhole _
                         , SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                            .Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=XlLookAt.xlWhole _
                         , SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                            .Selection.Replace(What:="0", Replacement:="No", LookAt:=XlLookAt.xlWhole _
                         , SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                            .Cells(1, 1).select

                            ' These labels overwrite the $-stripped field names and must follow
                            ' the TList order, one column per field.
                            .Cells(1, 1).value = "Is Indian VAT Applicable?"
                            .Cells(1, 2).value = "Is VAT Registered Dealer?"
                            .Cells(1, 3).value = "Is VAT Composite Dealer?"
                            .Cells(1, 4).value = "Is Audit Working Paper On?"
                            .Cells(1, 5).value = "Is Audit Category Enabled?"
                            .Cells(1, 6).value = "Is Security Enabled?"
                            .Cells(1, 7).value = "Is Accounting Enabled?"
                            .Cells(1, 8).value = "Is Inventory Enabled?"
                            .Cells(1, 9).value = "Is Integrated?"
                            .Cells(1, 10).value = "Is Bill-wise Enabled?"
                            .Cells(1, 11).value = "Is all Bill-wise Enabled?"
                            .Cells(1, 12).value = "Is Cost Centres Enabled?"
                            .Cells(1, 13).value = "Is Cost Category Enabled?"
                            .Cells(1, 14).value = "Is Stock Category Enabled?"
                            .Cells(1, 15).value = "Is Batch-wise Enabled?"
                            .Cells(1, 16).value = "Is Perishable Enabled?"
                            .Cells(1, 17).value = "Is Multi-Godown Enabled?"
                            .Cells(1, 18).value = "Is Multi-Currency Enabled?"
                            .Cells(1, 19).value = "Is Invoicing Enabled?"
                            .Cells(1, 20).value = "Is Rev. Journal Enabled?"
                            .Cells(1, 21).value = "Is Reminders Enabled?"
                            .Cells(1, 22).value = "Is DC Note Enabled?"
                            .Cells(1, 23).value = "Is Rejection Enabled?"
                            .Cells(1, 24).value = "Is Tracking Enabled?"
                            .Cells(1, 25).value = "Is Excise Enabled?"
                            .Cells(1, 26).value = "Is Chq. Printing Enabled?"
                            .Cells(1, 27).value = "Difference in Actual Quantity"
                            .Cells(1, 28).value = "Use of Zero Entries"
                            .Cells(1, 29).value = "Additional Amount"
                            .Cells(1, 30).value = "Is Tally Audit Enabled?"
                            .Cells(1, 31).value = "Is Budgets Enabled?"
                            .Cells(1, 32).value = "Is Payroll Enabled?"
                            .Cells(1, 33).value = "Is TDS Enabled?"
                            .Cells(1, 34).value = "Is Service Tax Enabled?"
                            .Cells(1, 35).value = "Is Job Costing Enabled?"
                            .Cells(1, 36).value = "Is TCS Enabled?"
                            .Cells(1, 37).value = "Is Excise Reports Enabled?"
                            .Cells(1, 38).value = "Is Composite Dealer?"
                            .Cells(1, 39).value = "Is BOM Enabled?"
                            .Cells(1, 40).value = "Is Sales Orders Enabled?"
                            .Cells(1, 41).value = "Is Purchase Orders Enabled?"
                            .Cells(1, 42).value = "Is Discounts Enabled?"
                            .Cells(1, 43).value = "Use Credit Note as Invoice?"
                            .Cells(1, 44).value = "Use Price Levels"
                            .Cells(1, 45).value = "Is Interest Enabled?"
                            .Cells(1, 46).value = "Is Advance Interest Enabled?"
                            .Cells(1, 47).value = "Purchase as Invoice"
                            .Cells(1, 48).value = "Use Auto Cost"
                            .Cells(1, 49).value = "Debt Note as Invoice"
                            .Cells(1, 50).value = "PL as Income & Expense"
                            .Cells(1, 51).value = "Allow in Mobile"
                            .Cells(1, 52).value = "Is Indent Enabled?"
                            .Cells(1, 53).value = "Is Excise Mfgr.Trader Enabled?"
                            .Cells(1, 54).value = "Is Payroll Stat. Enabled?"
                            .Cells(1, 55).value = "Is Entry Tax Applicable"
                            .Cells(1, 56).value = "Is Proprietorship?"
                            .Cells(1, 57).value = "Is Year-wise?"
                            .Cells(1, 58).value = "Is Multi-Address Enabled?"
                            .Cells(1, 59).value = "Is Ebanking Enabled?"
                            .Cells(1, 60).value = "Is Job-Work Enabled?"
                            .Cells(1, 61).value = "Is Material Transfer Enabled?"
                            .Cells(1, 62).value = "Is Cost Tracking Enabled?"
                            .Cells(1, 63).value = "Is Default Password Policy Altered?"
                            .Cells(1, 64).value = "Is Banking Voucher Migrated?"
                            .Cells(1, 65).value = "Is Beneficiary Code Enabled?"
                            .Cells(1, 66).value = "Is Transfer Mode Enabled?"
                            .Cells(1, 67).value = "Is Banking for CC Enabled?"
                            .Cells(1, 68).value = "Is Imp. Bank Details Enabled?"
                            .Cells(1, 69).value = "Is Approval Enabled?"
                            .Cells(1, 70).value = "Opening in Educational Mode Disallowed?"
                            .Cells(1, 71).value = "Company Number on Disk"

                            .ActiveSheet.Tab.ColorIndex = 33
                            .ActiveSheet.columns.autofit
                            .ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                            .ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            .ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            ' Bolding row 1 here puts the bold labels in column A once the block
                            ' is transposed.
                            .ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                            .ActiveSheet.columns.autofit

                            'Copy data from row to column
                            c_ind1 = .ActiveSheet.usedrange.rows.count + 1

                            ' c_ind1 is one row below the output. With one record it is 3, so the
                            ' block A1:BS2 is pasted transposed at A3 and fills A3:B73. Once rows
                            ' 2 and 1 are deleted, the list sits in A1:B71.
                            .ActiveSheet.Range("A1").Select

                            'select the range to be copied
                            .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlDown)).Select
                            .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select
                            .Selection.Copy

                            'select the range where it is to be pasted
                            .ActiveSheet.Range("A" & c_ind1).Select

                            .Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, _
            Transpose:=True)

                            'Delete the original rows above the transposed data
                            For k As Integer = c_ind1 - 1 To 1 Step -1
                                ' Counting down from c_ind1 - 1 removes exactly the original rows
                                ' without ever stepping onto the shifted transposed block.
                                .ActiveSheet.Cells(k, 1).Entirerow.delete
                            Next

                            ' A2 is selected here, but the explicit SplitColumn 1 and SplitRow 0
                            ' set where the panes freeze, so only column A is frozen.
                            .ActiveSheet.Range("A2").Select
                            With .ActiveWindow
                                .SplitColumn = 1
                                .SplitRow = 0
                            End With
                            .ActiveWindow.FreezePanes = True
                            .ActiveSheet.columns.autofit

                            AddToAuditLog1(0)
                            ' DoubleBuffered is an extension method made available by the
                            ' T_CAAT.ExtensionMethods import.
                            Me.DataGridView1.DoubleBuffered(True)

                            Try
                                ' HormoniseColName and HormoniseWorksheetName run after the sheet
                                ' is laid out and share one Try, so if the first one throws the
                                ' second is skipped.
                                HormoniseColName()

                                HormoniseWorksheetName()
                            Catch ex As Exception
                            End Try
                            .ActiveSheet.cells(1, 1).select
                        End With
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                End Try
            End If

            ' Same flow as the features branch with a 14-field list. This branch also calls
            ' EndProgressBar on both its success path and its failure path.
            If GFName = "GeneralInfo_SecurityFeatures" Then
                Try

                    Dim TList As String = Nothing

                    TList = "$EnablePwdPolicy,$RestrictPwdReuse,$ResetPwdOnFirstLogin,$AllowPwdReset,$NotifyOfExpiry,$PwdLength,$LettersInPwd,$NumeralsInPwd,$SpclCharsInPwd,$PwdHistory,$PwdExpiry,$ExpiryNotifPeriod,$IsGSTOn,$IsGSTClassifOn"

                    Try
                        If IntPtr.Size = 4 Then
                            objAdCon = CreateObject("ADODB.Connection") ' 32-bit process
                            objAdCon.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            objAdCon = CreateObject("ADODB.Connection") ' 64-bit process
                            objAdCon.Open("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                    Try
                        objAdRs = CreateObject("ADODB.Recordset")
                        objAdRs.CursorLocation = 3
                        ' Filtered with TCmpName, as in the features branch. A failure goes to the
                        ' catch, which reports that Tally is not open and exits.
                        objAdRs.Open("Select " & TList & " from  Company " & TCmpName, objAdCon, 1, 3)
                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try

                    Catch ex As Exception
                        HttpReplace()
                        EndProgressBar()
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Exit Sub
                    End Try

                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                    GFName = "GeneralInfo_SecurityFeatures"

                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                    Try
                        ' A name clash falls back to SecurityFeatures followed by an underscore
                        ' and the current millisecond.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "SecurityFeatures"
                    Catch exExcStk As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "SecurityFeatures" & "_" & Now.Millisecond
                    End Try

                    Try
                        Delimiters()
                    Catch ex As Exception
                    End Try

                    qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objAdRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                    cDs = New DataSet
                    qt.Refresh()

                    objAdCon.Close

                    objAdCon = Nothing

                    Dim c_ind1b As Integer
                    Dim LastColumnb As String
                    Dim LastColumn1b As String

                    Try
                        With Globals.ThisAddIn.Application

                            .DisplayAlerts = False

                            .Cells(1, 1).select

                            .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select
                            .Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                           SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                           ReplaceFormat:=False)

                            ' Here the labels are written before the Yes/No replacement. The
                            ' replaced range below still starts at row 2, so the labels are not
                            ' touched.
                            .Cells(1, 1).value = "Enable Password Policy"
                            .Cells(1, 2).value = "Restrict Password Reuse"
                            .Cells(1, 3).value = "Reset Password On FirstLogin"
                            .Cells(1, 4).value = "Allow Password Reset"
                            .Cells(1, 5).value = "Notify On Expiry"
                            .Cells(1, 6).value = "Password Length"
                            .Cells(1, 7).value = "Letters in Password"
                            .Cells(1, 8).value = "Numerals in Password"
                            .Cells(1, 9).value = "Special Characters in Password"
                            .Cells(1, 10).value = "Password History"
                            .Cells(1, 11).value = "Password Expiry"
                            .Cells(1, 12).value = "Expiry Notification Period"
                            .Cells(1, 13).value = "Is GST Enabled?"
                            .Cells(1, 14).value = "Is GST Classification Enabled?"

                            ' For 14 fields and one record, $A$1:$N$2 becomes $A$2:$N$2, which
                            ' limits the replacement to the data rows.
                            LastColumnb = .ActiveSheet.usedrange.address
                            LastColumn1b = LastColumnb.Replace("$A$1", "$A$2")
                            .ActiveSheet.Range(LastColumn1b).Select

                            ' Every cell of the data rows is matched, including numeric settings
                            ' such as Password Length, Password History or Expiry Notification
                            ' Period. Any of them that is exactly -1, 1 or 0 is also shown as Yes
                            ' or No.
                            .Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=XlLookAt.xlWhole _
                         , SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                            .Selection.Replace(What:="1", Replacement:="Yes", LookAt:=XlLookAt.xlWhole _
                        , SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                            .Selection.Replace(What:="0", Replacement:="No", LookAt:=XlLookAt.xlWhole _
                         , SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                            .Cells(1, 1).select

                            .ActiveSheet.Tab.ColorIndex = 33
                            .ActiveSheet.columns.autofit
                            .ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                            .ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            .ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            .ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                            .ActiveSheet.columns.autofit

                            'Copy data from row to column
                            c_ind1b = .ActiveSheet.usedrange.rows.count + 1
                            ' With one record c_ind1b is 3. The block A1:N2 is pasted transposed
                            ' at A3 and fills A3:B16, then rows 2 and 1 are deleted, leaving the
                            ' list in A1:B14.
                            .ActiveSheet.Range("A1").Select

                            'select the range to be copied
                            .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlDown)).Select
                            .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select
                            .Selection.Copy

                            'select the range where it is to be pasted
                            .ActiveSheet.Range("A" & c_ind1b).Select

                            .Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, _
            Transpose:=True)

                            'Delete the original rows above the transposed data
                            For j As Integer = c_ind1b - 1 To 1 Step -1
                                .ActiveSheet.Cells(j, 1).Entirerow.delete
                            Next

                            ' After the transpose, rows 7–10 hold letters, numerals, special
                            ' characters and password history, and rows 12–13 hold the expiry
                            ' notification period and the GST flag. Each selection is extended to
                            ' the right from column B.
                            .ActiveSheet.Range("B7:B10").Select
                            .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select
                            .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                            .ActiveSheet.Range("B12:B13").Select
                            .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select
                            .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                            Try
                                ' Selecting B1's entire column and left-aligning it sets the
                                ' alignment of every row in column B, including the rows
                                ' right-aligned just above.
                                .ActiveSheet.Range("B1").Select
                                .Selection.entirecolumn.select

                                .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                                .ActiveSheet.cells(1, 1).select
                            Catch ex As Exception
                            End Try

                            .ActiveSheet.Range("A1").Select
                            With .ActiveWindow
                                .SplitColumn = 1
                                .SplitRow = 0
                            End With
                            .ActiveWindow.FreezePanes = True
                            .ActiveSheet.columns.autofit

                            Try
                                HormoniseColName()

                                HormoniseWorksheetName()
                            Catch ex As Exception
                            End Try
                            .ActiveSheet.cells(1, 1).select

                        End With
                    Catch ex As Exception
                    End Try
                    ' The progress bar is stopped here, and EndProgressBar is called once more
                    ' near the end of the method.
                    EndProgressBar()
                Catch ex As Exception
                    EndProgressBar()
                End Try
            End If

            ' Checked independently of GFName, so this export can run in the same call after one
            ' of the Company exports. It reads the StatCompanyOperations table with no where
            ' clause and writes a StatutoryInfo sheet.
            If Chk_StatutoryInfo.Checked Then
                Try
                    Try
                        Dim TList As String = Nothing
                        Dim FName As String = Nothing
                        Dim objAdCon As Object
                        Dim objAdRs As Object
                        Dim qt As QueryTable
                        Dim rERROR As Integer

                        ' Each field carries a bracketed alias, but the labels written to row 1
                        ' later replace the resulting headers. The 58 fields map one to one onto
                        ' label columns 1–58, which also fixes the row numbers used for right
                        ' alignment after the transpose.
                        TList = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date]," & _
                                "$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number]," & _
                                "$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period]," & _
                                "$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period]," & _
                                "$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code]," & _
                                "$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name]," & _
                                "$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name]," & _
                                "$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type]," & _
                                "$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally]," & _
                                "$VATPymtDueDate as [VAT Payment Due Date]," & _
                                "$CSTPymtDueDate as [CST Payment Due Date]," & _
                                "$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date]," & _
                                "$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date]," & _
                                "$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date]" & _
                                ",$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date]" & _
                                ",$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date]" & _
                                ",$_Name,$_Address1,$_Address2,$_Address3,$GSTRegistrationNumber,$GSTRegistrationType"

                        FName = "StatCompanyOperations"
                        STartProgressBar()

                        objAdCon = Nothing
                        objAdRs = Nothing

                        Try
                            ' Unlike the Company branches, a failed open is reported here straight
                            ' away with the Tally message, and the method exits after turning
                            ' screen updating back on.
                            If IntPtr.Size = 4 Then
                                objAdCon = CreateObject("ADODB.Connection") ' 32-bit process
                                objAdCon.Open("DSN=TallyODBC_9000;")
                            ElseIf IntPtr.Size = 8 Then
                                objAdCon = CreateObject("ADODB.Connection") ' 64-bit process
                                objAdCon.Open("DSN=TallyODBC64_9000;")
                            End If
                        Catch ex As Exception
                            HttpReplace()
                            EndProgressBar()
                            MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Exit Sub
                        End Try

                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try

                        rERROR = 1
                        Try
                            objAdRs = CreateObject("ADODB.Recordset")
                            objAdRs.CursorLocation = 3
                            ' FName supplies the table name and nothing is appended after it, so
                            ' every row of that table is returned.
                            objAdRs.Open("Select " & TList & " from  " & FName & " ", objAdCon, 1, 3)

                            Try
                                HttpReplace()
                            Catch
                            End Try
                        Catch ex As Exception
                            HttpReplace()
                            EndProgressBar()
                            MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Exit Sub
                        End Try

                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try

                        ' GFName keeps this value for the rest of the call. The activity-log
                        ' values below take gReFirstFld and gReSecFld as they stand. ALgReSecFld
                        ' therefore holds the CompanyInfo field list if that branch ran earlier in
                        ' this call, and otherwise whatever gReSecFld held before.
                        GFName = "StatutoryInformation"
                        Try
                            GetCompanyName()
                        Catch ex As Exception
                        End Try
                        'activity log
                        ALgReActualFuncName = "StatutoryInformation"
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld

                        Try
                            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                        Catch ex As Exception
                        End Try

                        Try
                            ' Read before Sheets.Add below, so the log records the sheet that was
                            ' active before StatutoryInfo is created.
                            ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex As Exception
                        End Try

                        Try
                            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Catch ex As Exception
                        End Try
                        ALgReintFld = "General Info"
                        ' Called once every ActivityLog and ALgRe value for this export has been
                        ' set.
                        TCAAT_AddTo_Table(1)

                        ' The new sheet becomes active, and everything from here on, including the
                        ' QueryTable destination, works on it.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "StatutoryInfo"
                        Catch exExcStk As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "StatutoryInfo" & "_" & Now.Millisecond
                        End Try

                        Try
                            Delimiters()
                        Catch ex As Exception

                        End Try

                        qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objAdRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                        cDs = New DataSet
                        ' Refresh fills row 1 with the aliased headers and the rows below with the
                        ' records, before the connection is closed.
                        qt.Refresh()

                        objAdCon.Close

                        objAdCon = Nothing

                        Try
                            With Globals.ThisAddIn.Application

                                .DisplayAlerts = False

                                .Cells(1, 1).select

                                .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select
                                .Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                               SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                               ReplaceFormat:=False)
                                ' These labels replace the aliases and follow the TList order, one
                                ' column per field.
                                .Cells(1, 1).value = "Starting From"
                                .Cells(1, 2).value = "Books From"
                                .Cells(1, 3).value = "VAT Applicable Date"
                                .Cells(1, 4).value = "Name"
                                .Cells(1, 5).value = "Company Name"
                                .Cells(1, 6).value = "Address"
                                .Cells(1, 7).value = "EMail"
                                .Cells(1, 8).value = "State Name"
                                .Cells(1, 9).value = "PIN"
                                .Cells(1, 10).value = "Phone No"
                                .Cells(1, 11).value = "Country"
                                .Cells(1, 12).value = "VAT Paymentt Period"
                                .Cells(1, 13).value = "CST Paymentt Period"
                                .Cells(1, 14).value = "Service Tax Payment Period"
                                .Cells(1, 15).value = "TDS Payment Period"
                                .Cells(1, 16).value = "TCS Payment Period"
                                .Cells(1, 17).value = "Provident Fund  Payment Period"
                                .Cells(1, 18).value = "Prof. Tax Payment Period"
                                .Cells(1, 19).value = "ESI Payment Period"
                                .Cells(1, 20).value = "Service Tax Reg. No."
                                .Cells(1, 21).value = "Service Tax Assessee Code"
                                .Cells(1, 22).value = "Service Tax Entity Type"
                                .Cells(1, 23).value = "Service Tax Major Service"
                                .Cells(1, 24).value = "Service Tax Division Code"
                                .Cells(1, 25).value = "Service Tax Division Name"
                                .Cells(1, 26).value = "Service Tax Range Code"
                                .Cells(1, 27).value = "Service Tax Range Name"
                                .Cells(1, 28).value = "Service Tax Commrt. Code"
                                .Cells(1, 29).value = "Service Tax Commrt. Name"
                                .Cells(1, 30).value = "Service Tax Premises Code No."
                                .Cells(1, 31).value = "VAT Dealer Type"
                                .Cells(1, 32).value = "Connect Name"
                                .Cells(1, 33).value = "Mobile Numbers"
                                .Cells(1, 34).value = "Company Number in Tally"
                                .Cells(1, 35).value = "Statutory Version of Tally"
                                .Cells(1, 36).value = "VAT Payment Due Date"
                                .Cells(1, 37).value = "CST Paymentt Due Date"
                                .Cells(1, 38).value = "ST Payment Due Date"
                                .Cells(1, 39).value = "TDS Payment Due Date"
                                .Cells(1, 40).value = "TCS Payment Due Date"
                                .Cells(1, 41).value = "PF Payment Due Date"
                                .Cells(1, 42).value = "Prof. Tax Payment Due Date"
                                .Cells(1, 43).value = "ESI Payment Due Date"
                                .Cells(1, 44).value = "DataBase Name in Tally"
                                .Cells(1, 45).value = "This Year Begin Date"
                                .Cells(1, 46).value = "This Year End Date"
                                .Cells(1, 47).value = "Previous Year Begin Date"
                                .Cells(1, 48).value = "Previous Year End Date"
                                .Cells(1, 49).value = "This Quarter Begin Date"
                                .Cells(1, 50).value = "This Quarter End Date"
                                .Cells(1, 51).value = "Previous Quarter Begin Date"
                                .Cells(1, 52).value = "Previous Quarter End Date"
                                .Cells(1, 53).value = "Name"
                                .Cells(1, 54).value = "Address1"
                                .Cells(1, 55).value = "Address2"
                                .Cells(1, 56).value = "Address3"
                                .Cells(1, 57).value = "GST Registration Number"
                                .Cells(1, 58).value = "GST Registration Type"

                                .ActiveSheet.Tab.ColorIndex = 33
                                .ActiveSheet.columns.autofit
                                .ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                                .ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                                .ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                                .ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                                'Copy data from row to column
                                Dim c_ind As Integer
                                ' With one record, UsedRange has 2 rows and c_ind = 3. A1:BF2 (58
                                ' columns) is pasted transposed at A3 and fills A3:B60. After rows
                                ' 2 and 1 are deleted, the list sits in A1:B58.
                                c_ind = .ActiveSheet.usedrange.rows.count + 1

                                .ActiveSheet.Range("A1").Select

                                'select the range to be copied
                                .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlDown)).Select
                                .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select
                                .Selection.Copy

                                'select the range where it is to be pasted
                                .ActiveSheet.Range("A" & c_ind).Select

                                .Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, _
                            Transpose:=True)

                                'Delete the original rows above the transposed data
                                For i As Integer = c_ind - 1 To 1 Step -1
                                    ' Counting down removes only the original header and record
                                    ' rows, since each index still points at an original row when
                                    ' it is reached.
                                    .ActiveSheet.Cells(i, 1).Entirerow.delete
                                Next

                                Try
                                    ' Row n holds field n. Rows 1–3 are the three dates, row 9 the
                                    ' PIN, and rows 24, 26 and 28 the division, range and Commrt
                                    ' codes. Rows 33–53 run from Mobile Numbers through the due
                                    ' dates, the database name and the year and quarter dates to
                                    ' the second name field.
                                    .ActiveSheet.Range("B1:B3").Select
                                    .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select
                                    .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                                    .ActiveSheet.Range("B9").Select
                                    .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select

                                    .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                                    .ActiveSheet.Range("B24").Select
                                    .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select
                                    .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                                    .ActiveSheet.Range("B26").Select
                                    .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select
                                    .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                                    .ActiveSheet.Range("B28").Select
                                    .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select
                                    .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                                    .ActiveSheet.Range("B33:B45").Select
                                    .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select
                                    .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                                    .ActiveSheet.Range("B46:B53").Select
                                    .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select
                                    .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                                Catch ex As Exception
                                End Try

                                .ActiveSheet.Range("A1").Select
                                With .ActiveWindow
                                    .SplitColumn = 1
                                    .SplitRow = 0
                                End With
                                .ActiveWindow.FreezePanes = True
                                .ActiveSheet.columns.autofit
                                Try
                                Catch ex As Exception
                                End Try
                                .ActiveSheet.Cells(1, 1).select
                                ' Alerts are turned back on here and in the catch, and they are
                                ' set again at the end of the method.
                                .DisplayAlerts = True
                            End With
                        Catch ex As Exception
                            EndProgressBar()
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                        End Try
                        EndProgressBar()

                    Catch ex As Exception
                        EndProgressBar()
                    End Try
                Catch ex As Exception
                End Try
            End If
            ' Reached after every branch that did not exit early, so the progress bar is stopped
            ' even when no branch ran.
            EndProgressBar()
        Catch ex As Exception
        End Try

        ' Reached unless an early Exit Sub left the method, because the outer catch swallows every
        ' other exception. Alerts and screen updating are restored after the form closes.
        Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
