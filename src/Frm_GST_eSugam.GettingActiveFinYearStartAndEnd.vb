' Reads the company master record from the ODBC data source through ADO, puts it on a temporary
' worksheet with an Excel query table, reshapes it into a two-column label/value list, and copies
' one date from that list into a date picker on the form. GettingActiveFinYearStart takes the 46th
' field into StartDate1 and Dtp_StartDate. GettingActiveFinYearEnd repeats every step but takes
' the 47th field into EndDate1 and Dtp_EndDate and names its sheet EndYear. Each method runs in a
' fixed order: open the connection, open the recordset, add and name the sheet, refresh the query
' table, relabel row 1, transpose, format, read the date, then delete the sheet. The date travels
' through the Windows clipboard, so each call replaces whatever the user had copied, and both
' methods finish through EndProgressBar.
Imports System.Windows.Forms
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Win32
Imports System.Drawing.Bitmap

Partial Public Class Frm_GST_eSugam
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the company master record into a temporary sheet, turns it into a label/value list,
    ''' loads the financial-year start into Dtp_StartDate and deletes the sheet. Any failure ends
    ''' quietly via EndProgressBar without a message.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Alerts stay off until the temporary sheet is deleted, so Excel does not ask to confirm
        ' the delete.
        Globals.ThisAddIn.Application.DisplayAlerts = False : Globals.ThisAddIn.Application.ScreenUpdating = False

        ' The select list is kept as one literal string and spliced into the SQL text when the
        ' recordset is opened; nothing the user types reaches it.
        Dim StoColumns As String


        ' Everything below sits in one outer Try. A failure that no inner Try catches lands in the
        ' Catch at the end, which only ends the progress bar, so no date is read on that path.
        Try
            ' The field order here is fixed by position: header cells (1,1) to (1,57) and the row
            ' numbers B1 to B53 further down assume exactly these 57 fields in this order. Adding
            ' or moving a field shifts every one of them.
            StoColumns = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            Dim StrTable As String
            ' Only this one table is queried. If it returned several records, the transpose would
            ' give value columns B, C, D and so on, and the date is still read from column B, the
            ' first record.
            StrTable = "StatCompanyOperations"
            Dim Qt As QueryTable
            ' Cn and rs are late-bound COM objects made with CreateObject, so their Open, Close
            ' and property calls are resolved only at run time.
            Dim Cn As Object = Nothing
            Dim rs As Object = Nothing
            Dim i As Integer
            Try
                ' A 32-bit process (pointer size 4) must use the 32-bit DSN and a 64-bit process
                ' (size 8) the 64-bit DSN, because ODBC drivers load into the calling process.
                If System.IntPtr.Size = 4 Then
                    ' Opening with just a DSN means the driver, host and port all come from the
                    ' ODBC configuration on this machine, not from this code.
                    Cn = CreateObject("ADODB.Connection")
                    Cn.Open("DSN=TallyODBC_9000;")
                ElseIf System.IntPtr.Size = 8 Then
                    Cn = CreateObject("ADODB.Connection")
                    Cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Without a connection there is nothing to import, so the method leaves before any
                ' sheet is added.
                EndProgressBar()
                ' ScreenUpdating is switched back on here, and the Finally at the end also
                ' restores both Excel settings when this Exit Sub runs.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' HttpReplace failures are ignored so they never stop the import.
                HttpReplace()
            Catch ex As Exception
            End Try
            i = 1
            Try
                ' Cn is still open at this point. It is closed only after Qt.Refresh has pulled
                ' the rows onto the sheet, because the query table reads through this recordset.
                rs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient (client-side cursor); in Open, 1 is adOpenKeyset and 3 is
                ' adLockOptimistic.
                rs.CursorLocation = 3
                ' The resulting text is Select followed by the 57 fields and then from
                ' StatCompanyOperations. The bracketed aliases let names that contain spaces pass
                ' as single column names.
                rs.Open("Select " & StoColumns & " from  " & StrTable & " ", Cn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' A failed query also ends before a sheet is added, so no temporary sheet is left
                ' behind.
                HttpReplace()
                ' A failed query leaves through EndProgressBar, and the Finally still restores
                ' alerts and screen updating.
                EndProgressBar()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' Sheets.Add makes the new sheet active, and every ActiveSheet call below depends on
            ' that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming fails if a sheet called StartYear already exists in the workbook; a
                ' millisecond suffix is then used instead.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                ' Now.Millisecond is 0 to 999. If a sheet with this suffixed name also exists, the
                ' exception is not caught here; it goes to the outer Catch, and no date is read.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond
            End Try
            ' The sheet object is kept so the delete at the end can find the sheet again.
            ' objTempSheet.Name is read at delete time, so a rename made in between is followed.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                ' Delimiters runs after the sheet exists and before the query table is created.
                ' Any exception it raises is ignored.
                Delimiters()
            Catch ex As Exception
            End Try
            ' The query table writes the field names in row 1 and the record's values below them,
            ' starting at A1.
            Qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            ' An error during Refresh is not caught locally. It goes to the outer Catch, and the
            ' sheet already added is not reshaped.
            Qt.Refresh()
            ' The data is already on the sheet after Refresh, so the connection is no longer
            ' needed.
            Cn.Close() : Cn = Nothing
            Try
                ' Alerts are forced off again for the reshaping and the later delete, whatever the
                ' helper calls above did.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' A1 is selected so that Selection.End can extend the range to the right from it.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' for first colum
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                ' Strips "$" from row 1, but only up to the first blank cell to the right of A1.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                                                      SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, _
                                                      SearchFormat:=False, ReplaceFormat:=False)
                ' Labels are written by column position and overwrite whatever names the query
                ' returned, so they must stay in the same order as StoColumns.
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
                ' Column 54 is labelled Name, the same as column 4, so the final list has two rows
                ' called Name: one from $Name and one from $_Name.
                Globals.ThisAddIn.Application.Cells(1, 54).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 55).value = "Address1"
                Globals.ThisAddIn.Application.Cells(1, 56).value = "Address2"
                Globals.ThisAddIn.Application.Cells(1, 57).value = "Address3"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Every used cell starts out left-aligned. After the transpose, chosen rows of
                ' column B are switched to right alignment.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' for first row
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' Because the paste below uses xlPasteAll, the bold on row 1 is carried along and
                ' ends up on the labels in column A.
                Dim rowcount As Integer
                ' This is the first empty row below the data. With one header row and one record
                ' it is 3, so the transposed copy lands at A3.
                rowcount = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                ' All 57 header cells were just filled. With one record, A1 extended down reaches
                ' A2, and the extension to the right from A1 stops at column 57, so the copied
                ' block is A1 to BE2.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select : Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, _
                                                                 Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                ' This Copy goes through the clipboard, so the user's clipboard contents are
                ' replaced already at this step.
                Globals.ThisAddIn.Application.Selection.Copy
                ' The 2-by-57 block pastes as 57-by-2 at A3:B59, below the source, so the source
                ' and the paste do not overlap.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rowcount & "").Select
                ' Transposing turns the 57 columns into 57 rows: labels in column A and values in
                ' column B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, _
                                         Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, _
                                         Transpose:=True)

                ' Rows are deleted bottom-up so the remaining row numbers do not shift mid-loop.
                ' With rowcount 3, rows 2 and 1 go and the list moves up to start at A1.
                For i = rowcount - 1 To 1 Step -1
                    ' With n records the used range has n+1 rows and rowcount is n+2. Rows n+1
                    ' down to 1 are deleted, which leaves the transposed list starting at A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next
                Try
                    ' Row n now holds the nth field of StoColumns. These ranges right-align rows
                    ' 1-3, 9, 24, 26, 28, 33-44 and 46-53, so they must follow any change to that
                    ' list. A formatting failure here is ignored.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select : Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    ' Range(Selection, End(xlToRight)) extends right from B1. With one record C1
                    ' is blank, so the extension runs to the sheet's last column and those rows
                    ' are right-aligned all the way across. With several records it stops at the
                    ' last value column.
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select : Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select : Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select : Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, _
                                                                     Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select : Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select : Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, _
                                                                     Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select : Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch sex As Exception
                End Try

                ' for freezing column
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Freezing column A keeps the labels visible when scrolling to the right.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    ' SplitRow 0 means no rows are frozen, only the first column.
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                ' Widths are fitted again because the transposed layout no longer matches the
                ' widths set before the transpose.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Failures in these helpers are ignored so the start date is still read.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                ' the following code to convert started from value into date format
                Try
                    ' B46 is the 46th field, This Year Begin Date. The copy places its text, in
                    ' the format set on the next line, on the clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    ' Copy puts the cell on the clipboard as its displayed text, so the number
                    ' format set above decides the text that is read back.
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception
                End Try
                Try
                    Dim clipboardValue As String
                    ' The value is read as clipboard text rather than from the cell, so it arrives
                    ' in the displayed format.
                    clipboardValue = System.Windows.Forms.Clipboard.GetText()
                    ' StartDate1 is a form field that receives the raw clipboard text, not the
                    ' reformatted string. It keeps that text even when the conversion below fails.
                    StartDate1 = clipboardValue
                    Try
                        ' CDate follows the current culture's date rules, so whether a
                        ' three-letter month name in this text parses depends on the machine's
                        ' regional settings.
                        clipboardValue = Format(CDate(clipboardValue), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    ' If the text cannot be parsed as a date, the exception is swallowed and the
                    ' date picker keeps its previous value.
                    Dtp_StartDate.Value = CDate(StartDate1)
                Catch ex As Exception
                End Try
                ' for deleting extra worksheet
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False


                Try
                    ' The temporary sheet is deleted once the start date is read; alerts are off
                    ' so Excel shows no confirmation.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    ' If looking the sheet up by name fails, the sheet is deleted through the kept
                    ' object reference instead.
                    objTempSheet.delete
                End Try

                ' Alerts are turned back on only after the delete.
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' After this Catch, execution goes on to the EndProgressBar call below, so on this
                ' path EndProgressBar runs twice.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' EndProgressBar runs on the success path too; each early exit above also calls it.
            EndProgressBar()
        Catch ex As Exception
            ' Reached by failures outside the inner Try blocks, such as Sheets.Add, the fallback
            ' rename, QueryTables.Add or Refresh.
            EndProgressBar()
        Finally
            ' A Finally block runs on every exit, including the Exit Sub returns inside the outer
            ' Try, so Excel's alerts and screen updating are always restored.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors GettingActiveFinYearStart step for step. The differences are the sheet name EndYear,
    ''' the cell B47 (This Year End Date), the form field EndDate1 and the picker Dtp_EndDate. Any
    ''' change to the query, the labels or the row positions has to be made in both methods.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Both settings stay off until the Finally at the end, so the temporary EndYear sheet can
        ' be added and deleted without Excel prompting the user.
        Globals.ThisAddIn.Application.DisplayAlerts = False : Globals.ThisAddIn.Application.ScreenUpdating = False

        Dim StoColumns As String


        Try
            ' This string must match the one in the start method field for field. Cell B47 is
            ' correct only while This Year End Date is the 47th entry.
            StoColumns = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            Dim StrTable As String
            StrTable = "StatCompanyOperations"
            Dim Qt As QueryTable
            Dim Cn As Object = Nothing
            Dim rs As Object = Nothing
            Dim i As Integer
            Try
                ' The DSN is picked by pointer size, as in the start method. A 4-byte pointer
                ' means a 32-bit process, which needs the 32-bit driver.
                If System.IntPtr.Size = 4 Then
                    Cn = CreateObject("ADODB.Connection")
                    Cn.Open("DSN=TallyODBC_9000;")
                ElseIf System.IntPtr.Size = 8 Then
                    Cn = CreateObject("ADODB.Connection")
                    Cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the connection cannot be opened, no sheet has been added yet, so the method
                ' leaves without creating anything in the workbook.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            i = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                rs.CursorLocation = 3
                ' Uses the same client-side cursor and open arguments as the start method. A
                ' failure here jumps to the Catch below before any sheet is added.
                rs.Open("Select " & StoColumns & " from  " & StrTable & " ", Cn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                HttpReplace()
                EndProgressBar()
                ' This early return still passes through the Finally, which restores alerts and
                ' screen updating.
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' The sheet added here becomes the active sheet, and every later ActiveSheet call in
            ' this method acts on it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                ' If EndYear already exists, a millisecond suffix is used. A second name clash
                ' here goes to the outer Catch.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear_" & Now.Millisecond
            End Try
            ' The reference is kept so the sheet can be deleted at the end even if its name
            ' changes in between.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' The query table writes the recordset to A1 of the temporary sheet: field names in
            ' row 1 and values from row 2.
            Qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            Qt.Refresh()
            ' The connection is closed right after the data lands. The labels written below do not
            ' depend on the names the query returned.
            Cn.Close() : Cn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                ' The "$" is removed only up to the first blank header to the right of A1. The
                ' hard-coded labels below then overwrite all 57 headers anyway.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                                                      SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, _
                                                      SearchFormat:=False, ReplaceFormat:=False)
                ' The labels are placed by column number and must follow the field order in
                ' StoColumns. Column 47 has to stay This Year End Date for the B47 read below.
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
                ' After the transpose this label moves to A47, next to the value that is copied
                ' into Dtp_EndDate.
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
                Dim rowcount As Integer
                ' With one header row and one record, the used range is two rows deep, so rowcount
                ' is 3.
                rowcount = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select : Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, _
                                                                 Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                ' The range is extended right from A1 over all 57 labelled columns, which gives
                ' A1:BE2 for one record.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rowcount & "").Select
                ' The transpose turns each field into a row: the label goes to column A and the
                ' value to column B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, _
                                         Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, _
                                         Transpose:=True)

                ' Rows are removed from the bottom up, from rowcount-1 down to 1. For rowcount 3
                ' that is rows 2 and then 1, which moves the list up to A1.
                For i = rowcount - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next
                Try
                    ' These right-aligned rows are picked by field position: 1-3, 9, 24, 26, 28,
                    ' 33-44 and 46-53. They must be moved if StoColumns changes. Any failure here
                    ' is ignored.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select : Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select : Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select : Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select : Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, _
                                                                     Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select : Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select : Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, _
                                                                     Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select : Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch sex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                ' Column A stays in view while scrolling to the right through the value columns.
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                ' The columns are fitted again because the transposed layout has different
                ' contents per column than the wide layout fitted earlier.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' If HormoniseColName throws, HormoniseWorksheetName is skipped, because both
                    ' calls share one Try.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' B47 holds the This Year End Date value once the list starts at A1. This
                    ' relies on the same row order as the labels.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select
                    ' The format controls the text that Copy puts on the clipboard: a three-letter
                    ' month, a two-digit day and a four-digit year, joined by hyphens.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception
                End Try
                Try
                    Dim clipboardValue As String
                    ' The date is read as clipboard text, so it arrives in the format set above
                    ' rather than as Excel's serial number.
                    clipboardValue = System.Windows.Forms.Clipboard.GetText()
                    ' EndDate1 is the form field for the end date. It holds the raw text, so it is
                    ' set even when that text does not parse.
                    EndDate1 = clipboardValue
                    Try
                        clipboardValue = Format(CDate(clipboardValue), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    ' If CDate cannot parse the text under the current culture, the exception is
                    ' swallowed and Dtp_EndDate keeps its previous value.
                    Dtp_EndDate.Value = CDate(EndDate1)
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False


                Try
                    ' Alerts are still off here, so Excel deletes the EndYear sheet without asking
                    ' for confirmation.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    ' Fallback: the sheet is deleted through the object kept when it was created.
                    objTempSheet.delete
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' On a reshaping failure the progress bar is ended here and again at the call
                ' below, because execution continues past this Catch.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch ex As Exception
            ' Catches failures outside the inner blocks, such as adding or naming the sheet,
            ' QueryTables.Add or Refresh.
            EndProgressBar()
        Finally
            ' Runs on every exit, including the Exit Sub returns above, so Excel is never left
            ' with alerts or screen updating switched off.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub

End Class
