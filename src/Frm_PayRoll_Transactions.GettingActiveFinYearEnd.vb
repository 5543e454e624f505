' Reads the company's current financial-year end date from an ODBC data source through ADO, lands
' the result in a scratch Excel worksheet and copies that date into the form's date controls. The
' method opens a connection and a recordset over one table, then hands the recordset to an Excel
' QueryTable so the rows land on a new sheet. The sheet is transposed so that column A holds
' labels and column B holds values, and the date is read back from a fixed cell by way of the
' clipboard. The scratch sheet is deleted once the date has been read. Excel alert and
' screen-update settings, the connection and the recordset are restored or closed in a final block
' on every exit path.
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports Reuse = T_CAAT.GlobalVariable1
Imports WDTF = WINCER_GRD.DataTableFunctions
Imports WD = WINCER_GRD.FormReuse
Imports System.Data.SqlClient
Imports TASKAUDIT = T_CAAT.GlobalVariable2

Partial Public Class Frm_PayRoll_Transactions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills Dtp_EndDate, Txt_EndingPeriod and Ext_EndDate from the data source and returns with no
    ''' result; on a query failure it closes the form. It depends on the active workbook and sheet
    ''' in the host Excel application, so the sheet it adds must stay active until the date is read.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        Dim objADO As Object = Nothing
        Dim objRecordset As Object = Nothing
        Dim objTempSheet As Object = Nothing
        Dim FieldsToImport As String, TableToImport As String
        ' Both settings are switched back on in the Finally block, so an early Exit Sub still
        ' restores them.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            FieldsToImport = Nothing
            TableToImport = Nothing
            ' There are 57 fields here, and their order matters: the headers written below
            ' overwrite row 1 by column position, and after the transpose, field k becomes row k.
            ' This is why cell B47 holds the 47th field, the year-end date. Adding, removing or
            ' reordering a field shifts those headers, the right-aligned ranges and the B47 read.
            FieldsToImport = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            TableToImport = "StatCompanyOperations"

            Try
                ' The DSN is chosen by process bitness, since the named ODBC source must match the
                ' driver's bitness: an IntPtr.Size of 4 means a 32-bit process and the first DSN,
                ' while 8 means 64-bit and the second.
                If IntPtr.Size = 4 Then '32 Bit
                    objADO = CreateObject("ADODB.Connection")
                    objADO.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then '64 Bit
                    objADO = CreateObject("ADODB.Connection")
                    objADO.Open("DSN=TallyODBC64_9000;")

                End If
            Catch ex As Exception
                ' If the connection fails, the method leaves silently without a message; the
                ' Finally block still runs and resets DisplayAlerts.
                Reuse.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True

                Exit Sub
            End Try
            Try
                ' Any exception from this helper is ignored so that it cannot stop the import.
                Reuse.HttpReplace()
            Catch ex As Exception

            End Try
            ' The loop runs exactly once; its Try block separates a failed query from a failed
            ' connection.
            For i As Integer = 1 To 1
                Try
                    objRecordset = CreateObject("ADODB.Recordset")
                    objRecordset.CursorLocation = 3   'adUseClient
                    ' Cursor type 1 and lock type 3 are ADO's keyset cursor and optimistic
                    ' locking. A failure here is taken to mean the source application is not
                    ' running or has no company selected.
                    objRecordset.Open("Select " + FieldsToImport + " from  " + TableToImport + " ", objADO, 1, 3)
                    Try
                        Reuse.HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    Reuse.HttpReplace()
                    Reuse.EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Closing the form ends the whole operation; Exit Sub still passes through
                    ' Finally, which closes the open connection.
                    Me.Close()
                    Exit Sub
                End Try
            Next
            ' The progress bar starts only after the query has succeeded, so the earlier exits
            ' only need to end it.
            Reuse.STartProgressBar()
            Try
                Reuse.HttpReplace()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Excel rejects a duplicate sheet name, so if "EndYear" already exists the name
                ' gets the current millisecond appended, giving for example "EndYear_437".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear" & "_" & Now.Millisecond
            End Try
            ' A reference to the scratch sheet is kept so that it can still be deleted at the end
            ' if deleting it by name fails.
            objTempSheet = Globals.ThisAddIn.Application.ActiveSheet

            Try
                Reuse.Delimiters()
            Catch ex As Exception

            End Try

            Dim qt As Excel.QueryTable
            ' The recordset is passed as the QueryTable's connection with its destination at A1;
            ' no rows are written until Refresh is called.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRecordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' This replaces the shared DataSet on Reuse with an empty one; nothing in this method
            ' fills it.
            Reuse.cDs = New System.Data.DataSet
            qt.Refresh()

            ' The connection is closed only after Refresh, once the rows are already on the sheet.
            objADO.Close()
            objADO = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                ' The replace is limited to the header row, from A1 to the last filled cell on its
                ' right, and removes any "$" left in the returned column names.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", _
                LookAt:=Excel.XlLookAt.xlPart, _
                SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                MatchCase:=False, _
                SearchFormat:=False, _
                ReplaceFormat:=False)

                ' These 57 labels overwrite the headers by position and become the row labels in
                ' column A after the transpose.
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
                ' The count is taken before the transpose. With one header row and one company
                ' row, the used range has 2 rows, so LastRow is 3 and the transposed block is
                ' pasted starting at A3.
                Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                ' The selection spans from A1 down to the last data row and right to the last
                ' header column, so it covers every returned company row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LastRow & "").Select()
                ' With Transpose set, the 2-by-57 block from the example becomes 57-by-2 at
                ' A3:B59: each field is one row, with its label in A and its value in B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' The loop deletes rows from the bottom upward so that each deletion leaves the
                ' rows still to be deleted where they were. With LastRow 3, it deletes rows 2 and
                ' 1, and the transposed block moves up to A1:B58... more exactly, to rows 1
                ' through 57.
                For V As Integer = LastRow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(V, 1).Entirerow.delete
                Next
                ' Each range is one or more rows of values, extended right with End(xlToRight) so
                ' that extra company columns are aligned too. Rows 1 to 3 and 46 to 53 are the
                ' date fields; rows 9, 24, 26, 28 and 33 to 44 are the PIN, codes, numbers, due
                ' dates and account ids. Any failure here only loses alignment.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' Splitting after column 1 with no row split, then freezing, keeps the label
                    ' column visible while the value columns scroll.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


                Try
                    ' Exceptions from these two helpers are ignored, so the end-date read below
                    ' still runs.
                    Reuse.HormoniseColName()
                    Reuse.HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try
                    ' Row 47 is the "This Year End Date" field. Formatting it as "MMM-dd-yyyy"
                    ' before copying fixes the text that the clipboard will hold.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch x As Exception

                End Try
                Try
                    ' The copied cell is read back as displayed text. EndDate1 keeps that raw
                    ' text, while st1 is reformatted to "dd-MM-yyyy" when CDate can parse it and
                    ' otherwise stays as copied.
                    Dim st1 As String = Clipboard.GetText
                    EndDate1 = st1
                    Try
                        st1 = Format(CDate(st1), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' If CDate fails on the raw text, the exception is caught below before any of
                    ' the three controls is set.
                    Me.Dtp_EndDate.Value = CDate(EndDate1)
                    ' The text box gets the "dd-MM-yyyy" form, while the two date controls get the
                    ' parsed date.
                    Me.Txt_EndingPeriod.Text = st1
                    Me.Ext_EndDate.Value = CDate(EndDate1)
                Catch o As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                ' Alerts are turned off so that Excel's delete-confirmation prompt does not block
                ' the deletion of the scratch sheet.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The sheet is deleted through the workbook by name first; if that fails, the
                    ' reference held since the sheet was created is used instead.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' A failure anywhere in the formatting or reading steps ends the progress bar and
                ' restores alerts; the scratch sheet is not deleted on this path.
                Reuse.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            Reuse.EndProgressBar()
        Catch ex As Exception
            Reuse.EndProgressBar()
            ' This path covers failures before the inner formatting block, such as the QueryTable
            ' refresh. The scratch sheet is removed only if it was already created.
            If objTempSheet IsNot Nothing Then objTempSheet.delete
        Finally
            Try
                ' State 0 is ADO's closed state, so only an object that is still open is closed.
                ' Errors are swallowed so that the Excel settings below are always restored.
                If objRecordset IsNot Nothing AndAlso objRecordset.State <> 0 Then objRecordset.Close()
                If objADO IsNot Nothing AndAlso objADO.State <> 0 Then objADO.Close()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub

End Class
