' Handles the OK button of the general-information form. For each ticked section it reads one set
' of company fields from an ODBC data source through ADO. It writes them to a new worksheet with
' an Excel QueryTable, then reshapes that sheet into a two-column list of labels and values.
' Company Info, Company Features, Security Features and Statutory Info all follow the same order:
' open the connection, store the field list in shared globals, open the recordset, fill the
' activity-log globals, add and name a sheet, refresh, relabel headers, transpose and format.
' System and licence info are produced by their own forms, and the run ends by removing an empty
' Sheet1, optionally building an index sheet and closing the form.
Imports Excel = Microsoft.Office.Interop.Excel
Imports T_CAAT.ExtensionMethods
Imports WINCER_PF

Partial Public Class Frm_GeneralInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sections run in a fixed order: Company Info, Company Features, Security Features, System
    ''' Info, Licence Info, Statutory Info, then the Sheet1 cleanup and the optional index. Each
    ''' section adds its sheet in front of whichever sheet is active at that moment, so the sheets
    ''' end up in reverse order of creation. Nearly every step sits in its own Try with an empty
    ''' Catch, so a failing step is skipped silently and the run moves on. Only the connection and
    ''' recordset failures handled below end the handler early.
    ''' </summary>
    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        ' Screen updating and alert prompts stay off for the whole run. Every early Exit Sub
        ' below, and the closing lines at the end, switch them back on. A new exit path has to do
        ' the same, or Excel is left without redraws or prompts.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' The warning only appears when all six section boxes are clear and the index box is
            ' ticked. If every box is clear, including the index box, no section runs. The handler
            ' then falls through to the final cleanup and closes the form without any message.
            If Chk_CompanyInfo.Checked = False And Chk_CompanyFeatures.Checked = False And Chk_SecurityFeatures.Checked = False And Chk_SysInfo.Checked = False And Chk_LicInfo.Checked = False And Chk_StatutoryInfo.Checked = False And Chk_IndexSheet.Checked = True Then
                MessageBox.Show("Please select atleast one from General Info to perform this function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            ' Company Info reads the identity, address, registration-date and tax-rate fields of
            ' the company. It turns them into a label/value sheet named CompanyInfo.
            If Chk_CompanyInfo.Checked = True Then
                Try
                    Dim StrComp As String = Nothing

                    ' Each field is a $-prefixed name, and the last six get readable aliases in
                    ' square brackets. The header cells written later are placed by column number,
                    ' so header n must describe the nth field here: 29 fields, columns A through
                    ' AC. Adding or reordering a field means changing both lists together.
                    StrComp = "$StartingFrom,$BooksFrom,$VatApplDate,$CompositeApplicableDate,$VATRegDate,$STRegDate,$CSTApplDate,$GSTApplicableDate,$AuditedUpto,$Name,$BasicCompanyFormalName,$Address,$EMail,$StateName,$PINCode,$PhoneNumber,$TANumber,$CountryName,$STOrgType,$ConnectName,$CompanyContactPerson,$CompanyContactNumber,$MobileNumbers,$_HSNDescription as [HSNDescription], $_HSNCode as [HSNCode], $_IntegratedTax as [IGST], $_CentralTax as [CGST], $_StateTax as [SGST], $_Cess as [Cess]"

                    processThread.Show("Loading Company Info Results...Please Wait")

                    Dim account As Object = Nothing
                    Dim objrs As Object = Nothing

                    Try
                        ' The select list is stored in the shared gReSecFld before anything can
                        ' fail. It is copied into ALgReSecFld further down, so the value must
                        ' already be in place by then.
                        GlobalVariable1.gReSecFld = StrComp
                    Catch ex As Exception

                    End Try

                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the data
                        ' source name is chosen to match the bitness of the Excel process hosting
                        ' the add-in. A failure to open is swallowed here and account is left
                        ' either Nothing or unopened. The recordset Open below then fails and
                        ' takes its error path.
                        If IntPtr.Size = 4 Then
                            account = CreateObject("ADODB.Connection")
                            account.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            account = CreateObject("ADODB.Connection")
                            account.Open("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As Exception

                    End Try

                    Dim Filter_Cmp As String = Nothing
                    ' In VB a string compared with Nothing is also equal when it is empty. A
                    ' missing selection and an empty one both leave Filter_Cmp as Nothing, and
                    ' Nothing concatenates as an empty string. The query then carries no where
                    ' clause at all.
                    If Tally_SelCompany = Nothing Then
                    Else
                        ' The selected name is normalised before it goes into the SQL text. Spaces
                        ' and dots are removed, and each single quote is doubled so it stays
                        ' inside the quoted literal. Example: A. B's Co becomes A.B'sCo, then
                        ' AB'sCo, then AB''sCo, giving where $Name='AB''sCo'.
                        Filter_Cmp = Tally_SelCompany.Replace(" ", "")
                        Filter_Cmp = Filter_Cmp.Replace(".", "")
                        Filter_Cmp = Filter_Cmp.Replace("'", "''")
                        Filter_Cmp = "where $Name='" & Filter_Cmp & "'"
                    End If

                    ' Indx serves only as the loop counter for the row deletions after the
                    ' transpose. Its starting value of 1 is replaced by the For statement there.
                    Dim Indx As Integer = 1

                    Try
                        objrs = CreateObject("ADODB.Recordset")
                        ' 3 is ADO's client-side cursor location, so the result set is fetched
                        ' into the recordset on the client. The 1 and 3 passed to Open are a
                        ' keyset cursor and optimistic locking.
                        objrs.CursorLocation = 3

                        ' Any failure here goes to the Catch, including a connection that never
                        ' opened above. That path shows the not-open message, tries to close the
                        ' connection, restores screen updating and alerts, and leaves the handler.
                        ' The form stays open, and no later section runs.
                        objrs.Open("Select " & StrComp & " from  Company " & Filter_Cmp & "", account, 1, 3)

                        Try
                            ' HttpReplace is called after each open, on success and on failure
                            ' alike. Each call has its own Try, so an error from it never stops
                            ' the section.
                            HttpReplace()
                        Catch ex As Exception

                        End Try

                    Catch ex As Exception
                        Try
                            HttpReplace()
                        Catch
                        End Try

                        EndProgressBar()
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Try
                            account.Close()
                        Catch
                        End Try
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Exit Sub
                    End Try
                    ' GFName is set before GetCompanyName runs. Any error from GetCompanyName is
                    ' ignored and the section carries on.
                    GFName = "GeneralInfo_CompanyInfo"
                    Try
                        GetCompanyName()
                    Catch ex As Exception
                    End Try

                    ' All sections share the ALgRe… and ActivityLog… globals. Each section
                    ' overwrites them just before TCAAT_AddTo_Table(1), so at that call they hold
                    ' this section's function name, field lists, workbook, sheet and path.
                    ' ALgReFirstFld takes whatever gReFirstFld currently holds, because this
                    ' handler never assigns gReFirstFld.
                    ALgReActualFuncName = "GeneralInfo_CompanyInfo"
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld

                    Try
                        ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception

                    End Try

                    Try
                        ' The sheet name is read before Sheets.Add below. It therefore names the
                        ' sheet that was active when the section started, not the CompanyInfo
                        ' sheet the section creates.
                        ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception

                    End Try

                    Try
                        ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception

                    End Try

                    ALgReintFld = "General Info"
                    ' The argument 1 is passed the same way by all four data sections. The call
                    ' comes after the globals above and before the output sheet exists.
                    TCAAT_AddTo_Table(1)

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try


                    ' Sheets.Add with no arguments inserts a blank worksheet before the active one
                    ' and makes it active. From here on every step works on ActiveSheet and the
                    ' current Selection. Nothing may switch the active sheet until the formatting
                    ' is finished.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                    Try
                        ' The rename fails if a sheet called CompanyInfo already exists, for
                        ' example from an earlier run. The fallback then appends the current
                        ' millisecond (0–999), such as CompanyInfo_417. If that name is also
                        ' taken, the exception leaves this Catch and the section's outer Catch
                        ' ends the section silently.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "CompanyInfo"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "CompanyInfo_" & Now.Millisecond
                    End Try

                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try
                    Try
                        ' A QueryTable built from an open ADO recordset writes the field names
                        ' into row 1 and the data into the rows below, starting at A1 of the new
                        ' sheet. The target is looked up as the worksheet at the active sheet's
                        ' index.
                        Dim qt As Excel.QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objrs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                        ' The shared cDs is replaced with a new, empty DataSet before each of the
                        ' four refreshes in this handler.
                        GlobalVariable1.cDs = New DataSet
                        ' Refresh is where the rows are actually fetched and written. The
                        ' connection may only be closed after this returns, which the Finally
                        ' below ensures.
                        qt.Refresh()

                    Finally
                        ' The connection is closed once Refresh has finished, whether or not it
                        ' wrote the rows into the sheet.
                        account.Close()
                        account = Nothing
                    End Try

                    Try

                        Globals.ThisAddIn.Application.DisplayAlerts = False

                        ' The header row, from A1 to its last filled cell on the right, is
                        ' selected, and every $ in it is removed by a partial-match replace. For
                        ' example, a header $StartingFrom would become StartingFrom. The headers
                        ' are overwritten by position right after, so this only shows on a column
                        ' beyond those relabelled here.
                        Globals.ThisAddIn.Application.Cells(1, 1).select
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
                                       :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                       ReplaceFormat:=False)

                        ' Labels are written by column number and must follow the field order of
                        ' StrComp. A label set at the wrong number ends up next to the wrong value
                        ' once the block is transposed.
                        Globals.ThisAddIn.Application.Cells(1, 1).value = "Starting From"
                        Globals.ThisAddIn.Application.Cells(1, 2).value = "Books From"
                        Globals.ThisAddIn.Application.Cells(1, 3).value = "VAT Applicable Date"
                        Globals.ThisAddIn.Application.Cells(1, 4).value = "Composite Applicable Date"
                        Globals.ThisAddIn.Application.Cells(1, 5).value = "VAT Register Date"
                        Globals.ThisAddIn.Application.Cells(1, 6).value = "ST Register Date"
                        Globals.ThisAddIn.Application.Cells(1, 7).value = "CST Register Date"
                        Globals.ThisAddIn.Application.Cells(1, 8).value = "GST Applicable From"
                        Globals.ThisAddIn.Application.Cells(1, 9).value = "Audited Upto"
                        Globals.ThisAddIn.Application.Cells(1, 10).value = "Name"
                        Globals.ThisAddIn.Application.Cells(1, 11).value = "Company Name"
                        Globals.ThisAddIn.Application.Cells(1, 12).value = "Address"
                        Globals.ThisAddIn.Application.Cells(1, 13).value = "Email"
                        Globals.ThisAddIn.Application.Cells(1, 14).value = "State"
                        Globals.ThisAddIn.Application.Cells(1, 15).value = "PIN"
                        Globals.ThisAddIn.Application.Cells(1, 16).value = "Phone No"
                        Globals.ThisAddIn.Application.Cells(1, 17).value = "TAN"
                        Globals.ThisAddIn.Application.Cells(1, 18).value = "Country Name"
                        Globals.ThisAddIn.Application.Cells(1, 19).value = "Type Of Entity"
                        Globals.ThisAddIn.Application.Cells(1, 20).value = "Connect Name"
                        Globals.ThisAddIn.Application.Cells(1, 21).value = "Contact Person"
                        Globals.ThisAddIn.Application.Cells(1, 22).value = "Contact Number"
                        Globals.ThisAddIn.Application.Cells(1, 23).value = "Mobile Numbers"
                        Globals.ThisAddIn.Application.Cells(1, 24).value = "HSN Description"
                        Globals.ThisAddIn.Application.Cells(1, 25).value = "HSN Code"
                        Globals.ThisAddIn.Application.Cells(1, 26).value = "IGST"
                        Globals.ThisAddIn.Application.Cells(1, 27).value = "CGST"
                        Globals.ThisAddIn.Application.Cells(1, 28).value = "SGST"
                        Globals.ThisAddIn.Application.Cells(1, 29).value = "Cess"

                        ' Formatting is applied while the data is still one header row over the
                        ' value rows: tab colour index 33, auto-fit, top and left alignment, and a
                        ' bold row 1. The transpose below keeps all of this because its paste uses
                        ' xlPasteAll.
                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        Dim CoInfoRow As Integer
                        ' CoInfoRow is one past the used range, which is the first empty row under
                        ' the data. With one company row the used range is rows 1–2, so CoInfoRow
                        ' is 3.
                        CoInfoRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        ' From A1 the selection is extended down and then right to cover the whole
                        ' header-and-data block. For 29 fields and one row that is A1:AC2.
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select

                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                        ' The copy keeps the marching-ants selection active so the PasteSpecial
                        ' below can transpose it.
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A" & CoInfoRow).Select
                        ' Transpose:=True turns the 2×29 block into a 29×2 block at A3:B31. Column
                        ' A holds the labels and column B the values, with one more column for
                        ' each additional data row.
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll _
                       , Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False _
                       , Transpose:=True)

                        ' Rows CoInfoRow−1 down to 1 are deleted, removing the original header and
                        ' data rows. The transposed block moves up to start at row 1, so A3:B31
                        ' becomes A1:B29. Counting down means each index still points at a row
                        ' that has not shifted yet.
                        For Indx = CoInfoRow - 1 To 1 Step -1
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(Indx, 1).Entirerow.delete()
                        Next

                        Try
                            ' After the transpose row n holds field n, so these ranges target
                            ' specific fields. B1:B8 covers Starting From through GST Applicable
                            ' From, B21:B22 Contact Person and Contact Number, and B25:B29 HSN
                            ' Code through Cess. Each selection is widened rightwards so every
                            ' value column in those rows is right-aligned. An error only skips the
                            ' remaining alignment steps.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B8").Select

                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.ActiveSheet.Range("B14").Select

                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.ActiveSheet.Range("B21:B22").Select

                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.ActiveSheet.Range("B25:B29").Select

                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Catch ex As Exception

                        End Try


                        ' SplitColumn 1 with SplitRow 0 freezes column A only, keeping the labels
                        ' in view while scrolling across value columns.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        With Globals.ThisAddIn.Application.ActiveWindow
                            .SplitColumn = 1
                            .SplitRow = 0
                        End With
                        Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try
                ' FreezeHeaderRow runs whenever this box is ticked, even if the section body
                ' failed and its error was swallowed. In that case it works on whatever sheet is
                ' active.
                FreezeHeaderRow()
            End If

            ' Company Features reads the on/off switches of the company plus a few other settings.
            ' It presents them as a Feature/Status list with an AutoFilter.
            If Chk_CompanyFeatures.Checked = True Then

                Try

                    processThread.Show("Loading Company Features Results...Please Wait")

                    Dim StrComp As String = Nothing
                    ' The list has 71 fields, columns A through BS, and the header list below must
                    ' keep the same order. Unlike Company Info, the connection and recordset are
                    ' held in objAdCon and objAdRs, not in locals of this handler.
                    StrComp = "$IndianVat,$IsVATRegdDealer,$IsVATCompositeDealer,$IsAuditWorkingPaperOn,$IsAuditCategoryOn,$IsSecurityOn,$IsAccountingOn,$IsInventoryOn,$IsIntegrated,$IsBillWiseOn,$IsAllBillWiseOn,$IsCostCentresOn,$IsCostCategoryOn,$IsStockCategoryOn,$IsBatchWiseOn,$IsPerishableOn,$IsMultiGodownOn,$IsMultiCurrencyOn,$IsInvoicingOn,$IsRevJrnlOn,$IsRemindersOn,$IsDCNoteOn,$IsRejectionOn,$IsTrackingOn,$IsExciseOn,$IsChqPrintingOn,$DiffActualQty,$UseZeroEntries,$AddlAmount,$IsTallyAuditOn,$IsBudgetsOn,$IsPayrollOn,$IsTDSOn,$IsServiceTaxOn,$IsJobCostingOn,$IsTcsOn,$IsExciseReportsOn,$IsCompositeDealer,$IsBOMOn,$IsSalesOrdersOn,$IsPurcOrdersOn,$IsDiscountsOn,$CNoteAsInvoice,$UsePriceLevels,$IsInterestOn,$IsAdvInterestOn,$PurcAsInvoice,$UseAutoCost,$DNoteAsInvoice,$PLasIncomeExpense,$AllowinMobile,$IsIndentOn,$IsExciseMfgrTraderOn,$IsPayrollStatOn,$IsEntryTaxApplicable,$IsProprietorship,$IsYearWise,$IsMultiAddressOn,$IsEbankingOn,$IsJobWorkOn,$IsMaterialTransferOn,$IsCostTrackingOn,$IsDefPwdPolicyAltered,$IsBankingVchMigrated,$IsBeneficiaryCodeOn,$IsTransferModeOn,$IsBankingforCCOn,$IsImpBankDetailsOn,$IsApprovalOn,$IsDisallowInEduMode,$CompanyNumber"

                    Try
                        If IntPtr.Size = 4 Then
                            objAdCon = CreateObject("ADODB.Connection")
                            objAdCon.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            objAdCon = CreateObject("ADODB.Connection")
                            objAdCon.Open("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        GlobalVariable1.gReSecFld = StrComp
                    Catch ex As Exception

                    End Try

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                    Try
                        objAdRs = CreateObject("ADODB.Recordset")
                        objAdRs.CursorLocation = 3
                        ' The filter text appended here is TCmpName as it stands, not the
                        ' Filter_Cmp built in Company Info. Which rows come back therefore depends
                        ' on what TCmpName holds when the button is pressed.
                        objAdRs.Open("Select " & StrComp & " from  Company " & TCmpName & "", objAdCon, 1, 3)

                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception
                        ' In this failure path HttpReplace is not wrapped in its own Try. If it
                        ' throws, the section's outer Catch swallows the error before the message
                        ' and Exit Sub are reached, and the handler carries on with the later
                        ' sections.
                        HttpReplace()

                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Try
                            objAdCon.Close()
                        Catch
                        End Try
                        Exit Sub
                    End Try


                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                    ' The logging globals are refilled for this section in the same order as in
                    ' Company Info, before the output sheet is added.
                    GFName = "GeneralInfo_CompanyFeatures"
                    Try
                        GetCompanyName()
                    Catch ex As Exception
                    End Try

                    ALgReActualFuncName = "GeneralInfo_CompanyFeatures"
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld

                    Try
                        ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception

                    End Try

                    Try
                        ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception

                    End Try

                    Try
                        ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception

                    End Try

                    ALgReintFld = "General Info"
                    TCAAT_AddTo_Table(1)


                    ' The new sheet becomes CompanyFeaturesEnabled, or CompanyFeaturesEnabled_
                    ' plus the current millisecond when that name is already in use.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "CompanyFeaturesEnabled"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "CompanyFeaturesEnabled_" & Now.Millisecond
                    End Try
                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try

                    ' The QueryTable and Refresh sit directly in the section's outer Try. A
                    ' failure in either skips everything up to that Catch, including the
                    ' connection close and all the formatting.
                    Dim qt As Excel.QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objAdRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                    GlobalVariable1.cDs = New DataSet
                    qt.Refresh()

                    ' The connection is closed only after a successful refresh. objAdCon is then
                    ' set to Nothing so the next section starts from a new connection object.
                    objAdCon.Close()
                    objAdCon = Nothing

                    Try

                        Globals.ThisAddIn.Application.DisplayAlerts = False

                        Globals.ThisAddIn.Application.Cells(1, 1).select
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
                                       :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                       ReplaceFormat:=False)


                        Dim copycolname As String = Nothing
                        ' The used-range address is rewritten to start at row 2, keeping the
                        ' header row out of the Yes/No replacement. With 71 columns and one data
                        ' row, $A$1:$BS$2 becomes $A$2:$BS$2. The text replace only changes a
                        ' range that starts at A1, which is where the QueryTable writes.
                        copycolname = Globals.ThisAddIn.Application.ActiveSheet.usedrange.address
                        copycolname = copycolname.Replace("$A$1", "$A$2")
                        Globals.ThisAddIn.Application.ActiveSheet.Range(copycolname).Select

                        ' These are whole-cell matches: a cell holding exactly 1 or -1 becomes Yes
                        ' and a cell holding exactly 0 becomes No. Values such as 10 or 0.5 are
                        ' left alone. Because xlWhole compares the entire cell, replacing 1 first
                        ' does not touch -1. Every column of the data row takes part.
                        Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                                       :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                       ReplaceFormat:=False)

                        Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                                       :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                       ReplaceFormat:=False)

                        ' After the three passes a switch cell reads either Yes or No. Any other
                        ' value, such as text or a larger number, keeps what the refresh wrote.
                        Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                                       :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                       ReplaceFormat:=False)

                        Globals.ThisAddIn.Application.Cells(1, 1).select
                        ' As in Company Info, the labels are written by column number and must
                        ' follow the StrComp order. They go into row 1, which the Yes/No pass
                        ' above excluded.
                        Globals.ThisAddIn.Application.Cells(1, 1).value = "Is Indian VAT Applicable?"
                        Globals.ThisAddIn.Application.Cells(1, 2).value = "Is VAT Registered Dealer?"
                        Globals.ThisAddIn.Application.Cells(1, 3).value = "Is VAT Composite Dealer?"
                        Globals.ThisAddIn.Application.Cells(1, 4).value = "Is Audit Working Paper On?"
                        Globals.ThisAddIn.Application.Cells(1, 5).value = "Is Audit Category Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 6).value = "Is Security Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 7).value = "Is Accounting Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 8).value = "Is Inventory Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 9).value = "Is Integrated?"
                        Globals.ThisAddIn.Application.Cells(1, 10).value = "Is Bill-wise Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 11).value = "Is all Bill-wise Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 12).value = "Is Cost Centres Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 13).value = "Is Cost Category Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 14).value = "Is Stock Category Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 15).value = "Is Batch-wise Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 16).value = "Is Perishable Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 17).value = "Is Multi-Godown Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 18).value = "Is Multi-Currency Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 19).value = "Is Invoicing Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 20).value = "Is Rev. Journal Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 21).value = "Is Reminders Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 22).value = "Is DC Note Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 23).value = "Is Rejection Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 24).value = "Is Tracking Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 25).value = "Is Excise Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 26).value = "Is Chq. Printing Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 27).value = "Difference in Actual Quantity"
                        Globals.ThisAddIn.Application.Cells(1, 28).value = "Use of Zero Entries"
                        Globals.ThisAddIn.Application.Cells(1, 29).value = "Additional Amount"
                        Globals.ThisAddIn.Application.Cells(1, 30).value = "Is Tally Audit Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 31).value = "Is Budgets Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 32).value = "Is Payroll Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 33).value = "Is TDS Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 34).value = "Is Service Tax Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 35).value = "Is Job Costing Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 36).value = "Is TCS Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 37).value = "Is Excise Reports Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 38).value = "Is Composite Dealer?"
                        Globals.ThisAddIn.Application.Cells(1, 39).value = "Is BOM Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 40).value = "Is Sales Orders Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 41).value = "Is Purchase Orders Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 42).value = "Is Discounts Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 43).value = "Use Credit Note as Invoice?"
                        Globals.ThisAddIn.Application.Cells(1, 44).value = "Use Price Levels"
                        Globals.ThisAddIn.Application.Cells(1, 45).value = "Is Interest Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 46).value = "Is Advance Interest Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 47).value = "Purchase as Invoice"
                        Globals.ThisAddIn.Application.Cells(1, 48).value = "Use Auto Cost"
                        Globals.ThisAddIn.Application.Cells(1, 49).value = "Debt Note as Invoice"
                        Globals.ThisAddIn.Application.Cells(1, 50).value = "PL as Income & Expense"
                        Globals.ThisAddIn.Application.Cells(1, 51).value = "Allow in Mobile"
                        Globals.ThisAddIn.Application.Cells(1, 52).value = "Is Indent Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 53).value = "Is Excise Mfgr.Trader Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 54).value = "Is Payroll Stat. Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 55).value = "Is Entry Tax Applicable"
                        Globals.ThisAddIn.Application.Cells(1, 56).value = "Is Proprietorship?"
                        Globals.ThisAddIn.Application.Cells(1, 57).value = "Is Year-wise?"
                        Globals.ThisAddIn.Application.Cells(1, 58).value = "Is Multi-Address Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 59).value = "Is Ebanking Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 60).value = "Is Job-Work Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 61).value = "Is Material Transfer Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 62).value = "Is Cost Tracking Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 63).value = "Is Default Password Policy Altered?"
                        Globals.ThisAddIn.Application.Cells(1, 64).value = "Is Banking Voucher Migrated?"
                        Globals.ThisAddIn.Application.Cells(1, 65).value = "Is Beneficiary Code Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 66).value = "Is Transfer Mode Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 67).value = "Is Banking for CC Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 68).value = "Is Imp. Bank Details Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 69).value = "Is Approval Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 70).value = "Opening in Educational Mode Disallowed?"
                        Globals.ThisAddIn.Application.Cells(1, 71).value = "Company Number on Disk"

                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        Dim CoFeaturesEndRow As Integer
                        ' The transpose works as in Company Info. For one data row the paste row
                        ' is 3, and after the deletions the 71 fields occupy rows 1–71, with
                        ' labels in column A and Yes/No values in column B.
                        CoFeaturesEndRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select

                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A" & CoFeaturesEndRow).Select
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll _
            , Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False _
            , Transpose:=True)

                        ' Deleting from the bottom upward removes the original header and data
                        ' rows while every remaining index still refers to an unshifted row.
                        For LoopIJ As Integer = CoFeaturesEndRow - 1 To 1 Step -1
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(LoopIJ, 1).Entirerow.delete()
                        Next

                        ' Only column A is frozen. A2 is selected first so the split is placed
                        ' after the first column.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                        With Globals.ThisAddIn.Application.ActiveWindow
                            .SplitColumn = 1
                            .SplitRow = 0
                        End With
                        Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        ' AddToAuditLog1(0) runs only on this section's successful formatting
                        ' path. It is skipped if any earlier step in this Try failed.
                        AddToAuditLog1(0)

                        ' DoubleBuffered is called as an extension method on this form's
                        ' DataGridView1. It comes from the imported ExtensionMethods module.
                        DataGridView1.DoubleBuffered(True)
                        Try
                            ' HormoniseColName and HormoniseWorksheetName share one Try. If the
                            ' first throws, the second is skipped.
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception
                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try
                    Try
                        ' A blank row is inserted above the transposed list to give it headers. '
                        ' Feature', with its leading space, goes over the labels and 'Status' over
                        ' the values, and the row is centred and bold. This step has its own Try,
                        ' so it still runs when the formatting above failed part-way.
                        Globals.ThisAddIn.Application.Rows("1:1").Select
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

                        Globals.ThisAddIn.Application.Range("A1").Select
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = " Feature"

                        Globals.ThisAddIn.Application.Range("B1").Select
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Status"

                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Globals.ThisAddIn.Application.Range("A1").Select
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select
                        ' The AutoFilter on A1 covers the contiguous list under the new header
                        ' row, so the features can be filtered by Yes or No.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try
                FreezeHeaderRow()
            End If

            ' Security Features reads the password-policy settings and two GST switches, and lays
            ' them out the same way as Company Features.
            If Chk_SecurityFeatures.Checked = True Then

                Try

                    processThread.Show("Loading Security Features Results...Please Wait")

                    Dim StrComp As String = Nothing
                    ' The list has 14 fields, columns A through N, and the labels written below
                    ' follow this order.
                    StrComp = "$EnablePwdPolicy,$RestrictPwdReuse,$ResetPwdOnFirstLogin,$AllowPwdReset,$NotifyOfExpiry,$PwdLength,$LettersInPwd,$NumeralsInPwd,$SpclCharsInPwd,$PwdHistory,$PwdExpiry,$ExpiryNotifPeriod,$IsGSTOn,$IsGSTClassifOn"

                    Try
                        If IntPtr.Size = 4 Then
                            objAdCon = CreateObject("ADODB.Connection")
                            objAdCon.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            objAdCon = CreateObject("ADODB.Connection")
                            objAdCon.Open("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' The select list is stored before the recordset opens, so ALgReSecFld
                        ' further down picks up this section's fields.
                        GlobalVariable1.gReSecFld = StrComp
                    Catch ex As Exception

                    End Try

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                    Try
                        ' The recordset goes into the shared objAdRs, replacing whatever the
                        ' Company Features section left there.
                        objAdRs = CreateObject("ADODB.Recordset")
                        objAdRs.CursorLocation = 3
                        ' A failure here shows the message and leaves the handler. Screen updating
                        ' and alerts are turned back on.
                        objAdRs.Open("Select " & StrComp & " from  Company " & TCmpName & "", objAdCon, 1, 3)

                        Try

                            HttpReplace()


                        Catch ex As Exception

                        End Try
                    Catch ex As Exception
                        HttpReplace()

                        EndProgressBar()
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Try
                            objAdCon.Close()
                        Catch
                        End Try
                        Exit Sub
                    End Try

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                    GFName = "GeneralInfo_SecurityFeatures"
                    Try
                        GetCompanyName()
                    Catch ex As Exception
                    End Try

                    ALgReActualFuncName = "GeneralInfo_SecurityFeatures"
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld

                    Try
                        ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception

                    End Try

                    Try
                        ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception

                    End Try

                    Try
                        ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception

                    End Try

                    ALgReintFld = "General Info"
                    TCAAT_AddTo_Table(1)

                    ' The sheet is added after logging, as in the other sections.
                    ' ActivityLogWrkShtName therefore names the sheet that was active before this
                    ' section's sheet.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "SecurityFeaturesEnabled"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "SecurityFeaturesEnabled_" & Now.Millisecond
                    End Try

                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try

                    Try
                    Catch ex As Exception

                    End Try

                    ' As in Company Features, the QueryTable and Refresh sit outside any inner
                    ' Try. A failure goes to this section's outer Catch, which calls
                    ' EndProgressBar and moves on.
                    Dim qt As Excel.QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objAdRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                    GlobalVariable1.cDs = New DataSet
                    qt.Refresh()

                    objAdCon.Close()
                    objAdCon = Nothing


                    Try

                        Globals.ThisAddIn.Application.DisplayAlerts = False

                        Globals.ThisAddIn.Application.Cells(1, 1).select
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
                                       :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                       ReplaceFormat:=False)

                        ' The labels are written before the Yes/No pass, but that pass starts at
                        ' row 2, so the header cells are never matched.
                        Globals.ThisAddIn.Application.Cells(1, 1).value = "Enable Password Policy"
                        Globals.ThisAddIn.Application.Cells(1, 2).value = "Restrict Password Reuse"
                        Globals.ThisAddIn.Application.Cells(1, 3).value = "Reset Password On FirstLogin"
                        Globals.ThisAddIn.Application.Cells(1, 4).value = "Allow Password Reset"
                        Globals.ThisAddIn.Application.Cells(1, 5).value = "Notify On Expiry"
                        Globals.ThisAddIn.Application.Cells(1, 6).value = "Password Length"
                        Globals.ThisAddIn.Application.Cells(1, 7).value = "Letters in Password"
                        Globals.ThisAddIn.Application.Cells(1, 8).value = "Numerals in Password"
                        Globals.ThisAddIn.Application.Cells(1, 9).value = "Special Characters in Password"
                        Globals.ThisAddIn.Application.Cells(1, 10).value = "Password History"
                        Globals.ThisAddIn.Application.Cells(1, 11).value = "Password Expiry"
                        Globals.ThisAddIn.Application.Cells(1, 12).value = "Expiry Notification Period"
                        Globals.ThisAddIn.Application.Cells(1, 13).value = "Is GST Enabled?"
                        Globals.ThisAddIn.Application.Cells(1, 14).value = "Is GST Classification Enabled?"

                        Dim copycolname As String = Nothing
                        ' With one data row over 14 columns the address $A$1:$N$2 becomes
                        ' $A$2:$N$2. Intersected with A:E,M:N it selects A2:E2 and M2:N2.
                        copycolname = Globals.ThisAddIn.Application.ActiveSheet.usedrange.address
                        copycolname = copycolname.Replace("$A$1", "$A$2")
                        ' Only the switch columns A:E and M:N take part in the Yes/No pass, so the
                        ' numeric settings in F:L keep their values.
                        Globals.ThisAddIn.Application.Intersect(Globals.ThisAddIn.Application.ActiveSheet.Range(copycolname), Globals.ThisAddIn.Application.ActiveSheet.Range("A:E,M:N")).Select()

                        ' The whole-cell Yes/No mapping is the same as in Company Features, here
                        ' replacing -1 first; with xlWhole the order makes no difference. A
                        ' password length of 0 in column F lies outside the selection and stays 0.
                        Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                                       :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                       ReplaceFormat:=False)

                        Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                                       :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                       ReplaceFormat:=False)

                        Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                                       :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                       ReplaceFormat:=False)

                        Globals.ThisAddIn.Application.Cells(1, 1).select
                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        Dim SecFeaturesEndRow As Integer
                        ' The paste row is one past the used range, so for one data row the 14
                        ' fields land in rows 1–14 once the original rows are deleted.
                        SecFeaturesEndRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select

                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A" & SecFeaturesEndRow).Select
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll _
            , Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False _
            , Transpose:=True)

                        For LoopIJ As Integer = SecFeaturesEndRow - 1 To 1 Step -1
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(LoopIJ, 1).Entirerow.delete()
                        Next

                        ' Row n holds field n after the transpose. B7:B10 are Numerals in Password
                        ' through Expiry Notification Period on the header list, and B12:B13 hold
                        ' Is GST Enabled? and Is GST Classification Enabled?, counted from Enable
                        ' Password Policy in row 1.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B7:B10").Select
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.Range("B12:B13").Select

                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        Try
                            ' Column B as a whole is then set to left alignment. This runs after
                            ' the right-alignment steps above, so the values in column B end up
                            ' left-aligned.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").select
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                        Catch ex As Exception

                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        With Globals.ThisAddIn.Application.ActiveWindow
                            .SplitColumn = 1
                            .SplitRow = 0
                        End With
                        Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        ' As in Company Features, HormoniseWorksheetName is skipped if
                        ' HormoniseColName throws.
                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception
                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    Catch ex As Exception

                    End Try

                    Try
                        ' The Feature/Status header row is added in the same way as in Company
                        ' Features, followed by an AutoFilter on the list.
                        Globals.ThisAddIn.Application.Rows("1:1").Select
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

                        Globals.ThisAddIn.Application.Range("A1").Select
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = " Feature"

                        Globals.ThisAddIn.Application.Range("B1").Select
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Status"

                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Globals.ThisAddIn.Application.Range("A1").Select
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' A failure caught at this level calls EndProgressBar before the handler moves
                    ' on to the next ticked section.
                    EndProgressBar()
                End Try

                FreezeHeaderRow()
            End If

            If Chk_SysInfo.Checked = True Then
                Try
                    ' System Info and Licence Info are built by their own forms. The instance is
                    ' used only to run its method and is never shown here. Afterwards it is closed
                    ' when its grid has no rows and disposed otherwise.
                    Dim Otl As New Frm_SysInfo()
                    Otl.SysInfo()
                    If Otl.DGV_SysInfo.Rows.Count = 0 Then
                        Otl.Close()
                    Else
                        Otl.Dispose()
                    End If
                Catch ex As Exception

                End Try
                FreezeHeaderRow()
            End If

            If Chk_LicInfo.Checked = True Then
                Try
                    ' This follows the same pattern as System Info. An exception from LicInfo
                    ' skips the Close or Dispose and is swallowed.
                    Dim Otl As New Frm_LicInfo()
                    Otl.LicInfo()
                    If Otl.DGV_LicInfo.Rows.Count = 0 Then
                        Otl.Close()
                    Else
                        Otl.Dispose()
                    End If
                Catch ex As Exception

                End Try
                FreezeHeaderRow()
            End If

            ' Statutory Info reads payment periods, due dates, service-tax registration details
            ' and year and quarter boundaries. It lays them out as a label/value sheet and then
            ' appends a block copied from a second sheet.
            If Chk_StatutoryInfo.Checked = True Then
                Try
                    processThread.Show("Loading Statutory Info Results...Please Wait")
                    Try
                        Dim StrComp As String = Nothing
                        Dim Sql_Statutory_QueryTable As String = Nothing

                        ' The list has 56 fields, most with bracketed aliases. The labels written
                        ' below are placed by column number, so the order here must match them;
                        ' after the transpose the fields fill rows 1–56.
                        StrComp = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

                        ' The source after from is StatCompanyOperations, and unlike the other
                        ' sections no company filter is appended.
                        Sql_Statutory_QueryTable = "StatCompanyOperations"
                        Dim activa As Object = Nothing
                        Dim rs As Object = Nothing

                        ' Unlike the other sections, a failed connection here is reported at once
                        ' and ends the handler. Screen updating and alerts are restored before exiting.
                        Try
                            ' The data source is chosen by process bitness as in the other
                            ' sections. Here the Catch is reached directly by a failed open.
                            If IntPtr.Size = 4 Then
                                activa = CreateObject("ADODB.Connection")
                                activa.Open("DSN=TallyODBC_9000;")
                            ElseIf IntPtr.Size = 8 Then
                                activa = CreateObject("ADODB.Connection")
                                activa.Open("DSN=TallyODBC64_9000;")

                            End If
                        Catch ex As Exception
                            HttpReplace()
                            EndProgressBar()
                            MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Exit Sub

                        End Try

                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try
                        Dim Indx As Integer = 1

                        Try
                            rs = CreateObject("ADODB.Recordset")
                            rs.CursorLocation = 3

                            ' A failure here shows the not-open message, restores screen updating
                            ' and alerts, tries to close the connection and leaves the handler.
                            ' The form stays open and the sections after this one are not run.
                            rs.Open("Select " & StrComp & " from  " & Sql_Statutory_QueryTable & " ", activa, 1, 3)

                            Try
                                HttpReplace()

                            Catch ex As Exception

                            End Try
                        Catch ex As Exception
                            HttpReplace()
                            EndProgressBar()
                            MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Try
                                activa.Close()
                            Catch
                            End Try
                            Exit Sub
                        End Try

                        Try
                            HttpReplace()

                        Catch ex As Exception

                        End Try

                        ' The logging globals are refilled with StatutoryInformation as both
                        ' GFName and the function name, before the sheet is added.
                        GFName = "StatutoryInformation"
                        Try
                            GetCompanyName()
                        Catch ex As Exception

                        End Try

                        ALgReActualFuncName = "StatutoryInformation"
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld

                        Try
                            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                        Catch ex As Exception

                        End Try


                        Try
                            ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex As Exception

                        End Try

                        Try
                            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Catch ex As Exception

                        End Try

                        ALgReintFld = "General Info"
                        TCAAT_AddTo_Table(1)

                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                        Try
                            ' Act_SheetName records the final name of the statutory sheet, either
                            ' StatutoryInfo or its millisecond variant. The paste further down
                            ' returns to this sheet by that name.
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "StatutoryInfo"
                            Act_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "StatutoryInfo_" & Now.Millisecond
                            Act_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        End Try
                        Try
                            Delimiters()
                        Catch ex As Exception

                        End Try

                        ' The QueryTable and Refresh sit inside the Try opened at the start of the
                        ' section body. A failure goes to the Catch there, which calls
                        ' EndProgressBar, and skips the formatting.
                        Dim qt As Excel.QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                        GlobalVariable1.cDs = New DataSet
                        qt.Refresh()

                        activa.Close()
                        activa = Nothing

                        Try

                            Globals.ThisAddIn.Application.DisplayAlerts = False

                            Globals.ThisAddIn.Application.Cells(1, 1).select
                            ' Any $ left in the header row is removed before the labels are
                            ' overwritten by position below.
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                            Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
                                           :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                           ReplaceFormat:=False)
                            ' The labels are placed by column number, matching the 56 fields of
                            ' StrComp in order.
                            Globals.ThisAddIn.Application.Cells(1, 1).value = "Starting From"
                            Globals.ThisAddIn.Application.Cells(1, 2).value = "Books From"
                            Globals.ThisAddIn.Application.Cells(1, 3).value = "VAT Applicable Date"
                            Globals.ThisAddIn.Application.Cells(1, 4).value = "Name"
                            Globals.ThisAddIn.Application.Cells(1, 5).value = "Company Name"
                            Globals.ThisAddIn.Application.Cells(1, 6).value = "Address"
                            Globals.ThisAddIn.Application.Cells(1, 7).value = "EMail"
                            Globals.ThisAddIn.Application.Cells(1, 8).value = "State Name"
                            Globals.ThisAddIn.Application.Cells(1, 9).value = "PIN"
                            Globals.ThisAddIn.Application.Cells(1, 10).value = "Phone No"
                            Globals.ThisAddIn.Application.Cells(1, 11).value = "Country"
                            Globals.ThisAddIn.Application.Cells(1, 12).value = "VAT Paymentt Period"
                            Globals.ThisAddIn.Application.Cells(1, 13).value = "CST Paymentt Period"
                            Globals.ThisAddIn.Application.Cells(1, 14).value = "Service Tax Payment Period"
                            Globals.ThisAddIn.Application.Cells(1, 15).value = "TDS Payment Period"
                            Globals.ThisAddIn.Application.Cells(1, 16).value = "TCS Payment Period"
                            Globals.ThisAddIn.Application.Cells(1, 17).value = "Provident Fund  Payment Period"
                            Globals.ThisAddIn.Application.Cells(1, 18).value = "Prof. Tax Payment Period"
                            Globals.ThisAddIn.Application.Cells(1, 19).value = "ESI Payment Period"
                            Globals.ThisAddIn.Application.Cells(1, 20).value = "Service Tax Reg. No."
                            Globals.ThisAddIn.Application.Cells(1, 21).value = "Service Tax Assessee Code"
                            Globals.ThisAddIn.Application.Cells(1, 22).value = "Service Tax Entity Type"
                            Globals.ThisAddIn.Application.Cells(1, 23).value = "Service Tax Major Service"
                            Globals.ThisAddIn.Application.Cells(1, 24).value = "Service Tax Division Code"
                            Globals.ThisAddIn.Application.Cells(1, 25).value = "Service Tax Division Name"
                            Globals.ThisAddIn.Application.Cells(1, 26).value = "Service Tax Range Code"
                            Globals.ThisAddIn.Application.Cells(1, 27).value = "Service Tax Range Name"
                            Globals.ThisAddIn.Application.Cells(1, 28).value = "Service Tax Commrt. Code"
                            Globals.ThisAddIn.Application.Cells(1, 29).value = "Service Tax Commrt. Name"
                            Globals.ThisAddIn.Application.Cells(1, 30).value = "Service Tax Premises Code No."
                            Globals.ThisAddIn.Application.Cells(1, 31).value = "VAT Dealer Type"
                            Globals.ThisAddIn.Application.Cells(1, 32).value = "Connect Name"
                            Globals.ThisAddIn.Application.Cells(1, 33).value = "Mobile Numbers"
                            Globals.ThisAddIn.Application.Cells(1, 34).value = "Company Number in Tally"
                            Globals.ThisAddIn.Application.Cells(1, 35).value = "Statutory Version of Tally"
                            Globals.ThisAddIn.Application.Cells(1, 36).value = "VAT Payment Due Date"
                            Globals.ThisAddIn.Application.Cells(1, 37).value = "CST Paymentt Due Date"
                            Globals.ThisAddIn.Application.Cells(1, 38).value = "ST Payment Due Date"
                            Globals.ThisAddIn.Application.Cells(1, 39).value = "TDS Payment Due Date"
                            Globals.ThisAddIn.Application.Cells(1, 40).value = "TCS Payment Due Date"
                            Globals.ThisAddIn.Application.Cells(1, 41).value = "PF Payment Due Date"
                            Globals.ThisAddIn.Application.Cells(1, 42).value = "Prof. Tax Payment Due Date"
                            Globals.ThisAddIn.Application.Cells(1, 43).value = "ESI Payment Due Date"
                            Globals.ThisAddIn.Application.Cells(1, 44).value = "DataBase Name in Tally"
                            Globals.ThisAddIn.Application.Cells(1, 45).value = "This Year Begin Date"
                            Globals.ThisAddIn.Application.Cells(1, 46).value = "This Year End Date"
                            Globals.ThisAddIn.Application.Cells(1, 47).value = "Previous Year Begin Date"
                            Globals.ThisAddIn.Application.Cells(1, 48).value = "Previous Year End Date"
                            Globals.ThisAddIn.Application.Cells(1, 49).value = "This Quarter Begin Date"
                            Globals.ThisAddIn.Application.Cells(1, 50).value = "This Quarter End Date"
                            Globals.ThisAddIn.Application.Cells(1, 51).value = "Previous Quarter Begin Date"
                            Globals.ThisAddIn.Application.Cells(1, 52).value = "Previous Quarter End Date"
                            Globals.ThisAddIn.Application.Cells(1, 53).value = "Name"
                            Globals.ThisAddIn.Application.Cells(1, 54).value = "Address1"
                            Globals.ThisAddIn.Application.Cells(1, 55).value = "Address2"
                            Globals.ThisAddIn.Application.Cells(1, 56).value = "Address3"

                            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                            Dim StatutoryInfo As Integer
                            ' The paste row is one past the used range: 3 for one data row. After
                            ' the deletions rows 1–56 hold the transposed fields and row 57 is the
                            ' first free row.
                            StatutoryInfo = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select

                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                            Globals.ThisAddIn.Application.Selection.Copy()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A" & StatutoryInfo).Select
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll _
                , Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False _
                , Transpose:=True)

                            ' Indx runs from the last original row back to 1, removing the header
                            ' and data rows so the transposed block starts at row 1.
                            For Indx = StatutoryInfo - 1 To 1 Step -1
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(Indx, 1).Entirerow.delete()
                            Next

                            Try
                                ' After the transpose, row n holds field n. The rows right-aligned
                                ' here are 1–3 (the start and applicable dates), 9 (PIN), and 24,
                                ' 26 and 28 (service tax division, range and commissionerate
                                ' codes). Rows 33–45 and 46–53 follow. These row numbers depend on
                                ' the field order in StrComp.
                                Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select

                                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                                Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select

                                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                                Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select

                                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                                Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select

                                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                                Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select

                                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                                Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B45").Select

                                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                                Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select

                                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                            Catch ex As Exception

                            End Try

                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                            With Globals.ThisAddIn.Application.ActiveWindow
                                .SplitColumn = 1
                                .SplitRow = 0
                            End With
                            Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                            Try
                                ' Regn_Config_Info_Gen runs with its errors ignored. The block
                                ' below relies on a sheet named by Act_SheetName_Dup existing
                                ' afterwards.
                                Regn_Config_Info_Gen()
                            Catch ex As Exception
                            End Try

                            Try
                                ' A1:B17 of the Act_SheetName_Dup sheet is copied to A58 of the
                                ' statutory sheet. This leaves row 57 blank under the 56
                                ' transposed fields. Any error, such as that sheet not existing,
                                ' skips the rest of this block silently.
                                Globals.ThisAddIn.Application.Sheets(Act_SheetName_Dup).Select
                                Globals.ThisAddIn.Application.Range("A1:B17").Select
                                Globals.ThisAddIn.Application.Selection.Copy()
                                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Act_SheetName).Select
                                Globals.ThisAddIn.Application.Range("A58").Select
                                Globals.ThisAddIn.Application.ActiveSheet.Paste

                                Globals.ThisAddIn.Application.Range("B1").Select

                                Globals.ThisAddIn.Application.Sheets(Act_SheetName_Dup).Select
                                Globals.ThisAddIn.Application.Application.CutCopyMode = False
                                Globals.ThisAddIn.Application.DisplayAlerts = False
                                ' CutCopyMode is cleared and alerts are off, so the sheet selected
                                ' just above is deleted without a confirmation prompt. The
                                ' statutory sheet is then made active again.
                                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                                Globals.ThisAddIn.Application.Sheets(Act_SheetName).Select
                            Catch ex As Exception
                            End Try

                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                            ' Alerts are turned back on here mid-run. The Sheet1 cleanup below
                            ' turns them off again before deleting anything.
                            Globals.ThisAddIn.Application.DisplayAlerts = True

                        Catch ex As Exception
                            EndProgressBar()
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                        End Try
                    Catch ex As Exception
                        EndProgressBar()
                    End Try
                Catch ex As Exception

                End Try
                ' As with the other sections, FreezeHeaderRow runs whenever this box is ticked,
                ' whichever sheet is active at that point.
                FreezeHeaderRow()

            End If

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Sheet1 is deleted only when CountA finds no filled cell in its used range. If no
                ' sheet has that name, or deleting it would leave the workbook with no visible
                ' sheet, the error is swallowed and the workbook is left as it is.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.Sheets("Sheet1").UsedRange) = 0 Then
                    Globals.ThisAddIn.Application.Sheets("Sheet1").Delete()
                End If
            Catch ex As Exception

            End Try

            Try
                ' Sheet1 being the active sheet is taken to mean nothing was produced, so neither
                ' the index sheet nor the success message follows. Example: if every ticked
                ' section failed before adding a sheet and Sheet1 has content, Sheet1 is still
                ' active and both are skipped.
                ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                If ShtName = "Sheet1" Then
                Else
                    ' IndexSheet runs once, after all sections, so it sees every sheet this run
                    ' created.
                    If Chk_IndexSheet.Checked = True Then
                        IndexSheet()
                    End If
                End If
            Catch ex As Exception

            End Try

            Try
                If ShtName = "Sheet1" Then
                Else
                    ' The success message covers five of the six section boxes. A run with only
                    ' Statutory Info ticked gets no message here but still closes at the end.
                    If Chk_CompanyInfo.Checked = True Or Chk_CompanyFeatures.Checked = True Or Chk_SecurityFeatures.Checked = True Or Chk_LicInfo.Checked = True Or Chk_SysInfo.Checked = True Then
                        MessageBox.Show("Successfully Imported the General Info Details", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' The form is closed right after the message. The final lines below call
                        ' Close and restore the application flags again.
                        Close()
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                    End If

                End If
            Catch ex As Exception

            End Try


        Catch ex As Exception

        End Try

        ' This final cleanup is reached after every run unless an early Exit Sub fired.
        ' EndProgressBar is called, the form is closed, and the alerts and screen updating
        ' switched off at the start are switched back on.
        EndProgressBar()
        Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub


End Class
