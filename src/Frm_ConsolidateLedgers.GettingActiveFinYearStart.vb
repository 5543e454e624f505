' Company settings are queried from the ODBC table StatCompanyOperations and loaded through an
' Excel QueryTable onto a new scratch sheet. The sheet's header row is relabelled, and the block
' is transposed so that each field becomes a row with its label in column A. Value rows are then
' formatted. The first record's This Year Begin Date, in B46, is read back through the clipboard
' into StartDate1 and the Input_StrDate control, and the scratch sheet is then deleted. Alerts and
' screen updating stay off for the whole run and are restored in the Finally block, and most
' failures end the progress bar and leave quietly.
Imports System.Data.OleDb
Imports T_CAAT.GlobalVariable22
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Core
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Interop

Partial Public Class Frm_ConsolidateLedgers
    Inherits System.Windows.Forms.Form

    Private Sub GettingActiveFinYearStart()
        ' Alerts are off so the later sheet deletions do not stop for a confirmation prompt; the
        ' Finally block turns them back on on every exit path.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try


            Dim Fields As String = Nothing
            Dim TableName As String = Nothing




            ' The 57 fields are selected in a fixed order, and everything below depends on that
            ' order: the header labels are written by column number and, after the transpose,
            ' formatting and the date read address rows by the same numbers, so field 46,
            ' _ThisYearBeg, ends up in row 46.
            Fields = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

            TableName = "StatCompanyOperations"
            Dim qt As Microsoft.Office.Interop.Excel.QueryTable
            ' These are late-bound COM objects, so member calls on them are resolved at run time.
            Dim ADR As Object = Nothing, RST As Object = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN whose
                ' bitness matches the running process is chosen.
                If IntPtr.Size = 4 Then
                    ADR = CreateObject("ADODB.Connection")
                    ADR.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    ADR = CreateObject("ADODB.Connection")
                    ADR.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the connection cannot be opened, the method returns before any sheet is
                ' created; the Finally block still restores alerts and screen updating.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try
            Try
                ' Any failure in this call is ignored so that it cannot stop the import.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' x is declared here but is only used later as the row counter when the original rows
            ' are deleted after the transpose.
            Dim x As Integer = 1
            Try
                RST = CreateObject("ADODB.Recordset")
                ' In ADO, 3 is adUseClient, a client-side cursor; the 1 and 3 passed to Open below
                ' are adOpenKeyset and adLockOptimistic.
                RST.CursorLocation = 3
                RST.Open("Select " & Fields & " from  " & TableName & " ", ADR, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failed query closes the connection and returns, again before any sheet exists.
                ADR.Close()
                ADR = Nothing
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                Return

            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch
            End Try

            ' Sheets.Add makes the new sheet active, and every ActiveSheet reference from here on
            ' means this scratch sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex2 As Exception
                ' Renaming fails if a StartYear sheet already exists, so the current millisecond
                ' (0 to 999) is appended instead, giving a name such as StartYear_417.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear" & "_" & Now.Millisecond
            End Try
            ' A reference is kept so that the scratch sheet can be deleted at the end, or on
            ' failure, whatever sheet is active by then.
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet


            Try
                GlobalVariable1.Delimiters()
            Catch
            End Try
            ' The recordset is bound as the QueryTable's data source, with output starting at A1
            ' of the active scratch sheet.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RST,
                Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' The shared cDs is replaced with an empty DataSet before the refresh.
            GlobalVariable1.cDs = New DataSet
            Try
                ' Refresh is what actually writes the header row and the data rows to the sheet.
                qt.Refresh()
            Catch ex As Exception
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' On a refresh failure the half-filled sheet is removed and the connection
                    ' closed; Throw then hands the error to the outermost Catch, which ends the
                    ' progress bar.
                    TempSheet.delete()
                Catch
                End Try
                ADR.Close()
                Throw
            End Try
            ' Once the refresh is done, the data is already in the sheet, so the connection is no
            ' longer needed.
            ADR.Close()
            ADR = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Only the header row, from A1 to its last filled column, is selected, so removing
                ' "$" touches field names and not data values.
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' These labels are written by position and must stay in step with the Fields list;
                ' adding or reordering a field means updating both, along with the row numbers
                ' used further down.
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
                ' 33 is an index into the workbook's colour palette, used for the sheet tab.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' RowCount is one past the used rows. For example, with a header and one record,
                ' the used range has 2 rows, so RowCount is 3 and the transposed copy is pasted
                ' starting at A3.
                Dim RowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The block is extended down column A and then right along the header row, so it
                ' covers the header and all records (A1:BE2 for one record).
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & RowCount & "").Select()
                ' With Transpose, each of the 57 columns becomes a row: labels land in column A
                ' and each record's values in the next columns. In the one-record example the
                ' block fills A3:B59.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' The original rows RowCount-1 down to 1 are deleted from the bottom up so that
                ' each index still points at an original row. In the example, rows 2 and then 1
                ' go, and the transposed block moves up to A1:B57.
                For x = RowCount - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(x, 1).Entirerow.delete
                Next
                Try
                    ' Row numbers here match field positions: 1 to 3 are the opening dates, 9 is
                    ' PIN, 24, 26 and 28 are service tax codes, 33 to 44 run from Mobile Numbers
                    ' to User Account Ids, and 46 to 53 are the year and quarter dates. Their
                    ' values are right-aligned, and any failure is ignored.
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
                ' Splitting after column 1 with no split row, then freezing panes, keeps the label
                ' column visible while scrolling across records.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Failures in these two calls are ignored, so the date read below still runs.
                    GlobalVariable1.HormoniseColName()

                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex2 As Exception
                End Try
                Try
                    ' B46 holds the first record's This Year Begin Date; it is given a month-name
                    ' format and copied so that its displayed text reaches the clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try
                Try
                    ' The clipboard text is the cell as displayed in the format set above, and it
                    ' is parsed with CDate below.
                    Dim clipBoardContent As String = Clipboard.GetText()

                    ' The raw clipboard text is stored in StartDate1, and that stored text is what
                    ' the control is set from.
                    StartDate1 = clipBoardContent
                    Try
                        clipBoardContent = Format(CDate(clipBoardContent), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' If CDate cannot parse the text, the exception is swallowed and Input_StrDate
                    ' keeps its previous value.
                    Input_StrDate.Value = CDate(StartDate1)
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try
                    ' The scratch sheet only serves to pull the date out, so it is deleted once
                    ' the control is set; alerts are still off, so no confirmation prompt appears.
                    TempSheet.delete()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' A failure anywhere in the formatting and date-read block skips the sheet
                ' deletion, so the scratch sheet can remain in the workbook.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' This call runs after the inner block whether it finished normally or through its
            ' Catch.
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        Finally
            ' Both application settings are restored here whichever path the method took,
            ' including the early Returns and the rethrow after a failed refresh.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub

End Class
