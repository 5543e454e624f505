' Reads company settings from the StatCompanyOperations table through an ODBC data source and
' lands them on a temporary worksheet through an Excel QueryTable. The headers are relabelled and
' the block is transposed into a label column A and a value column B. The current-year begin date
' is then read from B46 to fill the year-begin and starting-period text boxes and the StartDate1
' and Mon_Year members, and the sheet is deleted. Excel alerts and screen updating stay off for
' the run and are restored in the Finally block, and each exit path calls EndProgressBar.
Imports System.Runtime.InteropServices
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing.Printing
Imports System.Data.OleDb

Partial Public Class Frm_Audit_MISDetails
    Inherits Form

    ''' <summary>
    ''' Depends on the column order in selectstr: the header labels written below, the transposed
    ''' row numbers (B46 and the right-aligned rows) and the date read-back all assume field N of
    ''' the query ends up in row N of column B.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Both switches are turned back on in the Finally block, which also runs on every Exit Sub
        ' inside this Try.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim selectstr As String = Nothing
            Dim fromstr As String = Nothing
            ' The 57 fields are listed in a fixed order. Adding, removing or reordering a field
            ' shifts every position-based header and row reference later in this method.
            selectstr = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

            fromstr = "StatCompanyOperations"
            Dim myRS As Object = Nothing
            Dim myconn As Object = Nothing
            Dim qt As Excel.QueryTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the connection
                ' uses the DSN that matches the process bitness.
                If IntPtr.Size = 4 Then
                    myconn = CreateObject("ADODB.Connection")
                    myconn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    myconn = CreateObject("ADODB.Connection")
                    myconn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection ends the import silently, with no message and no sheet
                ' created.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' HttpReplace is called before and after the recordset opens, each time inside its
                ' own empty Catch, so a failure there never stops the import.
                HttpReplace()
            Catch ex As Exception
            End Try
            ' Also serves as the loop counter for the bottom-up row deletion after the transpose.
            Dim i As Integer = 1
            Try
                myRS = CreateObject("ADODB.Recordset")
                ' ADO constants: 3 is a client-side cursor, and Open's 1 and 3 are a keyset cursor
                ' and optimistic locking.
                myRS.CursorLocation = 3
                myRS.Open("Select " & selectstr & " from  " & fromstr & " ", myconn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try


            Catch ex As Exception
                ' The connection is closed before leaving so a failed query does not leave it
                ' open.
                myconn.Close()
                HttpReplace()
                EndProgressBar()
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' Sheets.Add makes the new sheet the active one, and every later ActiveSheet reference
            ' in this method relies on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming fails if a sheet called StartYear already exists. The fallback appends
                ' the current millisecond (0 to 999), for example StartYear_437.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond
            End Try
            ' The sheet reference is kept so the temporary sheet can still be deleted if lookup by
            ' name fails at the end.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                ' Called after the sheet exists and before the QueryTable is added, with any error
                ' ignored.
                Delimiters()
            Catch ex As Exception
            End Try

            ' The QueryTable takes the open recordset as its source and writes it starting at A1
            ' of the new sheet.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables _
                                                                                                                .Add(myRS, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' Replaces cDs with a new, empty DataSet; nothing in this method fills it.
            cDs = New DataSet()
            ' Refresh copies the recordset onto the sheet with field names in row 1 and data from
            ' row 2. After that the recordset and connection are no longer needed, so they are
            ' closed.
            qt.Refresh()
            myRS.Close()
            myconn.Close()
            myconn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select

                ' Extends the selection from A1 across the contiguous header row, so the "$"
                ' replacement touches only the headers.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="",
                lookat:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                ReplaceFormat:=False)
                ' Overwrites the headers by position with display labels. Column N must still
                ' match field N in selectstr; for example, column 46 is the current-year begin
                ' field.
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

                ' 33 is an index into the workbook's colour palette.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' Holds the first free row under the data. With the header row and one data row,
                ' used rows is 2, so cnt is 3.
                Dim cnt As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' The selection runs down then right from A1, covering the header row and every
                ' contiguous data row across all 57 columns.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & cnt & "").Select
                ' Pasting transposed at A{cnt} turns the 57 columns into 57 rows. The labels land
                ' in column A and each record's values in the next column (B for a single row).
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Deletes the original rows bottom-up so each index still points at an original
                ' row. With cnt = 3 it deletes row 2 then row 1, which moves the transposed block
                ' up to A1.
                For i = cnt - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next i
                Try
                    ' After the transpose, the value rows are fixed: 1 to 3 are the three leading
                    ' dates, 9 is the PIN, 24, 26 and 28 are service tax codes, 33 to 44 run from
                    ' mobile numbers to user account ids, and 46 to 53 are the year and quarter
                    ' begin and end dates.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    ' End(xlToRight) widens the selection to any further value columns, so right
                    ' alignment also covers extra records when the query returned several rows.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    ' Any failure in this alignment block is ignored, so a formatting problem
                    ' cannot stop the date read-back below.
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
                    ' A split at column 1 with no row split, then frozen, keeps the label column
                    ' visible while scrolling across value columns.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' Both calls share one empty Catch, so an exception in the first also skips
                    ' the second.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' B46 holds the current-year begin date after the transpose. It is formatted
                    ' as MMM-dd-yyyy and copied so its displayed text can be read from the
                    ' clipboard below.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select

                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception

                End Try
                Try
                    ' Reads the text Excel placed on the clipboard from the copy of B46. If the
                    ' copy above failed, this is whatever text the clipboard already held.
                    Dim clipboardValue As String = Clipboard.GetText()
                    ' StartDate1 receives the text as copied, before any reformatting.
                    StartDate1 = clipboardValue
                    Try
                        ' If CDate can parse the text, it is rewritten as dd-MM-yyyy so it ends in
                        ' the four-digit year. If parsing fails, the copied text is kept as is.
                        clipboardValue = Format(CDate(clipboardValue), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' Takes the last four characters as the year; a value ending in a four-digit
                    ' year yields that year. Text shorter than four characters throws here, and
                    ' the outer Catch then leaves both text boxes unchanged.
                    Mon_Year = clipboardValue.Substring(clipboardValue.Length - 4)
                    Txt_YearBegin.Text = Mon_Year
                    ' The starting-period box receives the reformatted text, or the raw copied
                    ' text if parsing failed.
                    Txt_StartingPeriod1.Text = clipboardValue
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                ' Alerts stay off so deleting the sheet does not raise Excel's confirmation
                ' prompt.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' Deletes the temporary sheet by the name it was actually given. If that
                    ' lookup fails, the reference saved at creation is used instead.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' Any failure from the QueryTable step onward ends here. The temporary sheet is
                ' then not deleted and the text boxes may not be filled.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            ' Normal completion closes the progress bar just as each error path does.
            EndProgressBar()
        Catch ex As Exception
            ' Catches failures outside the inner handlers, such as adding or naming the sheet or
            ' creating the QueryTable, when the inner Try at 41 did not return early.
            EndProgressBar()
            Exit Sub
        Finally
            ' Runs after every Exit Sub above too, so Excel is never left with screen updating or
            ' alerts switched off.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

End Class
