' Reads company and period settings from an ODBC data source into a temporary worksheet, then
' takes the current financial-year start date from it to fill the form's start-date controls.
' GettingActiveFinYearStart opens an ADO connection and recordset and loads the recordset into a
' QueryTable on a newly added sheet. It then relabels and transposes the result so the field
' labels run down column A, and formats the sheet. The This Year Begin Date value is copied
' through the clipboard and parsed into StartDate1, Mon_Year, Dtp_StartDate and
' Txt_StartingPeriod. The temporary sheet is deleted at the end, and the Finally block restores
' the alert and screen-updating state on every exit path, including the early Exit Sub returns.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing.Printing
Imports Microsoft.Office.Tools.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing
Partial Public Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Nearly every step acts on Excel's ActiveSheet and Selection, so the sheet added here must
    ''' stay active until it is deleted; activating another sheet midway would send the formatting
    ''' and the clipboard read to the wrong sheet.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Alerts stay off through the sheet rename and delete. Screen updating is off while the
        ' temporary sheet is built. Both are turned back on when the routine ends.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try
            Dim StrFields As String = Nothing
            Dim StrFrom As String = Nothing
            ' Each $field becomes one column of the query result, in this order, 57 in all. The
            ' header labels written later, the right-aligned row numbers and the B46 cell all
            ' depend on these positions, so adding, removing or reordering a field means updating
            ' those indexes as well.
            StrFields = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            ' Each record returned from this table becomes its own value column after the
            ' transpose further down.
            StrFrom = "StatCompanyOperations"

            Dim pQT As QueryTable
            Dim cnt As Object = Nothing
            Dim rststr As Object = Nothing
            Try
                ' The DSN is chosen by process bitness: IntPtr.Size is 4 in a 32-bit process and 8
                ' in a 64-bit one, and each bitness needs its own registered ODBC DSN.
                If IntPtr.Size = 4 Then
                    cnt = CreateObject("ADODB.Connection")
                    cnt.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cnt = CreateObject("ADODB.Connection")
                    cnt.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the connection cannot be opened, the routine leaves quietly after ending the
                ' progress bar; the outer Finally still restores alerts and screen updating.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' Errors from HttpReplace are ignored here and at the other wrapped calls, so its
                ' outcome never stops the import.
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim cntr As Integer = 1
            Try
                rststr = CreateObject("ADODB.Recordset")
                ' These are standard ADO constants: CursorLocation 3 is a client-side cursor, and
                ' the 1 and 3 passed to Open are a keyset cursor and optimistic locking.
                rststr.CursorLocation = 3
                rststr.Open("Select " & StrFields & " from  " & StrFrom & " ", cnt, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' A failed query closes the connection, ends the progress bar and leaves.
                ' HttpReplace is not wrapped here, so an error it raises goes to the outer Catch
                ' instead.
                HttpReplace()
                cnt.Close()
                EndProgressBar()
                Exit Sub

            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add makes the new sheet the active one, and the following lines rely on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"

            Catch ex As Exception
                ' Renaming fails if a sheet named StartYear already exists, so a millisecond
                ' suffix from 0 to 999 is tried instead; a clash on that name too goes to the
                ' outer Catch.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear" & "_" & Now.Millisecond
            End Try
            ' The reference is kept so that the sheet can still be deleted at the end if looking
            ' it up by name fails.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' An ADO recordset can be passed as a QueryTable connection. The result, with a header
            ' row of field names, lands at A1 of the new active sheet.
            pQT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rststr, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            ' Replaces the shared DataSet with an empty one; nothing in this routine fills it.
            GlobalVariable1.cDs = New DataSet()

            Try
                ' Refresh copies the recordset into the sheet, so the data no longer needs the
                ' connection afterwards.
                pQT.Refresh()
            Finally
                ' The recordset and connection are closed once Refresh has finished.
                rststr.Close()
                cnt.Close()
                cnt = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Extends the selection from A1 to the last contiguous header cell on the right,
                ' then strips every "$" from the header text in that range.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                    SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                    ReplaceFormat:=False)
                ' Labels are assigned by column position, 1 to 57, in the same order as StrFields.
                ' The names returned by the query are not used to place them.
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
                Globals.ThisAddIn.Application.ActiveSheet.Tab.Colorindex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Row 1 is made bold before the transpose; because the paste below uses
                ' xlPasteAll, the bold formatting moves with the labels into column A.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Dim Endrow As Integer
                ' Endrow is the first row below the data, because the QueryTable starts at row 1.
                ' With one record, the used range is 2 rows deep, so Endrow is 3.
                Endrow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & Endrow & "").Select()
                ' Transposing turns each field column into a row. With one record, the 2-by-57
                ' block becomes 57 rows by 2 columns starting at A3, with labels in column A and
                ' values in column B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' The original rows are deleted from the bottom up, so each index still points at
                ' an untouched row. In the one-record example, rows 2 and then 1 are removed, the
                ' transposed block moves up to A1, and field n now sits on row n.
                For cntr = Endrow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(cntr, 1).Entirerow.delete()
                Next
                Try

                    ' Right-aligns value rows by field position: rows 1 to 3 are the first three
                    ' date fields, row 9 is PIN, rows 24, 26 and 28 are the service-tax codes,
                    ' rows 33 to 44 run from mobile numbers to user account ids, and rows 46 to 53
                    ' are the year and quarter dates. Extending each selection to the right covers
                    ' every record column, and an error only skips the remaining alignment.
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
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' A SplitColumn of 1 with a SplitRow of 0 freezes column A, so the field labels
                ' stay in view while scrolling across the record columns.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                ' Autofit runs again because the transpose moved labels and values into different
                ' columns.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Errors from either call are ignored. If HormoniseColName throws,
                    ' HormoniseWorksheetName is not reached.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try
                    ' After the transpose, B46 holds This Year Begin Date for the first record.
                    ' The cell is formatted and then copied so that its displayed text can be read
                    ' back from the clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try
                Try
                    Dim strStartdate As String = Clipboard.GetText

                    ' StartDate1 keeps the clipboard text exactly as copied, before any
                    ' reformatting.
                    StartDate1 = strStartdate
                    Try
                        ' Reformats the text to dd-MM-yyyy, so a value parsed as 1 April 2023
                        ' becomes 01-04-2023. If CDate cannot parse the text, strStartdate keeps
                        ' the raw clipboard text.
                        strStartdate = Format(CDate(strStartdate), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' If StartDate1 cannot be parsed, this line throws and the enclosing Catch
                    ' skips Mon_Year and Txt_StartingPeriod, so both keep their previous values.
                    Dtp_StartDate.Value = CDate(StartDate1)
                    ' When the reformat succeeds, the last four characters are the year, for
                    ' example 2023 from 01-04-2023. Text shorter than four characters throws here,
                    ' and the error is swallowed.
                    Mon_Year = strStartdate.Substring(strStartdate.Length - 4)
                    Txt_StartingPeriod.Text = strStartdate
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' Alerts are off, so Excel deletes the temporary sheet without asking for
                    ' confirmation. If looking the sheet up by name fails, the stored sheet object
                    ' is deleted directly.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' An error anywhere in the formatting and date steps ends the progress bar and
                ' skips the rest of the block, including deleting the temporary sheet.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' This line is reached both after success and after an error handled in the block
            ' above.
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        Finally
            ' The Finally block runs on every path, including the early Exit Sub returns, so Excel
            ' is left with alerts and screen updating switched back on.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub

End Class
