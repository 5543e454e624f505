' Reads the active company's settings from Tally over ODBC and loads the row into the form's
' end-date picker. The method opens an ADO connection, selects 57 company fields into a recordset
' and pours it into a new worksheet through a QueryTable. The header row is then rewritten and the
' block transposed, so each field becomes one row with its label in column A and its values from
' column B onward. Cell B47 (This Year End Date) is read through the clipboard into
' Dtp_EndDate_Ext, and the sheet is deleted again. The field order, the header indexes and the
' B-row addresses depend on each other, so all three must change together.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel

Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    Private Sub GettingActiveFinYearEnd()

        ' Both are turned off while the temporary sheet is built, and turned back on on every way
        ' out.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try

            Dim ColumnName As String = Nothing
            Dim TableName As String = Nothing

            ' Each field's position in this list fixes its column after the query, and after the
            ' transpose its row. For example, the 47th field, _ThisYearEnd, ends up in row 47,
            ' which is the cell read at B47 further down.
            ColumnName = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            TableName = "StatCompanyOperations"

            Dim qt As Excel.QueryTable
            ' Both are late-bound Objects created with CreateObject, so the ADO calls below are
            ' resolved at run time.
            Dim oconn1 = Nothing
            Dim rs1 = Nothing
            Try
                ' IntPtr.Size shows the process bitness: a 32-bit process (4 bytes) opens the
                ' 32-bit DSN and a 64-bit process (8 bytes) opens the 64-bit DSN.
                If (IntPtr.Size = 4) Then
                    oconn1 = CreateObject("ADODB.Connection")
                    oconn1.Open("DSN=TallyODBC_9000;")
                ElseIf (IntPtr.Size = 8) Then
                    oconn1 = CreateObject("ADODB.Connection")
                    oconn1.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the connection fails, the method returns quietly with no message. Exit Sub
                ' still passes through the outer Finally, which turns screen updating and alerts
                ' back on.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' Any exception from HttpReplace here, and in the calls at the next two places, is
                ' swallowed so that it cannot stop the import.
                HttpReplace()
            Catch ex As Exception
            End Try
            ' i is reused later as the counter of the row-deletion loop.
            Dim i As Integer = 1
            Try
                rs1 = CreateObject("ADODB.Recordset")
                ' 3 is the ADO client-side cursor. The Open arguments 1 and 3 are a keyset cursor
                ' and optimistic locking.
                rs1.CursorLocation = 3
                ' The bracketed aliases become the recordset's field names, and the QueryTable
                ' later writes them as the first row of headers.
                rs1.Open("Select " & ColumnName & " from  " & TableName & " ", oconn1, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' A failure to open the recordset is reported to the user as Tally not running.
                ' The connection is closed and the whole form is closed as well.
                oconn1.Close()
                HttpReplace()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Close()
                Exit Sub
            End Try
            ' The progress bar starts only once the query has succeeded. Every later exit path
            ' calls EndProgressBar.
            STartProgressBar()

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add makes the new sheet the active one, and every ActiveSheet reference below
            ' relies on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"

            Catch ex As Exception
                ' Renaming throws when a sheet called EndYear already exists. The fallback appends
                ' the current millisecond (0 to 999) to make the name unique.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear" & "_" & Now.Millisecond
            End Try
            ' This reference is kept so that the same sheet can be deleted at the end, whatever
            ' its final name turns out to be.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                Delimiters()

            Catch ex As Exception

            End Try
            ' The recordset is used as the QueryTable's data source, and A1 of the new sheet is
            ' the destination. Nothing is copied until Refresh is called.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs1, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' The form-level cDs is replaced with a new empty DataSet. This method puts nothing
            ' into it.
            cDs = New DataSet

            qt.Refresh()

            ' Refresh has already copied the rows into the sheet, so the recordset and the
            ' connection are no longer needed.
            rs1.Close()
            oconn1.Close()

            oconn1 = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' This extends the selection from A1 to the last non-empty header cell on the
                ' right, covering the whole header row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                Try
                    ' The "$" is stripped from the header text only when msoffice equals
                    ' "Excel.Application.14". With any other value, this step is skipped.
                    If msoffice = "Excel.Application.14" Then
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    End If
                Catch ex As Exception
                End Try
                ' The headers are overwritten by position, not by name. Cell (1, n) must keep
                ' matching the nth field of ColumnName.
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


                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Dim Lastrow As Integer
                ' UsedRange starts at A1 on this new sheet, so its row count plus one is the first
                ' empty row. For example, a header row plus one company row gives 2 + 1 = 3.
                Lastrow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' These two steps extend the selection down and then right, taking the whole
                ' header-and-data block as the copy source.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & Lastrow & "").Select()
                ' Pasting with Transpose turns the block on its side. In the example, A1:BE2 (57
                ' columns by 2 rows) becomes A3:B59 (57 rows by 2 columns).
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll,
                                            Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                                            SkipBlanks:=False,
                                             Transpose:=True)

                ' Rows are deleted from Lastrow - 1 up to 1, bottom first, so each delete leaves
                ' the rows still to be deleted where they are. In the example, rows 2 and then 1
                ' go, and the transposed block moves up to A1:B57.
                For i = Lastrow - 1 To 1 Step -1
                    With Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1)
                        .Entirerow.delete()

                    End With
                Next

                Try
                    ' Each value row is extended to the right so that every company column is
                    ' covered. The rows are the three start dates (1 to 3), PIN (9), division code
                    ' (24), range code (26), Commrt code (28), rows 33 to 44, and the year and
                    ' quarter dates (46 to 53).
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
                ' A split after column A, combined with FreezePanes, keeps the field labels
                ' visible while scrolling across company columns.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Any exception from these two calls is ignored.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' B47 holds the first company's This Year End Date. It is formatted as
                    ' MMM-dd-yyyy and copied, and the copy puts its displayed text on the
                    ' clipboard for the next block to read.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception
                End Try
                Try
                    ' EndDate1 keeps the raw clipboard text. EndDate is reformatted separately
                    ' when CDate can parse it.
                    Dim EndDate As String = CStr((Clipboard.GetText))
                    EndDate1 = EndDate

                    Try
                        EndDate = Format(CDate(EndDate), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    ' The picker is set from CDate of the raw text. If that text does not parse as
                    ' a date, the outer Catch leaves the picker unchanged.
                    Dtp_EndDate_Ext.Value = CDate(EndDate1)

                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                ' Alerts are off so that Excel deletes the sheet without asking for confirmation.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The sheet is deleted by its name first; if that fails, it is deleted through
                    ' the reference kept when it was created. This removes the whole imported
                    ' sheet, because only the date read above is kept.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' A failure anywhere in the sheet handling skips the remaining steps, including
                ' the date read and the sheet deletion. It only ends the progress bar and restores
                ' alerts.
                EndProgressBar()

                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()

        Catch ex As Exception
            EndProgressBar()
        Finally
            ' The Finally runs on every exit, including both Exit Sub paths and both Catch blocks,
            ' so Excel's screen updating and alerts are always restored.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

End Class
