' Pulls every ledger master from an ODBC data source into a new Excel worksheet and then formats
' that sheet. The single method opens an ADODB connection whose DSN is chosen by process bitness,
' runs a SELECT over 48 aliased ledger fields, and places the recordset on a new sheet through a
' QueryTable. The recordset and connection are closed once the refresh is done. It then rewrites
' the header row and aligns and number-formats columns by letter. After that it fills the
' GrandParent column by VLOOKUP against the sheet LM_GrandParent leaves active, deletes that
' sheet, turns 0/1 flags into No/Yes and drops column AJ. Every column letter assumes the query's
' field order, so the query, the header list and the letter references must change together.
Imports Microsoft.Office.Interop
Imports WINCA
Imports System.Management
Imports System.Windows
Imports System.Windows.Forms.Application
Imports System.Security.Cryptography
Imports System.Web
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.CompilerServices
Imports System.Runtime.CompilerServices.RuntimeHelpers
Imports System.Data.OleDb
Imports System.Threading.Thread
Imports Microsoft.Office.Core
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports System.Data.SqlClient

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works through the active workbook, active sheet and current selection rather than held
    ''' object references, so each step acts on whatever the previous step left active. LMSheetName
    ''' is what lets the method get back to its own sheet after another sheet becomes active.
    ''' </summary>
    Public Sub LM_AllLedgerMasters()
        Dim LMSheetName As String = Nothing
        Dim LMAddSubTotalRowNum As Integer = 0
        ' Screen updating and alerts are switched off before the many Select calls below. Each
        ' early exit sets ScreenUpdating back to True before showing its message.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim xmSQL As String
        Dim ExtractedTableName As String
        Dim xmlstring As String
        Dim MyXL As Excel.QueryTable
        Dim OLEDBConTally As Object
        Dim OLEDBCmd As Object
        Dim RazorOutput As Integer

        Try
            Try

                xmSQL = Nothing
                ExtractedTableName = Nothing
                xmlstring = Nothing

                ' Each $-prefixed field gets a bracketed alias. The 48 aliases follow the same
                ' order as the headers written to columns 1 to 48 later, so column 6 is
                ' OpeningBalance and column 36 is IsGSTApplicable. Adding or moving a field shifts
                ' every column letter used further down.
                xmSQL = "$Name As [LedgerName], $_FirstAlias As [FirstAlias], $Parent As [Parent], $_GrantParent As [GrantParent], $_PrimaryGroup As [PrimaryGroup], $OpeningBalance As [OpeningBalance], $_ClosingBalance As [ClosingBalance], $MailingName As [MailingName], $ADDRESS As [Address], $COUNTRYNAME As [CountryName], $PinCode As [PinCode], $IseBankingEnabled As [eBankingEnabled], $BankAccHolderName As [BankAccHolderName], $BankDetails As [BankDetails], $IsBillWiseOn As [BillWiseOn], $IsInterestOn As [InterestOn], $InterestOnBillwise As [InterestOnBillwise], $OverrideInterest As [OverrideInterest], $OverRideCreditLimit As [OverRideCreditLimit], $IsCreditDaysChkOn As [CreditDaysChkOn], $BillCreditPeriod As [BillCreditPeriod], $CreditLimit As [CreditLimit], $IncomeTaxNumber As [PANNumber], $PANStatus As [PANStatus], $NameonPan As [NameonPAN], $PANApplicableFrom As [PANApplicableFrom], $IsTDSApplicable As [TDSApplicable], $DeducteeType As [DeducteeType], $TDSDeducteeTypeMST As [TDSDeducteeTypeMST], $TDSRateName As [TDSRateName], $DeducteeReference As [DeducteeRef], $TDSDeducteeType As [TDSDeducteeType], $IsTCSApplicable As [TCSApplicable], $GSTApplicable As [GSTApplicable], $GSTType As [GSTType], $IsGSTApplicable As [IsGSTApplicable], $GSTRegistrationType As [GSTRegistrationType], $PartyGSTIN As [PartyGSTIN], $GSTTypeofSupply As [GSTTypeofSupply], $LedStateName As [StateName], $_HSNDescription As [HSNDescription], $_HSNCode As [HSNCode], $_IntegratedTax As [IGST], $_CentralTax As [CGST], $_StateTax As [SGST], $_Cess As [Cess], $VATApplicable As [VATApplicable], $VATDealerType As [VATDealerType]"
                ' This is the table name in the FROM clause, giving "Select $Name As [LedgerName],
                ' ... From Ledger".
                xmlstring = "Ledger"
                ' Each path out of the extraction below, successful or not, calls EndProgressBar
                ' after this Show.
                WINCER_PF.processThread.Show("Extracting All Ledger Masters details...Please Wait")
                OLEDBConTally = Nothing
                OLEDBCmd = Nothing
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' picked matches the bitness of the Excel process hosting the add-in. An ODBC
                    ' driver of the other bitness cannot be loaded in that process.
                    If IntPtr.Size = 4 Then
                        OLEDBConTally = CreateObject("ADODB.Connection")
                        OLEDBConTally.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        OLEDBConTally = CreateObject("ADODB.Connection")
                        OLEDBConTally.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Any failure to create or open the connection, such as a missing DSN, is
                    ' reported with the same message. The method leaves here before any sheet is
                    ' added.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                RazorOutput = 1
                Try
                    OLEDBCmd = CreateObject("ADODB.Recordset")
                    ' CursorLocation 3 is adUseClient, so the whole result is fetched into a
                    ' client-side recordset. The Open arguments 1 and 3 are adOpenKeyset and
                    ' adLockOptimistic. The query table built later reads its rows from this
                    ' recordset.
                    OLEDBCmd.CursorLocation = 3
                    OLEDBCmd.Open("Select " & xmSQL & " From " & xmlstring, OLEDBConTally, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch as_EXCP As Exception
                    ' The connection opened above is closed before leaving, because on this path
                    ' the Finally further down is never reached.
                    OLEDBConTally.Close()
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


                ' GFName is set on every run, including reruns; only the activity-log steps below
                ' depend on the rerun flag.
                GFName = "LM - LedgerMasters"
                Try
                    ' When TCAAT_Rerun_Status is "Yes", nothing is logged. Otherwise the company
                    ' name and the active workbook's name, sheet and full path are gathered before
                    ' TCAAT_AddTo_Table(1) is called. Each read has its own Try, so if one read
                    ' fails, that global keeps its earlier value and the rest still run.
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else
                        Try
                            GetCompanyName()
                        Catch ex As Exception
                        End Try
                        ALgReActualFuncName = "LM - LedgerMasters"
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

                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception
                End Try
                ' This is a Try/Finally with no Catch, so the recordset and connection are closed
                ' whether sheet creation and refresh succeed or throw. An exception still travels
                ' on to the outer Catch, which shows its message and exits.
                Try
                ' Sheets.Add inserts the new sheet before the active one and activates it, which
                ' is why every following call can use ActiveSheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_LM_LedgerMasters"
                Catch ex As Exception
                    ' If the name is taken, the current second is appended, as in
                    ' "Mst_LM_LedgerMasters_37", and counted on while that name is taken too.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("Mst_LM_LedgerMasters_" & Now.Second)
                End Try
                ' The name is kept because LM_GrandParent later leaves another sheet active, and
                ' the lookup step returns here by this name.
                LMSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Try
                    Delimiters()
                Catch ex As Exception
                End Try

                ' QueryTables.Add accepts the ADO Recordset itself as the connection. The table is
                ' anchored at A1, with field names in row 1 and records from row 2.
                MyXL = CType(Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=OLEDBCmd, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1")), Excel.QueryTable)
                cDs = New DataSet
                ' Refresh must read the recordset before the recordset and connection are closed
                ' below.
                MyXL.Refresh()
                Finally
                    ' This runs even when Sheets.Add or Refresh throws. On success Refresh has
                    ' already written the records into cells, so the sheet keeps its data after
                    ' the recordset closes.
                    OLEDBCmd.Close()
                    OLEDBConTally.Close()
                    OLEDBConTally = Nothing
                End Try

                ' A formatting failure not caught by an inner Try lands in the Catch that closes
                ' this block, which ends the progress bar and turns alerts back on. The data
                ' already on the sheet stays.
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    ' Selects A1 through the last filled cell before the first gap in row 1, which
                    ' is the header cells. Because the Replace matches part of a cell, it removes
                    ' every "$" within them.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    ' The 48 headers are then written explicitly, so the sheet's header names come
                    ' from this list rather than from the query aliases. Column 4 gets
                    ' "GrandParent" even though its alias reads GrantParent.
                    Globals.ThisAddIn.Application.Cells(1, 1).Value = "LedgerName"
                    Globals.ThisAddIn.Application.Cells(1, 2).Value = "FirstAlias"
                    Globals.ThisAddIn.Application.Cells(1, 3).Value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 4).Value = "GrandParent"
                    Globals.ThisAddIn.Application.Cells(1, 5).Value = "PrimaryGroup"
                    Globals.ThisAddIn.Application.Cells(1, 6).Value = "OpeningBalance"
                    Globals.ThisAddIn.Application.Cells(1, 7).Value = "ClosingBalance"
                    Globals.ThisAddIn.Application.Cells(1, 8).Value = "MailingName"
                    Globals.ThisAddIn.Application.Cells(1, 9).Value = "Address"
                    Globals.ThisAddIn.Application.Cells(1, 10).Value = "CountryName"
                    Globals.ThisAddIn.Application.Cells(1, 11).Value = "PinCode"
                    Globals.ThisAddIn.Application.Cells(1, 12).Value = "eBankingEnabled"
                    Globals.ThisAddIn.Application.Cells(1, 13).Value = "BankAccHolderName"
                    Globals.ThisAddIn.Application.Cells(1, 14).Value = "BankDetails"
                    Globals.ThisAddIn.Application.Cells(1, 15).Value = "BillWiseOn"
                    Globals.ThisAddIn.Application.Cells(1, 16).Value = "InterestOn"
                    Globals.ThisAddIn.Application.Cells(1, 17).Value = "InterestOnBillwise"
                    Globals.ThisAddIn.Application.Cells(1, 18).Value = "OverrideInterest"
                    Globals.ThisAddIn.Application.Cells(1, 19).Value = "OverRideCreditLimit"
                    Globals.ThisAddIn.Application.Cells(1, 20).Value = "CreditDaysChkOn"
                    Globals.ThisAddIn.Application.Cells(1, 21).Value = "BillCreditPeriod"
                    Globals.ThisAddIn.Application.Cells(1, 22).Value = "CreditLimit"
                    Globals.ThisAddIn.Application.Cells(1, 23).Value = "PANNumber"
                    Globals.ThisAddIn.Application.Cells(1, 24).Value = "PANStatus"
                    Globals.ThisAddIn.Application.Cells(1, 25).Value = "NameonPAN"
                    Globals.ThisAddIn.Application.Cells(1, 26).Value = "PANApplicableFrom"
                    Globals.ThisAddIn.Application.Cells(1, 27).Value = "TDSApplicable"
                    Globals.ThisAddIn.Application.Cells(1, 28).Value = "DeducteeType"
                    Globals.ThisAddIn.Application.Cells(1, 29).Value = "TDSDeducteeTypeMST"
                    Globals.ThisAddIn.Application.Cells(1, 30).Value = "TDSRateName"
                    Globals.ThisAddIn.Application.Cells(1, 31).Value = "DeducteeRef"
                    Globals.ThisAddIn.Application.Cells(1, 32).Value = "TDSDeducteeType"
                    Globals.ThisAddIn.Application.Cells(1, 33).Value = "TCSApplicable"
                    Globals.ThisAddIn.Application.Cells(1, 34).Value = "GSTApplicable"
                    Globals.ThisAddIn.Application.Cells(1, 35).Value = "GSTType"
                    Globals.ThisAddIn.Application.Cells(1, 36).Value = "IsGSTApplicable"
                    Globals.ThisAddIn.Application.Cells(1, 37).Value = "GSTRegistrationType"
                    Globals.ThisAddIn.Application.Cells(1, 38).Value = "PartyGSTIN"
                    Globals.ThisAddIn.Application.Cells(1, 39).Value = "GSTTypeofSupply"
                    Globals.ThisAddIn.Application.Cells(1, 40).Value = "StateName"
                    Globals.ThisAddIn.Application.Cells(1, 41).Value = "HSNDescription"
                    Globals.ThisAddIn.Application.Cells(1, 42).Value = "HSNCode"
                    Globals.ThisAddIn.Application.Cells(1, 43).Value = "IGST"
                    Globals.ThisAddIn.Application.Cells(1, 44).Value = "CGST"
                    Globals.ThisAddIn.Application.Cells(1, 45).Value = "SGST"
                    Globals.ThisAddIn.Application.Cells(1, 46).Value = "Cess"
                    Globals.ThisAddIn.Application.Cells(1, 47).Value = "VATApplicable"
                    Globals.ThisAddIn.Application.Cells(1, 48).Value = "VATDealerType"
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes freezes the rows above it, so the
                    ' header row stays in view while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    ' Row 1 is formatted after the whole-range alignment above. The header ends up
                    ' centred and bold, while data cells keep the top-left alignment.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    ' Autofit runs again after bolding because bold header text can be wider than
                    ' before.
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                    'NewlyAdded-13-1-23
                    Try
                        ' Columns are aligned by letter using the original query layout. This
                        ' left-aligned group covers text fields such as LedgerName to PrimaryGroup
                        ' (A:E) and MailingName to CountryName (H:J). A column named both here and
                        ' in the right-aligned group below ends with the later setting, as M, AJ
                        ' and AT do.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:E2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("H2:J2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("L2:L2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("M2:M2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("O2:S2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("T2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("Z2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("W2:Z2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("AA2:AI2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("AJ2:AO2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("AT2:AV2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("AX2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


                        ' F:G are OpeningBalance and ClosingBalance. They are right-aligned and
                        ' given the built-in Comma style for thousands separators.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"

                        Globals.ThisAddIn.Application.ActiveSheet.Range("M2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                        ' K is PinCode, and U:V further down are BillCreditPeriod and CreditLimit.
                        ' All three are right-aligned like numbers.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("K2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.Range("U2:V2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                        Globals.ThisAddIn.Application.ActiveSheet.Range("AJ2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        ' AQ:AT hold IGST, CGST, SGST and Cess in query order. They get the same
                        ' right alignment and Comma style as the balances.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("AQ2:AT2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"


                        Globals.ThisAddIn.Application.ActiveSheet.Range("AX2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        ' AutoFilter is applied from A1 inside its own Try, so a failure here does
                        ' not skip the calls that follow.
                        Try
                            Globals.ThisAddIn.Application("A1").Select()
                            Globals.ThisAddIn.Application.Selection.AutoFilter
                        Catch ex As Exception
                        End Try


                        ' These two calls run after all formatting. A failure in either is
                        ' ignored, and the A1 selection below still happens.
                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception
                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                    ' Reached when a formatting step throws outside its own inner Try. This is the
                    ' only place in the method that turns DisplayAlerts back on.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

                ' This is the normal end of the extraction. The progress bar is closed before the
                ' GrandParent lookup starts.
                EndProgressBar()
            Catch ex As Exception
                ' Catches failures from sheet creation, query refresh or the Finally that closes
                ' the connection. ScreenUpdating is restored and the exception text shown before
                ' leaving, so none of the later column work runs.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            ' UsedRange starts at A1, so its row count equals the last filled row, header
            ' included. With 500 ledgers it is 501, and the fill below covers D2:D501.
            LMAddSubTotalRowNum = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Try
                ' The code after LM_GrandParent treats the sheet it leaves active as a lookup
                ' table, with the key in column A and the value in column B. Its name and used row
                ' count are read at once, before anything else changes the active sheet.
                LM_GrandParent()
                Dim LMGrandParentSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                Dim LMGrandParentRowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.Sheets(LMSheetName).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                ' RC[-1] from D2 is C2, the Parent. The formula finds it in column A of the lookup
                ' sheet with an exact match (last argument 0) and returns column B. With 120 used
                ' rows the range is LMGrandParentSheetName!R2C1:R120C2.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & LMGrandParentSheetName & "!R2C1:R" & LMGrandParentRowCount & "C2,2,0)"
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                ' AutoFill copies the relative formula down to the last data row, so each row
                ' looks up its own Parent.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & LMAddSubTotalRowNum))
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & LMAddSubTotalRowNum).Select
                ' Copy followed by a values-only paste turns the formulas into fixed results. This
                ' must happen before the lookup sheet is deleted below, or every cell in column D
                ' would turn into a #REF! error.
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' The sheet is deleted while DisplayAlerts is off, so Excel asks for no
                ' confirmation. CutCopyMode is cleared again and the ledger sheet reselected so
                ' the later steps act on it.
                Globals.ThisAddIn.Application.Sheets(LMGrandParentSheetName).Delete
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.Sheets(LMSheetName).Select
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select
                ' Targets the #N/A results that a Parent with no match in the lookup sheet leaves
                ' in column D, replacing them with blanks.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        ' This block sits outside the main Try and acts on whatever sheet is active. A failed
        ' connection, query or extraction leaves by Exit Sub before it.
        Try
            ' Column L is eBankingEnabled. xlWhole matches only cells whose whole value is 0 or 1,
            ' so a 10 or 100 in these columns is left alone. The order of the two replaces does
            ' not matter, because "No" and "Yes" contain no digits.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("L:L").Select
            Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' Columns O:T are BillWiseOn, InterestOn, InterestOnBillwise, OverrideInterest,
            ' OverRideCreditLimit and CreditDaysChkOn.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("O:T").Select
            Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' In query order, AA is TDSApplicable and AG is TCSApplicable. Both get the same 0/1
            ' to No/Yes conversion.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("AA:AA").Select
            Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.ActiveSheet.Columns("AG:AG").Select
            Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select


            'JON-81-Deleting the Column
            Globals.ThisAddIn.Application.ActiveSheet.Columns("AJ:AJ").Select
            ' AJ is IsGSTApplicable, the 36th field. Deleting it shifts every later column one
            ' letter left, so GSTRegistrationType moves to AJ and the sheet ends with 47 columns.
            ' It runs last because every letter reference above assumes the unshifted layout.
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

        Catch ex As Exception
        End Try

    End Sub


End Class
