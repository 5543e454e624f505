' Pulls the company settings record from an ODBC data source through ADO, loads it into a
' temporary worksheet, and uses it to find the start date of the active financial year for this
' form. The SQL select list is built first, the connection and recordset are opened, and an Excel
' QueryTable bound to the recordset writes the rows onto a new sheet. The sheet is then
' relabelled, transposed so that each field becomes a row, and cell B46 is read back through the
' clipboard to fill the start-date variables and text boxes. The sheet is finally deleted, and the
' Finally block restores Excel's alert and screen-update settings on every exit path.
Imports T_CAAT.GlobalVariable1
Imports System.Data.OleDb
Imports System.Math
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works from the active workbook and must run before anything that reads StartDate1,
    ''' StartingDate, Mon_Year or the two period text boxes, since those are only set near the end
    ''' of this routine.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()

        ' Alerts stay off so that the later sheet delete does not raise a confirmation prompt, and
        ' screen updating stays off while many cells are written; the outer Finally turns both
        ' back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try

            Dim SQL_saker As String = Nothing
            Dim Tbl_name As String = Nothing
            ' Each $-prefixed field is a column of the source table, and most are aliased to a
            ' readable name. The order of this list sets the column order in the QueryTable, which
            ' becomes the row order after the transpose, so the header overwrite and the fixed
            ' cell addresses further down depend on it.
            SQL_saker = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date]," _
                        & "$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number]," _
                        & "$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period]," _
                        & "$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period]," _
                        & "$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code]," _
                        & "$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code]," _
                        & "$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name]," _
                        & "$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No]," _
                        & "$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally]," _
                        & "$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date]," _
                        & "$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date]," _
                        & "$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date]," _
                        & "$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date]," _
                        & "$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date]," _
                        & "$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date]," _
                        & "$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date]," _
                        & "$_Name,$_Address1,$_Address2,$_Address3"
            Tbl_name = "StatCompanyOperations"

            Dim Qt As Excel.QueryTable
            Dim cn As Object = Nothing
            Dim rs As Object = Nothing 'ADODB.Recordset 
            Try
                ' IntPtr.Size tells whether the process runs as 32-bit (4) or 64-bit (8), and each
                ' width uses its own DSN, because an ODBC DSN must match the bitness of the
                ' calling process.
                If IntPtr.Size = 4 Then

                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")


                End If
            Catch ex As Exception
                ' If the connection cannot be opened, the routine gives up at once; the outer
                ' Finally still restores DisplayAlerts and ScreenUpdating.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            Dim i As Integer = 1

            Try
                rs = CreateObject("ADODB.Recordset")
                ' In ADO, 3 selects a client-side cursor. The 1 and 3 passed to Open below ask for
                ' a keyset cursor with optimistic locking.
                rs.CursorLocation = 3
                rs.Open("Select " & SQL_saker & " from  " & Tbl_name & " ", cn, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failed query closes the connection that did open before leaving, so the DSN is
                ' not left holding an open session.
                Call cn.Close()
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add makes the new sheet the active sheet, and everything below works through
            ' ActiveSheet, so nothing may activate another sheet before the temporary sheet is
            ' deleted.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' Renaming fails if a sheet called StartYear already exists. In that case a
                ' millisecond suffix from 0 to 999 is added, giving a name such as StartYear_437.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond
            End Try
            ' Keeps a reference to the temporary sheet so that it can still be deleted at the end,
            ' even when looking it up by name fails.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                Call Delimiters()
            Catch ex As Exception

            End Try

            ' The QueryTable is bound directly to the open recordset and anchored at A1. Refresh
            ' writes the field names as headers in row 1 and the records below them.
            Qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            ' Database output will be in DataSets so it cannot be apended in an Excel List
            cDs = New DataSet
            Qt.Refresh()

            ' The connection is closed only after Refresh, because the QueryTable reads through
            ' the recordset that depends on it.
            Call cn.Close()
            cn = Nothing


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects row 1 from A1 to the last filled header cell, so the "$" replacement
                ' touches only the header row. Fields without an alias, such as $Name, otherwise
                ' keep the "$" in their header.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Column positions here follow the select list one for one. Adding, removing or
                ' reordering a field there requires the same change in this block and in the fixed
                ' row numbers used after the transpose.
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

                'Header Font Bold
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True


                ' Cellno is the first empty row below the data. With one record, the used range
                ' covers the header plus one row, so Cellno is 3.
                Dim Cellno As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1



                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Selects from A1 down to the last record and then right to the last header, so
                ' the copied block covers every returned record.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & Cellno).Select()
                ' Pasting with Transpose places the block starting at column A of row Cellno.
                ' Field names then run down column A and each record's values run down its own
                ' column from B onward.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Deletes the original rows from the bottom up so that the row numbers still to be
                ' deleted do not shift. With Cellno 3, rows 2 and 1 are removed, and the
                ' transposed block moves up to start at row 1: field n of the select list lands in
                ' row n.
                For i = Cellno - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next

                Try

                    ' The row numbers match field positions after the transpose. Rows 1 to 3 are
                    ' the start and applicability dates, row 9 is PIN, rows 24, 26 and 28 are the
                    ' division, range and commissionerate codes, rows 33 to 44 run from mobile
                    ' numbers to user account ids, and rows 46 to 53 hold the year and quarter
                    ' dates. End(xlToRight) extends each row across every record column.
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
                    ' Splitting after column 1 with no row split freezes the field-name column
                    ' only, so the labels stay visible while scrolling across several records.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                'autofit Activesheet Columns

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                Try

                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try


                    ' B46 holds This Year Begin Date for the first record, because that field is
                    ' the 46th in the select list. The number format fixes the text that the copy
                    ' below puts on the clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    ' The copied value is read back as text so that the date arrives as the
                    ' formatted display string, not as Excel's serial number.
                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch ex As Exception

                End Try
                Try
                    Dim ClipBoardText As String = Windows.Forms.Clipboard.GetText
                    ' StartDate1 receives the raw clipboard text in the MMM-dd-yyyy display form,
                    ' before any conversion.
                    StartDate1 = ClipBoardText

                    Try
                        ' CDate parses the copied text and Format rewrites it as dd-MM-yyyy. If
                        ' parsing throws, StartingDate is left unchanged and ClipBoardText keeps
                        ' its raw value for the lines below.
                        ClipBoardText = Format(CDate(ClipBoardText), "dd-MM-yyyy")

                        StartingDate = ClipBoardText
                    Catch ex As Exception

                    End Try
                    ' After the conversion, the text ends in the four-digit year, so the last four
                    ' characters give the year shown in Txt_YearBegin.
                    Mon_Year = ClipBoardText.Substring(ClipBoardText.Length - 4)
                    Txt_YearBegin.Text = Mon_Year
                    Txt_StartingPeriod1.Text = ClipBoardText
                Catch ex As Exception

                End Try


                ' Moves the selection back to A1 before the sheet is deleted.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try

                    ' DisplayAlerts must be False here, or Excel asks for confirmation and the
                    ' delete waits on the user. If the lookup by name fails, the fallback deletes
                    ' the sheet through the reference stored when it was created.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' A failure anywhere in the sheet processing skips the remaining steps but still
                ' ends the progress bar and turns alerts back on. The temporary sheet may then be
                ' left in the workbook.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            ' The outer catch covers failures outside the inner blocks, such as the QueryTable
            ' refresh. Finally then resets both application flags, whether the routine ended
            ' normally, by Exit Sub or through an exception.
            GlobalVariable1.EndProgressBar()
        Finally
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub

End Class
