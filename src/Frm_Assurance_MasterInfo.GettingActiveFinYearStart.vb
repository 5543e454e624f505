' Reads the company record from an ODBC data source through ADO and loads it into a scratch
' worksheet with an Excel QueryTable. It then relabels the headers, transposes the sheet into
' label/value rows and takes the "This Year Begin Date" value from cell B46 through the clipboard.
' That value fills StartDate1, StartingDate, Mon_Year and the Txt_YearBegin and
' Txt_StartingPeriod1 text boxes. The SELECT field order, the 57 header labels and the fixed B-row
' addresses all depend on the same column positions, so they must be changed together. The scratch
' sheet is deleted at the end, and alerts and screen updating are switched back on in the outer
' Finally.
Partial Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    Private Sub GettingActiveFinYearStart()


        ' Alerts and screen updating are turned off for the whole import so that sheet deletion
        ' and paste prompts never reach the user. The outer Finally restores both settings on
        ' every exit, including the early Exit Sub paths.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try

            Dim strTallyFields As String = Nothing
            Dim strTableName As String = Nothing

            ' There are 57 fields, and their order is a positional contract. Field n becomes query
            ' column n and is relabelled by Cells(1, n). After the transpose it sits in row n,
            ' which is why B46 holds the value of $_ThisYearBeg. Inserting or reordering a field
            ' shifts every one of those addresses.
            strTallyFields = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name," & _
                                          "$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number]," &
                                          "$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period]," & _
                                          "$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period]," & _
                                          "$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No]," & _
                                          "$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code]," & _
                                          "$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name]," & _
                                          "$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name]," & _
                                          "$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers]," & _
                                           "$CompanyNumber as [Company Number in Tally]," & _
                                          "$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date]," & _
                                          "$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date]," & _
                                          "$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date]," & _
                                          "$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date]," & _
                                          "$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date]," & _
                                          "$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date]," & _
                                          "$_Name,$_Address1,$_Address2,$_Address3"
            strTableName = "StatCompanyOperations"

            Dim objStartQuery As Microsoft.Office.Interop.Excel.QueryTable
            Dim cnADO As Object = Nothing
            Dim rsADO As Object = Nothing
            Try
                ' The DSN is chosen by process bitness. A 4-byte pointer means a 32-bit process
                ' and uses the 32-bit DSN, and an 8-byte pointer uses the 64-bit DSN. For any
                ' other size cnADO stays Nothing.
                If IntPtr.Size = 4 Then
                    cnADO = CreateObject("ADODB.Connection")
                    cnADO.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cnADO = CreateObject("ADODB.Connection")
                    cnADO.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the connection fails, the method ends the progress bar, turns screen updating
                ' back on and leaves before any sheet is created. The outer Finally still runs.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' Any failure of HttpReplace is swallowed so that it cannot stop the import. The
                ' same pattern recurs after the query and before the sheet is added.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            Dim colcount As Integer = 1

            Try
                rsADO = CreateObject("ADODB.Recordset")
                ' These are standard ADO constants. CursorLocation 3 is a client-side cursor, and
                ' the Open arguments 1 and 3 are a keyset cursor with optimistic locking.
                rsADO.CursorLocation = 3
                rsADO.Open("Select " & strTallyFields & " from  " & strTableName & " ", cnADO, 1, 3)

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try

            Catch er As Exception
                ' If the SELECT fails, the connection opened above is closed before leaving, so no
                ' sheet is ever added for a failed query.
                cnADO.Close()
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                Exit Sub

            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch exer As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' Renaming fails when a sheet named "StartYear" already exists. In that case the
                ' current millisecond is appended so the scratch sheet still gets a distinct name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear" & "_" & Now.Millisecond
            End Try
            ' A reference to the scratch sheet is kept so it can be deleted at the end even if it
            ' is not found by name.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                Call GlobalVariable1.Delimiters()
            Catch e As Exception
            End Try
            ' The QueryTable is bound directly to the open recordset and writes from A1 of the
            ' sheet just added. ActiveSheet.index resolves to that new sheet.
            objStartQuery = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rsADO, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New System.Data.DataSet
            Try
                ' The Finally closes the recordset and the connection whether or not the refresh
                ' succeeds. A refresh failure then falls through to the outer Catch, which ends
                ' the progress bar.
                objStartQuery.Refresh()
            Finally
                rsADO.Close()
                cnADO.Close()
                cnADO = Nothing
            End Try

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' The selection runs from A1 across the contiguous header cells. Any "$" left in
                ' the header row, such as from the unaliased $Name or $_Address1 fields, is
                ' removed before the labels are overwritten.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' These labels overwrite the query headers by position, from column 1 to column
                ' 57, in the same order as the SELECT list.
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

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' irows is the first empty row below the data. With one company record, the used
                ' range is 2 rows, so irows is 3.
                Dim irows As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                ' The header and data block, A1 to its last row and column, is copied and pasted
                ' transposed at A{irows}. Labels end up in column A and values in column B onward,
                ' one column per record.
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & irows & "").Select
                Globals.ThisAddIn.Application.Selection.PasteSpecial _
                                                     (Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks _
                                                      :=False, Transpose:=True)
                ' The original rows are deleted from the bottom up so that deleting one row does
                ' not shift another still-pending original row. With irows = 3, rows 2 and then 1
                ' are removed, and the transposed block moves up to start at A1.
                For colcount = irows - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(colcount, 1).Entirerow.delete
                Next
                Try
                    ' The rows right-aligned here are selected by field position after the
                    ' transpose. Rows 1–3 are the date fields, 9 is PIN, 24, 26 and 28 are the
                    ' code fields, 33–44 run from mobile numbers to user account ids, and 46–53
                    ' are the year and quarter dates. End(xlToRight) extends each selection across
                    ' all record columns.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight


                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' Splitting after column 1 with no row split and then freezing keeps the label
                    ' column A visible while scrolling across record columns.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try
                    ' Failures of these two shared routines are ignored so that the date
                    ' extraction below still runs.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try
                    ' B46 holds the "This Year Begin Date" value after the transpose. Applying a
                    ' fixed month-name format before copying makes the clipboard text parseable by
                    ' CDate without depending on the cell's original display format.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select

                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"

                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try

                Try
                    ' The date is read back as the cell's displayed text through the clipboard.
                    ' StartDate1 keeps this raw text even if the conversion below fails.
                    Dim strStartDate As String = System.Windows.Forms.Clipboard.GetText()
                    StartDate1 = strStartDate
                    Try
                        ' When CDate succeeds, the text is rewritten as dd-MM-yyyy and stored in
                        ' StartingDate. When it fails, StartingDate is left unchanged and
                        ' strStartDate keeps the raw clipboard text.
                        strStartDate = Format(CDate(strStartDate), "dd-MM-yyyy")
                        StartingDate = strStartDate
                    Catch ex As Exception

                    End Try

                    ' The year is taken as the last four characters of strStartDate, which is the
                    ' yyyy part of a dd-MM-yyyy string. If the text is shorter than four
                    ' characters, Substring throws, and the Catch leaves both text boxes
                    ' unchanged.
                    Mon_Year = strStartDate.Substring(strStartDate.Length - 4)
                    Txt_YearBegin.Text = Mon_Year
                    Txt_StartingPeriod1.Text = strStartDate
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try
                    ' The scratch sheet is deleted by name first and through the saved reference
                    ' if that fails. Alerts are still off at this point, so no delete confirmation
                    ' appears.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' A failure anywhere in the formatting block ends the progress bar here and
                ' restores alerts. Execution then continues to the EndProgressBar call after the
                ' Try, so the progress bar is ended twice on this path.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' This is the normal completion path. The failed-connection, failed-query and
            ' failed-refresh paths each call EndProgressBar in their own handlers.
            GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            GlobalVariable1.EndProgressBar()

        Finally
            ' Screen updating and alerts are restored here whatever path left the method,
            ' including the Exit Sub branches above.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

    End Sub

End Class
