' Reads the open company's settings from Tally through an ODBC DSN and uses them to fill the
' form's ending-period controls. The query result lands on a new worksheet, which is relabelled
' and transposed so that each field becomes a row. The value in B47, the This Year End Date row,
' is then read back through the clipboard into the date picker and the text box. The worksheet is
' scratch space: it is deleted at the end, so the form controls and GlobalVariable1.cDs are the
' lasting effects.
Imports Microsoft.Office.Interop

Partial Public Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills Dtp_EndDate, Txt_EndingPeriod and the form field EndDate1. On any failure it returns
    ''' quietly after ending the progress bar, except when the query fails, in which case it shows a
    ''' message and closes the form.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Alerts and screen updating stay off for the whole run. Both are turned back on when
        ' the routine ends.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim strSql As String = Nothing
            Dim strSqlTbl As String = Nothing
            ' Column list for the query. Unaliased fields such as $Name arrive with the dollar
            ' sign in their header. The order here must match the fixed header labels written
            ' later, because those labels are assigned purely by column position.
            strSql = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"


            strSqlTbl = "StatCompanyOperations"
            Dim l_queryTable As Excel.QueryTable
            Dim l_comm As Object = Nothing

            Dim l_rs As Object = Nothing
            Dim l_rCnt As Integer

            Dim dr As Object

            Dim l_err As Exception
            Try
                ' The DSN is chosen by process bitness: a 4-byte pointer means a 32-bit process,
                ' which needs the 32-bit ODBC driver, and 8 means 64-bit.
                If IntPtr.Size = 4 Then
                    l_comm = CreateObject("ADODB.Connection")
                    l_comm.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    l_comm = CreateObject("ADODB.Connection")
                    l_comm.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection exits here; the outer Finally still runs and restores alerts
                ' and screen updating.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Any error from this helper is ignored so that it can never stop the import; the
                ' same pattern repeats for the other GlobalVariable1 calls below.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            l_rCnt = 1
            Try
                l_rs = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is the ADO client-side cursor; Open's 1 and 3 are a keyset
                ' cursor with optimistic locking. The query table reads from this recordset.
                l_rs.CursorLocation = 3
                ' The statement is built by concatenation, for example "Select $StartingFrom as
                ' [Starting From],... from  StatCompanyOperations ".
                l_rs.Open("Select " + strSql + " from  " + strSqlTbl + " ", l_comm, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch l_err
                ' A failed query is treated as Tally not running or no company selected. The user
                ' is told so and the form closes, so no sheet is ever added.
                l_comm.Close()
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End Try
            GlobalVariable1.STartProgressBar()
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' The new sheet becomes the active sheet; every later ActiveSheet and Selection call
            ' depends on it staying active.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                ' Renaming fails if a sheet called EndYear already exists, so a millisecond suffix
                ' is added to make the name distinct, for example EndYear_417.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear" + "_" & Now.Millisecond
            End Try
            ' A direct reference is kept so the sheet can still be deleted at the end even if
            ' lookup by name fails.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            ' The query table is anchored at A1 of the worksheet at the active sheet's index,
            ' which is the sheet just added.
            l_queryTable = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(l_rs, Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' The shared DataSet is replaced with an empty one on every run.
            GlobalVariable1.cDs = New DataSet
            ' Refresh writes the recordset at A1, with field names in row 1 and one record per row
            ' below. The recordset and connection are closed once Refresh has finished.
            Try
                l_queryTable.Refresh()
            Finally
                l_rs.Close()
                l_comm.Close()
                l_comm = Nothing
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Selects the header row from A1 rightward to the last contiguous filled cell.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                ' Strips the dollar sign from field names within the selected header cells.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                   SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                   ReplaceFormat:=False)
                ' Headers are overwritten by position from 1 to 57, so a column added to or
                ' removed from the select list would shift every label after it.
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

                ' Header row bold; after the transpose below, this formatting moves with the cells
                ' into column A.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' The first empty row below the data. With a header plus one record, the used
                ' range has 2 rows, so lAction is 3.
                Dim lAction As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                ' Expands down then right from A1 to cover the whole header-and-data block, which
                ' is then copied.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy

                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lAction & "").Select
                ' Pastes the block transposed below the original. Headers become column A and each
                ' record becomes a column from B onward. With 2 rows by 57 columns, the paste
                ' fills A3:B59.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Deletes the original rows from the bottom up, so each deletion targets the
                ' intended row. In the example, rows 2 and then 1 go, moving the transposed block
                ' up to A1:B57.
                For j As Integer = lAction - 1 To 1 Step -1
                    With Globals.ThisAddIn.Application.ActiveSheet
                        dr = .Cells(j, 1)
                        dr.Entirerow.delete()
                    End With
                Next
                Try
                    ' Row numbers now equal field positions: rows 1 to 3 are the first three date
                    ' fields and row 9 is PIN. Each range is extended rightward so that every
                    ' record column is right-aligned.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    ' Rows 24, 26 and 28 are the division, range and commissionerate code rows.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    ' Rows 33 to 44 run from Mobile Numbers through User Account Ids and include
                    ' the eight due-date rows; row 45, the database name, stays left-aligned.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    ' Rows 46 to 53 are the year and quarter begin and end dates. Any error in
                    ' this alignment block is swallowed, so it never stops the date read that
                    ' follows.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' A split after column A with no row split; freezing it keeps the field-name
                ' column visible while scrolling across records.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' B47 is the This Year End Date value of the first record, given where the
                    ' transpose placed it. Its number format is set so that the copied text has a
                    ' known layout.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    ' Copying puts the cell's displayed, formatted text on the clipboard, which is
                    ' read back below.
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception

                End Try
                Try
                    ' Clipboard.GetText returns the text in MMM-dd-yyyy form, possibly with a
                    ' trailing line break from the copy.
                    Dim TempDate As String = Clipboard.GetText()
                    ' EndDate1 keeps the raw clipboard text, while TempDate may be reformatted.
                    EndDate1 = TempDate
                    Try
                        ' If the text parses as a date, it is rewritten as day-month-year with
                        ' numeric month. Otherwise the raw text is kept.
                        TempDate = Format(CDate(TempDate), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    ' The date picker is set from EndDate1, relying on a conversion from the
                    ' clipboard text. If that fails, the Catch skips the text box update as well.
                    Dtp_EndDate.Value = EndDate1
                    ' The text box shows the dd-MM-yyyy form when parsing succeeded.
                    Txt_EndingPeriod.Text = TempDate
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' Removes the scratch sheet by its current name, which may carry the
                    ' millisecond suffix. Alerts are off, so Excel does not ask for confirmation.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    ' Falls back to deleting through the kept reference when the lookup by name
                    ' fails.
                    objTempSheet.delete
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' Any formatting or read failure ends here. The scratch sheet is not deleted on
                ' this path, and execution continues to the progress bar call below.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' Normal completion, and also the continuation after the inner Catch, ends the
            ' progress bar started earlier.
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            Exit Sub
        Finally
            ' Runs on every exit path, including the early Exit Sub statements, so Excel never
            ' stays with screen updating or alerts switched off.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

End Class
