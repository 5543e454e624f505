' Reads company and period details from Tally over ODBC into a temporary worksheet, and takes the
' current-year start date from it to fill the form's year fields. An ADO connection and recordset
' feed a QueryTable on a new sheet. The sheet's header row is relabelled, and the block is then
' transposed so that column A holds the 57 labels and column B onward holds the values. The value
' in B46 is formatted as a date, copied to the clipboard and read back into Txt_YearBegin,
' Txt_StartingPeriod1, StartDate1 and Mon_Year. The sheet is then deleted, and each failure path
' also tries to remove it.
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel
Imports WCl = WINCER_PF.cls_CommandPF
Imports iTextSharp.text.pdf
Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    Private Sub GettingActiveFinYearStart()
        ' Alerts and screen updates stay off while the sheet is built and taken apart. The exit
        ' paths below turn them back on. DisplayAlerts must be off for the sheet deletions, or
        ' Excel would ask for confirmation.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Declared outside the Try so the outer handler can delete the sheet. It stays Nothing
        ' until Sheets.Add succeeds, which is why the outer handler checks it first.
        Dim startYearSheet As Object = Nothing
        Try

            Dim ExpC As String = Nothing
            Dim strTallyObjectName As String = Nothing

            ' Holds 57 fields in the same order as the labels written to row 1, columns 1 to 57.
            ' After transposition, field n sits in row n. Field 46, $_ThisYearBeg, therefore lands
            ' in B46, which is where the start date is read from. Adding, removing or reordering a
            ' field shifts every hard-coded row below.
            ExpC = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            strTallyObjectName = "StatCompanyOperations"

            Dim pbo As QueryTable
            Dim adoCon As Object = Nothing
            Dim adoRs As Object = Nothing

            Try
                ' The DSN is chosen by the process's pointer width: 4 bytes for a 32-bit process,
                ' 8 bytes for a 64-bit one. The ODBC driver's bitness has to match the process. If
                ' the open fails, the method ends with only the progress bar closed and screen
                ' updating restored.
                If IntPtr.Size = 4 Then
                    adoCon = CreateObject("ADODB.Connection")
                    adoCon.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then
                    adoCon = CreateObject("ADODB.Connection")
                    adoCon.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            Dim i As Integer = 1
            Try
                adoRs = CreateObject("ADODB.Recordset")

                ' These are the ADO constants for a client-side cursor (3), keyset cursor type (1)
                ' and optimistic locking (3). The recordset is later handed to the QueryTable.
                adoRs.CursorLocation = 3
                adoRs.Open("Select " & ExpC & " from  " & strTallyObjectName & " ", adoCon, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                adoCon.Close()
                adoCon = Nothing
                HttpReplace()
                EndProgressBar()
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' Sheets.Add makes the new sheet active. Everything that follows works through
            ' ActiveSheet and Selection, so the active sheet must not change until it is deleted.
            startYearSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim startYearSheetName As String = "StartYear"
            Try
                ' Renaming fails when a sheet called StartYear already exists, so the fallback
                ' appends the current millisecond (0 to 999). A clash on that name as well is not
                ' caught here. It leaves through the outer handler, which removes the new sheet
                ' from the workbook.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                startYearSheetName = "StartYear" & "_" & Now().Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = startYearSheetName
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' The QueryTable writes the recordset to the new sheet starting at A1, with field
            ' names in row 1 and one row per record below.
            pbo = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=adoRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet
            ' Refresh reads the recordset, so the connection can only be closed after this call
            ' returns.
            pbo.Refresh()

            adoCon.Close()
            adoCon = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects row 1 from A1 to the last filled header cell, then removes the "$" that
                ' prefixes unaliased field names in that row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder _
        :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
        ReplaceFormat:=False)
                ' The labels are written by position and replace whatever the QueryTable put in
                ' row 1. Their order has to stay in step with ExpC.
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
                ' This is the first empty row under the imported block. For example, a header plus
                ' one record gives a used range of 2 rows, so lastRow is 3.
                Dim lastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Selects the block from A1 down to the last row before an empty cell in column A,
                ' then out to the last filled column. This block is what gets transposed.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lastRow.ToString & "").Select()
                ' Pasting with Transpose turns the block so that its header row becomes column A.
                ' With one record, a 2 × 57 block pasted at A3 fills A3:B59.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, _
        SkipBlanks:=False, Transpose:=True)

                ' Deletes the original rows from the bottom up, so each index still points at an
                ' original row when it is removed. In the example, rows 2 and then 1 are deleted,
                ' and the pasted block moves up to A1:B57.
                For i = lastRow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next

                ' Right-aligns the value rows whose labels were set above: rows 1–3 (the three
                ' dates), 9 (PIN), 24, 26 and 28 (service tax codes), 33–44 and 46–53. Each range
                ' is extended right to cover every record's column. A failure here only skips the
                ' remaining alignment.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Dim activeWindow1 As Excel.Window = Globals.ThisAddIn.Application.ActiveWindow
                ' Splitting after column A and freezing keeps the labels in view while scrolling
                ' across the record columns.
                activeWindow1.SplitColumn = 1
                activeWindow1.SplitRow = 0
                activeWindow1 = Nothing
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                'Column Formating for Dates in
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                    ' Copy places the cell's displayed text on the clipboard, so this number
                    ' format decides the text that is parsed next.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception
                End Try

                Try
                    ' The clipboard text of a copied cell ends with a line break. StartDate1 keeps
                    ' it as copied, and only the working copy is trimmed. If the text is shorter
                    ' than four characters, Substring throws, and the handler leaves all four
                    ' targets as they were.
                    Dim sText As String = Clipboard.GetText
                    StartDate1 = sText
                    sText = sText.Trim()
                    Try
                        ' CDate parses with the current culture. If it fails, sText stays as
                        ' copied, trimmed of its line break, and the year is still taken from its
                        ' last four characters.
                        sText = Format(CDate(sText), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    ' In the dd-MM-yyyy form the last four characters are the year. That year goes
                    ' to Txt_YearBegin, and the full date goes to Txt_StartingPeriod1.
                    Mon_Year = sText.Substring(sText.Length - 4)
                    Txt_YearBegin.Text = Mon_Year
                    Txt_StartingPeriod1.Text = sText
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' Removes the temporary sheet by the name it actually received, which may
                    ' carry the millisecond suffix. Alerts are off so Excel does not ask for
                    ' confirmation.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(startYearSheetName).delete()
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True

            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    startYearSheet.Delete()
                Catch ex2 As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
            ' Reached after either the success path or the inner handler, so the progress bar is
            ' closed once the inner block finishes.
            EndProgressBar()
        Catch ex As Exception
            ' Catches failures outside the inner block, such as the sheet rename or the QueryTable
            ' refresh. It removes the new sheet only if Sheets.Add had already returned it.
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = False
            If startYearSheet IsNot Nothing Then
                Try
                    startYearSheet.Delete()
                Catch ex2 As Exception
                End Try
            End If
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub

End Class
