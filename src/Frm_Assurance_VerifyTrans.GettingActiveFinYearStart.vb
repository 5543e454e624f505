' Pulls one set of company settings from an ODBC data source into a temporary worksheet and uses
' it to fill this form's start-date and year controls. The path runs in order: open an ADODB
' connection, open a recordset over a fixed 57-field list, and load it into a new sheet through an
' Excel QueryTable. The rows are then relabelled and transposed so that each field sits on its own
' row, and the cell holding the current year's begin date is read back through the clipboard. The
' temporary sheet is deleted at the end. The method writes the form fields cDs, StartDate1 and
' Mon_Year, several text boxes, and Excel's DisplayAlerts and ScreenUpdating flags.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form


#Region "Functions"
    ''' <summary>
    ''' Alerts and screen updating are switched off for the whole run. The outer Finally turns both
    ''' back on, and it also runs on the early Exit Sub paths, so every way out of the method
    ''' restores them.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Both objects are declared outside the outer Try so that its Catch can close the
        ' connection and remove the sheet if a later step throws.
        Dim oCompany As Object = Nothing
        Dim TempSheet As Object = Nothing

        Try
            Dim TlyFields As String
            Dim TlyTable As String

            ' The order of these 57 expressions matters because the header text written later into
            ' columns 1 to 57 assumes exactly this order. For example, the 46th expression,
            ' $_ThisYearBeg, lands in column 46, which later becomes row 46, the cell read as the
            ' start date. Adding, removing or reordering a field means changing the header block
            ' and the row addresses used for alignment and for the date read.
            TlyFields = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date]," & _
            "$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country]," & _
            "$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period]," & _
            "$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type]," & _
            "$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No]," & _
            "$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally]," & _
            "$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name]," & _
            "$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date]," & _
            "$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

            TlyTable = "StatCompanyOperations"

            Dim oCommand As Object
            Dim CompanyQt As Excel.QueryTable
            oCompany = Nothing
            oCommand = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the bitness of the running Excel process, as ODBC drivers must.
                If IntPtr.Size = 4 Then
                    oCompany = CreateObject("ADODB.Connection")
                    oCompany.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    oCompany = CreateObject("ADODB.Connection")
                    oCompany.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Dim Curr_Row As Int32 = 1
            Try
                oCommand = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is ADO's client-side cursor, and the Open arguments 1 and 3 are
                ' the keyset cursor type and optimistic locking. The query text is built only from
                ' the two constant strings above.
                oCommand.CursorLocation = 3

                oCommand.Open("Select " & TlyFields & " from  " & TlyTable & " ", oCompany, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                If oCompany IsNot Nothing Then oCompany.Close()
                oCompany = Nothing
                HttpReplace()
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet active, and every later ActiveSheet and Cells
            ' reference depends on it still being the active sheet.
            TempSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Dim TempSheetName As String = "StartYear"
            ' Renaming fails if a sheet called StartYear already exists. The fallback appends the
            ' current millisecond (0 to 999), for example StartYear_417. The final name is kept in
            ' TempSheetName so the exact sheet can be deleted by name later.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = TempSheetName
            Catch ex As Exception
                TempSheetName = "StartYear_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = TempSheetName
            End Try


            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' The open recordset itself serves as the QueryTable's connection, and A1 is the
            ' destination, so the header row lands in row 1 and the records start in row 2.
            CompanyQt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index). _
                QueryTables.Add(Connection:=oCommand, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New Data.DataSet
            ' Refresh copies the recordset into the cells, which is why the connection can be
            ' closed straight after. cDs is only given a fresh empty DataSet here and is never
            ' filled by this method.
            CompanyQt.Refresh()
            oCompany.Close()
            oCompany = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                ' Selects row 1 from A1 to the last filled cell on the right and strips "$" from
                ' the headers. For the first 57 columns, the lines that follow overwrite these
                ' headers with fixed text anyway.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                    SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                    ReplaceFormat:=False)

                ' Fixed labels for columns 1 to 57, in the same order as the field list. After the
                ' transpose these become the row labels in column A.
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
                ' ColorIndex 33 is an index into the workbook's colour palette, not an RGB value.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' iRow is the first empty row below the loaded block. With a header and one
                ' record, UsedRange has 2 rows, so iRow is 3. This count assumes the data starts
                ' at row 1, which holds because the QueryTable's destination is A1.
                Dim iRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                '----------------ENABLE ALIGNMENTS ON SPLASH SHEET
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()

                ' Extends the selection from A1 down and then right, giving the whole
                ' header-plus-records block as long as column A and row 1 have no gaps.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                '----------------ENABLE ALIGNMENTS ON SPLASH SHEET

                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & iRow & "").Select()
                ' Pasting with Transpose turns each column into a row. With one record, the
                ' 2-by-57 block becomes 57 rows by 2 columns starting at row iRow: labels in
                ' column A and values in column B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Deletes the original rows from the bottom up, so each deletion only shifts rows
                ' below it and the loop index stays valid. With iRow = 3, rows 2 and then 1 are
                ' removed, which moves the transposed block up to row 1. Every fixed address after
                ' this assumes that.
                For i = iRow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next

                ' After the transpose, row n holds field n. These ranges right-align the value
                ' cells for rows 1 to 3, 9, 24, 26, 28, 33 to 44 and 46 to 53, from column B to
                ' the last filled column. Failures here only affect alignment, so they are
                ' ignored.
                Try
                    '-------ENABLE ALIGNMENT IN SPLASH SHEET
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    '-------ENABLE ALIGNMENT IN SPLASH SHEET

                Catch ex As Exception

                End Try


                ' A split at column 1 plus FreezePanes keeps the column A labels in view while the
                ' value columns scroll.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Dim tempWindow As Window = Globals.ThisAddIn.Application.ActiveWindow
                tempWindow.SplitColumn = 1
                tempWindow.SplitRow = 0
                tempWindow = Nothing
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Any error from these two calls is ignored, so they cannot stop the date read
                    ' that follows.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                ' B46 holds the first record's This Year Begin Date after the transpose. The cell
                ' is given a fixed month-name format before Copy, so the clipboard text has a
                ' known layout regardless of the machine's regional date setting.
                Try
                    'PlaceDateinCell ---- Date in Excel is stored as numbers. When writing a Date to an Excel Sheet using any of these tools - OLEDB, Syncfusion, Microsoft.Interop, ClosedXml, they store the date maintaining its date format - dd/mm/yyyy format or mm/dd/yyyy format
                    'Changing Date Format does not change the content in the cell. It is just being presented and stored in the way it is stored in the machine.  The regional settings of windows will have a default date format as, say, dd/mm/yyyy. (in India)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch ex As Exception

                End Try

                Try
                    ' Reads the copied cell as text. StartDate1 keeps this raw text, while myData1
                    ' is reparsed with CDate and rewritten as dd-MM-yyyy. If CDate fails, myData1
                    ' stays as the raw text.
                    Dim myData1 As String = Clipboard.GetText()
                    StartDate1 = myData1
                    Try
                        myData1 = Format(CDate(myData1), "dd-MM-yyyy")

                    Catch ex As Exception

                    End Try
                    ' The date picker is set from the raw clipboard text, not from the reformatted
                    ' string.
                    Dtp_StartDate_Inv.Value = StartDate1
                    ' In dd-MM-yyyy form the last four characters are the year, which becomes
                    ' Mon_Year and the year text box. A string shorter than four characters makes
                    ' Substring throw, and the Catch then skips this and the remaining
                    ' assignments, leaving those controls unchanged.
                    Mon_Year = myData1.Substring(myData1.Length - 4)
                    Txt_YearBegin.Text = Mon_Year
                    Txt_StartingPeriod.Text = myData1
                    Txt_StartingPeriod1.Text = myData1
                Catch ex As Exception

                End Try


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' The sheet is deleted by the name actually assigned earlier, with alerts off to
                ' suppress Excel's delete confirmation. TempSheet is then cleared so the outer
                ' Catch will not try to delete it a second time.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TempSheetName).delete()
                TempSheet = Nothing

                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' This Catch covers the formatting, transpose and date-read block. It ends the
                ' progress bar and turns alerts back on, but it does not remove the temporary
                ' sheet.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            ' Normal path: the progress bar is ended once all steps have finished, or after the
            ' inner Catch has handled a failure.
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' Reached when adding or naming the sheet, creating the QueryTable or refreshing it
            ' throws. The temporary sheet is removed with alerts off and the connection is closed,
            ' if each still exists.
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = False
            If TempSheet IsNot Nothing Then TempSheet.Delete()
            TempSheet = Nothing
            If oCompany IsNot Nothing Then oCompany.Close()
            oCompany = Nothing
        Finally
            ' Runs on every exit, including the early Exit Sub returns after a failed connection
            ' or query, so Excel is never left with screen updating or alerts switched off.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

    End Sub
#End Region

End Class
