' Queries a table of company details over ADO through an ODBC data source, picking the DSN by
' process bitness. It lands the single result row on a temporary worksheet through an Excel
' QueryTable. The header row is replaced with readable labels, then the header-plus-data block is
' transposed below itself and the original rows are deleted, so each field becomes a row with its
' label in column A and its value in column B. The value in B47 is copied to the clipboard, read
' back and stored in EndDate1 and the end-date picker. The temporary sheet is then deleted. Alerts
' and screen updating are switched off on entry and restored by the Finally block, which also runs
' after each Exit Sub inside the outer Try.
Imports System.Data.Odbc
Imports System.Math
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports System.IO.File
Imports Microsoft.Office.Interop.Excel
Imports System.Security
Imports System.Security.Cryptography

Partial Public Class Frm_JournalReg_Basic
    Inherits Form

    ''' <summary>
    ''' Reads the open company's current year end date into EndDate1 and Dtp_EndDate_Vch, using a
    ''' throwaway sheet as the place where the raw data is reshaped. Most failures are swallowed;
    ''' only a failed recordset open tells the user and closes the form.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()

        ' Prompts must be off so the later sheet delete does not ask for confirmation, and redraw
        ' is off during the many Select calls; both are restored in Finally.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try
            Dim strInfoExport As String = Nothing
            Dim strParamRng As String = Nothing
            ' Field list for the Select. Its order fixes everything downstream: field number n
            ' becomes header column n below and, after the transpose, row n of the finished sheet.
            ' Adding or moving a field therefore shifts the labels and every hard-coded row
            ' reference such as B47.
            strInfoExport = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number]," & _
            "$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period]" & _
            ",$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service]" & _
            ",$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers]" & _
            ",$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date]" & _
            ",$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

            ' Table name appended to the Select built for the recordset.
            strParamRng = "StatCompanyOperations"

            Dim QTL As Microsoft.Office.Interop.Excel.QueryTable
            Dim conn As Object = Nothing
            Dim rs As Object = Nothing

            '32-Bit----64-Bit-----------
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching
                ' the host's bitness is opened. Any other size leaves conn as Nothing, which makes
                ' the recordset Open below fail into its Catch.
                If IntPtr.Size = 4 Then
                    conn = CreateObject("ADODB.Connection")
                    conn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    conn = CreateObject("ADODB.Connection")
                    conn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failure opening the connection exits quietly, with no message, after ending
                ' the progress bar; the Finally still restores alerts and screen updating.
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
            Call HttpReplace()
            Catch ex As Exception
            End Try
            ' n is reused later as the row counter when the original rows are deleted.
            Dim n As Integer = 1

            Try
                ' CursorLocation 3 is adUseClient. The Open arguments are CursorType 1
                ' (adOpenKeyset) and LockType 3 (adLockOptimistic).
                rs = CreateObject("ADODB.Recordset")
                rs.CursorLocation = 3
                rs.Open("Select " & strInfoExport & " from  " & strParamRng & " ", conn, 1, 3)

                Try
                Call HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                ' Any failure building or opening the recordset is reported as the source not
                ' being open. The connection is closed if one exists and the form itself is
                ' closed.
                Call HttpReplace()
                Call EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                If conn IsNot Nothing Then conn.Close()
                Me.Close()
                Exit Sub

            End Try

            Call STartProgressBar()
            Try
                Call HttpReplace()
            Catch
            End Try

            ' Sheets.Add activates the new sheet, so every ActiveSheet reference after this points
            ' at it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                ' The rename fails when a sheet called EndYear already exists. The fallback
                ' appends the current millisecond (0–999); if that also throws, the outer Catch
                ' ends the progress bar and the routine stops.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear_" & Now.Millisecond
            End Try
            ' Kept so the sheet can be deleted by reference later, whatever its final name turned
            ' out to be.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                Call Delimiters()
            Catch ex As Exception
            End Try

            Try
                ' The QueryTable is bound directly to the ADO recordset, with the destination at
                ' A1, so field names land in row 1 and the record data from row 2.
                QTL = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                QTL.Refresh()
            Catch
                ' On failure the half-built sheet, the recordset and the connection are discarded,
                ' and the exception is rethrown to the outermost Catch, which only ends the
                ' progress bar.
                objTempSheet.delete()
                rs.Close()
                conn.Close()
                Throw
            End Try

            ' The recordset and connection are only needed for the Refresh above; the data now
            ' lives on the sheet.
            rs.Close()
            conn.Close()
            conn = Nothing
            Try


                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selects row 1 from A1 to the last contiguous filled cell and strips "$" from
                ' header names such as $Name that have no alias. The fixed labels written next
                ' overwrite these headers in any case.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Labels are written by position into columns 1 to 57, one per field in the Select
                ' list, so each column n must match the nth field there.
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
                ' Tab colour uses palette index 33.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33


                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' LastR is one past the used rows. With one record, the used range is rows 1–2, so
                ' LastR = 3. The copy then takes A1:BE2 (2 rows by 57 columns), and the transposed
                ' paste at A3 fills A3:B59.
                Dim LastR As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LastR & "").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(
                                     Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll,
                                     Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                                     SkipBlanks:=False,
                                     Transpose:=True)

                ' With LastR = 3 this deletes rows 2 and then 1, shifting the transposed block up
                ' to A1:B57. Deleting bottom-up keeps the row numbers of the rows not yet deleted
                ' unchanged.
                For n = (LastR - 1) To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(n, 1).Entirerow.delete()
                Next

                ' Right-aligns value rows by field position. For example, rows 1–3 are the
                ' starting, books and VAT dates, row 9 is PIN, and rows 46–53 are the year and
                ' quarter dates. Any failure here is ignored.
                Try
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

                Catch
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Freezes column A so the labels stay visible while scrolling; SplitRow 0 means no
                ' rows are frozen.
                Dim sheetWin As Excel.Window = Globals.ThisAddIn.Application.ActiveWindow
                'Freeze First Column
                sheetWin.SplitColumn = 1
                sheetWin.SplitRow = 0
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Failures in these helpers are ignored, so the rest of the routine still
                    ' runs.
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex As Exception


                End Try

                Try
                    ' B47 is field 47, This Year End Date. Setting the number format fixes the
                    ' text that Copy places on the clipboard (month abbreviation, day, year),
                    ' which is then read back as a string.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch ex As Exception
                End Try

                Try
                    ' The clipboard text is the only route by which the date leaves the sheet
                    ' here, so anything else that writes to the clipboard between the Copy and
                    ' this read changes the result.
                    Dim dStr As String = Clipboard.GetText

                    ' EndDate1 keeps the clipboard text exactly as copied.
                    EndDate1 = dStr

                    Try
                        dStr = Format(CDate(dStr), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try

                    ' CDate parses using the current culture. If parsing or the assignment fails,
                    ' the Catch leaves the picker unchanged, while EndDate1 still holds the copied
                    ' text.
                    Dtp_EndDate_Vch.Value = CDate(EndDate1)
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try

                    ' Delete by name first, falling back to the held reference. Alerts are off, so
                    ' Excel does not ask for confirmation.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                Try
                    ' If any reshaping step failed, the temporary sheet is removed on a
                    ' best-effort basis. Execution then continues to the EndProgressBar call after
                    ' this block, so the progress bar is ended twice on this path.
                    objTempSheet.delete()
                Catch
                End Try
                Call EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            Call EndProgressBar()
        Catch ex As Exception

            ' Catches the rethrow from the QueryTable step and failures in the rename fallback;
            ' only the progress bar is ended and no message is shown.
            Call EndProgressBar()

        Finally
            ' Runs on every path through the outer Try, including the Exit Sub calls, so Excel is
            ' never left with alerts or redraw switched off.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub


End Class
