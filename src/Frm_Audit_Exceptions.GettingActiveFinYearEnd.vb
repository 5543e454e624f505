' Reads the open company's details from Tally through an ODBC data source, lays them out on a
' temporary worksheet, and uses them to fill in the year-end field of the audit exceptions form.
' GettingActiveFinYearEnd pulls a fixed list of 57 columns into a new sheet with a QueryTable and
' relabels the header row by position. It then transposes the block so that each field becomes a
' row, with its label in column A and its values from column B onward. It reads the current year's
' end date back from row 47 through the clipboard, stores it in EndDate1, Mon_YearEnd and
' Txt_EndingPeriod1, and deletes the sheet. The query's column order, the header positions, the
' right-aligned row numbers and the B47 lookup all depend on one another.
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Data.OleDb
Partial Public Class Frm_Audit_Exceptions

    Private Sub GettingActiveFinYearEnd()
        ' Alerts and screen updating stay off while the sheet is built. The outer Finally turns
        ' both back on, including on the early Exit Sub paths, because Finally runs when a Try
        ' block is left with Exit Sub.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Dim Destination As String
        Dim TQuery As String
        Dim DCon As Object = Nothing
        Dim StartCount As Integer
        Dim StartCell As String
        Dim ERST As Object = Nothing
        Dim objTempSheet As Object = Nothing

        Try
            TQuery = Nothing
            Destination = Nothing
            ' Field order matters. Column N of the result becomes header N, and after the
            ' transpose it becomes row N. Position 47 ($_ThisYearEnd) is the cell the method later
            ' reads as the year end. Fields without an alias still get a readable label further
            ' down.
            TQuery = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

            Destination = "StatCompanyOperations"

            Try
                ' The DSN is chosen by process bitness: an IntPtr size of 4 means a 32-bit process
                ' and 8 means a 64-bit one. The ODBC driver must match the bitness of the host
                ' process.
                If IntPtr.Size = 4 Then
                    DCon = CreateObject("ADODB.Connection")
                    DCon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    DCon = CreateObject("ADODB.Connection")
                    DCon.Open("DSN=TallyODBC64_9000;")
                End If
            Catch exCon As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex1 As Exception

            End Try
            StartCount = 1

            Try
                ERST = CreateObject("ADODB.Recordset")
                ERST.CursorLocation = 3 'adUseClient
                ' The ADO argument 1 is a keyset cursor and 3 is optimistic locking. A failure
                ' here is reported the same way as a failed connection, but this path also closes
                ' the connection and the form.
                ERST.Open("Select " & TQuery & " from  " & Destination & " ", DCon, 1, 3)
                Try
                    HttpReplace()
                Catch ex1 As Exception

                End Try
            Catch ex As Exception
                DCon.Close()
                DCon = Nothing
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                HttpReplace()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End Try


            STartProgressBar()

            Try
                HttpReplace()
            Catch ex1 As Exception

            End Try

            ' Sheets.Add makes the new sheet active. Every later ActiveSheet and Selection call
            ' relies on it staying active until it is deleted.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            ' If the name "EndYear" cannot be used, for example because a sheet with that name
            ' already exists, the current millisecond is appended to the name instead.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex2 As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear_" & Now.Millisecond
            End Try
            ' The sheet is kept in objTempSheet so the success path and both error handlers can
            ' delete it, even if another sheet later becomes active.
            objTempSheet = Globals.ThisAddIn.Application.ActiveSheet

            Try
                Delimiters()
            Catch ex3 As Exception

            End Try

            Dim qt As Excel.QueryTable
            ' The QueryTable uses the already-open recordset as its source and writes to A1 of the
            ' new sheet. Refresh copies the header row and the data rows onto the sheet.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=ERST, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            qt.Refresh()

            ' The data now sits on the sheet, so the recordset and connection are no longer needed.
            ERST.Close()
            DCon.Close()
            DCon = Nothing

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' This selects the header row from A1 across to the last contiguous filled cell.
                ' The dollar signs are stripped from it only when msoffice matches that exact
                ' string.
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Try
                    If msoffice = "Excel.Application.14" Then
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    End If
                Catch exRep As Exception

                End Try


                ' Headers are written by position from 1 to 57, matching the SELECT order above.
                ' This replaces whatever names the QueryTable produced, including the stripped
                ' ones.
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
                ' StartCount is the first empty row below the data, assuming the used range starts
                ' at row 1. With one company record, the header plus one data row give 2 rows, so
                ' StartCount is 3.
                StartCount = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1


                ' This selects the contiguous block from A1 down and across, so that it covers
                ' every header and value, and copies it for the transposing paste below.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & StartCount & "").Select()
                ' The transposed paste puts the 57 headers down column A and each record's values
                ' down the following columns. It starts below the original block so that the two
                ' never overlap.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)


                ' The loop deletes the original rows bottom-up, so deleting one row never shifts a
                ' row still waiting to be deleted. In the example, rows 2 and 1 go, and the pasted
                ' block at A3:B59 moves up to A1:B57.
                For i = StartCount - 1 To 1 Step -1
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Cells(i, 1).Entirerow.delete()
                    End With
                Next i


                ' These row numbers follow the header positions: the first three dates, PIN, the
                ' Service Tax division, range and commissionerate codes, rows 33 to 44, and the
                ' period dates in rows 46 to 53. Their values are right-aligned. Any failure in
                ' this block is ignored.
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

                Catch ex4 As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' Splitting after column A and freezing it keeps the field labels visible while
                ' scrolling across the value columns.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex121 As Exception

                End Try

                Try
                    ' B47 holds the first record's This Year End Date after the transpose. It is
                    ' given a fixed month-day-year display format and copied, so that the
                    ' clipboard text follows that format.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex31 As Exception

                End Try

                Try
                    Dim dd As String
                    ' Clipboard.GetText returns the cell's displayed text. EndDate1 keeps that raw
                    ' text before any reformatting.
                    dd = Clipboard.GetText
                    EndDate1 = dd
                    Try
                        ' If CDate cannot parse the text, dd keeps the raw clipboard text and the
                        ' method continues with it.
                        dd = Format(CDate(dd), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    ' When the reformat succeeds, dd ends in the four-digit year, so its last four
                    ' characters give the year. Text shorter than four characters makes Substring
                    ' throw, which the surrounding catch swallows, so Mon_YearEnd and the textbox
                    ' then stay unchanged.
                    Mon_YearEnd = dd.Substring(dd.Length - 4)

                    Txt_EndingPeriod1.Text = dd

                Catch ex4 As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try
                    ' Alerts are off so Excel does not ask for confirmation before deleting. If
                    ' deleting by name fails, the method falls back to the stored sheet object.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex5 As Exception
                    objTempSheet.delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' If any formatting or reading step fails, the temporary sheet is still removed.
                ' Execution then continues to the EndProgressBar call below, so the progress bar
                ' is ended twice on this path.
                DeleteTempSheet(objTempSheet)
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch exAll As Exception
            ' An ADO State of 0 means closed. The recordset and connection are closed only if they
            ' were left open when the error occurred, since the normal path has already closed
            ' them.
            If ERST IsNot Nothing AndAlso ERST.State <> 0 Then ERST.Close()
            If DCon IsNot Nothing AndAlso DCon.State <> 0 Then DCon.Close()
            DeleteTempSheet(objTempSheet)
            EndProgressBar()
            MessageBox.Show(exAll.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Both application settings are restored on every path out of the method, whether it
            ' succeeds, returns early or fails.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub
End Class
