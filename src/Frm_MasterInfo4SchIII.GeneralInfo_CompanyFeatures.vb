' Exports one company's feature settings from an ODBC data source into a new Excel worksheet as a
' two-column Feature/Status table. A single SELECT on the Company table returns one row of 71 flag
' fields, and an Excel QueryTable writes that row under a header row. The method then rewrites the
' numeric flags as Yes/No and replaces the raw field names with readable labels. It transposes the
' block, deletes the original rows and adds headers and a filter. Before the sheet is built,
' shared activity-log fields are filled in for TCAAT_AddTo_Table(1), and after it is built the
' method calls AddToAuditLog1.
Option Strict Off
Option Explicit On
Imports Microsoft.Office.Interop
Imports WINCER_PF
Imports WINCER_GRD
Imports T_CAAT.ExtensionMethods


Partial Public Class Frm_MasterInfo4SchIII
	Inherits System.Windows.Forms.Form

	Public Sub GeneralInfo_CompanyFeatures()
		Dim cmdexcel As Object
		Dim rs As Object
		Dim appVoucher As Excel.QueryTable
		Dim ExportQuery As String
		Dim count As Integer
		Dim FRange, dr As Object
		Dim rng As Integer

		' The outer handler ends the progress display and shows any error below that is not
		' handled by an inner handler.
		Try
			' The outer Catch and the connection-failure branch both call EndProgressBar to end
			' this progress display before showing their message.
			processThread.Show("Loading Company Features Results...Please Wait")

			' The field order here sets the column order of the query result, so it must match the
			' 71 labels written later into row 1, column for column. Adding, removing or
			' reordering a field here without the same change to the labels would put every later
			' label against the wrong value.
			ExportQuery = "$IndianVat,$IsVATRegdDealer,$IsVATCompositeDealer,$IsAuditWorkingPaperOn,$IsAuditCategoryOn,$IsSecurityOn,$IsAccountingOn,$IsInventoryOn,$IsIntegrated,$IsBillWiseOn,$IsAllBillWiseOn,$IsCostCentresOn,$IsCostCategoryOn,$IsStockCategoryOn,$IsBatchWiseOn,$IsPerishableOn,$IsMultiGodownOn,$IsMultiCurrencyOn,$IsInvoicingOn,$IsRevJrnlOn,$IsRemindersOn,$IsDCNoteOn,$IsRejectionOn,$IsTrackingOn,$IsExciseOn,$IsChqPrintingOn,$DiffActualQty,$UseZeroEntries,$AddlAmount,$IsTallyAuditOn,$IsBudgetsOn,$IsPayrollOn,$IsTDSOn,$IsServiceTaxOn,$IsJobCostingOn,$IsTcsOn,$IsExciseReportsOn,$IsCompositeDealer,$IsBOMOn,$IsSalesOrdersOn,$IsPurcOrdersOn,$IsDiscountsOn,$CNoteAsInvoice,$UsePriceLevels,$IsInterestOn,$IsAdvInterestOn,$PurcAsInvoice,$UseAutoCost,$DNoteAsInvoice,$PLasIncomeExpense,$AllowinMobile,$IsIndentOn,$IsExciseMfgrTraderOn,$IsPayrollStatOn,$IsEntryTaxApplicable,$IsProprietorship,$IsYearWise,$IsMultiAddressOn,$IsEbankingOn,$IsJobWorkOn,$IsMaterialTransferOn,$IsCostTrackingOn,$IsDefPwdPolicyAltered,$IsBankingVchMigrated,$IsBeneficiaryCodeOn,$IsTransferModeOn,$IsBankingforCCOn,$IsImpBankDetailsOn,$IsApprovalOn,$IsDisallowInEduMode,$CompanyNumber"

			'TCONNECTION(GERP STARTS>>>>

			Try
				' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. ODBC data sources
				' are registered separately for each bitness, so the DSN name is chosen to match
				' the running process. If the Open fails, the error is ignored here and shows up
				' at the recordset open below.
				If IntPtr.Size = 4 Then
					cmdexcel = CreateObject("ADODB.Connection")
					cmdexcel.Open("DSN=TallyODBC_9000;")
				ElseIf IntPtr.Size = 8 Then
					cmdexcel = CreateObject("ADODB.Connection")
					cmdexcel.Open("DSN=TallyODBC64_9000;")
				End If
			Catch ex As Exception

			End Try

			Try
				gReSecFld = ExportQuery
			Catch ex As Exception

			End Try

			Try
				HttpReplace()
			Catch ex As Exception

			End Try

			Try
				'TCONNECTION(GERP ENDS)

				rs = CreateObject("ADODB.Recordset")
				' 3 is the ADO client-side cursor, which holds all fetched rows in the recordset
				' for the QueryTable to read.
				rs.CursorLocation = 3

				' Open arguments 1 and 3 are the ADO keyset cursor and optimistic locking.
				' TCmpName is appended straight after the table name.
				rs.Open("Select " & ExportQuery & " from  Company " & TCmpName & "", cmdexcel, 1, 3)

				Try
					HttpReplace()
				Catch ex As Exception

				End Try
			Catch ex As Exception
				' Any failure to open the recordset is treated as the data source being
				' unavailable. The method cleans up, turns screen updating back on, shows a notice
				' and returns before any worksheet or log work is done.
				HttpReplace()
				EndProgressBar()

				Try
					cmdexcel.Close()
				Catch ex2 As Exception

				End Try
				cmdexcel = Nothing

				Globals.ThisAddIn.Application.ScreenUpdating = True
				MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
				Exit Sub
			End Try

			Try
				HttpReplace()
			Catch ex As Exception

			End Try

			' These shared names and log fields are set before TCAAT_AddTo_Table(1), so that call
			' sees the values for this run.
			GFName = "GeneralInfo_CompanyFeatures"

			Try
				GetCompanyName()
			Catch ex As Exception

			End Try

			ALgReActualFuncName = "GeneralInfo_CompanyFeatures"
			ALgReFirstFld = gReFirstFld
			ALgReSecFld = gReSecFld

			Try
				' Each workbook and sheet lookup is guarded on its own. If there is no active
				' workbook, the matching log field keeps whatever value it had before.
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

			TCAAT_AddTo_Table(1)

			' Sheets.Add makes the new sheet active, and every later ActiveSheet reference relies
			' on that.
			Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

			Try
				Globals.ThisAddIn.Application.ActiveSheet.Name = "CompanyFeaturesEnabled"
			Catch ex As Exception
				' Sheet names must be unique in a workbook, so a taken name throws. The retry adds
				' the current millisecond (0–999), giving names such as
				' CompanyFeaturesEnabled_482.
				Globals.ThisAddIn.Application.ActiveSheet.Name = "CompanyFeaturesEnabled" & "_" & Now.Millisecond
			End Try

			Try
				Delimiters()
			Catch ex As Exception

			End Try

			Try
				' The QueryTable writes the recordset's field names into row 1 and the single data
				' row into row 2, starting at A1.
				appVoucher = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index). _
				  QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

				cDs = New DataSet
				' Refresh pulls the records onto the sheet. The Finally block closes the
				' connection whether the refresh succeeds or not, and a refresh error still passes
				' up to the outer handler.
				appVoucher.Refresh()
			Finally
				cmdexcel.Close()
				cmdexcel = Nothing
			End Try

			' Any error in this formatting block is ignored, so the sheet can be left
			' half-formatted while the header and filter steps below still run.
			Try
				Globals.ThisAddIn.Application.DisplayAlerts = False

				Globals.ThisAddIn.Application.Cells(1, 1).select

				' The range runs from A1 to the last filled cell on the right, which is just the
				' header row. The raw field names start with "$", and partial matching strips that
				' sign from each name.
				FRange = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
				FRange.Select()

				'FReplace -$s
				Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
				'________________________________________________________

				'The starting Cell Address is Changed

				Dim FRngstr As String

				FRngstr = Globals.ThisAddIn.Application.ActiveSheet.usedrange.address

				' The used range is for example "$A$1:$BS$2". Moving its start to A2 gives
				' "$A$2:$BS$2", so the Yes/No replacements below touch only data cells and leave
				' the header row alone.
				FRngstr = FRngstr.Replace("$A$1", "$A$2")
				FRange = Globals.ThisAddIn.Application.ActiveSheet.Range(FRngstr)

				FRange.Select()

				'__________________________________________

				'Boolean Condition for Yes
				Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
				' Whole-cell matching means only cells that are exactly 1, -1 or 0 change. A value
				' such as 10 is left as it is. Both 1 and -1 count as true.
				Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
				Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
				'_______________________________

				Globals.ThisAddIn.Application.Cells(1, 1).select
				' These labels overwrite the cleaned field names, in the same order as the query's
				' fields.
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
				'Bold Header
				Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

				Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

				' rng is the first empty row below the data. With one header row and one data row
				' the used range has 2 rows, so rng is 3.
				rng = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

				Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

				' Extending down from A1 and then right selects the header and data block, for
				' example A1:BS2.
				dr = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown))
				dr.Select()

				FRange = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
				FRange.Select()
				Globals.ThisAddIn.Application.Selection.Copy()

				Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rng & "").Select()
				' Pasting with Transpose at A3 turns the 2×71 block into 71 rows by 2 columns:
				' labels in column A and Yes/No values in column B.
				Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

				' The original rows are deleted from the bottom up (row 2, then row 1) so the row
				' numbers still to be deleted do not shift. The transposed block then moves up to
				' start at A1.
				For count = (rng - 1) To 1 Step -1
					Globals.ThisAddIn.Application.ActiveSheet.Cells(count, 1).Entirerow.delete()
				Next count

				Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
				'Freeze Pane
				With Globals.ThisAddIn.Application.ActiveWindow
					' With SplitColumn 1 and SplitRow 0, freezing keeps the label column visible
					' when scrolling sideways.
					.SplitColumn = 1
					.SplitRow = 0
				End With

				Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

				Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
				' The audit-log call comes after the sheet is built and before the names are
				' harmonised.
				GlobalVariable1.AddToAuditLog1(0)

				Me.DataGridView1.DoubleBuffered(True)

				Try
					HormoniseColName()
					HormoniseWorksheetName()
				Catch ex As Exception

				End Try

				Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

			Catch ex As Exception

			End Try

			'First Row Header
			Try
				Globals.ThisAddIn.Application.Rows.Item("1:1").Select()
				' Inserting above row 1 pushes the transposed block down one row, leaving row 1
				' free for the Feature and Status headers.
				Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
				Globals.ThisAddIn.Application.Range("A1").Select()
				' The leading space in " Feature" is written into the cell as part of the header
				' text.
				Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = " Feature"
				Globals.ThisAddIn.Application.Range("B1").Select()
				Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Status"
				Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
				Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
				Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
				Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
				Globals.ThisAddIn.Application.Range("A1").Select()
			Catch ex As Exception

			End Try

			Try
				Globals.ThisAddIn.Application.Range("A1").Select()
				' AutoFilter on A1 applies to the contiguous region around it, which is the new
				' header row plus all feature rows.
				Globals.ThisAddIn.Application.Selection.AutoFilter()
			Catch ex As Exception

			End Try

		Catch ex As Exception
			' The outer handler only sees errors that no inner handler catches, such as a failed
			' Sheets.Add, a failed refresh or a failed audit-log call.
			EndProgressBar()
			MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
		End Try
	End Sub
End Class
