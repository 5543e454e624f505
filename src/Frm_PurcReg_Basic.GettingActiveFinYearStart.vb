' Reads a company's settings and year boundaries from an ODBC data source and uses them to set the
' form's voucher start date and year fields. A late-bound ADODB recordset is bound to a temporary
' Excel sheet through a QueryTable, so the data passes through the sheet rather than through .NET
' objects. The sheet's header row is relabelled and the block is transposed so that each field
' sits on its own row. The value in B46 is then taken through the clipboard as text, parsed, and
' stored in StartDate1, Mon_Year, MonEndYear and Dtp_StartDate_Vch, after which the sheet is
' deleted. Excel alerts and screen updating are switched off for the whole run and restored in the
' outer Finally.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Management
Imports System.Net.Mail

Partial Public Class Frm_PurcReg_Basic
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Every step from here works on the active Excel window and sheet, so nothing else should
    ''' change the selection while this runs.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()

        ' Alerts stay off so that renaming and deleting the temporary sheet never stops on a
        ' prompt. Screen updating stays off so the many Select and Copy steps do not redraw the
        ' screen.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim strstqry As String = ""
            Dim strtblqry As String = ""
            ' The select list has 57 aliased fields, and their order fixes the column, and later
            ' the row, of each value. For example, $_ThisYearBeg is field 46, so after the
            ' transpose it ends up in B46, which is read further down. Adding or moving a field
            ' means updating the headers in row 1 and every row number used below.
            strstqry = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name," &
                        "$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN]," &
                        "$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period]," &
                        "$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period]," &
                        "$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period]," &
                        "$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period]," &
                        "$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No]," &
                        "$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type]," &
                        "$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code]," &
                        "$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code]," &
                        "$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code]," &
                        "$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No]," &
                        "$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers]," &
                        "$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally]," &
                        "$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date]," &
                        "$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date]," &
                        "$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date]," &
                        "$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date]," &
                        "$UserAccountIds as [User Account Ids]," &
                        "$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date]," &
                        "$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date]," &
                        "$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date]," &
                        "$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date]," &
                        "$_Name,$_Address1,$_Address2,$_Address3"

            ' Every field in the select list above is taken from this one table.
            strtblqry = "StatCompanyOperations"


            Dim Rst1 As QueryTable
            Dim conn1 As Object = Nothing
            Dim Mrstyp As Object = Nothing
            Dim cnt As Integer
            Try
                ' A pointer size of 4 means a 32-bit process and 8 means a 64-bit one. The DSN
                ' chosen here must match the process, because an ODBC driver only loads into a
                ' process of its own bitness.
                If IntPtr.Size = 4 Then
                    conn1 = CreateObject("ADODB.Connection")
                    conn1.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then
                    conn1 = CreateObject("ADODB.Connection")
                    conn1.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the connection cannot be opened, the method stops before any sheet exists.
                ' The outer Finally still runs on this Exit Sub and turns alerts and screen
                ' updating back on.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            cnt = 1


            Try

                Mrstyp = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is ADO's client-side cursor, and the Open arguments 1 and 3 are
                ' a keyset cursor with optimistic locking. The whole result is held in the
                ' recordset, which is then handed straight to QueryTables.Add as its connection.
                Mrstyp.CursorLocation = 3
                Mrstyp.Open("Select " & strstqry & " from  " & strtblqry & " ", conn1, 1, 3)


                Try
                    HttpReplace()
                Catch ex As Exception

                End Try


            Catch ex As Exception
                ' If the query fails, only the connection needs closing, because no sheet has been
                ' added yet.
                If conn1 IsNot Nothing Then
                    conn1.Close()
                    conn1 = Nothing
                End If
                HttpReplace()
                EndProgressBar()
                Exit Sub
            End Try


            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet the active one. Every later ActiveSheet reference,
            ' including the QueryTable destination, depends on this.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim strSheetName As String = "StartYear"
            ' If a sheet named StartYear already exists, the rename throws an error. The fallback
            ' then appends the current millisecond, for example StartYear_347. The final name is
            ' kept in strSheetName so that exactly this sheet is deleted at the end.
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Name = strSheetName
            Catch ex As Exception
                strSheetName = "StartYear_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = strSheetName

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' The QueryTable writes the recordset's field names into row 1 and the values into the
            ' rows below, starting at A1 of the new sheet.
            Rst1 = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Mrstyp, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' cDs is replaced with an empty DataSet. Nothing further in this method fills it.
            cDs = New DataSet
            Try
                Rst1.Refresh()
            Finally
                ' Once Refresh has copied the rows onto the sheet, or failed, the recordset and
                ' the connection are no longer needed.
                Mrstyp.Close()
                conn1.Close()
                conn1 = Nothing
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The selection runs from A1 rightwards to the last filled cell of row 1. Any "$"
                ' left in those header texts is then removed.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder _
    :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
   ReplaceFormat:=False)

                ' These headers overwrite row 1 column by column in the same order as the select
                ' list. Header N must describe field N, because after the transpose it becomes the
                ' label in column A of row N.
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

                ' The tab gets colour index 33, the columns are fitted, and the used range is
                ' aligned top-left with a bold first row, before the block is transposed.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' With the header row plus one record, the used range has 2 rows, so lastrowc is
                ' 3, the first empty row below the data.
                Dim lastrowc As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' The selection grows from A1 down and then right to cover the header-and-data
                ' block. With one record that block is 2 rows by 57 columns.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lastrowc & "").Select
                ' Pasting with Transpose at A{lastrowc} turns the block into 57 rows by 2 columns.
                ' Labels land in column A and values in column B, starting at row 3 in the
                ' one-record case.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' The loop deletes rows lastrowc-1 down to 1, which is rows 2 and then 1 when
                ' lastrowc is 3. Going bottom-up keeps the rows still to be deleted from shifting.
                ' The transposed block then moves up to start at row 1, so field N sits on row N.
                For i = lastrowc - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next
                ' These ranges pick out rows by their field number: 1–3 are the first dates, 9 is
                ' the PIN, 24, 26 and 28 are codes, 33–44 run from mobile numbers to account ids,
                ' and 46–53 are the year and quarter dates. Their values are right-aligned. Any
                ' error while formatting is ignored.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight


                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight



                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight


                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight


                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' Setting SplitColumn to 1 and SplitRow to 0 and then freezing panes keeps column
                ' A's labels in view when scrolling sideways.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                ' Columns are fitted again because the transpose changed what each column holds.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


                Try
                    ' Errors from these two calls are ignored, so the date is still read even if
                    ' either one fails.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' B46 holds the value of field 46, the "This Year Begin Date". Applying the
                    ' MMM-dd-yyyy format before Copy fixes the shape of the text that the
                    ' clipboard receives.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception

                End Try
                Try
                    ' The copied cell text is read back from the clipboard, and StartDate1 keeps
                    ' that unparsed text. If CDate cannot parse it, str14 also stays as the copied
                    ' text instead of the dd-MM-yyyy form.
                    Dim str14 As String = System.Windows.Forms.Clipboard.GetText()
                    StartDate1 = str14
                    Try
                        str14 = Format(CDate(str14), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try


                    ' Both the dd-MM-yyyy form and the cell format end with the four-digit year,
                    ' which is taken from the last four characters. MonEndYear then receives the
                    ' following year, for example 2024 from 2023.
                    Mon_Year = str14.Substring(str14.Length - 4)
                    MonEndYear = Mon_Year + 1
                    ' The date picker is set from the raw clipboard text. If that text or any step
                    ' in this block fails to convert, the error is ignored and the form fields
                    ' keep their earlier values.
                    Dtp_StartDate_Vch.Value = StartDate1
                Catch ex As Exception

                End Try

                ' Alerts are switched off again before the delete so that Excel removes the sheet
                ' without asking to confirm. The sheet is found by the name saved when it was
                ' created, not through ActiveSheet.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(strSheetName).delete

                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' An error anywhere after the QueryTable refresh ends up here. The temporary sheet
                ' is then not deleted, and the method carries on to EndProgressBar below.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            EndProgressBar()
        Catch ex As Exception
            ' Errors before the sheet processing starts, such as in adding the sheet or the
            ' QueryTable, land here.
            EndProgressBar()
        Finally
            ' This Finally also runs on the Exit Sub paths above, so Excel is never left with
            ' alerts or screen updating switched off.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try


    End Sub

End Class
