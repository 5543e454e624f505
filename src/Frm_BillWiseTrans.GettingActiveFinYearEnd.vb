' Reads the open company's details from the ODBC data source into a scratch Excel worksheet, turns
' the single returned record into a column of labels and values, and takes the current year's end
' date from it to fill the form's end-date controls. Control runs in this order: connect, query,
' fill the sheet through a QueryTable, relabel and transpose, read cell B47 through the clipboard,
' then delete the sheet. The form's progress-bar, HttpReplace, Delimiters and Hormonise helpers
' are called along the way, mostly with their errors swallowed. Excel's alerts and screen updating
' stay off for the whole run and are switched back on in the outer Finally, which also runs on
' each early Exit Sub.
Imports System.Data.OleDb
Imports System.Security.Cryptography
Partial Public Class Frm_BillWiseTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' On success it sets EndDate1, Input_EndDate and Txt_EndingPeriod and resets cDs to a new
    ''' DataSet. If the query fails it shows a message and closes the form; most other failures are
    ''' absorbed silently, leaving those values unchanged.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Alerts are switched off so that Excel asks nothing when sheets are renamed or deleted.
        ' Screen updating is switched off so the many Select calls below do not redraw the window.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Declared outside the Try so the outer Catch can still close the connection if a later
        ' step throws.
        Dim conODBC4 As Object = Nothing
        Try
            Dim strSQLQueryTable2 As String = Nothing
            Dim stryrincrement4 As String = Nothing
            ' The field list order defines the column order, and therefore the row order after the
            ' transpose. The 57 header labels written below and the B-cell addresses used for
            ' alignment and the end date (B47 is the 47th field, _ThisYearEnd) all depend on this
            ' position. Any change to this list must be matched in those places.
            strSQLQueryTable2 = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            ' Table name for the FROM clause. The query is built only from these two constant
            ' strings.
            stryrincrement4 = "StatCompanyOperations"
            Dim objQueryTable As Microsoft.Office.Interop.Excel.QueryTable
            Dim rsODBC4 As Object = Nothing
            Dim i As Integer

            Try
                ' The DSN is chosen by process bitness: a 4-byte pointer means a 32-bit process,
                ' an 8-byte pointer a 64-bit one. Each needs the matching ODBC driver
                ' registration.
                If IntPtr.Size = 4 Then
                    conODBC4 = CreateObject("ADODB.Connection")
                    conODBC4.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    conODBC4 = CreateObject("ADODB.Connection")
                    conODBC4.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception
                ' When no connection can be opened, the method leaves without any message. The
                ' Finally still restores ScreenUpdating and DisplayAlerts.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub

            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            i = 1
            Try
                ' ADO numeric constants are used because the objects are late-bound.
                ' CursorLocation 3 is a client-side cursor, and the Open arguments 1 and 3 are a
                ' keyset cursor with optimistic locking.
                rsODBC4 = CreateObject("ADODB.Recordset")
                rsODBC4.CursorLocation = 3
                rsODBC4.Open("Select " & strSQLQueryTable2 & " from  " & stryrincrement4 & " ", conODBC4, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' A failed query is treated as the source program not having a company open. The
                ' connection is closed, the user is told, and the form is closed before exiting.
                If conODBC4 IsNot Nothing Then conODBC4.Close()
                HttpReplace()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Close()
                Exit Sub
            End Try
            ' The progress bar starts only after the query has succeeded. The failure paths above
            ' therefore call EndProgressBar on a bar this method never started.
            STartProgressBar()
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' The new sheet becomes the active sheet. Everything below addresses ActiveSheet, so
            ' nothing may activate another sheet before the temporary sheet is deleted.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                ' Renaming fails when a sheet called EndYear already exists. A millisecond suffix
                ' (0 to 999) then makes the name distinct in most cases.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear" & "_" & Now.Millisecond
            End Try
            ' Keeps a reference to the scratch sheet so it can be deleted at the end, or in the
            ' Catch, whichever sheet is active then.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' The open ADO recordset itself is the QueryTable's connection. Data lands at A1 of
            ' the active sheet, with field names in row 1 and the company record in row 2.
            objQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rsODBC4, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet()
            ' Refresh copies the recordset into the sheet. After that the connection is no longer
            ' needed, so it is closed and cleared, which also stops the outer Catch from closing
            ' it twice.
            objQueryTable.Refresh()

            conODBC4.Close()
            conODBC4 = Nothing

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                ' Strips any $ left on column names that had no alias, such as $Name or $Address.
                ' The fixed labels written next overwrite all 57 header cells by position anyway.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart,
                                     SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                                     SearchFormat:=False, ReplaceFormat:=False)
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

                ' Tab colour, autofit and alignment here apply to the untransposed layout. The
                ' transposed block inherits them through the PasteSpecial xlPasteAll below.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Dim intCalcReleaseInvRowCnt As Integer
                ' Gives the first empty row under the data, assuming the used range starts at row
                ' 1. Example: a header plus one record uses 2 rows, so the paste target is row 3.
                intCalcReleaseInvRowCnt = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Extends the selection down and then right from A1, covering the header row and
                ' the record. The ends are found by the first blank cell, so a blank header cell
                ' or a blank cell in column A would cut the block short.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & intCalcReleaseInvRowCnt & "").Select()
                ' Pasting with Transpose turns the 2 by 57 block into 57 rows by 2 columns: labels
                ' in column A and values in column B. Field N ends up in row N once the original
                ' rows are removed.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll,
                                     Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                                     SkipBlanks:=False,
                                     Transpose:=True)

                ' Deletes the original rows from the bottom up so the row numbers still to be
                ' deleted do not shift. With the example above, rows 2 and 1 are removed and the
                ' transposed block moves up to rows 1 to 57.
                For i = intCalcReleaseInvRowCnt - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()

                Next

                Try

                    ' Right-aligns the value cells of chosen fields by their transposed row
                    ' numbers: rows 1–3, 9, 24, 26, 28, 33–44 and 46–53. These addresses only hold
                    ' if the field order is unchanged. Any failure in this block is ignored.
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

                ' Freezing with SplitColumn 1 and SplitRow 0 keeps the label column visible while
                ' scrolling across the values.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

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
                    ' B47 holds the value of the 47th field, _ThisYearEnd. It is given a fixed
                    ' display format before copying, so the clipboard receives text in a known
                    ' month-day-year shape rather than a locale-dependent one.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()

                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch ex As Exception

                End Try

                Try
                    ' Reads the copied cell's displayed text back from the Windows clipboard. This
                    ' overwrites whatever the user had on the clipboard.
                    Dim finalText As String = Clipboard.GetText()
                    EndDate1 = finalText
                    Try
                        ' Reformats to day-month-year for the text box. If CDate cannot parse the
                        ' text, finalText keeps the raw clipboard text.
                        finalText = Format(CDate(finalText), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' CDate is applied to the raw text. If it fails, the Catch skips the text box
                    ' assignment too, so both controls keep their previous values.
                    Input_EndDate.Value = CDate(EndDate1)
                    Txt_EndingPeriod.Text = finalText
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try

                    ' The scratch sheet is deleted by name first, then through the saved reference
                    ' if that fails. DisplayAlerts is off so Excel does not ask for confirmation.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception

                    objTempSheet.delete()


                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' Any failure during formatting or date extraction lands here. The progress bar is
                ' ended and the scratch sheet is removed so no half-built sheet is left behind.
                EndProgressBar()
                Try
                    objTempSheet.delete()
                Catch dexc As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            ' Reached on both the success path and after the inner Catch, so the progress bar is
            ' ended in either case.
            EndProgressBar()

        Catch ex As Exception
            EndProgressBar()
            ' The connection is non-Nothing here only if the failure came before it was closed and
            ' cleared after the QueryTable refresh.
            If conODBC4 IsNot Nothing Then conODBC4.Close()
        Finally
            ' Runs on every exit, including the early Exit Sub calls, so Excel is never left with
            ' screen updating or alerts turned off.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub
End Class
