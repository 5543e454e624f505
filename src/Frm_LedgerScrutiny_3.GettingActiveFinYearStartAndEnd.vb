' Fills the form's financial-year start and end pickers from the active company's record in
' StatCompanyOperations, read over an ODBC data source through late-bound ADODB objects.
' GettingActiveFinYearStart and GettingActiveFinYearEnd each run the same pipeline on their own:
' open the connection, query 57 fields, pour the recordset into a new Excel sheet through a
' QueryTable, relabel and transpose it so each field becomes a row, then copy one date cell
' through the clipboard and parse it into a picker. The start method reads sheet row 46 and the
' end method row 47, so both depend on the field order in ss. Both switch off Excel alerts and
' screen updating while they work and restore them in Finally. On the normal path both delete
' their temporary sheet before returning.
Imports System.Data
Imports System.Data.OleDb
Imports System.Math
Imports System.Security.Cryptography
Imports System.Threading.Thread
Imports PRISAREX_GRD.GRDControl

Partial Public Class Frm_LedgerScrutiny_3
    Inherits Form


    ''' <summary>
    ''' Reads the active company's row from StatCompanyOperations into a temporary sheet, transposes
    ''' it so each field sits in its own row, and loads "This Year Begin Date" into
    ''' Dtp_StartDate_Ext. Any failure leaves the picker at its previous value.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Alerts stay off so that adding, renaming and deleting the sheet raise no Excel prompts,
        ' and screen updating stays off so the work does not flicker.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' ss holds the select list and cc the table name, and the two are joined into one
            ' SELECT statement when the recordset is opened.
            Dim ss As String = Nothing
            Dim cc As String = Nothing
            ss =
            "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            cc = "StatCompanyOperations"


            ' xConnection and MyRecordSet are declared As Object because they are created with
            ' CreateObject and used late-bound, so no ADODB type is needed at compile time.
            Dim Refr As Microsoft.Office.Interop.Excel.QueryTable
            Dim xConnection As Object = Nothing
            Dim MyRecordSet As Object = Nothing
            Dim i As Integer

            Try
                ' The DSN must match the process bitness, because a 32-bit Office process can only
                ' load a 32-bit ODBC driver. IntPtr.Size is 4 in a 32-bit process and 8 in a
                ' 64-bit one.
                If IntPtr.Size = 4 Then
                    xConnection = CreateObject("ADODB.Connection")
                    xConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    xConnection = CreateObject("ADODB.Connection")
                    xConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Without a connection there is no data, so the method returns before any sheet is
                ' created and the date picker stays unchanged.
                Call GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' Exit Sub from inside the Try still runs the outer Finally, which restores both
                ' ScreenUpdating and DisplayAlerts.
                Exit Sub
            End Try
            ' Each HttpReplace call is wrapped in its own Try so that a failure in it never stops
            ' the load.
            Try
                Call GlobalVariable1.HttpReplace()
            Catch EX As Exception
            End Try
            i = 1
            Try
                MyRecordSet = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient. In the Open call below, 1 is adOpenKeyset and 3 is
                ' adLockOptimistic.
                MyRecordSet.CursorLocation = 3
                ' The statement is plain concatenation of the fixed ss and cc strings, with no
                ' user input. With a client-side cursor, ADO has fetched the whole result into the
                ' recordset by the time Open returns.
                MyRecordSet.Open("Select " & ss & " from  " & cc & " ", xConnection, 1, 3)
                Try
                    Call GlobalVariable1.HttpReplace()
                Catch EX As Exception
                End Try
            Catch ex As Exception
                ' If the query fails, for example because a field is not known to the driver, the
                ' method returns before a sheet is added.
                Call GlobalVariable1.HttpReplace()
                Call GlobalVariable1.EndProgressBar()
                Exit Sub
            End Try

            Try
                Call GlobalVariable1.HttpReplace()
            Catch EX As Exception
            End Try

            ' Sheets.Add inserts the new sheet and makes it the active sheet, which is why every
            ' later step can address ActiveSheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Excel rejects a duplicate sheet name. If a "StartYear" sheet already exists, the
                ' fallback adds a millisecond suffix.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch

                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond
            End Try
            ' objTempSheet keeps a reference to the added sheet for the deletion at the end, so
            ' that deletion does not depend on which sheet is active by then.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            ' Like the other GlobalVariable1 calls here, a failure in Delimiters is ignored and
            ' the load continues.
            Try
                Call GlobalVariable1.Delimiters()
            Catch EX As Exception
            End Try

            ' The QueryTable writes the field names in row 1 and one row per company below,
            ' starting at A1.
            Refr = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=MyRecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' cDs on GlobalVariable1 is replaced with an empty DataSet here. Nothing else in this
            ' file reads it.
            GlobalVariable1.cDs = New DataSet()
            Refr.Refresh()
            ' The data now lives in the sheet, so the connection is no longer needed after
            ' Refresh.
            xConnection.Close()
            xConnection = Nothing


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Cells(1, 1) resolves against the active sheet, which is still the new temporary
                ' sheet at this point.
                Globals.ThisAddIn.Application.Cells(1, 1).select

                ' The selection runs from A1 to the last filled header cell on row 1, so the "$"
                ' replacement below touches only the header row and leaves the data rows alone.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                ' Fields without an alias come back with a "$" prefix in their header. The labels
                ' that follow then overwrite every header anyway.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Each column number here must match the field's position in ss. Adding or
                ' reordering fields means renumbering these labels and the B-row references.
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
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Dim sd As Integer
                ' sd is the first row below the data. With one company the header and one data row
                ' are used, so sd = 3.
                sd = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' The block grows down column A and then right along row 1. A blank "Starting
                ' From" value ends the downward extent early, so rows after it are not copied.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                ' With two companies the block is A1:BE3, because BE is the 57th column. sd is
                ' then 4, and the transposed paste fills A4:C60.
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & sd & "").Select()
                ' The fourth argument is Transpose. The block is pasted at A{sd}, below the
                ' original, so that it never overlaps the source.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, False, True)
                ' This deletes every original row, bottom-up, so the transposed block moves up to
                ' A1. With sd = 3, rows 2 and 1 are deleted and the labels end up in A1:A57.
                For i = sd - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next
                ' After the loop, two companies end up at A1:C57. Column A holds the labels,
                ' column B holds the first company's values and column C holds the second
                ' company's values.
                Try
                    ' These row numbers are field positions in ss, not fixed cells. They cover the
                    ' three dates, the PIN, some Service Tax code rows, rows 33 to 44 and the year
                    ' and quarter dates. Formatting failures are ignored because they are
                    ' cosmetic.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    ' End(xlToRight) widens each range to at least every company column, so the
                    ' right alignment is applied across all companies and not only to column B.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' After the transpose, column A holds the field labels, so freezing it keeps the
                ' labels visible while scrolling across companies.
                Globals.ThisAddIn.Application.ActiveWindow.SplitColumn = 1
                Globals.ThisAddIn.Application.ActiveWindow.SplitRow = 0

                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                ' Autofit runs again because the transpose changed which text sits in each column,
                ' so the widths set before it no longer fit.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


                Try

                    ' Failures in these calls are ignored so that they cannot prevent the start
                    ' date from being read.
                    Call GlobalVariable1.HormoniseColName()
                    Call GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' B46 is "This Year Begin Date" for the first company only. Column B is the
                    ' first data row before the transpose, so any further companies are ignored.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                    ' The format is set before copying because the clipboard receives the cell's
                    ' displayed text, and that is the string CDate parses.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    ' The clipboard is the only channel from the sheet to the picker. Any other
                    ' copy made between this Copy and the GetText below would change the text that
                    ' is read.
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try

                Try
                    ' Clipboard.GetText needs an STA thread. It returns an empty string when there
                    ' is no text, and the CDate call below then throws. That exception is
                    ' swallowed, so the picker keeps its old value.
                    Dim cbData As String = Clipboard.GetText()


                    ' StartDate1 receives the raw clipboard text, and that text is what the picker
                    ' assignment below parses.
                    StartDate1 = cbData
                    Try
                        cbData = Format(CDate(cbData), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    ' CDate uses the current culture. A month-name format such as "Apr-01-2023"
                    ' avoids day/month ambiguity.
                    Dtp_StartDate_Ext.Value = CDate(StartDate1)
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' DisplayAlerts is False here, so Excel deletes the temporary sheet without
                    ' asking for confirmation.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    ' If looking the sheet up by its name fails, the sheet is deleted through the
                    ' reference captured when it was added.
                    objTempSheet.delete
                End Try
                ' Alerts come back on here. The outer Finally sets them on again whatever path is
                ' taken.
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' A failure anywhere from the relabelling to the sheet deletion lands here. The
                ' steps after the failing one do not run, and that includes reading the date and
                ' deleting the sheet.
                Call GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            ' EndProgressBar is reached both on the normal path and after the inner handler has
            ' run.
            Call GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' Failures outside the inner blocks end here, for example when adding the sheet,
            ' adding the QueryTable or Refresh fails.
            Call GlobalVariable1.EndProgressBar()
        Finally
            ' Finally runs on every exit, including the early Exit Sub calls, so Excel's alerts
            ' and screen updating are restored in every case.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps as GettingActiveFinYearStart, but names its temporary sheet EndYear
    ''' and reads field row 47, "This Year End Date", into Dtp_EndDate_Ext through EndDate1. Any
    ''' failure leaves the end picker at its previous value.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Alerts and screen updating stay off for the sheet work, so adding, renaming and deleting
        ' the sheet raise no prompts and the screen does not flicker. Finally restores both.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim ss As String = Nothing
            Dim cc As String = Nothing
            ' The order of ss fixes every row number used below. Field 47, _ThisYearEnd, becomes
            ' sheet row 47 after the transpose, and the header labels are numbered by the same
            ' positions.
            ss =
            "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            cc = "StatCompanyOperations"


            Dim Refr As Microsoft.Office.Interop.Excel.QueryTable
            Dim xConnection As Object = Nothing
            Dim MyRecordSet As Object = Nothing
            Dim i As Integer

            Try
                ' The DSN is chosen from IntPtr.Size so the ODBC driver matches the process
                ' bitness: 4 bytes selects the 32-bit DSN and 8 bytes selects the 64-bit DSN.
                If IntPtr.Size = 4 Then
                    xConnection = CreateObject("ADODB.Connection")
                    xConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    xConnection = CreateObject("ADODB.Connection")
                    xConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection returns before any sheet is created. The Exit Sub still
                ' passes through Finally.
                Call GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' A failure in HttpReplace is ignored so that it cannot stop the load.
            Try
                Call GlobalVariable1.HttpReplace()
            Catch EX As Exception
            End Try
            i = 1
            Try
                MyRecordSet = CreateObject("ADODB.Recordset")
                ' The cursor and lock settings are the same as in the start-date query: a
                ' client-side cursor opened as keyset with optimistic locking.
                MyRecordSet.CursorLocation = 3
                MyRecordSet.Open("Select " & ss & " from  " & cc & " ", xConnection, 1, 3)
                Try
                    Call GlobalVariable1.HttpReplace()
                Catch EX As Exception
                End Try
            Catch ex As Exception
                ' A failed query returns before a sheet is added, so Dtp_EndDate_Ext keeps its
                ' value and no temporary sheet is left behind.
                Call GlobalVariable1.HttpReplace()
                Call GlobalVariable1.EndProgressBar()
                Exit Sub
            End Try

            Try
                Call GlobalVariable1.HttpReplace()
            Catch EX As Exception
            End Try

            ' The new sheet becomes the active sheet, and every later ActiveSheet, Cells and
            ' Selection call relies on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' EndYear differs from StartYear, so the temporary sheets of the two methods never
                ' share a name. A clash with an existing EndYear sheet falls back to a suffix
                ' taken from the current millisecond, which runs from 0 to 999.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch

                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear_" & Now.Millisecond
            End Try
            ' The reference captured here is used for the fallback delete at the end, whatever
            ' sheet is active by then.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                Call GlobalVariable1.Delimiters()
            Catch EX As Exception
            End Try

            ' The QueryTable writes the field headers in row 1 and one row per company from row 2
            ' down, starting at A1 of the new sheet.
            Refr = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=MyRecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New DataSet()
            Refr.Refresh()
            ' The connection is closed once Refresh has written the rows, because the remaining
            ' steps work only on the sheet.
            xConnection.Close()
            xConnection = Nothing


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select

                ' Selects the header row from A1 to its last filled cell, so the "$" removal below
                ' changes only the headers.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Each column number matches the field's position in ss, and these labels
                ' overwrite the headers the driver produced. Adding or moving a field means
                ' renumbering these labels and the B-column references together.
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
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Dim sd As Integer
                ' sd is one past the used rows. With two companies, the header plus two data rows
                ' give 3 used rows, so sd is 4.
                sd = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' For a full data set the copied block runs from row 1 to the row above sd and
                ' from column A to BE. With one company it is A1:BE2.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & sd & "").Select()
                ' This is a transposed paste at A{sd}. With one company, A3:B59 receives the 57
                ' labels in column A and the values in column B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, False, True)
                ' Deleting rows sd-1 down to 1 shifts the transposed block up so it starts at A1.
                ' Going bottom-up matters: deleting row 1 first would move the other original rows
                ' up, and the next index would then hit the wrong row.
                For i = sd - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next
                Try
                    ' Rows 1 to 3, 9, 24, 26, 28, 33 to 44 and 46 to 53 are right-aligned across
                    ' the company columns. Failures here are ignored because the formatting is
                    ' cosmetic.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' Column A holds the labels after the transpose, so it is frozen and no rows are
                ' frozen.
                Globals.ThisAddIn.Application.ActiveWindow.SplitColumn = 1
                Globals.ThisAddIn.Application.ActiveWindow.SplitRow = 0

                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                ' Autofit runs again because the transpose moved the text, so the widths set
                ' before it no longer fit.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


                Try

                    ' Failures in these two calls are ignored so they cannot block reading the end
                    ' date.
                    Call GlobalVariable1.HormoniseColName()
                    Call GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' B47 is "This Year End Date" for the first company only, because column B
                    ' holds the first data row after the transpose. Any further companies in later
                    ' columns are not read.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    ' The format is set before copying because the clipboard receives the
                    ' displayed text. Showing the month as a name keeps CDate from swapping day
                    ' and month.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try

                Try
                    ' GetText needs an STA thread and returns an empty string when the clipboard
                    ' holds no text. CDate then throws, and the catch below leaves the picker
                    ' unchanged.
                    Dim cbData As String = Clipboard.GetText()


                    ' EndDate1 receives the raw clipboard text, and that text is what the picker
                    ' assignment below parses.
                    EndDate1 = cbData
                    Try
                        cbData = Format(CDate(cbData), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    ' CDate parses using the current culture. If it cannot parse the text, the
                    ' exception is swallowed and Dtp_EndDate_Ext keeps its previous value.
                    Dtp_EndDate_Ext.Value = CDate(EndDate1)
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' Alerts are off here, so Excel deletes the temporary sheet without asking for
                ' confirmation.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' Deletes the sheet by its captured name first, and through the object
                    ' reference if that lookup fails.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try
                ' Alerts come back on here. Finally sets them again whatever path is taken.
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' A failure anywhere from the relabelling to the deletion lands here. The
                ' remaining steps are skipped, including the date read and the sheet deletion.
                Call GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            ' EndProgressBar is reached both on the normal path and after the inner handler has
            ' run.
            Call GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' Failures outside the inner blocks end here, for example when adding the sheet,
            ' adding the QueryTable or Refresh fails.
            Call GlobalVariable1.EndProgressBar()
        Finally
            ' Finally runs on every exit, including both early Exit Sub calls, so Excel is never
            ' left with alerts or screen updating switched off.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

End Class
