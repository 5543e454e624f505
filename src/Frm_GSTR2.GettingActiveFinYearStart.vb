' Reads the company settings record from an ODBC data source through ADO, lays it out on a
' temporary Excel worksheet as label/value rows, and takes the current financial-year start date
' from that sheet into the form's start-date picker. Control runs in a fixed order: connect with
' the DSN that matches the process bitness, open a recordset on the company collection, pour it
' into a new sheet through a QueryTable, replace the headers with display labels, then transpose
' the block so each field becomes a row. After formatting, the date in B46 is read back through
' the clipboard and the sheet is deleted. Excel's alert and screen-update flags are switched off
' for the whole run and restored in the outer Finally, and the progress bar is ended on both the
' success and failure paths.
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_GSTR2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills Dtp_StartDate and StartDate1 from the data source and leaves no new sheet behind when
    ''' it succeeds. Failures are mostly swallowed, so the caller cannot tell whether the date was
    ''' set.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()

        ' Alerts stay off so that renaming and deleting sheets never stops for a prompt. Screen
        ' updating stays off so the many Select calls below do not redraw the workbook.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try

            Dim Fields = ""

            ' The order of these 57 fields sets the column order of the QueryTable. The hard-coded
            ' headers and the row numbers used for alignment and for B46 below depend on that
            ' order, so adding, removing or moving a field means updating those places as well.
            Fields = "$StartingFrom as [Starting From]," &
                         "$BooksFrom as [Books From]," &
                         "$VatApplDate as [Vat Applicable Date]," &
                         "$Name," &
                         "$BasicCompanyFormalName as [Company Name]," &
                         "$Address," &
                         "$EMail," &
                         "$StateName," &
                         "$PINCode as [PIN]," &
                         "$PhoneNumber as [Phone Number]," &
                         "$CountryName as [Country]," &
                         "$VATPymtPeriod as [Vat Payment Period]," &
                         "$CSTPymtPeriod as [CST Payment Period]," &
                         "$STPymtPeriod as [ST Payment Period]," &
                         "$TDSPymtPeriod as [TDS Payment Period]," &
                         "$TCSPymtPeriod as [TCS Payment Period]," &
                         "$PFPymtPeriod as [PF Payment Period]," &
                         "$PTPymtPeriod as [PT Payment Period]," &
                         "$ESIPymtPeriod as [ESI Payment Period]," &
                         "$STRegNumber as [Service Tax Reg No]," &
                         "$STAssesseeCode as [Service Tax Assessee Code]," &
                         "$STOrgType as [Service Tax Entity Type]," &
                         "$STMajorService as [Service Tax Major Service]," &
                         "$STDivisionCode as [Service Tax Division Code]," &
                         "$STDivisionName as [Service Tax Division Name]," &
                         "$STRangeCode as [Service Tax Range Code]," &
                         "$STRangeName as [Service Tax Range Name]," &
                         "$STCommrtCode as [Service Tax Commrt Code]," &
                         "$STCommrtName as [Service Tax Commrt Name]," &
                         "$STPremisesCodeNo as [Service Tax Premises Code No]," &
                         "$VATDealerType as [VAT Dealer Type]," &
                         "$ConnectName as [Connect Name]," &
                         "$MobileNumbers as [Mobile Numbers]," &
                         "$CompanyNumber as [Company Number in Tally]," &
                         "$StatutoryVersion as [Statutory Version of Tally]," &
                         "$VATPymtDueDate as [VAT Payment Due Date]," &
                         "$CSTPymtDueDate as [CST Payment Due Date]," &
                         "$STPymtDueDate as [ST Payment Due Date]," &
                         "$TDSPymtDueDate as [TDS Payment Due Date]," &
                         "$TCSPymtDueDate as [TCS Payment Due Date]," &
                         "$PFPymtDueDate as [PF Payment Due Date]," &
                         "$PTPymtDueDate as [PT Payment Due Date]," &
                         "$ESIPymtDueDate as [ESI Payment Due Date]," &
                         "$UserAccountIds as [User Account Ids]," &
                         "$_DBName as [Database Name]," &
                         "$_ThisYearBeg as [This Year Begin Date]," &
                         "$_ThisYearEnd as [This Year End Date]," &
                         "$_PrevYearBeg as [Previous Year Begin Date]," &
                         "$_PrevYearEnd as [Previous Year End Date]," &
                         "$_ThisQuarterBeg as [This Quarter Begin Date]," &
                         "$_ThisQuarterEnd as [This Quarter End Date]," &
                         "$_PrevQuarterBeg as [Previous Quarter Begin Date]," &
                         "$_PrevQuarterEnd as [Previous Quarter End Date]," &
                         "$_Name," &
                         "$_Address1," &
                         "$_Address2," &
                         "$_Address3"
            ' Name of the collection that the field list is selected from; it is used as the table
            ' name in the query text.
            Dim Collection As String = "StatCompanyOperations"


            Dim query As QueryTable
            Dim con As Object = Nothing
            Dim rs As Object = Nothing

            Dim ActiveRow As Integer

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN must
                ' match the bitness of the host Excel process. Each branch opens the same
                ' port-suffixed source through its own driver registration.
                If IntPtr.Size = 4 Then
                    ' 32-bit 
                    con = CreateObject("ADODB.Connection")
                    con.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    con = CreateObject("ADODB.Connection")
                    con.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception

                ' Without a connection there is nothing to load, so the method quits here. Exit
                ' Sub still passes through the outer Finally, which restores both application
                ' flags.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ActiveRow = 1

            Try
                ' CursorLocation 3 is the ADO client-side cursor. Open is called with cursor type
                ' 1 (keyset) and lock type 3 (optimistic). The whole record set is fetched into
                ' the client before Excel reads it.
                rs = CreateObject("ADODB.Recordset")
                rs.CursorLocation = 3
                rs.Open("Select " & Fields & " from  " & Collection & " ", con, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' When the query fails, the open connection is closed before leaving. HttpReplace
                ' is not guarded here, so if it throws, control goes to the outer Catch, which
                ' also ends the progress bar.
                HttpReplace()
                con.Close()
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet the active one, and every ActiveSheet reference below
            ' relies on that until the sheet is deleted.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim SheetName As String = "StartYear"
            Try
                ' Setting the name fails if a sheet called StartYear already exists. The fallback
                ' adds the current millisecond, for example StartYear_437. SheetName keeps the
                ' final name so the sheet can be deleted by name later.
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName
            Catch ex As Exception
                SheetName = "StartYear_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' Binds the open recordset to a QueryTable that starts at A1 of the active sheet.
            ' Refresh writes field names in row 1 and one row per record below it.
            query = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            Try
                ' If the refresh fails, the half-built sheet is removed and the error is rethrown
                ' to the outer Catch. In either case the Finally closes the recordset and the
                ' connection, because the data now lives in the cells and neither is used again.
                query.Refresh()
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).delete
                Throw
            Finally
                rs.Close()
                con.Close()
                con = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Strips every "$" from the header row, from A1 to the last filled cell on its
                ' right. The fixed labels written next overwrite all 57 headers anyway, so this
                ' step only matters for any column beyond the 57th.
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart,
                          SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                End With


                ' Each label replaces the header in the same position as its field in Fields. Once
                ' the block is transposed, label n sits in A(n), so for example "This Year Begin
                ' Date" (column 46) ends up in A46.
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
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' RowCnt is the first row below the loaded block. With a single record the used
                ' range covers rows 1 and 2, so RowCnt is 3.
                Dim RowCnt As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' Selects the data block from A1 down to the last filled row and right to the last
                ' filled column. This relies on A1 and row 1 having no gaps; a blank cell would
                ' cut the copied region short.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range(("A" + CStr(RowCnt))).Select
                ' Pastes the block transposed at A(RowCnt), turning fields into rows. Column A
                ' gets the labels and column B onward gets the values of each record.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                    SkipBlanks:=False, Transpose:=True)

                ' Deletes the original horizontal rows so the transposed block moves up to row 1.
                ' Going from RowCnt-1 down to 1 means each index still points at an original row.
                ' With RowCnt 3, rows 2 and 1 are deleted and the pasted block starts at A1.
                For i As Integer = RowCnt - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next

                Try


                    ' Right-aligns the value cells of rows whose labels are date, number or code
                    ' fields, such as rows 1 to 3 (Starting From, Books From, VAT Applicable Date)
                    ' and row 9 (PIN). Each range runs from column B to the last filled cell on
                    ' its right. These row numbers are field positions in Fields, so they shift if
                    ' that list changes.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight


                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    ' Covers the rows from Mobile Numbers through User Account Ids. The next block
                    ' covers the eight year and quarter begin/end dates in rows 46 to 53.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight


                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try


                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                ' A split after column 1 followed by FreezePanes keeps the label column fixed
                ' while the value columns scroll sideways. SplitRow 0 removes any horizontal
                ' split.
                Dim m_XlApp As Window = Globals.ThisAddIn.Application.ActiveWindow ' Close horizontal split line
                m_XlApp.SplitColumn = 1
                m_XlApp.SplitRow = 0
                m_XlApp = Nothing

                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try


                    ' Row 46 holds This Year Begin Date, and B46 is its value for the first
                    ' record. Applying a fixed format before copying gives the clipboard text a
                    ' known month-day-year shape.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try

                Dim a1 As String
                Try
                    ' Reads back the text that was just copied from B46, so this depends on the
                    ' Copy above having succeeded. If it did not, the clipboard holds whatever was
                    ' on it before.
                    a1 = Clipboard.GetText()
                    StartDate1 = a1
                    Try
                        ' The reformatted a1 is not used after this point; only StartDate1 feeds
                        ' the date picker.
                        a1 = Format(CDate(a1), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    ' Assigning the picked-up value to the picker can fail on text that does not
                    ' convert to a date. The surrounding Catch then leaves the picker unchanged.
                    Dtp_StartDate.Value = StartDate1

                Catch ex As Exception

                End Try


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select


                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The sheet was only a staging area for reading the date, so it is removed
                    ' once the value has been taken. Alerts are off so Excel does not ask for
                    ' confirmation before deleting.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).delete
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' A failure anywhere in the layout or read-back work lands here. The staging sheet
                ' may then remain in the workbook, because the delete above is skipped.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' Also runs after the inner Catch, so on that path the progress bar is ended twice.
            GlobalVariable1.EndProgressBar()

        Catch ex As Exception

            GlobalVariable1.EndProgressBar()

        Finally
            ' Runs on every exit, including the early Exit Sub paths and the rethrown refresh
            ' error, so Excel never stays with alerts or screen updating switched off.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try


    End Sub


End Class
