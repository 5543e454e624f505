' Reads the open company's record set from an ODBC data source through late-bound ADO and has an
' Excel query table write it onto a temporary sheet in the active workbook. A transposed paste
' then turns the header and record rows into label and value rows, and one date cell is read
' through the clipboard into a textbox before the sheet is deleted. GettingActiveFinYearEnd and
' GettingActiveFinYearStart run the same sequence. They differ only in the sheet name, the cell
' read (B47 or B46), the field that keeps the copied text (EndDate1 or StartDate1) and the textbox
' filled. Both switch off Excel's alerts and screen updating first, and a Finally block turns them
' back on, even on the early Exit Sub paths. Both work through ActiveSheet and Selection, so the
' new sheet must stay active from Sheets.Add until it is deleted.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_UserStatistics
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fetches the open company's details, lays them out on a temporary sheet as one label and
    ''' value per row, and puts this year's end date into Txt_EndingPeriod. The temporary sheet is
    ''' deleted before returning.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()

        ' Alerts stay off so that deleting the temporary sheet at the end does not ask the user to
        ' confirm.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Screen updating stays off while the sheet is built and rebuilt, and the outer Finally
        ' switches it back on whichever way the method leaves.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
        ' Both strings are joined into a single SELECT statement when the recordset is opened
        ' below.
        Dim cStrFields1 As String = Nothing
        Dim cStrFields2 As String = Nothing
        ' The order of these 57 fields fixes the header columns written below and, after the
        ' transpose, the row numbers used for alignment and for reading B47. Reordering, adding or
        ' removing a field means updating all of those.
        cStrFields1 = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
        ' cStrFields2 is the table name placed after FROM in that statement.
        cStrFields2 = "StatCompanyOperations"

        ' pQT is assigned only after the temporary sheet exists, because the query table is added
        ' to that sheet.
        Dim pQT As Excel.QueryTable
        ' The ADO objects are Object variables filled by CreateObject, so their members are bound
        ' at run time and no reference to an ADO library is needed at compile time.
        Dim p_ADODB_CONN As Object = Nothing
        Dim p_ADODB_RECSET As Object = Nothing

        Try
            ' ODBC data sources are registered separately for 32-bit and 64-bit processes, so the
            ' DSN is chosen to match the bitness of the running Office process.
            If IntPtr.Size = 4 Then '32-bit
                p_ADODB_CONN = CreateObject("ADODB.Connection")
                ' Open throws if the DSN is not registered for this bitness or the source does not
                ' answer, and the Catch below treats both cases alike.
                p_ADODB_CONN.Open("DSN=TallyODBC_9000;")
            ElseIf IntPtr.Size = 8 Then '64-bit
                p_ADODB_CONN = CreateObject("ADODB.Connection")
                p_ADODB_CONN.Open("DSN=TallyODBC64_9000;")
            End If
        Catch ex As Exception
            ' A connection failure ends the method without a message box; Exit Sub still passes
            ' through the outer Finally, which turns alerts and screen updating back on.
            HttpReplace() : EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try


        ' HttpReplace is called at several points in this method; the calls outside the two
        ' failure paths are each wrapped so that an exception from them is ignored.
        Try : HttpReplace() : Catch ex As Exception : End Try
        ' Arr_rows is reused later as the counter of the row-deletion loop after the transpose.
        Dim Arr_rows As Integer = 1

            Try
                ' Any exception from creating or opening the recordset, whatever its cause, leads
                ' to the same message and closes the form.
                p_ADODB_RECSET = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient. The Open arguments 1 and 3 are adOpenKeyset and
                ' adLockOptimistic.
                p_ADODB_RECSET.CursorLocation = 3
                ' The statement selects every field of cStrFields1 from the table in cStrFields2
                ' with no WHERE clause, so every record the source returns lands on the sheet.
                p_ADODB_RECSET.Open("Select " & cStrFields1 & " from  " & cStrFields2 & " ", p_ADODB_CONN, 1, 3)
                Try : HttpReplace() : Catch ex As Exception : End Try
            Catch ex As Exception

                HttpReplace() : EndProgressBar()

                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' Closing the form keeps the user from going on without company data, and the Exit
                ' Sub that follows skips the rest of the method.
                Me.Close()
                Exit Sub
            End Try

            ' The progress bar starts only once the recordset is open; each later path out of the
            ' method calls EndProgressBar at least once.
            STartProgressBar()

            Try : HttpReplace() : Catch ex As Exception : End Try
            ' Sheets.Add inserts a sheet and makes it the active one, and every later step
            ' addresses it through ActiveSheet or Selection rather than through a variable.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            ' Naming fails if the workbook already has an "EndYear" sheet. The fallback adds the
            ' current millisecond, 0 to 999, to the name.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear_" & Now.Millisecond
            End Try
            ' objTempSheet keeps a reference to the temporary sheet, so the deletion at the end
            ' can use it directly if the lookup by name fails.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            ' Delimiters is called before the query table writes any data, and any exception from
            ' it is ignored.
            Try : Delimiters() : Catch ex As Exception : End Try

            ' The query table fills the new sheet from A1, with field names in row 1 and one row
            ' per record below.
            pQT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=p_ADODB_RECSET, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            ' cDs, declared outside this method, is replaced by a new empty DataSet; nothing else
            ' in this method reads or fills it.
            cDs = New DataSet
            ' Refresh runs the query and writes the results to the sheet; the header edits below
            ' assume row 1 already holds one heading per field.
            pQT.Refresh()

            ' The data is already on the sheet after Refresh, so the connection is no longer
            ' needed.
            p_ADODB_CONN.Close()
            p_ADODB_CONN = Nothing
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Fields without an alias, such as $Name, keep the dollar sign in their column
                ' heading, so it is stripped from row 1.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Extending with End(xlToRight) from A1 stops before the first empty cell in row
                ' 1, so the selection covers the run of headings written by the query table.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                ' LookAt xlPart removes every dollar sign anywhere in a heading, not only a
                ' leading one.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", _
                Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                ReplaceFormat:=False)

                ' Headers are set by position and must follow the order of cStrFields1.
                Globals.ThisAddIn.Application.Cells(1, 1).Value = "Starting From"
                Globals.ThisAddIn.Application.Cells(1, 2).Value = "Books From"
                Globals.ThisAddIn.Application.Cells(1, 3).Value = "VAT Applicable Date"
                ' Column 4 and column 54 both get the label "Name".
                Globals.ThisAddIn.Application.Cells(1, 4).Value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 5).Value = "Company Name"
                Globals.ThisAddIn.Application.Cells(1, 6).Value = "Address"
                Globals.ThisAddIn.Application.Cells(1, 7).Value = "EMail"
                Globals.ThisAddIn.Application.Cells(1, 8).Value = "State Name"
                Globals.ThisAddIn.Application.Cells(1, 9).Value = "PIN"
                Globals.ThisAddIn.Application.Cells(1, 10).Value = "Phone No"
                Globals.ThisAddIn.Application.Cells(1, 11).Value = "Country"
                Globals.ThisAddIn.Application.Cells(1, 12).Value = "VAT Paymentt Period"
                Globals.ThisAddIn.Application.Cells(1, 13).Value = "CST Paymentt Period"
                Globals.ThisAddIn.Application.Cells(1, 14).Value = "Service Tax Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 15).Value = "TDS Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 16).Value = "TCS Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 17).Value = "Provident Fund  Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 18).Value = "Prof. Tax Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 19).Value = "ESI Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 20).Value = "Service Tax Reg. No."
                Globals.ThisAddIn.Application.Cells(1, 21).Value = "Service Tax Assessee Code"
                Globals.ThisAddIn.Application.Cells(1, 22).Value = "Service Tax Entity Type"
                Globals.ThisAddIn.Application.Cells(1, 23).Value = "Service Tax Major Service"
                Globals.ThisAddIn.Application.Cells(1, 24).Value = "Service Tax Division Code"
                Globals.ThisAddIn.Application.Cells(1, 25).Value = "Service Tax Division Name"
                Globals.ThisAddIn.Application.Cells(1, 26).Value = "Service Tax Range Code"
                Globals.ThisAddIn.Application.Cells(1, 27).Value = "Service Tax Range Name"
                Globals.ThisAddIn.Application.Cells(1, 28).Value = "Service Tax Commrt. Code"
                Globals.ThisAddIn.Application.Cells(1, 29).Value = "Service Tax Commrt. Name"
                Globals.ThisAddIn.Application.Cells(1, 30).Value = "Service Tax Premises Code No."
                Globals.ThisAddIn.Application.Cells(1, 31).Value = "VAT Dealer Type"
                Globals.ThisAddIn.Application.Cells(1, 32).Value = "Connect Name"
                Globals.ThisAddIn.Application.Cells(1, 33).Value = "Mobile Numbers"
                Globals.ThisAddIn.Application.Cells(1, 34).Value = "Company Number in Tally"
                Globals.ThisAddIn.Application.Cells(1, 35).Value = "Statutory Version of Tally"
                Globals.ThisAddIn.Application.Cells(1, 36).Value = "VAT Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 37).Value = "CST Paymentt Due Date"
                Globals.ThisAddIn.Application.Cells(1, 38).Value = "ST Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 39).Value = "TDS Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 40).Value = "TCS Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 41).Value = "PF Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 42).Value = "Prof. Tax Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 43).Value = "ESI Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 44).Value = "User Account Ids"
                Globals.ThisAddIn.Application.Cells(1, 45).Value = "DataBase Name in Tally"
                Globals.ThisAddIn.Application.Cells(1, 46).Value = "This Year Begin Date"
                ' Column 47 becomes row 47 after the transpose, and its value in B47 is the date
                ' this method reads at the end.
                Globals.ThisAddIn.Application.Cells(1, 47).Value = "This Year End Date"
                Globals.ThisAddIn.Application.Cells(1, 48).Value = "Previous Year Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 49).Value = "Previous Year End Date"
                Globals.ThisAddIn.Application.Cells(1, 50).Value = "This Quarter Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 51).Value = "This Quarter End Date"
                Globals.ThisAddIn.Application.Cells(1, 52).Value = "Previous Quarter Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 53).Value = "Previous Quarter End Date"
                Globals.ThisAddIn.Application.Cells(1, 54).Value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 55).Value = "Address1"
                Globals.ThisAddIn.Application.Cells(1, 56).Value = "Address2"
                Globals.ThisAddIn.Application.Cells(1, 57).Value = "Address3"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                ' Widths fitted here suit the wide layout; they are fitted again after the
                ' transpose.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' The alignments set on the used range travel with the cells, because the
                ' transposed paste below uses xlPasteAll.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


                ' Row 1 is bolded before the transpose. Because the paste carries formats, the
                ' labels in column A end up bold.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True


                Dim nLastRow As Integer = 0
                ' This gives the first empty row under the data. With a header and one record, 2
                ' rows are used, so nLastRow is 3.
                nLastRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                ' Selecting down from A1 and then right to the last heading spans the rectangle of
                ' headings and records, as long as column A and row 1 have no gaps.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                ' The copied block stays on Excel's clipboard until the PasteSpecial below, so no
                ' other copy may come in between.
                Globals.ThisAddIn.Application.Selection.Copy
                ' Pasting at row nLastRow, just below the data, keeps the source and the
                ' transposed block from overlapping. With one record, the block of 2 rows by 57
                ' columns becomes 57 rows by 2 columns at A3:B59.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & nLastRow & "").Select

                ' The transpose turns each field into a row: labels go in column A and values in
                ' column B, so row n holds field n.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation _
                                                    :=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:= _
                                                    False, Transpose:=True)

                ' Rows are deleted from the bottom up so the lower row numbers still point at the
                ' same rows. With nLastRow = 3, rows 2 and 1 go, and the transposed block moves up
                ' to start at A1.
                For Arr_rows = nLastRow - 1 To 1 Step -1
                    ' Each EntireRow.delete shifts everything below it up by one row.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(Arr_rows, 1).Entirerow.delete
                Next


                Try

                    ' Rows 1 to 3 are the three starting and applicability dates. Row 9 is PIN,
                    ' rows 24, 26 and 28 are codes, rows 33 to 44 run from mobile numbers to user
                    ' account ids, and rows 46 to 53 are the year and quarter dates. These rows
                    ' are right-aligned. A missing row here skips the remaining alignments without
                    ' stopping the method.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select

                    ' With one record only column B holds values, so extending right from B runs
                    ' to the sheet's last column and sets the alignment on empty cells too; with
                    ' several records it covers each record's column.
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

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' Splitting after column 1 freezes the label column.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                ' FreezePanes applies to the active window, so the temporary sheet must still be
                ' the one shown.
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                ' Autofit runs again because the widths set before the transpose were fitted to
                ' the old layout.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try
                    ' HormoniseColName and HormoniseWorksheetName run on the rebuilt sheet, and an
                    ' exception from either is ignored.
                    HormoniseColName() : HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try
                    ' Row 47 holds This Year End Date. The format is set before copying so the
                    ' clipboard receives the cell's text in MMM-dd-yyyy form. This replaces
                    ' whatever was on the user's clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    ' If selecting, formatting or copying fails, the clipboard keeps its earlier
                    ' contents, and the next block reads those instead.
                    Globals.ThisAddIn.Application.Selection.Copy

                Catch ex As Exception
                End Try

                Try
                    Dim s As String
                    ' Clipboard.GetText returns an empty string when the clipboard holds no text;
                    ' CDate below then fails and the textbox is set to that empty string.
                    s = System.Windows.Forms.Clipboard.GetText
                    ' EndDate1 keeps the clipboard text as copied, before any reformatting.
                    EndDate1 = s

                    ' CDate parses with the current culture's rules, and Format with "dd-MM-yyyy"
                    ' writes a two-digit day, a two-digit month and a four-digit year joined by
                    ' hyphens.
                    Try
                        ' If CDate cannot parse the text, s keeps the copied text unchanged and
                        ' that is what the textbox shows.
                        s = Format(CDate(s), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    ' Txt_EndingPeriod receives either that reformatted date or the raw copied
                    ' text.
                    Txt_EndingPeriod.Text = s

                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try
                    ' This must run while alerts are off, or Excel asks the user to confirm the
                    ' deletion.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    ' The fallback deletes through the reference saved when the sheet was created,
                    ' for the case where looking it up by name fails.
                    objTempSheet.delete
                End Try

                ' Alerts are switched on here after the delete, and again by the outer Finally.
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' Any failure while building the sheet still closes the progress bar and turns
                ' alerts back on.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            ' After an inner failure this runs as well, so EndProgressBar is then called twice in
            ' a row.
            EndProgressBar()

        Catch ex As Exception
            ' Errors outside the inner Try, for example from Sheets.Add, the naming fallback or
            ' Refresh, end the progress bar here and skip every later step.
            EndProgressBar()
        Finally
            ' This Finally runs on every exit, including the Exit Sub calls and the path that
            ' closes the form, so both settings end up True.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try


    End Sub



    ''' <summary>
    ''' Loads the same company record set in the same way as GettingActiveFinYearEnd, but names the
    ''' temporary sheet "StartYear" and reads row 46 (This Year Begin Date) instead of row 47. It
    ''' stores the copied text in StartDate1 and shows the date in Txt_StartingPeriod. The two
    ''' methods share no helper, so a change to the field list, the headers or the row layout has to
    ''' be made in both.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()

        ' As in the end-date method, alerts and screen updating are turned off before anything
        ' else and turned back on by the Finally at the bottom, even after an Exit Sub.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
        Dim cStrFields1 As String = Nothing
        Dim cStrFields2 As String = Nothing
        ' This field list must match the one in GettingActiveFinYearEnd field for field;
        ' $_ThisYearBeg is the 46th entry, which is why B46 is read below.
        cStrFields1 = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
        ' The table name here is the same one the end-date method queries.
        cStrFields2 = "StatCompanyOperations"

        Dim pQT As Excel.QueryTable
        Dim p_ADODB_CONN As Object = Nothing
        Dim p_ADODB_RECSET As Object = Nothing

        ' The DSN is chosen by IntPtr.Size exactly as in GettingActiveFinYearEnd, so both methods
        ' read from the same source.
        Try
            If IntPtr.Size = 4 Then '32-bit
                p_ADODB_CONN = CreateObject("ADODB.Connection")
                p_ADODB_CONN.Open("DSN=TallyODBC_9000;")
            ElseIf IntPtr.Size = 8 Then '64-bit
                p_ADODB_CONN = CreateObject("ADODB.Connection")
                p_ADODB_CONN.Open("DSN=TallyODBC64_9000;")
            End If
        Catch ex As Exception
            ' Without a connection the method quits quietly, with no message to the user.
            HttpReplace() : EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try


        Try : HttpReplace() : Catch ex As Exception : End Try
        ' Arr_rows serves as the counter of the deletion loop after the transpose.
        Dim Arr_rows As Integer = 1

            Try
                p_ADODB_RECSET = CreateObject("ADODB.Recordset")
                p_ADODB_RECSET.CursorLocation = 3
                ' A client-side, keyset, optimistic recordset is requested, the same as in the
                ' end-date method.
                p_ADODB_RECSET.Open("Select " & cStrFields1 & " from  " & cStrFields2 & " ", p_ADODB_CONN, 1, 3)
                Try : HttpReplace() : Catch ex As Exception : End Try
            Catch ex As Exception

                HttpReplace() : EndProgressBar()

                ' Every failure to open the recordset is reported with this same message, and the
                ' form closes right after.
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Me.Close()
                Exit Sub
            End Try

            ' The progress bar starts only after the recordset is open, and every later exit ends
            ' it.
            STartProgressBar()

            Try : HttpReplace() : Catch ex As Exception : End Try
            ' The new sheet becomes active and stays the target of every ActiveSheet and Selection
            ' call up to its deletion.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' Because the names differ, the sheets from the start-date and end-date methods
                ' cannot clash; a leftover "StartYear" sheet sends the name to the millisecond
                ' fallback.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond
            End Try
            ' The saved reference lets the deletion at the end work even when the lookup by name
            ' fails.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try : Delimiters() : Catch ex As Exception : End Try

            ' The sheet is looked up by the active sheet's index, which at this point is the sheet
            ' just added, and the query table's top-left cell is A1.
            pQT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=p_ADODB_RECSET, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet
            ' Refresh writes the header row and the records before any of the edits below run.
            pQT.Refresh()

            ' The connection is closed once Refresh has written the data to the sheet.
            p_ADODB_CONN.Close()
            p_ADODB_CONN = Nothing
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' The selection runs along row 1 up to the last heading, so the dollar-sign
                ' removal touches only headings.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", _
                Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                ReplaceFormat:=False)

                ' Overwriting by position means heading n is right only while field n in
                ' cStrFields1 is the matching field.
                Globals.ThisAddIn.Application.Cells(1, 1).Value = "Starting From"
                Globals.ThisAddIn.Application.Cells(1, 2).Value = "Books From"
                Globals.ThisAddIn.Application.Cells(1, 3).Value = "VAT Applicable Date"
                Globals.ThisAddIn.Application.Cells(1, 4).Value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 5).Value = "Company Name"
                Globals.ThisAddIn.Application.Cells(1, 6).Value = "Address"
                Globals.ThisAddIn.Application.Cells(1, 7).Value = "EMail"
                Globals.ThisAddIn.Application.Cells(1, 8).Value = "State Name"
                Globals.ThisAddIn.Application.Cells(1, 9).Value = "PIN"
                Globals.ThisAddIn.Application.Cells(1, 10).Value = "Phone No"
                Globals.ThisAddIn.Application.Cells(1, 11).Value = "Country"
                Globals.ThisAddIn.Application.Cells(1, 12).Value = "VAT Paymentt Period"
                Globals.ThisAddIn.Application.Cells(1, 13).Value = "CST Paymentt Period"
                Globals.ThisAddIn.Application.Cells(1, 14).Value = "Service Tax Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 15).Value = "TDS Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 16).Value = "TCS Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 17).Value = "Provident Fund  Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 18).Value = "Prof. Tax Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 19).Value = "ESI Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 20).Value = "Service Tax Reg. No."
                Globals.ThisAddIn.Application.Cells(1, 21).Value = "Service Tax Assessee Code"
                Globals.ThisAddIn.Application.Cells(1, 22).Value = "Service Tax Entity Type"
                Globals.ThisAddIn.Application.Cells(1, 23).Value = "Service Tax Major Service"
                Globals.ThisAddIn.Application.Cells(1, 24).Value = "Service Tax Division Code"
                Globals.ThisAddIn.Application.Cells(1, 25).Value = "Service Tax Division Name"
                Globals.ThisAddIn.Application.Cells(1, 26).Value = "Service Tax Range Code"
                Globals.ThisAddIn.Application.Cells(1, 27).Value = "Service Tax Range Name"
                Globals.ThisAddIn.Application.Cells(1, 28).Value = "Service Tax Commrt. Code"
                Globals.ThisAddIn.Application.Cells(1, 29).Value = "Service Tax Commrt. Name"
                Globals.ThisAddIn.Application.Cells(1, 30).Value = "Service Tax Premises Code No."
                Globals.ThisAddIn.Application.Cells(1, 31).Value = "VAT Dealer Type"
                Globals.ThisAddIn.Application.Cells(1, 32).Value = "Connect Name"
                Globals.ThisAddIn.Application.Cells(1, 33).Value = "Mobile Numbers"
                Globals.ThisAddIn.Application.Cells(1, 34).Value = "Company Number in Tally"
                Globals.ThisAddIn.Application.Cells(1, 35).Value = "Statutory Version of Tally"
                Globals.ThisAddIn.Application.Cells(1, 36).Value = "VAT Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 37).Value = "CST Paymentt Due Date"
                Globals.ThisAddIn.Application.Cells(1, 38).Value = "ST Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 39).Value = "TDS Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 40).Value = "TCS Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 41).Value = "PF Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 42).Value = "Prof. Tax Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 43).Value = "ESI Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 44).Value = "User Account Ids"
                Globals.ThisAddIn.Application.Cells(1, 45).Value = "DataBase Name in Tally"
                ' Column 46 turns into row 46 after the transpose, and B46 is the cell this method
                ' reads.
                Globals.ThisAddIn.Application.Cells(1, 46).Value = "This Year Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 47).Value = "This Year End Date"
                Globals.ThisAddIn.Application.Cells(1, 48).Value = "Previous Year Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 49).Value = "Previous Year End Date"
                Globals.ThisAddIn.Application.Cells(1, 50).Value = "This Quarter Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 51).Value = "This Quarter End Date"
                Globals.ThisAddIn.Application.Cells(1, 52).Value = "Previous Quarter Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 53).Value = "Previous Quarter End Date"
                ' Both column 4 and this column are labelled "Name".
                Globals.ThisAddIn.Application.Cells(1, 54).Value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 55).Value = "Address1"
                Globals.ThisAddIn.Application.Cells(1, 56).Value = "Address2"
                Globals.ThisAddIn.Application.Cells(1, 57).Value = "Address3"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                ' These widths fit the wide layout and are refitted once the data is transposed.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


                ' Bolding the header row before the copy carries the bold onto the labels of
                ' column A.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True


                Dim nLastRow As Integer = 0
                ' With two records, the header and records use 3 rows and nLastRow is 4. The block
                ' pastes as 57 rows by 3 columns at A4:C60, and deleting rows 3, 2 and 1 moves it
                ' up to A1:C57.
                nLastRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                Globals.ThisAddIn.Application.Selection.Copy
                ' The paste target is the first row below the data, so the copied block and the
                ' transposed one do not overlap.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & nLastRow & "").Select

                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation _
                                                    :=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:= _
                                                    False, Transpose:=True)

                ' Deleting from nLastRow - 1 down to 1 removes exactly the original rows above the
                ' transposed block.
                For Arr_rows = nLastRow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(Arr_rows, 1).Entirerow.delete
                Next


                Try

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

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                ' Freezing column A keeps the labels visible while the values scroll.
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                ' Columns are fitted again to the transposed layout.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try
                    ' Exceptions from either harmonising call are ignored, and the date is still
                    ' read.
                    HormoniseColName() : HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try
                    ' B46 holds the first record's This Year Begin Date; with more records, their
                    ' values sit in C46 and beyond and are not read.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select
                    ' The number format decides the text that goes to the clipboard, so changing
                    ' it changes what CDate below has to parse.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    ' Copy replaces whatever the user had on the clipboard.
                    Globals.ThisAddIn.Application.Selection.Copy

                Catch ex As Exception
                End Try

                Try
                    Dim s As String
                    ' If the copy above failed, this reads whatever text was already on the
                    ' clipboard.
                    s = System.Windows.Forms.Clipboard.GetText
                    ' StartDate1 is set before the reformat and so keeps the text exactly as read.
                    StartDate1 = s

                    Try
                        ' A failed CDate leaves s as the raw clipboard text.
                        s = Format(CDate(s), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    ' Txt_StartingPeriod receives either the day-month-year form or the raw text.
                    Txt_StartingPeriod.Text = s

                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try
                    ' Deletion by name happens with alerts off, so no confirmation appears.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    ' The saved reference deletes the sheet when the name lookup throws.
                    objTempSheet.delete
                End Try

                ' Alerts come back on after the delete, and the outer Finally sets them again.
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' A failure anywhere in the formatting block ends the progress bar and restores
                ' alerts, and the rest of that block is left undone.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            ' This runs after the inner Try on both its success and failure paths.
            EndProgressBar()

        Catch ex As Exception
            ' Errors before the inner Try, such as from Sheets.Add or Refresh, end the progress
            ' bar here and skip every later step.
            EndProgressBar()
        Finally
            ' This Finally runs on every exit, including each Exit Sub, so both settings end up
            ' True.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try


    End Sub

End Class
