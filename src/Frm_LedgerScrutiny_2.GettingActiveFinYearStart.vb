' Reads company settings from an ODBC data source into a scratch worksheet, transposes them into a
' label-and-value layout, and takes the current-year start date from it. The date goes into
' StartDate1 and the Dtp_StartDate_Ext picker. Data moves from an ADODB recordset to an Excel
' QueryTable, then through clipboard copy and paste and a clipboard read back into the form.
' Excel's ScreenUpdating and DisplayAlerts are switched off while the sheet is built and switched
' back on afterwards. The scratch sheet is deleted on success and on failure, so the two values on
' the form are the only lasting result.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel


Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' EndProgressBar is reached on every exit path of this method, including both early Exit Sub
    ''' branches, so the caller's progress bar always closes.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Prompts and repainting are off while the scratch sheet is built; the Finally block
        ' restores ScreenUpdating on every exit, Exit Sub included.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' The COM objects are late-bound and start as Nothing, so the catch blocks and the Finally
        ' block can tell whether each one was ever created.
        Dim Oconn = Nothing, ORcdSet = Nothing
        Dim TempSheet = Nothing


        Try
            ' The position of each field in the field list fixes its column and, after the
            ' transpose, its row; for example $_ThisYearBeg is the 46th field, which is why the
            ' date is later read from B46.
            Dim TallyFields As String = Nothing
            Dim TallyCollection As String = Nothing
            ' For Getting the year ranges
            TallyFields = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            ' The collection name is used as the table in the SELECT statement.
            TallyCollection = "StatCompanyOperations"
            Dim qt As Excel.QueryTable
            Dim ColNo As Integer

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and ODBC drivers are
                ' registered per bitness, so the DSN must match the process.
                If IntPtr.Size = 4 Then  '32bit 
                    'Creating and opening a data connection to source data 
                    Oconn = CreateObject("ADODB.Connection")
                    Oconn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then '64bit 
                    'Creating and opening a data connection to source data 
                    Oconn = CreateObject("ADODB.Connection")
                    Oconn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If no connection can be made, the method leaves quietly; because Exit Sub is
                ' inside the outer Try, the Finally block still runs.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            '
            Try
                ' Any error from HttpReplace is ignored so that it cannot stop the import.
                HttpReplace()
            Catch ex As Exception

            End Try
            ColNo = 1
            Try
                'To buildup queary string
                ORcdSet = CreateObject("ADODB.Recordset")
                ORcdSet.CursorLocation = 3  ' adUseClient
                'With the help of recordset from AdoDB,get the selected fields from the selected collection
                ORcdSet.Open("Select " & TallyFields & " from  " & TallyCollection & " ", Oconn, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' If the query fails, the progress bar closes and the method returns; the Finally
                ' block then closes the connection.
                HttpReplace()
                EndProgressBar()
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            'creating the instance of worksheet
            TempSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim TempSheetName As String = "StartYear"
            Try
                ' Renaming fails if a sheet named StartYear already exists; the fallback appends
                ' the current millisecond (0 to 999), for example StartYear_417, and if that name
                ' is also taken the exception goes to the outer catch, which deletes TempSheet.
                Globals.ThisAddIn.Application.ActiveSheet.Name = TempSheetName
            Catch ex As Exception
                TempSheetName = "StartYear_" & Now().Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = TempSheetName
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            ' The QueryTable is fed straight from the open recordset and lands at A1: one header
            ' row of field names, then one row per record.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=ORcdSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))


            ' cDs is replaced with an empty DataSet; nothing in this method fills it.
            cDs = New DataSet
            ' Refresh copies the recordset into the cells and must run before the connection is
            ' closed.
            qt.Refresh()

            Oconn.Close()
            ' Setting the connection to Nothing keeps the Finally block from closing it a second
            ' time.
            Oconn = Nothing
            '======================================
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' This selects the contiguous header row from A1 to the last filled cell on its
                ' right.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                With Globals.ThisAddIn.Application.Selection
                    .Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                End With
                '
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
                '
                Globals.ThisAddIn.Application.Cells(1, 12).value = "VAT Paymentt Period"
                Globals.ThisAddIn.Application.Cells(1, 13).value = "CST Paymentt Period"
                Globals.ThisAddIn.Application.Cells(1, 14).value = "Service Tax Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 15).value = "TDS Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 16).value = "TCS Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 17).value = "Provident Fund  Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 18).value = "Prof. Tax Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 19).value = "ESI Payment Period"

                '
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
                '
                Globals.ThisAddIn.Application.Cells(1, 31).value = "VAT Dealer Type"
                Globals.ThisAddIn.Application.Cells(1, 32).value = "Connect Name"
                Globals.ThisAddIn.Application.Cells(1, 33).value = "Mobile Numbers"
                Globals.ThisAddIn.Application.Cells(1, 34).value = "Company Number in Tally"
                Globals.ThisAddIn.Application.Cells(1, 35).value = "Statutory Version of Tally"
                Globals.ThisAddIn.Application.Cells(1, 36).value = "VAT Payment Due Date"
                '
                Globals.ThisAddIn.Application.Cells(1, 37).value = "CST Paymentt Due Date"
                Globals.ThisAddIn.Application.Cells(1, 38).value = "ST Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 39).value = "TDS Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 40).value = "TCS Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 41).value = "PF Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 42).value = "Prof. Tax Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 43).value = "ESI Payment Due Date"

                Globals.ThisAddIn.Application.Cells(1, 44).value = "User Account Ids"

                '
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
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                '
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                'bold Cells


                Dim RNo As Integer
                ' RNo is the first empty row under the table; for example, a header plus two
                ' records uses three rows, so RNo is 4, assuming the used range starts at row 1,
                ' as it does on a new sheet.
                RNo = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' Going down from A1 and then right selects the whole table, as long as column A
                ' and row 1 have no gaps.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()


                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & RNo & "").Select()

                ' The transposed paste below the table turns field k into row RNo+k-1, with its
                ' label in column A and one column per record starting at B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)


                For I As Integer = RNo - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(I, 1).Entirerow.delete
                Next

                '

                Try
                    ' Rows 1-3, 9, 24, 26, 28, 33-44 and 46-53 hold dates, the PIN, code fields,
                    ' numbers, due dates, ids and year or quarter dates, by the field order; their
                    ' value cells are right-aligned, and any error here is ignored so the date
                    ' extraction still runs.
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
                    ' The freeze splits after column A, so the labels stay visible while scrolling
                    ' across record columns.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True


                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try
                    ' Errors from these two calls are ignored.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()


                Catch ex As Exception

                End Try


                Try
                    ' B46 holds This Year Begin Date for the first record; setting the format
                    ' first gives the copied text the MMM-dd-yyyy shape, and the copy replaces
                    ' whatever the user had on the clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()

                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try

                Try
                    ' The date travels as clipboard text; if the copy above failed, the clipboard
                    ' holds unrelated text and the conversion below fails.
                    Dim str = System.Windows.Forms.Clipboard.GetText()

                    ' StartDate1 keeps the raw clipboard text exactly as copied.
                    StartDate1 = str
                    Try
                        str = Format(CDate(str), "dd-MM-yyyy")

                    Catch ex As Exception

                    End Try
                    ' CDate parses using the current culture; if it fails, the catch leaves the
                    ' picker's previous value in place.
                    Dtp_StartDate_Ext.Value = CDate(StartDate1)

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try
                    ' The scratch sheet is deleted by name with alerts off so Excel shows no
                    ' confirmation prompt; after this only StartDate1 and the picker keep the
                    ' result.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TempSheetName).delete()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True


            Catch ex As Exception
                ' If a step in the sheet-building stage fails, the scratch sheet is removed
                ' through the reference kept at creation, and alerts are turned back on.
                EndProgressBar()
                Try
                    TempSheet.Delete()
                Catch
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try


            ' On the path through the inner catch the progress bar has already been ended, so
            ' EndProgressBar runs twice there.
            EndProgressBar()

        Catch ex As Exception
            EndProgressBar()
            ' TempSheet is still Nothing when the failure came before the sheet was added, so the
            ' delete is skipped.
            If TempSheet IsNot Nothing Then
                Try
                    TempSheet.Delete()
                Catch
                End Try
            End If
        Finally
            Try
                ' The connection is still set only when the method left before the normal close;
                ' errors while closing are ignored.
                If Oconn IsNot Nothing Then Oconn.Close()
            Catch
            End Try
            ' Repainting is restored on every path, but DisplayAlerts is left as the last branch
            ' set it.
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub

End Class
