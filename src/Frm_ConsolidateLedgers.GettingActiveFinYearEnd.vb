' Reads the company's statutory and period details from Tally through an ODBC DSN into a scratch
' worksheet, then extracts the current financial-year end date into the form's Input_EndDate
' control. The steps run in a fixed order: open the connection, open the recordset, pour it into a
' new sheet via a QueryTable, relabel and transpose that sheet so each field becomes a row, then
' copy the year-end cell through the clipboard and parse it. The fixed field order in the SQL
' decides which sheet row each value lands on, so later cell addresses such as B47 depend on it.
' Alerts and screen updating are switched off for the whole run and restored in the outer Finally,
' and the scratch sheet is deleted on both the success and failure paths.
Imports Microsoft.Office.Interop

Partial Public Class Frm_ConsolidateLedgers
    Inherits System.Windows.Forms.Form

    Private Sub GettingActiveFinYearEnd()
        ' Alerts are off so the later sheet deletions do not raise Excel's confirmation prompt,
        ' and screen updating is off so the user does not see the scratch sheet being built and
        ' torn down.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim StringSQL As String = Nothing
            Dim SqlTable As String = Nothing

            ' There are 57 fields here, and their order fixes column positions: the header writes
            ' below overwrite columns 1 to 57 in this order, and after transposing, field n sits
            ' on sheet row n. Inserting or reordering a field shifts every hard-coded row used
            ' later (B1:B3, B9, B24, B26, B28, B33:B44, B46:B53, B47).
            StringSQL = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName," &
        "$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period]," &
        "$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period]," &
        "$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code]," &
        "$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name]," &
        "$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name]," &
        "$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers]," &
        "$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date]," &
        "$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date]" &
        ",$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids]," &
        "$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date]," &
        "$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date]," &
        "$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

            SqlTable = "StatCompanyOperations"

            Dim cn As Object = Nothing
            Dim rs As Object = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN is chosen
                ' to match the bitness of the running Excel process.
                If IntPtr.Size = 4 Then

                    cn = CreateObject("ADODB.Connection")

                    cn.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then

                    cn = CreateObject("ADODB.Connection")

                    cn.Open("DSN=TallyODBC64_9000;")

                End If
            Catch ex As Exception
                ' Exit Sub still passes through the outer Finally, which also restores
                ' DisplayAlerts; no sheet has been created yet, so nothing needs deleting.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try

                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ' j is only used later as the row counter of the delete loop, which assigns its own
            ' start value.
            Dim j As Integer = 1
            ' DSN setup for tally and Select query
            Try
                rs = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is ADO's client-side cursor. Open then takes cursor type 1
                ' (keyset) and lock type 3 (optimistic), and the whole result is handed to the
                ' QueryTable below.
                rs.CursorLocation = 3
                rs.Open("Select " & StringSQL & " from  " & SqlTable & " ", cn, 1, 3)
                Try

                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                cn.Close()
                ' Any failure opening the recordset is reported as Tally not being open, whatever
                ' the actual cause. The form is closed, so the caller gets no end date.
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "JCCD-BBI", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End Try
            GlobalVariable1.STartProgressBar()


            Try

                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim TempSheetName As String = "EndYear"
            Try
                ' Renaming fails if the workbook already has a sheet called EndYear. The fallback
                ' adds the current millisecond (0 to 999), e.g. EndYear_437, and TempSheetName
                ' keeps whichever name was applied so later deletes target the right sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Name = TempSheetName
            Catch aa As Exception
                TempSheetName = "EndYear_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = TempSheetName
            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            Dim xlQueryTable As Excel.QueryTable = Nothing
            Try
                ' The QueryTable uses the open recordset as its source and writes from A1: field
                ' names go in row 1 and one row per record below. Refresh performs the actual
                ' fetch.
                xlQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                ' Replaces the shared cDs with a fresh, empty DataSet before the refresh.
                GlobalVariable1.cDs = New DataSet
                xlQueryTable.Refresh()
            Catch ex As Exception
                cn.Close()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TempSheetName).[delete]
                ' Rethrowing sends control to the outer Catch, which ends the progress bar. The
                ' scratch sheet has already been deleted just above.
                Throw
            End Try
            cn.Close()
            cn = Nothing

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select

                ' Selects the header row from A1 rightward to the last contiguous filled cell, so
                ' the replace below touches only column names, not data.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                ' Removes every "$" in the header cells, e.g. a header returned as "$Name" becomes
                ' "Name". The next block then overwrites all 57 headers anyway.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                ' These labels match the SELECT list by position. After transposing they become
                ' the column A captions, one per row.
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
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' Captured before the transpose. With one data row the used range has 2 rows, so
                ' lastrow is 3 and the transposed block starts in row 3, just below the original
                ' data.
                Dim lastrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Extends down from A1 and then right, giving the header-plus-data block. The down
                ' step stops at the first blank cell in column A.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lastrow & "").Select()
                ' Transpose turns the 57-column by 2-row block into 57 rows by 2 columns: labels
                ' in column A, values in column B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Deletes the original rows from the bottom up so each deletion does not shift the
                ' rows still to be removed. With lastrow 3 it deletes row 2 and then row 1, moving
                ' the transposed block up to start at row 1.
                For j = lastrow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(j, 1).Entirerow.delete
                Next

                Try
                    ' Row numbers follow field positions after the transpose. Rows 1 to 3 are the
                    ' first three dates, 9 is PIN, 24, 26 and 28 are the division, range and
                    ' commissionerate codes, 33 to 44 run from mobile numbers to user account ids,
                    ' and 46 to 53 are the year and quarter dates. Errors are ignored because this
                    ' is only cosmetic.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Splitting after column 1 and freezing keeps the label column A in view while
                ' scrolling right.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                ' Autofit runs again because the transpose moved long values into column B.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' B47 holds the This Year End Date, field 47 of the SELECT. The number format
                    ' is applied before copying so the clipboard receives the text as displayed: a
                    ' three-letter month, the day, and a four-digit year.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception

                End Try

                Try
                    ' This reads the text placed on the clipboard by the copy above. If that copy
                    ' failed, it is whatever text was already there.
                    Dim s As String = System.Windows.Forms.Clipboard.GetText
                    ' EndDate1 keeps the raw clipboard text, and the control value below is parsed
                    ' from this, not from s.
                    EndDate1 = s
                    Try
                        s = Format(CDate(s), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    ' CDate parses the text using the current culture. If parsing fails, the empty
                    ' Catch leaves Input_EndDate at its previous value, and the method carries on
                    ' to delete the sheet.
                    Me.Input_EndDate.Value = CDate(EndDate1)
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The scratch sheet is removed once the date has been read, so the workbook ends
                ' up as it was apart from the clipboard contents. Alerts are off to avoid Excel's
                ' delete prompt.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TempSheetName).[delete]
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' Any failure in this block skips the delete above, so the temporary sheet is
                ' deleted here.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TempSheetName).[delete]
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try



            ' Runs on the normal path and also after the inner Catch, so the progress bar is ended
            ' whichever way the sheet block finished.
            GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            ' Reached from the rethrow after a failed refresh, or from any other unexpected error
            ' before the sheet block.
            GlobalVariable1.EndProgressBar()
        Finally
            ' Restores both Excel settings on every exit path, including the early Exit Sub
            ' returns above.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub


End Class
