' Reads one company record from an ODBC data source through ADO and turns it into a form value,
' using Excel as scratch space. The recordset feeds a QueryTable on a new temporary worksheet. The
' header row is renamed by column position, and the two-row table is transposed into a label
' column A and a value column B. The value in B47 ("This Year End Date") is copied through the
' clipboard into `EndDate1` and the `Dtp_EndDate` picker. The temporary sheet is deleted before
' returning, and the outer `Finally` restores Excel's alert and screen-update settings on every
' exit path.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing
Partial Public Class Frm_GSTR2
    Inherits System.Windows.Forms.Form

#Region "Getting Active Financial years from Tally"

    ''' <summary>
    ''' The steps must run in order: the connection must open before the recordset, and the
    ''' recordset must be open before the QueryTable is built on it. Every failure ends the progress
    ''' bar; only a failed query shows a message and closes the form.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()

        ' Alerts and screen updates are off while the temporary sheet is built, so the user sees
        ' no prompts or flicker. Both are turned back on when the method ends.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try

            Dim strField As String = Nothing
            Dim strTable As String = Nothing

            ' The order of these 57 fields fixes every later position. Field n becomes header
            ' column n, set at Cells(1, n) below, and after the transpose it becomes row n, so its
            ' value lands in column B of that row. Reordering or inserting fields means updating
            ' the header texts and the hard-coded B-cell addresses (B9, B24, B47 and the rest)
            ' too.
            strField = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            strTable = "StatCompanyOperations"

            Dim qt As Microsoft.Office.Interop.Excel.QueryTable
            Dim db As Object = Nothing
            Dim rs As Object = Nothing
            Dim a As Integer
            Try
                ' `IntPtr.Size` is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN is
                ' chosen to match the bitness of the running Excel process.
                If IntPtr.Size = 4 Then
                    db = CreateObject("ADODB.Connection")
                    db.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    db = CreateObject("ADODB.Connection")
                    db.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' Failures from `HttpReplace` are ignored here and at each later call, so they never
            ' stop the import.
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' `a` is reused later as the row counter for the bottom-up delete loop.
            a = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                rs.CursorLocation = 3 'adUseClient
                ' In ADO, cursor type 1 is a keyset cursor and lock type 3 is optimistic locking.
                ' Together with the client-side cursor above, this gives a fully fetched recordset
                ' that the QueryTable can read.
                rs.Open("Select " & strField & " from  " & strTable & " ", db, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                HttpReplace()
                db.Close()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End Try

            ' The progress bar starts only after the connection and recordset both succeed. The
            ' earlier failure paths still call `EndProgressBar` so the UI is left consistent.
            StartProgressBar()
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' `Sheets.Add` makes the new sheet active. The code below relies on `ActiveSheet`
            ' being this sheet until it is deleted.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear_" & Now.Millisecond
            End Try
            ' A reference is kept so the sheet can be deleted later whatever name it ended up
            ' with.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' The recordset is the QueryTable's data source and A1 of the active sheet is its
            ' destination. After `Refresh`, row 1 holds field names and row 2 holds the company
            ' record.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(rs, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            Try
                qt.Refresh()
            Catch ex As Exception
                objTempSheet.delete
                Throw
            Finally
                rs.Close()
                db.Close()
                db = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selecting from A1 to `End(xlToRight)` covers the contiguous header cells in row
                ' 1. The partial-match replace strips every "$" from them, so "$Name" becomes
                ' "Name".
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Dim abcwrksht = Globals.ThisAddIn.Application.ActiveSheet
                Dim abcworksheet_range = abcwrksht.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                abcworksheet_range.Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' All 57 header texts are overwritten by position. These become the labels in
                ' column A after the transpose, so each must stay at the same index as its field
                ' in `strField`.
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

                ' Formatting is applied before the copy, so the `xlPasteAll` paste carries it
                ' over. The bold header row becomes a bold label column.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' With the header in row 1 and one data row in row 2, `UsedRange` has 2 rows, so
                ' `rowcount` is 3. That is the first free row, where the transposed copy is
                ' pasted.
                Dim rowcount As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Dim abc = Globals.ThisAddIn.Application.ActiveSheet
                ' `End(xlDown)` from A1 stops at the last contiguous filled cell, which is A2 when
                ' the record's first field has a value. Extending right from there gives the whole
                ' table, A1:BE2 for 57 columns.
                Dim worksheet_range = abc.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown))
                worksheet_range.Select()
                abc = Globals.ThisAddIn.Application.ActiveSheet
                worksheet_range = abc.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                worksheet_range.Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rowcount & "").Select()
                ' Transposing the 2×57 block at A3 writes a 57×2 block in A3:B59. Column A holds
                ' the labels and column B holds the values.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:= _
                    False, Transpose:=True)
                ' Rows are deleted bottom-up (2, then 1 in the example) so each deletion does not
                ' shift the next row index. The transposed block then moves up to A1:B57.
                For a = rowcount - 1 To 1 Step -1
                    Dim Rowdelete As Object
                    Rowdelete = Globals.ThisAddIn.Application.ActiveSheet.Cells(a, 1)
                    Rowdelete.Entirerow.delete()
                Next
                ' These row numbers are the positions of the date, PIN, code, phone and period
                ' fields in `strField`. Their value cells are right-aligned. Formatting failures
                ' here are ignored.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    abc = Globals.ThisAddIn.Application.ActiveSheet
                    worksheet_range = abc.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    worksheet_range.Select()
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = XlHAlign.xlHAlignRight
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    abc = Globals.ThisAddIn.Application.ActiveSheet
                    worksheet_range = abc.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    worksheet_range.Select()
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = XlHAlign.xlHAlignRight
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    abc = Globals.ThisAddIn.Application.ActiveSheet
                    worksheet_range = abc.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    worksheet_range.Select()
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = XlHAlign.xlHAlignRight
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    abc = Globals.ThisAddIn.Application.ActiveSheet
                    worksheet_range = abc.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    worksheet_range.Select()
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = XlHAlign.xlHAlignRight
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    abc = Globals.ThisAddIn.Application.ActiveSheet
                    worksheet_range = abc.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    worksheet_range.Select()
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = XlHAlign.xlHAlignRight
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    abc = Globals.ThisAddIn.Application.ActiveSheet
                    worksheet_range = abc.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    worksheet_range.Select()
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = XlHAlign.xlHAlignRight
                    End With


                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    abc = Globals.ThisAddIn.Application.ActiveSheet
                    worksheet_range = abc.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    worksheet_range.Select()
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = XlHAlign.xlHAlignRight
                    End With
                Catch ex As Exception

                End Try
                ' Freezing at column 1 with no split row keeps the label column visible while
                ' scrolling right.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Failures in these two calls are ignored so the end-date extraction below still
                ' runs.
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' Row 47 holds the "This Year End Date" value. The number format is set first
                    ' so that the copied clipboard text appears in MMM-dd-yyyy form.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch ex As Exception

                End Try
                Try
                    ' `Clipboard.GetText` returns the cell's displayed text from the copy above.
                    ' The raw text is stored in `EndDate1`.
                    Dim returnvalue As String = System.Windows.Forms.Clipboard.GetText()
                    EndDate1 = returnvalue
                    Try
                        returnvalue = (Format(CDate(returnvalue), "dd-MM-yyyy"))
                    Catch ex As Exception

                    End Try
                    ' `CDate` parses the text with the current culture. If parsing fails, the
                    ' error is swallowed and the picker keeps its previous value.
                    Me.Dtp_EndDate.Value = CDate(EndDate1)
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The sheet is deleted by name through the active workbook first. If that fails,
                ' the stored reference is used. Alerts are off so no confirmation dialog appears.
                Try
                    Globals.ThisAddIn.Application.ActiveWorkBook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try


            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        Finally
            ' This runs on every path, including the early `Exit Sub` returns, so Excel is never
            ' left with alerts or screen updating turned off.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub


#End Region

End Class
