' Loads the open company's statutory and financial-year settings from an ODBC data source into a
' temporary worksheet and copies the current year's end date into the form's end-date picker and
' text box. A single ADO recordset feeds an Excel QueryTable. The sheet's header row is then
' relabelled and the block transposed, so each field sits in column A with its value in column B.
' The value at B47 is read back through the clipboard, and the sheet is deleted at the end. Excel
' alerts and screen updating are switched off for the whole run, and the Finally block turns them
' back on on every exit path.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Tools.Excel
Imports WINBASLIB_ADVANCED
Imports System.Net.Mail
Imports System.Data.SqlClient
Partial Public Class Frm_IncomeExpenditure
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works only through the active workbook and the clipboard, so it overwrites whatever the user
    ''' had copied. On success the only lasting results are EndDate1, Ext_EndDate and
    ''' Txt_EndingPeriod1, because the worksheet it builds is removed again before returning.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Alerts stay off so that renaming, pasting and the final sheet deletion run without Excel
        ' prompts.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Declared outside the Try so the Finally block can still close the connection if any
        ' later step throws.
        Dim conn As Object = Nothing

        Try
            Dim SQSelectString As String = Nothing
            Dim SQLFromStatement As String = Nothing

            ' Column order here is significant. Each of the 57 fields lands in the matching header
            ' column that is relabelled below, and field 47 (_ThisYearEnd) is later read from B47.
            ' Adding, removing or reordering a field shifts those positions.
            SQSelectString = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            ' Every field is read from this one source, and no WHERE clause is used.
            SQLFromStatement = "StatCompanyOperations"

            Dim QT As Excel.QueryTable

            Dim ErrorCount As Integer
            Dim rs As Object = Nothing

            Try
                ' Pointer size shows whether the process is 32-bit (4) or 64-bit (8), and each
                ' bitness opens its own DSN. A DSN that can't be opened lands in the Catch, which
                ' quietly stops the progress bar and leaves.
                If IntPtr.Size = 4 Then
                    conn = CreateObject("ADODB.Connection")
                    conn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    conn = CreateObject("ADODB.Connection")
                    conn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception

                ' Nothing has been written to the workbook yet, so only the UI state needs
                ' restoring before the early exit.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' ErrorCount is reused further down as the loop counter for deleting rows, which
            ' overwrites this value.
            ErrorCount = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient. The Open arguments 1 and 3 are adOpenKeyset and
                ' adLockOptimistic.
                rs.CursorLocation = 3
                ' This is the first real query. Its failure is treated as the data source not
                ' being available, so the user is told to open it and select a company.
                rs.Open("Select " & SQSelectString & " from  " + SQLFromStatement + " ", conn, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()

                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' The form is closed before leaving, but the Finally block still runs and restores
                ' Excel's settings.
                Me.Close()
                Exit Sub
            End Try

            GlobalVariable1.STartProgressBar()
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference relies
            ' on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.add()
            Dim EndYearSheetName As String = "EndYear"
            Try
                ' Renaming fails if an "EndYear" sheet already exists. The fallback appends the
                ' current millisecond, for example "EndYear_437". The chosen name is kept so that
                ' exactly this sheet can be deleted at the end.
                Globals.ThisAddIn.Application.ActiveSheet.Name = EndYearSheetName
            Catch ex As Exception
                EndYearSheetName = "EndYear_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = EndYearSheetName
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            ' The QueryTable is bound to the open recordset and writes field names into row 1 and
            ' values from row 2 down, starting at A1 of the new sheet.
            QT = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New DataSet
            ' Refresh must finish before the connection is closed, because it pulls the
            ' recordset's rows into the sheet.
            QT.Refresh()
            conn.Close()
            ' Clearing the reference stops the Finally block from closing the connection a second
            ' time.
            conn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selects row 1 from A1 rightward across the contiguous header cells.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Fields selected without an alias, such as $Name or $Address, come back with a
                ' "$" in their header, and this strips it. All 57 headers are then overwritten
                ' anyway, in select-list order.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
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
                ' Colour index 33 is applied to the sheet tab along with the formatting that
                ' follows. This formatting is only visible while the sheet exists.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Dim recRowCnt As Integer
                ' This is the first free row below the data. With one company row the used range
                ' is 2 rows, so recRowCnt is 3.
                recRowCnt = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The selection grows down and then right to cover headers plus data. With one
                ' data row that is A1:BE2, 57 columns wide.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & recRowCnt).Select()
                ' Pasting transposed at A3 turns the 57 columns into 57 rows, with labels in
                ' column A and values in column B, in A3:B59 for the one-row case.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Deleting rows recRowCnt-1 down to 1 removes the original horizontal block. In
                ' the example rows 2 and 1 go, so the transposed block moves up to A1:B57 and
                ' field n ends up in row n. Deleting bottom-up keeps the row numbers still to be
                ' deleted unchanged.
                For ErrorCount = recRowCnt - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(ErrorCount, 1).Entirerow.delete()
                Next

                Try


                    ' These row ranges are value cells for date, PIN and number-like fields after
                    ' the transpose, and they are right-aligned. A failure here only skips
                    ' formatting.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                Catch ex As Exception

                End Try
                ' Column A stays frozen so the field labels remain in view while scrolling values.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' Failures in these shared helpers are ignored so that reading the end date
                    ' below still happens.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' After the transpose, B47 holds _ThisYearEnd ("This Year End Date"). The
                    ' number format fixes the text the copy puts on the clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    ' The value reaches the form through the clipboard rather than by reading
                    ' Range.Value.
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try
                Try
                    Dim GetClipBoardValue As String = Clipboard.GetText()
                    ' EndDate1 keeps the raw copied text, which is in the MMM-dd-yyyy form set
                    ' above.
                    EndDate1 = GetClipBoardValue
                    Try
                        ' This produces the dd-MM-yyyy text for the text box. If CDate can't parse
                        ' the copied text, the same parse on the next line throws too, so neither
                        ' control is updated.
                        GetClipBoardValue = Format(CDate(GetClipBoardValue), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    ' The picker is set before the text box, so a parse failure leaves both
                    ' controls as they were.
                    Ext_EndDate.Value = CDate(EndDate1)
                    Txt_EndingPeriod1.Text = GetClipBoardValue
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' Deleting by the stored name removes only the sheet this method created, even
                    ' if the user's own "EndYear" sheet forced the millisecond suffix. Alerts were
                    ' turned off just above so the delete doesn't ask for confirmation.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(EndYearSheetName).delete
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' This is reached after both normal completion and the inner Catch, so the progress
            ' bar is stopped on either path.
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()

        Finally
            ' These settings are restored here on every exit, including the early Exit Sub paths
            ' and unhandled errors in the outer Try.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' State 0 is adStateClosed. The connection is closed only if it is still open, which
            ' covers failures between opening it and the Close after Refresh.
            If conn IsNot Nothing AndAlso conn.State <> 0 Then conn.Close()
        End Try
    End Sub


End Class
