' Reads one company record set from an ODBC data source into a temporary Excel worksheet, reshapes
' it so each queried field becomes a labelled row, and takes the this-year begin date from it to
' fill the form's start-date controls. An ADODB connection and recordset feed an Excel QueryTable
' and are closed right after the refresh. The 57 headers are then rewritten, the block is
' transposed so column A holds labels and column B onward holds values, and selected rows are
' formatted. The value in B46 passes through the clipboard into StartDate1, Dtp_StartDate,
' Dtp_StartDate1, Mon_Year and Txt_StartingPeriod. The temporary sheet is deleted after the value
' is read and also when reshaping fails, and the outer Finally restores ScreenUpdating and
' DisplayAlerts on every exit, early returns included.
Partial Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    Private Sub GettingActiveFinYearStart()
        ' Alerts and screen repainting stay off while sheets are added, edited and deleted; the
        ' Finally block at the end turns both back on whichever path the method leaves by.
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim StrQryFld As String
            Dim strQueryFrm As String
            Dim my_CmpCnctn As Object
            Dim my_CmpRecSet As Object
            Dim my_CmpdQryTbl As Microsoft.Office.Interop.Excel.QueryTable
            ' The field order here fixes the column order of the loaded data, and the fixed header
            ' labels written later are matched to it by position, so adding, removing or
            ' reordering a field means changing those labels and the B-row addresses used for
            ' alignment and for the date read.
            StrQryFld = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            strQueryFrm = "StatCompanyOperations"
            Dim i As Integer

            Try
                ' The process bitness picks the DSN, because an ODBC data source must be
                ' registered for the same bitness as the process that opens it. If IntPtr.Size is
                ' neither 4 nor 8, no connection is created.
                If IntPtr.Size = 4 Then
                    ' Assume 32-bit.
                    my_CmpCnctn = CreateObject("ADODB.Connection")
                    my_CmpCnctn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    '  Assume 64-bit.
                    my_CmpCnctn = CreateObject("ADODB.Connection")
                    my_CmpCnctn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A connection failure ends the method with no message; Exit Sub inside the outer
                ' Try still runs its Finally, so alerts are also restored.
                Call GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' Each HttpReplace call is wrapped in an empty Catch, so a failure there never
                ' stops the import.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            i = 1
            Try
                ' CursorLocation 3 is the ADO client-side cursor, and the Open arguments 1 and 3
                ' are the keyset cursor type and optimistic locking; the recordset must be open
                ' before it can serve as the QueryTable connection.
                my_CmpRecSet = CreateObject("ADODB.Recordset") : my_CmpRecSet.CursorLocation = 3
                my_CmpRecSet.Open("Select " & StrQryFld & " from  " & strQueryFrm & " ", my_CmpCnctn, 1, 3)

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' If the query fails, the connection is closed and released before leaving. This
                ' HttpReplace call is not guarded, so an exception from it goes to the outer
                ' Catch, which also ends the progress bar.
                my_CmpCnctn.Close()
                my_CmpCnctn = Nothing
                GlobalVariable1.HttpReplace()
                Call GlobalVariable1.EndProgressBar()
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            ' Sheets.Add makes the new sheet the active one, and every ActiveSheet reference below
            ' depends on it staying active until it is deleted.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming fails when a sheet called StartYear already exists; the fallback
                ' appends the current millisecond (0 to 999) to get a different name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond
            End Try
            ' The reference is kept so the sheet can still be deleted by object if looking it up
            ' by name fails.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            ' Worksheets(ActiveSheet.index) resolves to the sheet just added, so the recordset is
            ' placed with its top-left cell at A1 of that sheet.
            my_CmpdQryTbl = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=my_CmpRecSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            GlobalVariable1.cDs = New DataSet()

            Try
                ' The Finally closes and releases the recordset and connection whether or not
                ' Refresh succeeds; a Refresh exception then goes to the outer Catch.
                Call my_CmpdQryTbl.Refresh()
            Finally
                my_CmpRecSet.Close()
                my_CmpRecSet = Nothing
                my_CmpCnctn.Close()
                my_CmpCnctn = Nothing
            End Try

            Try
                Dim lastvariable As Integer

                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selecting A1 and extending to the right covers the header row up to its first
                ' blank cell, so the "$" replacement touches only header cells and not data.
                Globals.ThisAddIn.Application.Cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(
                    Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows,
                                              MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                ' These labels overwrite all 57 headers by position, following the field order of
                ' the query string; for example, column 12 holds VATPymtPeriod and column 46 holds
                ' _ThisYearBeg.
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

                ' The row after the last used row is where the transposed copy goes. With one
                ' company row the used range is rows 1 and 2, so lastvariable is 3 and the paste
                ' starts at A3, below the source, so the two ranges never overlap.
                lastvariable = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1


                'copy row from here
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' Extending down and then right from A1 selects the contiguous block of headers
                ' and data, which stops at the first blank cell in column A or in row 1.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(
                    Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(
                    Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy()
                Call Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lastvariable & "").Select
                ' Transpose turns the 57 columns into 57 rows. With one company row, the 2 by 57
                ' block becomes 57 by 2 at A3:B59, with labels in column A and values in column B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll,
                                                   Operation:=
                                                   Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.
                                                       xlPasteSpecialOperationNone,
                                                   SkipBlanks:=False, Transpose:=True)
                ' The original rows are deleted from the bottom up so each deletion leaves the row
                ' numbers still to be deleted unchanged. With lastvariable 3, rows 2 and then 1
                ' go, which moves the transposed block up to row 1, so field n ends up in row n.
                For i = lastvariable - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next i

                Try
                    ' Each row address here follows the row-per-field layout. B1:B3 are the first
                    ' three date fields, B9 is PIN, B24, B26 and B28 are the division, range and
                    ' commrt codes, B33:B44 run from Mobile Numbers to User Account Ids, and
                    ' B46:B53 are the year and quarter dates. Extending right also covers the
                    ' values of any further companies.
                    Call Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(
                        Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Call Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(
                        Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Call Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(
                        Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Call Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(
                        Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Call Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(
                        Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Call Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(
                        Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Call Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(
                        Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Catch ex As Exception

                End Try

                Call Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                With Globals.ThisAddIn.Application.ActiveWindow
                    ' Splitting after column 1 and freezing keeps the label column visible while
                    ' the value columns scroll.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With

                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try
                    ' Both calls are wrapped so a failure in either one leaves the sheet and the
                    ' date read that follows unaffected.
                    Call GlobalVariable1.HormoniseColName()
                    Call GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try
                    ' B46 holds This Year Begin Date after the transpose. The number format is set
                    ' before copying so the clipboard text has the MMM-dd-yyyy shape.
                    Call Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Call Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception
                End Try

                Try
                    ' The date is read through the clipboard, so this must follow the Copy above;
                    ' anything that changes the clipboard in between would change what is read.
                    ' StartDate1 receives the text exactly as copied.
                    Dim httext As String = Clipboard.GetText
                    StartDate1 = httext
                    Try
                        ' If CDate cannot parse the text, it stays in MMM-dd-yyyy form. The last
                        ' four characters are the year in either form, so the Mon_Year line gives
                        ' the same result either way.
                        httext = Format(CDate(httext), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    Dtp_StartDate.Value = StartDate1
                    Dtp_StartDate1.Value = StartDate1
                    ' A text shorter than four characters makes Substring throw. The surrounding
                    ' Catch then skips the Txt_StartingPeriod assignment, while the earlier
                    ' DateTimePicker assignments have already run.
                    Mon_Year = httext.Substring(httext.Length - 4)
                    Txt_StartingPeriod.Text = httext
                Catch ex As Exception
                End Try

                Call Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The sheet is deleted by name in the active workbook first, and by its kept
                    ' object reference if that lookup fails. DisplayAlerts is off so Excel's
                    ' delete confirmation does not block the call.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception

                ' When reshaping fails, the progress bar is ended and the temporary sheet is
                ' removed; errors during removal are ignored so that alerts are still restored.
                Call GlobalVariable1.EndProgressBar()

                Try
                    objTempSheet.delete
                Catch
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try


            ' This is the normal completion path; the error paths above end the progress bar on
            ' their own.
            Call GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            Call GlobalVariable1.EndProgressBar()
        Finally
            ' Runs on every exit, including the early Exit Sub statements, so Excel is never left
            ' with repainting or alerts switched off.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try


    End Sub

End Class
