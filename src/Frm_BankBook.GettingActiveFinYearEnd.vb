' Pulls one company-settings record from an ODBC data source through late-bound ADODB objects and
' lands it in Excel through a QueryTable on a fresh worksheet. The sheet is then relabelled,
' transposed so each field sits on its own row, and formatted. The value in B47, the current
' year's end date, is read back through the clipboard into EndDate1 and Txt_EndingPeriod. The
' scratch sheet is then deleted. DisplayAlerts and ScreenUpdating are switched off on entry and
' restored on the exit paths, with the outer Finally restoring ScreenUpdating even after an early
' Exit Sub.
Imports System.Data.OleDb
Imports System.Drawing.Text
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_BankBook
    Inherits System.Windows.Forms.Form

#Region " Private Sub GettingActiveFinYearEnd()"
    Private Sub GettingActiveFinYearEnd()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim strFields As String = Nothing
            Dim strTableName As String = Nothing
            ' Column order here fixes the layout everything below depends on: the headers written
            ' at columns 1-57 are assigned by position, and the transposed rows (for example row
            ' 47 for the year end) follow this same order, so inserting or reordering a field
            ' shifts every later index.
            strFields = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            strTableName = "StatCompanyOperations"

            GlobalVariable1.STartProgressBar()
            Dim objWb As Excel.QueryTable
            Dim cnConn As Object = Nothing
            Dim rsData As Object = Nothing
            Try
                ' The DSN is chosen by process bitness: a 4-byte pointer means a 32-bit host and
                ' uses the 32-bit DSN, and 8 bytes uses the 64-bit one. If the pointer size were
                ' anything else, cnConn would stay Nothing and the later Open would fail into the
                ' ex3 handler.
                If IntPtr.Size = 4 Then
                    cnConn = CreateObject("ADODB.Connection")
                    cnConn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cnConn = CreateObject("ADODB.Connection")
                    cnConn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            ' HttpReplace failures are swallowed here and at each later call so they can never
            ' stop the import.
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' i is only used later as the row counter of the bottom-up delete loop.
            Dim i As Integer = 1
            Try
                rsData = CreateObject("ADODB.Recordset")
                ' The ADO constants are adUseClient for the cursor, and 1 and 3 on Open are
                ' adOpenKeyset and adLockOptimistic.
                rsData.CursorLocation = 3 'adUseClient
                Dim strSrc As String = "Select " & strFields & " from  " & strTableName & " "
                rsData.Open(strSrc, cnConn, 1, 3)

                Try
                    GlobalVariable1.HttpReplace()
                Catch httpex As Exception

                End Try


            Catch ex3 As Exception
                ' A failed query is treated as the source application not being open. The
                ' connection is closed and the whole form is closed rather than just this step
                ' being abandoned.
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                If cnConn IsNot Nothing Then cnConn.Close()
                cnConn = Nothing
                Me.Close()
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add activates the new sheet, so ActiveSheet and tempSheet refer to it from
            ' here on. The sheet is only a work area for reading the end date and is deleted again
            ' at the end, whether the work succeeds or fails.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim tempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                ' Naming fails if the workbook already has an EndYear sheet. The fallback suffix
                ' is only 0-999, and on a second clash the sheet keeps its default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear" & "_" & Now.Millisecond
                Catch ex2 As Exception
                End Try
            End Try
            'Delimiter..
            Try
                ' Called before the QueryTable is added, so whatever it sets is in place when the
                ' data arrives.
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            With Globals.ThisAddIn.Application
                ' The open recordset itself is the QueryTable's source and A1 its anchor, so the
                ' field names become row 1 and the record row 2.
                objWb = Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=rsData, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))
            End With
            cDs = New DataSet
            ' BackgroundQuery:=False makes the refresh synchronous, so the cells are filled before
            ' the formatting below reads them. Only after that is the connection released.
            objWb.Refresh(BackgroundQuery:=False)
            cnConn.Close()
            cnConn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Strips "$" from the returned header row (A1 across to the last filled column).
                ' The headers are then overwritten by position anyway, one for each of the 57
                ' fields in strFields.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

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
                Globals.ThisAddIn.Application.Cells(1, 44).value = "User Account Ids"
                Globals.ThisAddIn.Application.Cells(1, 45).value = "DataBase Name in Tally"
                Globals.ThisAddIn.Application.Cells(1, 46).value = "This Year Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 47).value = "This Year End Date"
                Globals.ThisAddIn.Application.Cells(1, 48).value = "Previous Year Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 49).value = "Previous Year End Date"
                Globals.ThisAddIn.Application.Cells(1, 50).value = "This Quarter Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 51).value = "This Quarter End Date"
                Globals.ThisAddIn.Application.Cells(1, 52).value = "Previous Quarter Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 53).value = "Previous Quarter End Date"
                Globals.ThisAddIn.Application.Cells(1, 54).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 55).value = "Address1"
                Globals.ThisAddIn.Application.Cells(1, 56).value = "Address2"
                Globals.ThisAddIn.Application.Cells(1, 57).value = "Address3"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' Because the new sheet's used range starts at A1, this is one past the last data
                ' row. With a single record the block is A1:BE2, so nextRow is 3.
                Dim nextRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' The selection is extended down, then right, to cover the whole header-plus-data
                ' block. It is then pasted with Transpose:=True starting at nextRow, so names go
                ' to column A and values to column B.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & nextRow & "").Select
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Rows are deleted bottom-up so earlier indices stay valid. In the single-record
                ' case rows 2 and 1 go, and the transposed block at A3:B59 shifts up to A1:B57,
                ' which puts field n on row n.
                For i = (nextRow - 1) To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next

                ' These rows match header positions: 1-3 are the opening dates, 9 the PIN,
                ' 24/26/28 the division, range and commissionerate codes, 33-44 mobile numbers
                ' through user account IDs, and 46-53 the year and quarter dates. Their values are
                ' right-aligned, and any failure here is ignored so it cannot block reading the
                ' end date.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch ex As Exception
                End Try

                ' Splitting at column 1 with no row split freezes only the field-name column.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Both calls may change column or sheet names; errors are ignored so the read of
                ' B47 still happens.
                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try
                    ' After the transpose, B47 holds "This Year End Date". It is given an explicit
                    ' month-name format before copying, so the clipboard text has a predictable
                    ' shape for CDate to parse.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception
                End Try
                Try
                    ' EndDate1 keeps the raw clipboard text, while the textbox gets it reformatted
                    ' as dd-MM-yyyy. If CDate cannot parse the text, the textbox shows the raw
                    ' text instead.
                    Dim CurrencycData As String = System.Windows.Forms.Clipboard.GetText
                    EndDate1 = CurrencycData
                    Try
                        CurrencycData = Format(CDate(CurrencycData), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    Me.Txt_EndingPeriod.Text = CurrencycData
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' Alerts are off so Excel deletes the scratch sheet without a confirmation prompt.
                ' A failed delete is ignored, leaving the sheet in the workbook.
                Try
                    tempSheet.Delete()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Try
                    tempSheet.Delete()
                Catch ex2 As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            Try
                ' The recordset outlives the connection because the QueryTable was built on it. It
                ' is closed only here, after all reads, and a close failure is ignored.
                rsData.Close()
            Catch ex As Exception
            End Try
            rsData = Nothing

            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub
#End Region

End Class
