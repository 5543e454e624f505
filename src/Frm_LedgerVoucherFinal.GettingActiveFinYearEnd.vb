' Reads one company-settings record from an ODBC data source into a temporary worksheet. It then
' reshapes that sheet into a two-column label/value list and copies the current year-end date from
' it into the form's date pickers and text boxes. Control passes through a fixed order of steps:
' connect by process bitness, open an ADO recordset, load it through an Excel query table, relabel
' and transpose the data, then read cell B47 through the clipboard. The temporary sheet is deleted
' once the date has been read. Excel alerts and screen updating are switched off at the start and
' switched back on at the normal end and on the handled connection, query and sheet-step failures.
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs an active workbook, because it adds a sheet there and later deletes it. Its results
    ''' are EndDate1 and the four end-date controls on this form; the worksheet itself does not
    ''' outlast the call.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()

        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim TOM_Form As String

        Try
            Dim SqlQuery1 As String = Nothing
            ' The order of these 57 fields is what the rest of the method relies on. The bracketed
            ' aliases are overwritten later by the fixed labels in row 1, and after the transpose
            ' field N becomes row N. For example, _ThisYearEnd is the 47th field, which is why the
            ' date is later read from B47.
            SqlQuery1 = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            TOM_Form = "StatCompanyOperations"
            ' ocon and oRecordSet are declared without a type, so every ADO call on them is
            ' late-bound through COM.
            Dim dtabselect As QueryTable, ocon, oRecordSet

            Try
                ' IntPtr.Size gives the pointer width of the running process: 4 bytes selects the
                ' 32-bit DSN and 8 bytes the 64-bit one.
                If IntPtr.Size = 4 Then
                    ocon = CreateObject("ADODB.Connection")
                    ocon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    ocon = CreateObject("ADODB.Connection")
                    ocon.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection shows a message and returns, after ending the progress bar and
                ' restoring alerts and screen updating.
                EndProgressBar()
                ' The same message is shown whether the connection fails here or the query fails
                ' below.
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            Dim iCount As Integer = 1
            Try
                oRecordSet = CreateObject("ADODB.Recordset")
                oRecordSet.CursorLocation = 3   'ClientSide Cursor
                ' ADO constant values: CursorLocation 3 is a client-side cursor, CursorType 1 is
                ' keyset and LockType 3 is optimistic locking. With a client-side cursor, the
                ' result rows are fetched into local memory when Open runs.
                oRecordSet.Open("Select " & SqlQuery1 & " from  " & TOM_Form & " ", ocon, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                ' Unlike the connection failure above, a failed query also closes this form after
                ' restoring Excel's settings.
                ocon.Close()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                HttpReplace()
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Me.Close()
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try


            ' Sheets.Add makes the new sheet the active one, and every ActiveSheet and Selection
            ' call below depends on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim sEndSheetName As String = "EndYear"
            Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sEndSheetName
                Catch ex As Exception
                    ' If the name is already taken, the current millisecond (0 to 999) is
                    ' appended, for example EndYear_417. A second clash throws past the Finally,
                    ' which still closes both ADO objects, to the outermost catch.
                    sEndSheetName = "EndYear_" & Now.Millisecond
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sEndSheetName
                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' The query table writes field names to row 1 and one row per returned record below
                ' it, starting at A1. The recordset and connection are closed after Refresh has
                ' pulled the data, or when any step here fails.
                dtabselect = Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=oRecordSet, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))
                cDs = New Data.DataSet()
                dtabselect.Refresh()
            Finally
                oRecordSet.Close()
                ocon.Close()
            End Try

            ocon = Nothing
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selects row 1 from A1 to the last contiguous header cell and removes any $ left
                ' in the header text. The fixed labels that follow then overwrite all 57 header
                ' cells in any case.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                '==================he-1==================================
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Starting From"
                ' Column N's label must stay lined up with the Nth field of SqlQuery1. After the
                ' transpose, label N becomes row N, and later steps address values by row number.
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

                '==================he-2==================================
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

                '==================he-3==================================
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

                '==================new==================================
                Globals.ThisAddIn.Application.Cells(1, 54).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 55).value = "Address1"
                Globals.ThisAddIn.Application.Cells(1, 56).value = "Address2"
                Globals.ThisAddIn.Application.Cells(1, 57).value = "Address3"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' iEnds is the first row below the loaded data. With a single company record, the
                ' used range is the header plus one row, so iEnds is 3.
                Dim iEnds As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Extends the selection from A1 down through every record row and then right
                ' across the header columns, so the copied block is the whole header-plus-records
                ' table.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & iEnds & "").Select()
                ' Pasting with Transpose turns the header row into column A and each record into
                ' its own column from B on. In the one-record example, the 2 × 57 block lands in
                ' A3:B59.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Deletes rows iEnds-1 down to 1, removing the original block so the transposed
                ' list shifts up to start at A1. Working from the bottom up keeps each remaining
                ' row number valid. In the example, row 2 and then row 1 go, leaving the list in
                ' A1:B57.
                For iCount = iEnds - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(iCount, 1).Entirerow.delete
                Next
                Try


                    ' Right-aligns value cells by their row position in the transposed list: rows
                    ' 1–3, 9, 24, 26, 28, 33–44 and 46–53. These match the fields at those
                    ' positions in SqlQuery1; rows 46–53, for example, are the year and quarter
                    ' begin and end dates. If any step fails, the rest of the alignment is
                    ' skipped.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()


                With Globals.ThisAddIn.Application.ActiveWindow
                    ' SplitColumn 1 with SplitRow 0, followed by FreezePanes, keeps column A (the
                    ' labels) in view while scrolling right across record columns.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With

                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                Try
                    ' Errors from these calls, and from the AutoFilter step below, are swallowed
                    ' so that the date read further down still runs.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try
                Try
                    ' B47 holds This Year End Date for the first record, given the transpose.
                    ' Excel copies a cell to the clipboard as its displayed text, so setting
                    ' MMM-dd-yyyy first fixes the text shape that Clipboard.GetText receives.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception
                End Try
                Try
                    ' EndDate1 keeps the clipboard text exactly as copied. sEndDate is replaced by
                    ' its dd-MM-yyyy form only when CDate can parse it; otherwise it keeps the raw
                    ' text.
                    Dim sEndDate As String = Clipboard.GetText
                    EndDate1 = sEndDate
                    Try
                        sEndDate = Format(CDate(sEndDate), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    ' If CDate cannot parse EndDate1, the exception skips every remaining
                    ' assignment here. The pickers and both text boxes then keep whatever they
                    ' held before, and the method carries on.
                    Input_EndDate.Value = CDate(EndDate1)
                    Ext_EndDate.Value = CDate(EndDate1)
                    Txt_EndingPeriod1.Text = sEndDate
                    Txt_EndingPeriod.Text = sEndDate
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                ' Alerts are turned off again just before the delete so that Excel does not ask
                ' for confirmation. The sheet was needed only to read the date.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sEndSheetName).delete

                ' From here on, DisplayAlerts is turned back on only on this path and in the catch below.
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True

            Catch ex As Exception
                ' A failure while shaping the sheet removes the temporary sheet if it is still there.
                EndProgressBar()
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sEndSheetName).delete
                Catch
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
        Catch ex As Exception
            ' Failures not handled by the inner catches reach here, such as a second sheet-name
            ' clash. This catch only ends the progress bar.
            EndProgressBar()

        End Try
    End Sub

End Class
