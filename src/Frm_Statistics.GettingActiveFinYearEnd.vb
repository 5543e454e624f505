' Reads the company statistics record that Tally exposes through an ODBC data source, lays it out
' on a scratch worksheet, and uses it to set the form's end-date picker to the active financial
' year's end date. GettingActiveFinYearEnd opens an ADO connection and recordset, pours the
' recordset into a QueryTable on a newly added sheet, then closes both ADO objects. The sheet is
' relabelled and transposed so that each queried field becomes one row. The value in B47 is then
' read back through the clipboard into EndDate1 and Dtp_EndDate. The scratch sheet is deleted at
' the end, so EndDate1, Dtp_EndDate and the clipboard contents are what remain once the method
' returns.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Statistics
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works on whatever workbook is active in the host Excel instance. It returns silently when
    ''' the data source cannot be opened, and closes the form when the query fails.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Alerts and screen updating stay off while the scratch sheet is built. The early exits
        ' and the catch blocks below switch them back on before leaving.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            'Define column List
            Dim ColList As String = Nothing
            ' The position of each field in this list matters. Field n becomes header column n
            ' and, after the transpose further down, sheet row n. The header labels written below,
            ' the rows picked for right alignment and the B47 read all depend on this order, so
            ' adding or moving a field means updating each of them. Fields without an alias, such
            ' as $Name, come back with the $ in their header.
            ColList = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

            'Define Table
            Dim TableNames As String = Nothing
            TableNames = "StatCompanyOperations"
            'defining all Variable
            Dim objConnection
            Dim objRecordSet
            Dim Row As Integer
            Dim QryTbl As Microsoft.Office.Interop.Excel.QueryTable
            objConnection = Nothing
            objRecordSet = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. ODBC DSNs are
                ' registered per bitness, so the DSN whose name matches the running process is
                ' opened.
                If IntPtr.Size = 4 Then ' 32Bit
                    objConnection = CreateObject("ADODB.Connection")
                    objConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    objConnection = CreateObject("ADODB.Connection")
                    objConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection ends the method without any message to the user. This
                ' differs from a failed query, which is reported below.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try


            Row = 1

            Try
                objRecordSet = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, so the cursor and the fetched rows live on the client side. In
                ' the Open call, 1 is adOpenKeyset and 3 is adLockOptimistic.
                objRecordSet.CursorLocation = 3
                objRecordSet.Open("Select " & ColList & " from  " & TableNames & " ", objConnection, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' A failed query is taken to mean that Tally is not running or has no company
                ' selected. The connection is closed, Excel's settings are restored, the user is
                ' told, and the form is closed.
                HttpReplace()
                EndProgressBar()
                If objConnection IsNot Nothing Then objConnection.Close()
                objConnection = Nothing
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End Try
            STartProgressBar()

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add inserts a sheet and makes it the active one. Every later ActiveSheet
            ' reference means this sheet, so nothing in between may activate another sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim TempSheetName As String = "EndYear"
            ' Renaming throws if a sheet called EndYear already exists. The fallback appends
            ' Now.Millisecond (0 to 999), giving a name such as EndYear_417. TempSheetName keeps
            ' the name actually used so that the later delete removes this sheet and no other.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                TempSheetName = "EndYear_" & Now.Millisecond & ""
                Globals.ThisAddIn.Application.ActiveSheet.Name = TempSheetName
            End Try

            Try
                Call Delimiters()
            Catch ex As Exception
            End Try

            ' The QueryTable is anchored at A1 of the new sheet and fed straight from the open
            ' recordset. On Refresh it writes a header row of field names or aliases, then one row
            ' per record.
            QryTbl = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' Resets the form's cDs field to an empty DataSet; nothing in this method fills it.
            cDs = New DataSet()

            Try
                ' Refresh copies the data onto the sheet, so the ADO objects are no longer needed
                ' once it returns.
                QryTbl.Refresh()
            Finally
                ' The recordset and connection are closed once Refresh has finished, whether or
                ' not it succeeded.
                objRecordSet.Close()
                objConnection.Close()
                objConnection = Nothing
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selects the contiguous header cells from A1 rightwards and strips every $ from
                ' them. The labels written next overwrite those same cells by position.
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                    ReplaceFormat:=False)

                ' Cells 1 to 57 receive readable labels in the same order as ColList, which also
                ' has 57 fields.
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

                ' ColorIndex 33 is an entry in the workbook's colour palette, not an RGB value.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Dim lastRow As Integer

                ' This is the first empty row below the query block, provided the used range
                ' starts at row 1. For example, a header plus one record uses 2 rows, giving
                ' lastRow = 3.
                lastRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Extends the selection down column A and then right across the header, covering
                ' the whole header-plus-data block. The block is copied and pasted below itself
                ' with Transpose, so columns become rows.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lastRow & "").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Deletes every original row from the bottom up, shifting the transposed block to
                ' A1. With lastRow = 3, a 2 by 57 block pasted at A3:BE4 becomes 57 by 2 at
                ' A3:B59. Deleting rows 2 and then 1 moves it to A1:B57, with labels in column A
                ' and values from column B on.
                For Row = lastRow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(Row, 1).Entirerow.delete()
                Next Row
                Try


                    ' After the transpose the row numbers follow ColList positions: rows 1 to 3
                    ' are the three opening dates, row 9 is the PIN, and rows 24, 26 and 28 are
                    ' Service Tax codes. Rows 33 to 44 run from mobile numbers to user account
                    ' ids, and rows 46 to 53 hold the year and quarter dates. Their values are
                    ' right-aligned from column B rightwards, and any failure here is ignored.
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

                ' Splitting after column 1 and freezing panes keeps the label column visible while
                ' the value columns scroll horizontally.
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

                    ' Row 47 is ColList position 47, _ThisYearEnd, and column B holds the first
                    ' record's value. The cell is given a fixed month-day-year format before
                    ' copying, so the clipboard holds text in that shape.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try
                Try
                    ' Clipboard.GetText returns the copied cell's displayed text, which is stored
                    ' in EndDate1 and then converted with CDate for the picker. If the text cannot
                    ' be parsed as a date, CDate throws, the catch swallows it, and Dtp_EndDate
                    ' keeps its previous value.
                    Dim Rowdata As String = Clipboard.GetText
                    EndDate1 = Rowdata


                    Try
                        Rowdata = Format(CDate(Rowdata), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    Dtp_EndDate.Value = CDate(EndDate1)
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' With alerts off, Excel deletes the scratch sheet without asking for
                    ' confirmation. The sheet exists only to shape the data and read B47.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TempSheetName).delete()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception

                ' If any step of the layout fails, the scratch sheet is still deleted and the user
                ' sees the exception text. Control then falls through to the final cleanup below.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TempSheetName).delete()
                Catch ex2 As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End Try


            ' The normal path has already restored DisplayAlerts, so only the progress bar and
            ' screen updating remain to be handled.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True

        Catch ex As Exception
            ' Any exception not caught further in, including a failed fallback rename, restores
            ' the progress bar and Excel's settings without a message.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        End Try

    End Sub
End Class
