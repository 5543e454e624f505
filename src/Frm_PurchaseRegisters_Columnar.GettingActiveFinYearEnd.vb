' Reads the company's statutory and period details from Tally through its ODBC driver and takes
' the current financial year's end date from them. The one routine opens an ADO connection and
' recordset, loads the result into a temporary worksheet through an Excel QueryTable, and relabels
' and transposes it so that each field becomes a row with its value in column B. It then reads
' cell B47 into EndDate1 and Ext_EndDate and deletes the sheet. Excel alerts and screen updating
' are switched off while this runs, and the progress bar is ended on the failure paths. The small
' helper closes an ADO object while ignoring errors; it is used after the refresh and in the
' handlers that abandon the import.
Imports System.Data
Imports Microsoft.Office.Interop
Imports WINCERTAB.CustomTabControl
Imports WINCERGRIDCOLUMN
Imports System.Linq
Imports System.Drawing
Imports Microsoft.Win32
Imports System.ComponentModel
Imports Mixpanel
Imports T_CAAT.GlobalVariable1
Imports T_CAAT.GlobalVariable

Partial Public Class Frm_PurchaseRegisters_Columnar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns nothing; its result is that EndDate1 and Ext_EndDate are set. Most failures are
    ''' swallowed by the nested Try blocks, so a caller cannot tell whether the date was refreshed.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Dim conn As Object = Nothing
        Dim rs As Object = Nothing
        Try

            Dim sSQL As String = Nothing
            Dim Col As String = Nothing
            Dim qt As Excel.QueryTable
            Dim i As Integer
            'for header coloumn names take comma separator
            'for  query means take dollar symbol based
            sSQL = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            ' Col names the Tally table used in the FROM clause. The 57 field expressions in sSQL
            ' fix the column order, and the header cells and row numbers used further down depend
            ' on that order.
            Col = "StatCompanyOperations"

            Try

                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. ODBC data sources
                ' are registered separately for each bitness, so the DSN chosen must match the
                ' process Excel runs in.
                If IntPtr.Size = 4 Then

                    'Creating the ADO connection object ==> for 32bit
                    conn = CreateObject("ADODB.Connection")

                    ' Open the Tally ODBC
                    conn.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then

                    'Creating the ADO connection object ==> for 64bit
                    conn = CreateObject("ADODB.Connection")

                    ' Open the Tally ODBC
                    conn.Open("DSN=TallyODBC64_9000;")

                End If


            Catch ex As Exception
                ' If the connection cannot be opened, the method returns without a message and
                ' without creating a sheet.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            i = 1

            'use any column and table name for query
            Try
                ' The recordset is created late-bound, like the connection, so no ADO type library
                ' reference is needed.
                rs = CreateObject("ADODB.Recordset")

                'defines the positon of the cursor component
                rs.CursorLocation = 3

                ' 3 is adUseClient. In the Open call, 1 is adOpenKeyset and 3 is adLockOptimistic.
                ' The statement sent is "Select <field list> from StatCompanyOperations".
                rs.Open("Select " & sSQL & " from  " & Col & " ", conn, 1, 3)

                Try
                    HttpReplace()
                Catch wc As Exception
                End Try


            Catch ex As Exception
                ' Any failure while opening the recordset is reported as Tally not being open. The
                ' connection is closed and the form itself is closed before returning.
                HttpReplace()

                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                CloseAdo(conn)
                Close()
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ss As Exception

            End Try


            ' Sheets.Add makes the new sheet the active one, so every ActiveSheet and Selection
            ' call below addresses this temporary sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Dim EndYearSheetName As String = "EndYear"
            Try
                'renaming the sheet
                Globals.ThisAddIn.Application.ActiveSheet.Name = EndYearSheetName
            Catch bx As Exception
                'For renaming the sheet and avoid duplicate sheet
                EndYearSheetName = "EndYear_" & Now.Millisecond
                ' Renaming fails when a sheet called EndYear already exists. The fallback adds the
                ' current millisecond, from 0 to 999, giving for example EndYear_417. The name is
                ' kept so the same sheet can be deleted at the end.
                Globals.ThisAddIn.Application.ActiveSheet.Name = EndYearSheetName
            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch dc As Exception

            End Try


            ' The QueryTable is bound to the open recordset and writes its output from A1 of the
            ' active sheet: field names go in row 1 and each record in a row below.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New System.Data.DataSet
            ' Refresh copies the data out of the recordset, so rs must still be open here. It is
            ' closed only on the next line.
            qt.Refresh()
            CloseAdo(rs)

            'Close the db connection
            conn.Close()
            ' Once conn is Nothing, the outer handler's CloseAdo(conn) does nothing for failures
            ' that happen after this point.
            conn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                ' From A1, End(xlToRight) extends the selection to the last filled cell before a
                ' gap, which is the full header row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                ' These labels replace the query's headers by position. If a field is added to or
                ' removed from sSQL, this list, B47 and the alignment rows below must all be
                ' shifted to match.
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

                'For change the color of sheet
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                ' Formatting is applied before the transpose. The paste uses xlPasteAll, so the
                ' formats travel with the cells, and the bold header row becomes the bold
                ' field-name column A.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                'To align the values of column A to the left
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                'Bold formatting for the header row
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                'For paste below row value to above row
                Dim rc As Integer = 0
                ' Worked example: one Tally record gives a used range of 2 rows (header plus
                ' data), so rc is 3. The block A1 to B-row-end covers 2 rows by 57 columns, and
                ' the transposed copy lands at A3:B59.
                rc = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' Down and then right from A1 selects the contiguous block of header and records,
                ' ending at the first blank row or column.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rc & "").Select()
                ' Transpose:=True turns each record into a column, so field k ends up in row k of
                ' the pasted block once the original rows are removed.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:= _
                   Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:= _
                     False, Transpose:=True)
                ' Rows are deleted from rc-1 up to 1, which removes the original horizontal block.
                ' Continuing the example, rows 2 and 1 are deleted, and A3:B59 moves up to A1:B57,
                ' where row 47 holds This Year End Date.
                For i = rc - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next
                Try
                    ' The rows chosen are field positions after the transpose: rows 1 to 3 are
                    ' dates, row 9 is the PIN, and rows 46 to 53 are the year and quarter boundary
                    ' dates. End(xlToRight) from column B also covers further record columns when
                    ' more than one record was returned. A failure here only skips the alignment.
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

                Catch ddf As Exception
                End Try

                'For freeze the pane
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' SplitColumn 1 with SplitRow 0 freezes column A only, so the field names stay
                ' visible while scrolling across values.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                'For normalise the headers 
                Try

                    ' Failures in either call are ignored so that the date extraction below still
                    ' runs.
                    GlobalVariable1.HormoniseColName()

                    GlobalVariable1.HormoniseWorksheetName()

                Catch yv As Exception

                End Try

                'for  filter added 
                Try

                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter is applied to the region around A1, which is the transposed field
                    ' and value block.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()

                Catch ghj As Exception

                End Try


                'For date conversion start
                Try
                    ' B47 holds field 47, This Year End Date, only while the select list and the
                    ' headers keep their order. The value is read back from the cell in this
                    ' number format (month abbreviation, day, four-digit year).
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"

                Catch nm As Exception

                End Try

                Try

                    ' The value is parsed with CDate using the current culture. If B47 is empty or
                    ' not a date, this raises an error and the handler below leaves both EndDate1
                    ' and Ext_EndDate unchanged.
                    Dim Value_456 As String

                    ' The date text is read from the cell itself, in the same format.
                    Value_456 = Format(CDate(Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Value), "MMM-dd-yyyy")

                    ' EndDate1 receives the text before it is reformatted below, so it is set
                    ' even when that reformatting fails.
                    EndDate1 = Value_456

                    Try
                        Value_456 = Format(CDate(Value_456), "dd-MM-yyyy")
                    Catch dfj As Exception

                    End Try
                    ' CDate reads back the month-abbreviation text in EndDate1 under the current
                    ' culture. If that fails, EndDate1 has already been updated while Ext_EndDate
                    ' keeps its previous value.
                    Ext_EndDate.Value = CDate(EndDate1)


                Catch nj As Exception

                End Try

                'For date conversion end

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' Alerts are switched off again just before the delete so that Excel does not ask
                ' for confirmation to remove the sheet.
                Globals.ThisAddIn.Application.DisplayAlerts = False

                'Delete the sheet under the name it was given when it was added
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(EndYearSheetName).delete()
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' Reached when any unguarded formatting step or the sheet delete fails. Alerts are
                ' restored, but the temporary sheet stays in the workbook on this path.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try


        Catch ex As Exception
            ' Covers failures between the recordset opening and the end of the import. CloseAdo
            ' accepts objects that are Nothing or already closed, so it can be called for both rs
            ' and conn whatever stage was reached.
            CloseAdo(rs)
            CloseAdo(conn)
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub

    ''' <summary>
    ''' Works late-bound on an ADO connection or recordset. State 0 is adStateClosed, so only open
    ''' objects get Close called, and any error from Close is discarded so that cleanup inside a
    ''' handler cannot raise a second exception.
    ''' </summary>
    Private Shared Sub CloseAdo(ByVal adoObject As Object)
        Try
            If adoObject IsNot Nothing AndAlso adoObject.State <> 0 Then adoObject.Close()
        Catch
        End Try
    End Sub

End Class
