' Reads a company's settings record from an ODBC data source through late-bound ADODB objects,
' puts it into a new worksheet with an Excel QueryTable, and reshapes it into a two-column
' field/value list. The recordset's select list fixes the column order, and the hard-coded header
' labels follow the same order. After the header and data rows are transposed, each field sits on
' the row matching its position, so later steps address cells such as B46 by row number. The "This
' Year Begin Date" value is then read back through the clipboard to derive the starting year shown
' on the form, and the temporary sheet is deleted. Excel alerts and screen updating stay off
' throughout and are restored in the outer Finally on every exit path.
Imports System.Reflection
Imports Microsoft.Office.Interop

Partial Public Class Frm_RatioAnalysis
    Inherits Form

#Region "Functions"
    ''' <summary>
    ''' Runs the whole import in one pass: connect, query, fill a sheet, relabel, transpose, format,
    ''' extract the year, then delete the sheet. If the connection fails it returns without a
    ''' message. If the query fails it shows a message, closes this form and returns. Later failures
    ''' are caught so the progress bar is ended and Excel settings are restored.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Turned off here and switched back on in the Finally block at the end, which also runs
        ' when an inner Exit Sub leaves early.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim ColumnHead As String = Nothing
            Dim TableHead As String = Nothing

            ' The order of these 57 select items decides the column order of the imported table
            ' and, after transposing, the row each field lands on. The labels written to row 1
            ' below and the row numbers used for alignment and for reading B46 all assume this
            ' exact order, so inserting or removing an item shifts all of them.
            ColumnHead = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            TableHead = "StatCompanyOperations"
            Dim qt As Excel.QueryTable
            Dim cn As Object = Nothing
            Dim Fld As Object = Nothing
            'Open connection to tally

            Try
                ' The DSN must match the bitness of the host process, because a 32-bit process
                ' cannot load a 64-bit ODBC driver and a 64-bit process cannot load a 32-bit one.
                If IntPtr.Size = 4 Then '' /* 4 for 32 bit and 8 for 64 bit based client system */
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection ends the progress bar and returns without any message; the
                ' outer Finally still restores alerts and screen updating.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' Failures of HttpReplace here and at its later calls are swallowed so they do not
            ' stop the import.
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            Dim iRow As Integer
            iRow = 1
            Try
                Fld = CreateObject("ADODB.Recordset")
                Fld.CursorLocation = 3 'adUseClient
                ' Arguments 1 and 3 are the ADO values for a keyset cursor and optimistic locking.
                ' Any failure here, including an unreachable data source, lands in the Catch
                ' below.
                Fld.Open("Select " + ColumnHead + " from  " + TableHead + " ", cn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Treats any query failure as the data source not being open: it closes the
                ' connection, shows the message, closes this form and returns before a worksheet
                ' has been added.
                cn.Close()
                HttpReplace()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try


            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' The new sheet becomes the active sheet, and every later step works through
            ' ActiveSheet and Selection, so nothing may change the active sheet or the selection
            ' until the sheet is deleted at the end.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(Missing.Value, Missing.Value, Missing.Value, Missing.Value)
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                ' Renaming fails when a sheet called StartYear already exists; the fallback
                ' appends the current millisecond, giving a name like StartYear_437.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond
            End Try
            ' Holds the new sheet so it can still be deleted at the end even if looking it up by
            ' name fails.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' Binding the open recordset as the QueryTable's connection writes the field names to
            ' row 1 and the record values below, starting at A1 of the active sheet.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Fld, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            qt.Refresh()

            ' The data is already in the cells after Refresh, so the recordset and connection are
            ' closed and released here.
            Fld.Close()
            cn.Close()
            cn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Dim lastRow
                ' Takes the header span from A1 rightward to the last filled cell before a blank
                ' in row 1.
                lastRow = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                lastRow.Select()
                ' Strips the "$" that unaliased select items such as $Name keep in their field
                ' names.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                      MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Each label replaces the header at the same position in the select list. For
                ' example, column 46 gets "This Year Begin Date" for $_ThisYearBeg, so these 57
                ' writes must stay aligned with ColumnHead.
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
                Globals.ThisAddIn.Application.ActiveSheet.columns().autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Dim endrow As Integer
                ' Points one row past the imported block. A header plus one record fills 2 rows,
                ' giving endrow = 3, where the transposed copy is pasted so it does not overlap
                ' the source.
                endrow = (Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count) + 1
                'copying data in columns that have values & convertnig column to rows

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Dim lastrowcount, lastcolcount
                ' Extends the selection down column A and then right along row 1 to get the whole
                ' header-plus-data block. This relies on both runs having no blank cell before
                ' their end; with one record the block is A1:BE2.
                lastrowcount = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown))
                lastrowcount.Select()
                lastcolcount = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                lastcolcount.Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & endrow & "").Select()
                ' Transpose turns each column into a row, so the 57 fields become rows endrow
                ' through endrow+56, with labels in column A and values in column B. With endrow =
                ' 3 that is A3:B59.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation. _
                    xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)


                ' Deleting from row endrow-1 upward removes the original block while each index
                ' still points at the intended row. Afterwards the transposed list starts at row
                ' 1, so field n sits on row n.
                For iRow = endrow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(iRow, 1).Entirerow.delete()
                Next
                Try
                    ' These rows hold the dates, codes, numbers and year and quarter boundaries
                    ' (rows 1-3, 9, 24, 26, 28, 33-44 and 46-53 in select-list order),
                    ' right-aligned from column B across. Any failure only skips the remaining
                    ' alignment.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    Dim rangeB1 = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    rangeB1.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Dim rangeB9 = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    rangeB9.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    Dim rangeB24 = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    rangeB24.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    Dim rangeB26 = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    rangeB26.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    Dim rangeB28 = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    rangeB28.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Dim rangeB33 = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    rangeB33.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Dim rangeB46 = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    rangeB46.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' With SplitColumn 1 and SplitRow 0, freezing keeps column A, which holds the
                    ' field labels, visible while scrolling right.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True


                ' Autofit runs again because the transpose moved the labels into column A and the
                ' values into column B, so the earlier widths no longer fit.
                Globals.ThisAddIn.Application.ActiveSheet.columns().autofit()
                Try
                    ' Failures in these two calls are ignored so the year extraction below still
                    ' runs.
                    HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' Row 46 holds This Year Begin Date after the transpose, so B46 is the current
                    ' year's start.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select

                    ' The fixed number format gives the copied text a known month-day-year shape,
                    ' whatever format the import left on the cell.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex1 As Exception

                End Try

                Try
                    ' The copied cell's displayed text is read back from the clipboard, and
                    ' StartDate1 receives it unchanged.
                    Dim datavalue As String = Clipboard.GetText()
                    StartDate1 = datavalue
                    Try

                        ' Reformats to day-month-year so the four-digit year ends the string; if
                        ' CDate cannot parse the text, the original text is kept.
                        datavalue = Format(CDate(datavalue), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' The last four characters of a dd-MM-yyyy string are the year, which goes
                    ' into Mon_Year and the start-year text box. Any failure here leaves both
                    ' unchanged.
                    Dim yy As String = datavalue.Substring(datavalue.Length - 4)
                    Mon_Year = yy
                    Txt_StartYear.Text = Mon_Year
                Catch ex3 As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                ' Alerts are off so deleting the sheet does not raise Excel's confirmation prompt.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' Deletes the sheet by name; if that lookup fails, the held reference is
                    ' deleted instead. The sheet's contents are no longer needed once the year has
                    ' been read.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' Any failure in the formatting and extraction stage ends the progress bar and
                ' re-enables alerts, and the sheet is left in place.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' Reached both after the normal path and after the Catch above.
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' Catches failures outside the inner handlers, such as adding the sheet or refreshing
            ' the QueryTable.
            GlobalVariable1.EndProgressBar()
        Finally
            ' Runs on every exit, including the early Exit Sub calls, and restores the two
            ' settings turned off at the start.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub

#End Region
End Class
