' Reads the company's statutory and period settings from Tally through an ODBC data source and
' sets the form's end-date picker from the current financial year's end date.
' GettingActiveFinYearEnd pulls one query of 57 fields into a new scratch worksheet through an
' Excel QueryTable. It relabels the header row, then transposes the block so that each field
' becomes a row with its caption in column A and its value in column B. Field n of the select list
' therefore always lands in row n, which is how the year-end value is found at B47. That cell is
' read back through the clipboard, and the scratch sheet is then deleted. Any failure ends the
' progress bar, and the Finally block always restores Excel's alert and screen-updating settings.
Partial Class Frm_JournalRegisterColumnar
    Inherits System.Windows.Forms.Form

    Private Sub GettingActiveFinYearEnd()

        ' Alerts are switched off so that deleting the scratch sheet later does not show a
        ' confirmation prompt, and screen updating stays off while the sheet is built. The outer
        ' Finally turns both back on on every exit path.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try

            Dim strhormone As String = Nothing

            ' The order of this select list fixes the column order of the query result, and from
            ' that the row order after the transpose. The captions written to row 1 and the
            ' hard-coded cells B47, B1:B3 and so on depend on it. For example, $_ThisYearEnd is
            ' the 47th field, so its value ends up in B47. Inserting or removing a field shifts
            ' every later row.
            strhormone = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            Dim ActiveTable As String = Nothing
            ActiveTable = "StatCompanyOperations"

            Dim TheDataTable1 As Microsoft.Office.Interop.Excel.QueryTable
            Dim TheConnection As Object = Nothing
            Dim TheRecord As Object = Nothing

            Try
                ' The DSN is chosen by process bitness, because a 32-bit process can only use a
                ' 32-bit ODBC driver and a 64-bit process a 64-bit one. IntPtr.Size is 4 in a
                ' 32-bit process and 8 in a 64-bit process.
                If IntPtr.Size = 4 Then
                    ' We have a 32-bit process
                    ' Use the 32 bit ODBC driver.
                    TheConnection = _
                        CreateObject("ADODB.Connection")
                    TheConnection.Open("DSN=TallyODBC_9000;")


                ElseIf IntPtr.Size = 8 Then
                    ' We have a 64 bit process.
                    ' Use the 64 bit ODBC driver.
                    TheConnection = _
                        CreateObject("ADODB.Connection")
                    TheConnection.Open("DSN=TallyODBC64_9000;")
                End If

            Catch EX As Exception
                ' If the data source cannot be opened, the method quietly stops after restoring
                ' screen updating. No sheet has been added yet, so there is nothing to clean up.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch EX As Exception
            End Try
            Dim i As Integer = 1

            Try

                TheRecord = CreateObject("ADODB.Recordset")


                ' A CursorLocation of 3 is ADO's client-side cursor. The later Open arguments 1
                ' and 3 request a keyset cursor with optimistic locking.
                TheRecord.CursorLocation = 3
                TheRecord.Open("Select " & strhormone & " from  " & ActiveTable & " ", TheConnection, 1, 3)

                Try
                    HttpReplace()
                Catch EX As Exception
                End Try
            Catch Ex As Exception
                ' A failed query is taken to mean that Tally has no company open. The connection
                ' is closed, the user is told, and the whole form is closed, not just this step.
                HttpReplace()

                EndProgressBar()

                If TheConnection IsNot Nothing Then TheConnection.Close()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End Try
            GlobalVariable1.STartProgressBar()
            Try
                HttpReplace()
            Catch EX As Exception
            End Try
            ' The new sheet becomes the active sheet. Every later ActiveSheet and Selection
            ' reference relies on it staying active until it is deleted at the end.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim EndYearSheetName As String = "EndYear"
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = EndYearSheetName
            Catch EX As Exception
                ' Renaming fails if a sheet called EndYear already exists. The current time's
                ' millisecond (0 to 999) is then appended instead, and EndYearSheetName keeps
                ' whichever name was applied so that the same sheet can be deleted later.
                EndYearSheetName = "EndYear_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = EndYearSheetName
            End Try

            Try
                Delimiters()
            Catch EX As Exception
            End Try
            ' The QueryTable is bound to the already-open recordset and writes from A1 on the
            ' scratch sheet. Headers go in row 1 and data rows follow.
            TheDataTable1 = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=TheRecord, _
                                    Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))


            cDs = New System.Data.DataSet

            Try
                ' If the refresh fails, the recordset, the connection and the scratch sheet are
                ' each released in their own Try, so that one failure does not stop the rest. The
                ' rethrow is then caught by the outermost Catch, which ends the progress bar.
                TheDataTable1.Refresh()
            Catch
                Try
                    TheRecord.Close()
                Catch
                End Try
                Try
                    TheConnection.Close()
                Catch
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(EndYearSheetName).delete
                Catch
                End Try
                Throw
            End Try

            ' After Refresh the data lives in the worksheet, so the recordset and connection are
            ' no longer needed.
            TheRecord.Close()
            TheConnection.Close()

            TheConnection = Nothing

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False


                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' This selects row 1 from A1 rightward to the last contiguous filled header cell.
                ' For 57 fields that is A1:BE1.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                ' Unaliased fields can keep the leading "$" of their source name in the header.
                ' The fixed captions below overwrite all 57 headers anyway.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Column n is given the caption for the nth field of strhormone. These captions
                ' become the column A labels after the transpose.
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
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Dim ix1 As Integer
                ' ix1 is the first empty row below the query output. With one data row the used
                ' range is rows 1 to 2, so ix1 is 3.
                ix1 = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Extending down and then right selects the whole header-plus-data block, for
                ' example A1:BE2.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()


                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & ix1 & "").Select()
                ' Pasting with Transpose turns the 2-by-57 block into 57-by-2 starting at A3,
                ' which fills A3:B59. Column A gets the captions and column B the values.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' The original rows above ix1 are deleted from the bottom up so that the row
                ' numbers still to be deleted do not shift. In the example, rows 2 and then 1 are
                ' removed, and the transposed block moves up to A1:B57.
                For i = ix1 - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next i
                Try


                    ' These row numbers are field positions from the select list: rows 1 to 3 are
                    ' the first three fields, and rows 46 to 53 are the year and quarter
                    ' boundaries. Their values are right-aligned from column B to the right. A
                    ' failure here only skips the remaining alignment steps.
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
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' Splitting after column 1 and freezing keeps the caption column visible while
                    ' scrolling right.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try



                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' B47 holds the 47th field, the current year's end date. It is given a fixed
                    ' display format and then copied, so the clipboard receives its displayed text
                    ' rather than the underlying serial value.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"

                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch EX As Exception

                End Try
                Try
                    Dim pt As String
                    ' Reading the value this way replaces whatever the user had on the clipboard.
                    ' EndDate1 keeps the raw text as it was copied.
                    pt = Clipboard.GetText
                    EndDate1 = pt
                    Try
                        pt = Format(CDate(pt), "dd-MM-yyyy")
                    Catch ex4 As Exception

                    End Try
                    ' CDate parses the text under the current culture. If it fails, the error is
                    ' swallowed and the picker keeps its previous value.
                    Dtp_EndDate.Value = CDate(EndDate1)

                Catch ex4 As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The scratch sheet has served its purpose once the date is read, so it is
                    ' removed by the name recorded earlier. Alerts are still off, so no prompt is
                    ' shown.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(EndYearSheetName).delete
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' A failure during formatting or extraction leaves the scratch sheet in the
                ' workbook, because the deletion above is skipped.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            GlobalVariable1.EndProgressBar()
        Catch EX As Exception
            ' This also receives the exception rethrown after a failed QueryTable refresh.
            GlobalVariable1.EndProgressBar()
        Finally
            ' These settings are restored however the method exits, including the early Exit Sub
            ' paths.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub
End Class
