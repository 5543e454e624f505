' Reads the current company's details from Tally through an ODBC data source and lays them out on
' a temporary worksheet. It then uses the This Year End Date value to set the form's end-date
' picker and deletes the sheet again. A single method drives the whole path: it opens an ADO
' connection and recordset, pours the recordset into a new sheet through a QueryTable, relabels
' the 57 header cells, transposes the block so each field becomes a row, and reads cell B47 back
' through the clipboard. Excel alerts and screen updating are switched off for the run and
' restored in the outer Finally, which also runs on the early Exit Sub paths. HttpReplace,
' Delimiters and the Hormonise calls each sit in their own Try block whose errors are ignored, so
' only connection, query and layout errors change the flow.
Imports Microsoft.Office.Interop

Partial Public Class Frm_MultipleCompanyTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects an active workbook in Excel and a reachable Tally ODBC source. The progress bar is
    ''' started only after the query has opened, and it is stopped on every path that follows.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Both settings stay off while the sheet is built and transformed, which hides the
        ' intermediate layouts; the outer Finally turns them back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            'GET COMPANY INFO
            Dim fldnames As String
            Dim tblnames As String


            ' The order of these 57 fields fixes the column order of the query result. The labels
            ' written to row 1 and the row positions used after transposing, such as B47, all
            ' assume this order, so inserting or removing a field shifts every one of them.
            fldnames = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            tblnames = "StatCompanyOperations"

            Dim rs As Object = Nothing
            Dim qt As Excel.QueryTable

            Dim strCompany As Object = Nothing

            'checks for the 32 or 64 bit installation and use the DSN accordingly
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN follows
                ' the bitness of the Excel process hosting the add-in, not that of Windows.
                If IntPtr.Size = 4 Then
                    strCompany = CreateObject("ADODB.Connection")
                    strCompany.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    strCompany = CreateObject("ADODB.Connection")
                    strCompany.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the connection cannot be opened, the progress bar is stopped and screen
                ' updating is restored so the message is visible. Exit Sub still passes through
                ' the outer Finally.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                ' Each HttpReplace call is wrapped separately, so an error inside it never stops
                ' the import.
                HttpReplace()
            Catch ex As Exception

            End Try

            ' ly is used only as the row counter of the delete loop, which overwrites this
            ' starting value.
            Dim ly As Integer = 1

            Try
                rs = CreateObject("ADODB.Recordset")
                rs.CursorLocation = 3 'adUseClient
                ' Cursor type 1 and lock type 3 are ADO's keyset cursor and optimistic locking.
                ' With the client-side cursor set above, the result is held in the recordset that
                ' the QueryTable reads later.
                rs.Open("Select " & fldnames & " from  " & tblnames & " ", strCompany, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' When the query fails, the connection is closed and the form itself is closed. A
                ' failed connection above leaves the form open instead.
                strCompany.Close()
                HttpReplace()

                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Me.Close()
                Exit Sub
            End Try

            STartProgressBar()

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add inserts a new sheet and makes it active. Every later ActiveSheet
            ' reference in this method relies on that sheet staying active.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming fails when a sheet named EndYear already exists, and the fallback then
                ' appends the current millisecond, a value from 0 to 999.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear_" & Now.Millisecond
            End Try
            ' The name actually given is kept so the sheet can be deleted by name, both on success
            ' and in the error handler.
            Dim TempSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name

            Try
                ' Delimiters runs just before the QueryTable is created, and any error from it is
                ' ignored.
                Delimiters()
            Catch ex As Exception

            End Try
            ' The QueryTable is bound to the open recordset, with A1 of the new sheet as its
            ' destination. Nothing is written to the sheet until Refresh runs.
            qt = (Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index)).QueryTables.Add(Connection:=rs, Destination:=(Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index)).Range("A1"))
            ' cDs is a form field. It is reset to an empty DataSet here and is not filled by this
            ' method.
            cDs = New DataSet


            Try
                ' Refresh copies the header row and one row per record into the sheet. The Finally
                ' closes the recordset and the connection whether or not Refresh succeeds. A
                ' Refresh error goes to the outer Catch, which only stops the progress bar.
                qt.Refresh()
            Finally
                rs.Close()
                strCompany.Close()
            End Try

            strCompany = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select


                ' Strips any $ left in the header cells across row 1, from A1 to the last filled
                ' column.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                    SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Column N receives the label for the Nth field of fldnames. For example, column
                ' 47 gets This Year End Date, which matches $_ThisYearEnd.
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

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' umar is the first row below the data. With a header and one company record,
                ' UsedRange has 2 rows, so umar = 3.
                Dim umar As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' Going down and then right from A1 selects the contiguous block of header and
                ' records, so the block ends at the first empty cell in column A or in row 1.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & umar & "").Select
                ' The transposed paste turns the 57 columns into rows umar to umar+56. The labels
                ' land in column A, and each record lands in its own column from B onward.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Deleting rows from umar-1 up to 1 removes the original block and moves the
                ' transposed one to row 1. Working bottom-up keeps each index pointing at an
                ' original row. With umar = 3, rows 2 and then 1 are deleted and the block moves
                ' up from row 3. Field N then sits in row N, for example This Year End Date in row
                ' 47.
                For ly = umar - 1 To 1 Step -1
                    Dim rnGE As Object = Globals.ThisAddIn.Application.ActiveSheet.Cells(ly, 1)
                    rnGE.Entirerow.delete
                Next
                Try
                    ' By field order, the right-aligned rows are the three start dates (1–3), PIN
                    ' (9), the Service Tax division, range and Commrt. codes (24, 26, 28), Mobile
                    ' Numbers through User Account Ids (33–44), and the year and quarter dates
                    ' (46–53). End(xlToRight) stretches each range to the last company column, and
                    ' alignment errors are ignored.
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
                    ' A split at column 1 and row 0, followed by FreezePanes, keeps the label
                    ' column A in view while scrolling across company columns.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                Try
                    ' If HormoniseColName throws, HormoniseWorksheetName is skipped as well, and
                    ' the method carries on.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try


                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select
                    ' B47 holds the first record's This Year End Date. It gets a fixed date format
                    ' so that the text copied to the clipboard is a date string that the next
                    ' block can convert.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception

                End Try


                Try
                    ' When Excel copies a cell, the clipboard text holds that cell's displayed
                    ' text, which here is the date in the format set above.
                    Dim AppDate As String = Clipboard.GetText()
                    EndDate1 = AppDate
                    Try
                        AppDate = Format(CDate(AppDate), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' The picker needs a date value. If the clipboard text cannot be turned into
                    ' one, the exception is swallowed and the picker keeps its current value.
                    Dtp_EndDate.Value = EndDate1
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select


                Globals.ThisAddIn.Application.DisplayAlerts = False
                'WITHOUT DELETION ALERT
                Try
                    ' The temporary sheet is deleted on success as well, so the workbook's sheets
                    ' end up as they were and only the picker value remains from the import.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TempSheetName).delete
                Catch ex As Exception

                End Try
                ' Alerts are restored straight away here. The outer Finally sets them again on
                ' every path.
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' If any step in this block fails, the remaining steps are skipped and the
                ' temporary sheet is removed from the workbook.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' Deletion by the saved name works even if another sheet has become active. An
                    ' error from the delete is ignored so that the message below is still shown.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TempSheetName).delete
                Catch ex2 As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
                ' Shows the text of the exception that stopped the layout steps.
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End Try
            ' Reached both after normal completion and after the inner error handler, so the
            ' progress bar is stopped in either case.
            EndProgressBar()
        Catch ex As Exception
            ' Errors outside the inner layout block, such as a failed Refresh, only stop the
            ' progress bar. No message is shown, and the temporary sheet stays in the workbook.
            EndProgressBar()
        Finally
            ' Runs on every exit, including the Exit Sub paths, so alerts and screen updating are
            ' switched back on however the method ends.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub

End Class
