' Reads one company's feature settings from Tally over ODBC and turns them into a two-column
' Feature/Status list on a new Excel sheet. Control moves in one line: open a connection that
' matches the process bitness, run one SELECT, pull the recordset into a new sheet through a
' QueryTable, map the flag values to Yes/No, write captions, transpose, then add a header row and
' a filter. The shared fields gReSecFld, GFName, TCmpName and cDs are read or set along the way.
' HttpReplace is called between the steps. The captions are matched to the selected fields only by
' column position.
Imports System.Data
Imports System.Math
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports System.IntPtr
Imports System.ComponentModel

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

#Region "General Info"

#Region "CompanyFeatures"
    ''' <summary>
    ''' Reads the feature flags of the company from Tally into a new sheet. It converts them to
    ''' Yes/No, transposes them into a Feature/Status list, then formats, filters and logs the
    ''' result. Every failure after the rows are read is swallowed, so the sheet may be left
    ''' part-formatted.
    ''' </summary>
    Public Sub CompanyFeatures()
        ' The outer Try catches any exception that the inner blocks do not handle, so the method
        ' always returns quietly and never rethrows.
        Try
            WINCER_PF.processThread.Show("Loading Company Features Results...Please Wait")
            Dim CompanyFeaturesList As String
            CompanyFeaturesList = Nothing

            CompanyFeaturesList = "$IndianVat,$IsVATRegdDealer,$IsVATCompositeDealer,$IsAuditWorkingPaperOn,$IsAuditCategoryOn,$IsSecurityOn,$IsAccountingOn,$IsInventoryOn," _
                                & "$IsIntegrated,$IsBillWiseOn,$IsAllBillWiseOn,$IsCostCentresOn,$IsCostCategoryOn,$IsStockCategoryOn,$IsBatchWiseOn,$IsPerishableOn," _
                                & "$IsMultiGodownOn,$IsMultiCurrencyOn,$IsInvoicingOn,$IsRevJrnlOn,$IsRemindersOn,$IsDCNoteOn,$IsRejectionOn,$IsTrackingOn,$IsExciseOn," _
                                & "$IsChqPrintingOn,$DiffActualQty,$UseZeroEntries,$AddlAmount,$IsTallyAuditOn,$IsBudgetsOn,$IsPayrollOn,$IsTDSOn,$IsServiceTaxOn,$IsJobCostingOn," _
                                & "$IsTcsOn,$IsExciseReportsOn,$IsCompositeDealer,$IsBOMOn,$IsSalesOrdersOn,$IsPurcOrdersOn,$IsDiscountsOn,$CNoteAsInvoice,$UsePriceLevels,$IsInterestOn," _
                                & "$IsAdvInterestOn,$PurcAsInvoice,$UseAutoCost,$DNoteAsInvoice,$PLasIncomeExpense,$AllowinMobile," _
                                & "$IsIndentOn,$IsExciseMfgrTraderOn," _
                                & "$IsPayrollStatOn,$IsEntryTaxApplicable," _
                                & "$IsProprietorship,$IsYearWise,$IsMultiAddressOn,$IsEbankingOn,$IsJobWorkOn," _
                                & "$IsMaterialTransferOn,$IsCostTrackingOn,$IsDefPwdPolicyAltered,$IsBankingVchMigrated,$IsBeneficiaryCodeOn,$IsTransferModeOn,$IsBankingforCCOn,$IsImpBankDetailsOn,$IsApprovalOn,$IsDisallowInEduMode,$CompanyNumber"
            ' Both objects are typed as Object, so every ADO member call on them is bound at run
            ' time.
            Dim cn As Object = Nothing
            Dim cRs As Object = Nothing
            Try
                If IntPtr.Size = 4 Then
                    ' 32-bit process

                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then
                    ' 64-bit process
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
            End Try
            Try
                ' The field list is stored in the shared gReSecFld before the first HttpReplace
                ' call, so the value is already set whenever HttpReplace runs.
                gReSecFld = CompanyFeaturesList
            Catch ex As Exception
            End Try
            Try
                Call HttpReplace()
            Catch ex As Exception
            End Try
            Try
                cRs = CreateObject("ADODB.Recordset")
                cRs.CursorLocation = 3  ' adUseClient 
                With cRs
                    ' Cursor type 1 is adOpenKeyset and lock type 3 is adLockOptimistic. TCmpName
                    ' is joined straight after "Company " to finish the query text.
                    .Open("Select " & CompanyFeaturesList & " from  Company " & TCmpName & "", cn, 1, 3)
                End With
                Try
                    Call HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Any failure to open the recordset is reported as Tally not being open. The
                ' connection is closed, the progress display is ended and screen updating is
                ' turned back on before the early exit.
                Call HttpReplace()
                Try
                    If cn IsNot Nothing Then cn.Close()
                Catch
                End Try
                cn = Nothing
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try

            ' GFName keeps this value while AddToAuditLog1 and the Harmonise calls run further
            ' down.
            GFName = "GeneralInfo_CompanyFeatures"

            ' Sheets.Add makes the new sheet active, so every later ActiveSheet reference points
            ' at it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Excel refuses a sheet name already in the workbook, so the fallback adds the
                ' current millisecond (0–999), for example Mst_CompanyFeaturesEnabled_457, which
                ' is 30 characters and under Excel's 31-character limit. If that name is also
                ' taken, the outer Catch swallows the error.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_CompanyFeaturesEnabled"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_CompanyFeaturesEnabled" & "_" & Now.Millisecond
            End Try
            Try
                Call Delimiters()
            Catch ex As Exception
            End Try
            'Put Company Features Result into Spreadsheet
            With CType(Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=cRs, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1")), Microsoft.Office.Interop.Excel.QueryTable)
                ' cDs is replaced with an empty DataSet. Nothing else in this method uses it.
                cDs = New DataSet()
                Try
                    ' Refresh writes the recordset into the sheet from A1, with field names in row
                    ' 1 and values below.
                    .Refresh()
                Catch ex As Exception
                    Call EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Finally
                    ' Finally also runs when the Catch above exits early, so the recordset and the
                    ' connection are closed on both paths. After this the data exists only on the
                    ' sheet.
                    cRs.Close()
                    cn.Close()
                    cn = Nothing
                End Try

            End With

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' The selection runs from A1 to the last filled cell of row 1, the header row. The
                ' xlPart replace then strips every "$" from the returned field names.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Dim CompanyFeaturesSelection As String
                ' UsedRange gives an address such as "$A$1:$BS$2" for 71 columns (BS is column
                ' 52+19=71). Changing the start to $A$2 gives "$A$2:$BS$2", which keeps the value
                ' replacements off the header. This works only when the used range starts at A1.
                CompanyFeaturesSelection = Globals.ThisAddIn.Application.ActiveSheet.usedrange.address
                CompanyFeaturesSelection = CompanyFeaturesSelection.Replace("$A$1", "$A$2")
                Globals.ThisAddIn.Application.ActiveSheet.Range(CompanyFeaturesSelection).Select()
                ' With xlWhole, only cells that equal exactly 1 or -1 become Yes and only 0
                ' becomes No. A company number such as 10 or any other value is left as it is, so
                ' the order of these three replaces does not change the result.
                Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                ' Each caption overwrites header cell n, so caption n must describe the nth field
                ' in the SELECT list. For example, column 27 is DiffActualQty and column 71 is
                ' CompanyNumber.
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

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Dim NumOfRows As Integer
                ' With a header row and one data row the used range has 2 rows, so NumOfRows is 3.
                ' That is the first empty row, where the transposed copy is pasted.
                NumOfRows = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The block grows down from A1 and then to the right, and each step stops at the
                ' first blank cell. A blank cell in column A or row 1 would therefore cut the
                ' copied area short.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & NumOfRows & "").Select()
                ' Transpose turns the 2×71 block into 71×2 starting at A3: captions in column A
                ' and Yes/No values in column B, in rows 3 to 73.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' The rows are deleted from NumOfRows−1 down to 1 (for example row 2, then row 1).
                ' Going bottom-up means each index still points at an original row, and the
                ' transposed block moves up to start at A1.
                For i As Integer = (NumOfRows - 1) To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' The split after column 1, with no split rows, plus FreezePanes keeps the feature
                ' names in column A visible while scrolling sideways.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' The audit entry is written only if every step above succeeded. An error earlier
                ' in this Try jumps to its Catch and skips the logging, the harmonising and the
                ' reselect.
                Call AddToAuditLog1(0)
                Call ExtensionMethods.ExtensionMethods.DoubleBuffered(DGV_DataGridView1, True)
                Try
                    'Change Column Name to Proper
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            ' This block has its own Try, so the header row is still inserted even when the
            ' reshaping above failed part way. Inserting at row 1 pushes the Feature/Status list
            ' down by one row.
            Try
                'Insert 1st Row
                Globals.ThisAddIn.Application.Rows("1:1").Select
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlDown, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

                'First Column Name
                Globals.ThisAddIn.Application.Range("A1").Select
                ' The caption starts with a space, so the cell holds " Feature" rather than
                ' "Feature".
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = " Feature"

                'Second Column Name
                Globals.ThisAddIn.Application.Range("B1").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Status"

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.Range("A1").Select

            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter with no arguments switches filter drop-downs on for the region around
                ' A1, or off if that region already has them.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try

        Catch ex As Exception

        End Try

    End Sub
#End Region

#End Region

End Class
