' Reads company details from an ODBC data source through ADO and uses them to fill this form's
' starting-period controls. The procedure connects, runs one query, and binds the recordset to a
' query table on a scratch worksheet. It then relabels the header row and transposes the block so
' each field sits on its own row with its label in column A. The "This Year Begin Date" value is
' read back through the clipboard and written to Ext_StrDate, Txt_StartingPeriod1 and the Mon_Year
' field, and the scratch sheet is then deleted. Alerts and screen updating are switched off for
' the whole run so the sheet work happens without prompts or visible flicker.
Imports System.Data.SqlClient
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Math
Partial Public Class Frm_IncomeExpenditure


    ''' <summary>
    ''' Reads the active company's current-year begin date from the ODBC source and fills the form's
    ''' start-date controls; it returns early if the connection or query cannot be opened.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Alerts stay off so the scratch sheet can later be renamed and deleted without Excel
        ' asking for confirmation.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Declared outside the main Try so the final Catch can still close the connection and
        ' delete the sheet after a failure part-way through.
        Dim Db1 As Object = Nothing               'Database variable
        Dim TempSheet As Object = Nothing
        Try
            Dim CmpInformcolumn As String = Nothing
            Dim CmpsqlQuery As String = Nothing
            ' Each field's position in this list becomes its column number on the sheet, and later
            ' its row number after transposing. The header cells below and the fixed addresses
            ' B46, B9 and B33:B44 all assume this exact order of 57 fields. Adding, removing or
            ' reordering a field shifts all of them.
            CmpInformcolumn = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            ' Name of the source table or collection the company fields are selected from.
            CmpsqlQuery = "StatCompanyOperations"
            Dim qt1 As Excel.QueryTable
            Dim Rs1 As Object = Nothing               'Recordset variable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. It picks the DSN
                ' registered for the matching bitness, since a process can only load an ODBC
                ' driver of its own bitness.
                If IntPtr.Size = 4 Then
                    '32 BIT OS Is installed  [This program is running in 32 Bit mode on 32 Bit Operating system]
                    Db1 = CreateObject("ADODB.Connection")
                    Db1.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    '64 BIT OS installed - [This program is running in 64 Bit mode on 64 Bit Operating system]
                    Db1 = CreateObject("ADODB.Connection")
                    Db1.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If neither DSN opens, nothing has been added to the workbook yet, so the
                ' progress bar is ended and the procedure exits.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' Failures in HttpReplace are swallowed here and in the later calls, so they never
            ' stop the import.
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' Used only as the loop counter when the original rows are deleted after transposing.
            Dim StockRowCount As Integer = 1
            Try
                Rs1 = CreateObject("ADODB.Recordset")
                Rs1.CursorLocation = 3 'adUseClient

                ' Builds "Select <fields> from StatCompanyOperations" on the open connection. The
                ' arguments 1 and 3 are ADO's adOpenKeyset cursor type and adLockOptimistic lock
                ' type.
                Rs1.Open("Select " & CmpInformcolumn & " from  " & CmpsqlQuery & " ", Db1, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' The recordset failed to open and no sheet has been added yet, so only the
                ' connection and the application settings need restoring.
                If Db1 IsNot Nothing Then Db1.Close()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                HttpReplace()
                EndProgressBar()
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet active, so every later ActiveSheet reference means
            ' this scratch sheet.
            TempSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim TempSheetName As String = "StartYear"
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = TempSheetName
            Catch ex As Exception
                ' Renaming fails if a "StartYear" sheet already exists. The current millisecond (0
                ' to 999) is appended instead, for example "StartYear_437". The chosen name is
                ' kept because the sheet is deleted by name at the end.
                TempSheetName = "StartYear_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = TempSheetName
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' Binds the open recordset to a query table anchored at A1 of the active sheet. Field
            ' names land in row 1 and one row per record follows.
            qt1 = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs1, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            ' BackgroundQuery False makes the refresh synchronous. The data is therefore on the
            ' sheet before the connection is closed on the next lines and before any formatting
            ' starts.
            qt1.Refresh(BackgroundQuery:=False)

            Db1.Close()
            Db1 = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Removes any "$" left in the header cells from A1 to the last filled column. The
                ' assignments that follow then relabel every header by position.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
               SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
              ReplaceFormat:=False)
                ' Headers are written by column number, so column n here must match field n of the
                ' select list.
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
                ' One past the last used row. With a header and one record, UsedRange has 2 rows,
                ' so this is 3 and the transposed block is pasted starting at A3.
                Dim LastRowALL As Integer = (Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count) + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' Selects from A1 down to the last record and then right to the last field,
                ' covering the whole header-plus-data block that gets copied.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                ' Pasting with Transpose turns each column into a row. Column n becomes row n,
                ' headers fill column A and the first record fills column B.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LastRowALL & "").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, _
                Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, _
                SkipBlanks:=False, Transpose:=True)

                ' Deletes the original block from the bottom row up, so each deletion leaves the
                ' rows still to be deleted at their original index. In the example above, rows 2
                ' and 1 go, and the pasted block moves from A3:B59 up to A1:B57.
                For StockRowCount = LastRowALL - 1 To 1 Step -1
                    Dim DeletingRange = Globals.ThisAddIn.Application.ActiveSheet.Cells(StockRowCount, 1)
                    DeletingRange.Entirerow.delete
                Next

                Try
                    ' After transposing, rows 1 to 3 hold Starting From, Books From and VAT
                    ' Applicable Date. Row 9 holds PIN, rows 24, 26 and 28 hold the Service Tax
                    ' codes, rows 33 to 44 run from Mobile Numbers to User Account Ids, and rows
                    ' 46 to 53 hold the year and quarter dates. Their values are right-aligned
                    ' across every record column.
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
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' Splitting after column 1 with no row split, then freezing, keeps the field
                    ' labels in column A visible while scrolling right through several records.
                    .SplitColumn = 1

                    .SplitRow = 0

                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Failures in these two helpers are ignored, so the date extraction below still
                ' runs.
                Try
                    HormoniseColName()

                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try


                Try
                    ' B46 holds the first record's "This Year Begin Date", because field 46 lands
                    ' on row 46 after transposing. Copying it after setting a date format puts its
                    ' displayed text on the clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch ex As Exception

                End Try

                Try
                    ' The clipboard text is the cell's formatted display in the MMM-dd-yyyy
                    ' pattern, not its underlying serial value.
                    Dim Everything As String = System.Windows.Forms.Clipboard.GetText()
                    ' StartDate1 takes the raw clipboard text before any parsing, so it is set
                    ' even when the parse below fails.
                    StartDate1 = Everything
                    Try
                        ' If the text parses, it becomes dd-MM-yyyy, ten characters, so the last
                        ' four are the year. If it doesn't parse, the error is passed on and no
                        ' year is taken.
                        Everything = Format(CDate(Everything), "dd-MM-yyyy")
                    Catch ex As Exception
                        Throw
                    End Try
                    Mon_Year = Everything.Substring(Everything.Length - 4)

                    ' The date picker gets the value parsed from the original clipboard text. The
                    ' text box gets the reformatted dd-MM-yyyy string. If parsing failed, the
                    ' rethrow lands in the empty Catch below and neither control changes.
                    Ext_StrDate.Value = CDate(StartDate1)
                    Txt_StartingPeriod1.Text = Everything

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' Deletes the scratch sheet by the name actually assigned. Alerts are off here
                    ' so Excel does not ask for confirmation.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TempSheetName).delete
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' Handles a failure anywhere in the formatting and extraction steps. It ends the
                ' progress bar and turns alerts back on before falling through to the final call.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try

            ' On the normal path the progress bar is ended here, after the scratch sheet has been
            ' removed.
            EndProgressBar()
        Catch ex As Exception
            ' Reached when adding the sheet, building the query table or refreshing it fails. The
            ' connection may still be open at that point, so it is closed, with its own failure
            ' ignored.
            Try
                If Db1 IsNot Nothing Then Db1.Close()
            Catch
            End Try
            Db1 = Nothing
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Try
                ' TempSheet is only set once Sheets.Add succeeds, so a failure before that point
                ' skips the delete.
                If TempSheet IsNot Nothing Then TempSheet.Delete()
            Catch
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try

    End Sub


End Class
