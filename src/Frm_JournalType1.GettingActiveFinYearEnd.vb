' Pulls one row of company details and period dates from an ODBC data source through late-bound
' ADO and reads the current year's end date from it. The row goes into a temporary Excel worksheet
' through a QueryTable. The sheet's headers are rewritten, and the row is transposed so that field
' n has its label in A{n} and its value in B{n}. The value in B47 is copied to the clipboard and
' read back into EndDate1 and Dtp_EndDate_Ext, and then the temporary sheet is deleted. Excel
' alerts and screen updating stay off while this runs, and each exit path restores them and ends
' any progress bar it started.
Imports System.IO.File
Imports Excel_ = Microsoft.Office.Interop.Excel
Imports System.Management, System.Data.OleDb, System.Data

Partial Public Class Frm_JournalType1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing; its result is the side effect on EndDate1 and
    ''' Dtp_EndDate_Ext, and every failure after the connection opens is caught here or by the outer
    ''' Catch rather than passed to the caller.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Alerts stay off until the temporary sheet has been deleted. Screen updating is turned
        ' back on at the end.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try
            Dim vQry As String = Nothing
            Dim vTblNames As String = Nothing
            ' These 57 select expressions fix the column order of the result, and later steps
            ' depend on it by position. The header labels written into cells 1 to 57 follow this
            ' order, and so does reading field 47 (_ThisYearEnd) from B47. Inserting or reordering
            ' a field here shifts both.
            vQry = "$StartingFrom as [Starting From]," &
                "$BooksFrom as [Books From]," &
                "$VatApplDate as [Vat Applicable Date]," &
                "$Name," &
                "$BasicCompanyFormalName as [Company Name]," &
                "$Address," &
                "$EMail," &
                "$StateName," &
                "$PINCode as [PIN]," &
                "$PhoneNumber as [Phone Number]," &
                "$CountryName as [Country]," &
                "$VATPymtPeriod as [Vat Payment Period]," &
                "$CSTPymtPeriod as [CST Payment Period]," &
                "$STPymtPeriod as [ST Payment Period]," &
                "$TDSPymtPeriod as [TDS Payment Period]," &
                "$TCSPymtPeriod as [TCS Payment Period]," &
                "$PFPymtPeriod as [PF Payment Period]," &
                "$PTPymtPeriod as [PT Payment Period]," &
                "$ESIPymtPeriod as [ESI Payment Period]," &
                "$STRegNumber as [Service Tax Reg No]," &
                "$STAssesseeCode as [Service Tax Assessee Code]," &
                "$STOrgType as [Service Tax Entity Type]," &
                "$STMajorService as [Service Tax Major Service]," &
                "$STDivisionCode as [Service Tax Division Code]," &
                "$STDivisionName as [Service Tax Division Name]," &
                "$STRangeCode as [Service Tax Range Code]," &
                "$STRangeName as [Service Tax Range Name]," &
                "$STCommrtCode as [Service Tax Commrt Code]," &
                "$STCommrtName as [Service Tax Commrt Name]," &
                "$STPremisesCodeNo as [Service Tax Premises Code No]," &
                "$VATDealerType as [VAT Dealer Type]," &
                "$ConnectName as [Connect Name]," &
                "$MobileNumbers as [Mobile Numbers]," &
                "$CompanyNumber as [Company Number in Tally]," &
                "$StatutoryVersion as [Statutory Version of Tally]," &
                "$VATPymtDueDate as [VAT Payment Due Date]," &
                "$CSTPymtDueDate as [CST Payment Due Date]," &
                "$STPymtDueDate as [ST Payment Due Date]," &
                "$TDSPymtDueDate as [TDS Payment Due Date]," &
                "$TCSPymtDueDate as [TCS Payment Due Date]," &
                "$PFPymtDueDate as [PF Payment Due Date]," &
                "$PTPymtDueDate as [PT Payment Due Date]," &
                "$ESIPymtDueDate as [ESI Payment Due Date]," &
                "$UserAccountIds as [User Account Ids]," &
                "$_DBName as [Database Name]," &
                "$_ThisYearBeg as [This Year Begin Date]," &
                "$_ThisYearEnd as [This Year End Date]," &
                "$_PrevYearBeg as [Previous Year Begin Date]," &
                "$_PrevYearEnd as [Previous Year End Date]," &
                "$_ThisQuarterBeg as [This Quarter Begin Date]," &
                "$_ThisQuarterEnd as [This Quarter End Date]," &
                "$_PrevQuarterBeg as [Previous Quarter Begin Date]," &
                "$_PrevQuarterEnd as [Previous Quarter End Date]," &
                "$_Name,$_Address1,$_Address2,$_Address3"
            vTblNames = ("StatCompanyOperations")

            Dim cnADO As Object = Nothing
            Dim rsADO As Object = Nothing
            Dim oQT As Excel_.QueryTable
            Dim Iter As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN is picked
                ' to match the bitness of the driver the process can load.
                If IntPtr.Size = 4 Then
                    cnADO = CreateObject("ADODB.Connection")
                    cnADO.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cnADO = CreateObject("ADODB.Connection")
                    cnADO.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' No sheet exists yet on this path, so cleanup only needs to end the progress bar,
                ' restore the two application flags and leave.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            ' Any exception from httpReplace is discarded here and at its other call sites, so it
            ' never stops the import.
            Try
                GlobalVariable1.httpReplace()
            Catch ex As Exception
            End Try

            Iter = 1
            'for getting the start date and end date
            Try
                rsADO = CreateObject("ADODB.Recordset")
                ' In ADO, 3 is adUseClient, and the Open arguments 1 and 3 are adOpenKeyset and
                ' adLockOptimistic.
                rsADO.CursorLocation = 3
                rsADO.Open("Select " & vQry & " from  " & vTblNames & " ", cnADO, 1, 3)
                Try
                    GlobalVariable1.httpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' If the query fails, the connection is closed, alerts and screen updating are
                ' restored and the form itself is closed before returning.
                GlobalVariable1.httpReplace()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                cnADO.Close()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Me.Close()
                Exit Sub
            End Try
            ' The progress bar starts only after the recordset is open, which is why the earlier
            ' failure paths have nothing of their own to end.
            GlobalVariable1.STartProgressBar()
            Try
                GlobalVariable1.httpReplace()
            Catch ex As Exception
            End Try

            ' Sheets.Add makes the new sheet active, so ActiveSheet below refers to it. If
            ' "EndYear" cannot be used, the current millisecond is appended, giving a name such as
            ' "EndYear_347".
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.name = "EndYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.name = "EndYear_" & Now.Millisecond
            End Try
            ' A reference to the temporary sheet is kept so it can still be deleted after other
            ' sheets or selections have become active.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            ' Worksheets(ActiveSheet.index) is the new sheet, and the open recordset is the
            ' QueryTable's data source, written starting at A1.
            oQT =
                  Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index) _
                  .QueryTables.Add(Connection:=rsADO, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New DataSet()
            Try
                ' If Refresh fails, both ADO objects are closed and the temporary sheet is deleted
                ' while alerts are still off, so no confirmation prompt appears. The rethrow then
                ' reaches the outer Catch, which ends the progress bar before screen updating is
                ' restored at the end.
                oQT.Refresh()
            Catch ex As Exception
                rsADO.Close()
                cnADO.Close()
                objTempSheet.delete
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Throw
            End Try
            ' By now the values sit in the sheet's cells, so the recordset and connection are no
            ' longer needed.
            rsADO.Close()
            cnADO.Close()
            cnADO = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The selection runs from A1 to the last contiguous header on row 1, so the
                ' Replace removes "$" only from header text.
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel_.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel_.XlLookAt.xlPart, SearchOrder:=Excel_.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' These labels overwrite headers 1 to 57 by position, in the same order as the
                ' select list.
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
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment =
                    Excel_.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment =
                    Excel_.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment =
                    Excel_.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Dim iRow As Integer
                ' This is the first empty row below the data. With one header row and one data
                ' row, UsedRange has 2 rows, so iRow is 3.
                iRow = (Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count) + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The block is selected from A1 down, then across to the right, which covers both
                ' rows and all 57 columns.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel_.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel_.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & iRow & "").Select()
                ' The fourth argument is Transpose = True. The 2 by 57 block is pasted at A{iRow}
                ' as 57 rows by 2 columns, with labels in column A and values in column B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Excel_.XlPasteType.xlPasteAll, Excel_.XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                                                                           False, True)
                ' Rows are deleted from iRow - 1 up to 1, bottom to top, so each deletion leaves
                ' the rows still to be deleted in place. With iRow = 3, rows 2 and 1 go, and the
                ' transposed block moves up to start at A1.
                For Iter = iRow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(Iter, 1).Entirerow.delete
                Next


                Try
                    ' After the transpose, the row numbers here are field numbers from the select
                    ' list. Rows 1 to 3 hold the three start dates, row 9 the PIN, rows 24, 26 and
                    ' 28 the service tax codes, rows 33 to 44 the mobile numbers through the
                    ' account ids, and rows 46 to 53 the year and quarter dates. Their values in
                    ' column B are right-aligned, and any failure only skips the remaining
                    ' alignments.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel_.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel_.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel_.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel_.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel_.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel_.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel_.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel_.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel_.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel_.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel_.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel_.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel_.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel_.XlHAlign.xlHAlignRight
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' With one split column and no split row, freezing panes keeps the labels in
                    ' column A visible when scrolling right.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Any exception from these two calls is ignored, so the date read below still
                    ' runs.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' B47 holds This Year End Date, since field 47 of the select list became row
                    ' 47 in the transpose. It is given a month-day-year format before copying, so
                    ' the clipboard receives the displayed text in that format.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try

                Try
                    Dim Datea As String
                    ' EndDate1 keeps the raw clipboard text. CDate then parses it with the current
                    ' culture's rules. If parsing fails or the clipboard holds no usable text, the
                    ' exception is swallowed and Dtp_EndDate_Ext keeps its previous value.
                    Datea = Clipboard.GetText
                    EndDate1 = Datea
                    Try
                        Datea = Format(CDate(Datea), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    Dtp_EndDate_Ext.Value = CDate(EndDate1)
                Catch ex As Exception
                End Try
                ' Selecting A1 leaves the cursor in a known place before the sheet goes away.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                ' Alerts are turned off again because deleting a sheet otherwise shows Excel's
                ' confirmation dialog. If the delete by name fails, the held sheet object is
                ' deleted directly.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' A failure anywhere in the header, transpose, format or read steps lands here.
                ' The progress bar is ended here and again at the next EndProgressBar after this
                ' block, and alerts are restored.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' This also receives the exception rethrown when Refresh fails. Each path that reaches
            ' it has already restored alerts, and screen updating is restored just below.
            GlobalVariable1.EndProgressBar()
        End Try
        ' Every path that does not return early passes through here. The two early Exit Sub
        ' branches restore screen updating themselves.
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
