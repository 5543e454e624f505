' Reads one company record from an ODBC data source through ADODB, writes it to a temporary Excel
' worksheet through a QueryTable, and turns its header row plus data row into a vertical list of
' labels and values. It then copies the "This Year End Date" value from that list into
' Dtp_EndDate_Ext. The steps run in a fixed order: open the connection, open the recordset, add
' and name the sheet, refresh, relabel, transpose, format, read B47 through the clipboard, then
' delete the sheet. Excel alerts and screen updating stay off for the whole run, and the outermost
' Finally turns them back on after every early Exit Sub. A failed connection or query shows a
' message and stops, while most formatting steps swallow their own errors.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports T_CAAT.GlobalVariable1
Imports T_CAAT.Frm_AuditProgram_HRM.EMailConfig
Imports System.Linq
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports Microsoft.Win32
Imports Excel = Microsoft.Office.Interop.Excel


Partial Public Class Frm_PurchaseRegType2
    Inherits System.Windows.Forms.Form


    Private Sub GettingActiveFinYearEnd()
        ' Both settings are turned back on in the outermost Finally, so the two early Exit Sub
        ' paths also restore them.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try

            Dim SQL_Str As String = Nothing
            Dim SQLTableName As String = Nothing
            ' There are 57 fields, and their order fixes the layout used below: field k becomes
            ' header column k and, after the transpose, row k. For example, field 47
            ' ($_ThisYearEnd) ends up in row 47, which is why B47 is read later.
            SQL_Str = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            SQLTableName = "StatCompanyOperations"

            Dim qt_F As Excel.QueryTable


            Dim conTally1 As Object = Nothing
            Dim ws1 As Object = Nothing
            Dim j As Integer

            Try

                ' IntPtr.Size reports the bitness of the running process, not of the machine. That
                ' decides which DSN is used, because ODBC DSNs are registered separately for
                ' 32-bit and 64-bit processes.
                If IntPtr.Size = 4 Then '32 Bit Machine

                    conTally1 = CreateObject("ADODB.Connection")
                    conTally1.Open("DSN=TallyODBC_9000;")


                ElseIf IntPtr.Size = 8 Then '64 bit Machine

                    conTally1 = CreateObject("ADODB.Connection")
                    conTally1.Open("DSN=TallyODBC64_9000;")

                End If
            Catch ex As Exception
                ' If the connection cannot be opened, the method stops here, and the outer Finally
                ' still restores ScreenUpdating and DisplayAlerts.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.",
            "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Try
            j = 1

            Try
                ws1 = CreateObject("ADODB.Recordset")
                ws1.CursorLocation = 3
                ws1.Open("Select " & SQL_Str & " from  " & SQLTableName & " ", conTally1, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch error1 As Exception
                HttpReplace()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.",
            "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End Try

            STartProgressBar()
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' The new sheet becomes the active sheet, and every later ActiveSheet reference relies
            ' on that until the sheet is deleted.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim endYearSheet As String = "EndYear"
            Try
                ' Renaming throws if a sheet named "EndYear" already exists. The fallback adds
                ' Now.Millisecond, for example "EndYear_417", and the name stored in endYearSheet
                ' is later used to delete the sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Name = endYearSheet
            Catch exz As Exception
                endYearSheet = "EndYear_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = endYearSheet
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' Binding the open recordset as the QueryTable's connection makes Refresh write the
            ' field names into row 1 and the record values from row 2, starting at A1.
            qt_F = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=ws1, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet()
            qt_F.Refresh()
            conTally1.Close()
            conTally1 = Nothing


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Selects the header row from A1 to the last contiguous filled column. The replace
                ' removes every "$" in it, such as in $Name or $Address, which the query did not
                ' alias.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                ' Overwrites all 57 header cells with fixed labels. The labels must stay in the
                ' same order as the fields in SQL_Str, because the row positions used later depend
                ' on it.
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

                Dim lastrow As Integer
                ' If the recordset returned one row, the used range has 2 rows, so lastrow = 3,
                ' the first empty row below the data.
                lastrow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Extends the selection down from A1 and then right, covering the whole header
                ' plus data block, for example A1:BE2 for 57 fields and one record.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & CStr(lastrow)).Select()
                ' With Transpose set to True, the 2 × 57 block is pasted as 57 × 2 starting at A3,
                ' filling A3:B59. Column A holds the labels and column B holds the values.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Deletes the original rows from the bottom up, row 2 then row 1 when lastrow is
                ' 3. This shifts the transposed block to A1:B57, so label k is in row k.
                For j = lastrow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(j, 1).Entirerow.delete
                Next

                Try
                    ' These row ranges match field positions: 1–3 are the start, books and VAT
                    ' dates, 9 is PIN, 24/26/28 are the division, range and commissionerate codes,
                    ' 33–44 run from mobile numbers to user account ids, and 46–53 are the year
                    ' and quarter dates. End(xlToRight) extends each selection rightward, so any
                    ' further value columns are also right-aligned.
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

                ' SplitColumn 1 with SplitRow 0 freezes only column A, so the labels stay visible
                ' when scrolling sideways.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' B47 holds "This Year End Date" after the transpose. The value is formatted
                    ' as MMM-dd-yyyy before being copied, so the clipboard text is the cell's
                    ' displayed text in that format.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch ex As Exception

                End Try

                Try
                    Dim cpText As String

                    ' The year end value is read as clipboard text rather than from the cell
                    ' object. Any failure in this block, including the assignment to
                    ' Dtp_EndDate_Ext.Value, is swallowed, and the picker then keeps its previous
                    ' value.
                    cpText = System.Windows.Forms.Clipboard.GetText
                    EndDate1 = cpText
                    Try
                        ' The result of this conversion is stored only in cpText. A value that
                        ' cannot be read as a date is ignored here, and EndDate1 already holds the
                        ' raw clipboard text.
                        cpText = Format(CDate(cpText), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    Dtp_EndDate_Ext.Value = EndDate1
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select


                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(endYearSheet).delete
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' Any error in the relabel, transpose or format steps ends here. The progress bar
                ' is stopped and the partly built sheet is deleted, again with alerts suppressed.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(endYearSheet).delete
                Catch exd As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
            Finally
                If ws1 IsNot Nothing AndAlso ws1.State <> 0 Then ws1.Close()
                If conTally1 IsNot Nothing AndAlso conTally1.State <> 0 Then conTally1.Close()
            End Try
        Catch ex As Exception
            ' Catches anything not handled by the inner blocks, such as an error raised by the
            ' Finally cleanup itself. No message is shown; only the progress bar is ended.
            EndProgressBar()

        Finally
            ' Restores the Excel application state switched off at the start, on every path out of
            ' the method.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try


    End Sub
End Class
