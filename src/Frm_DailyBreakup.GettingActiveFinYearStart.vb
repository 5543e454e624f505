' Pulls company and accounting-period data through an ODBC data source into a temporary worksheet,
' reads the current financial year's start date from it, and puts that date into the form's two
' date pickers. First an ADODB connection and recordset are opened, with the DSN chosen by process
' bitness. A QueryTable then copies the recordset onto a new sheet. The sheet is relabelled,
' transposed so each field sits on its own row, and formatted. The year-begin cell is then copied
' through the clipboard and parsed, and the sheet is deleted. Excel alerts and screen updating
' stay off throughout, and the Finally block restores them and closes any open connection on every
' path.
Imports System.Data.SqlClient
Partial Public Class Frm_DailyBreakup
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Sets form controls and reads the clipboard, so it has to run on the form's UI thread. The
    ''' clipboard needs an STA thread. Each exit path calls EndProgressBar before leaving.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()

        ' Both settings are switched back on by the Finally block whichever way the method ends.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Late-bound ADODB connection, declared outside the Try so that Finally can still close it
        ' if a later step throws.
        Dim oConnection_close As Object = Nothing

        Try
            Dim FetingData As String = Nothing
            Dim FetingFrom As String = Nothing

            ' Fields for active fin year
            FetingData = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

            FetingFrom = "StatCompanyOperations"
            Dim qt As Microsoft.Office.Interop.Excel.QueryTable
            Dim rst2 As Object = Nothing

            ''Connection establish with odbc
            Try
                ' IntPtr.Size gives the bitness of the running process, 4 bytes for 32-bit and 8
                ' for 64-bit. The opened DSN has to match it.
                If IntPtr.Size = 4 Then '32bit system is in use
                    oConnection_close = CreateObject("ADODB.Connection")
                    oConnection_close.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then '64 bit system is in use
                    oConnection_close = CreateObject("ADODB.Connection")
                    oConnection_close.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Exit Sub still runs the Finally block, which also restores DisplayAlerts.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' Any error from HttpReplace is swallowed here and at the later calls, so it never
                ' stops the import.
                HttpReplace()
            Catch ex As Exception

            End Try

            ' Only used later as the row counter in the deletion loop, which overwrites this
            ' starting value.
            Dim I As Integer = 1

            Try
                rst2 = CreateObject("ADODB.Recordset") ' Adodb recordset
                rst2.CursorLocation = 3 ' or adUseClient (USE ADODB object constant or value)

                ' The query is built only from the two constant strings above. The 1 and 3 are the
                ' ADODB keyset cursor and optimistic lock values.
                rst2.Open("Select " & FetingData & " from  " & FetingFrom & " ", oConnection_close, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' On query failure the method leaves here, and Finally closes the connection
                ' opened above.
                HttpReplace()
                EndProgressBar()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' copyng in to excel code
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim startYearSheetName As String = "StartYear"
            Try
                ' Excel rejects a duplicate sheet name, so if a StartYear sheet already exists the
                ' rename throws. The fallback adds the current millisecond, for example
                ' StartYear_417. That second attempt is unguarded, so if it fails the outer Catch
                ' takes over.
                Globals.ThisAddIn.Application.ActiveSheet.Name = startYearSheetName
            Catch ex As Exception
                startYearSheetName = "StartYear_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = startYearSheetName
            End Try
            Try
                ' Errors from Delimiters are ignored so the import carries on.
                Delimiters()
            Catch ex As Exception
            End Try
            ' Binds a QueryTable on the newly added active sheet to the open recordset, with its
            ' output anchored at A1.
            Dim qt1 As Object = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rst2, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            qt = qt1

            cDs = New DataSet
            ' Refresh writes a header row plus one row per record, starting at A1.
            qt.Refresh()

            ' Closed and cleared here, so the State check in Finally skips it on the normal path.
            oConnection_close.Close()
            oConnection_close = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                ' Selects the header row from A1 rightward to the last contiguous filled cell.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                ' Removes any "$" left in the field-name headers, for example "$Name" becoming
                ' "Name". The next lines overwrite all 57 labels anyway.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Label n replaces the header of column n and must stay aligned with field n in
                ' the query.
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


                ' Widths are fitted here for the pre-transpose layout and fitted again after the
                ' reshape.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' Row just below the data. For example, a header plus one record fills 2 rows, so
                ' the transposed copy is pasted from row 3. This works because the fresh sheet's
                ' used range starts at row 1.
                Dim eachfieldcopy As Integer = (Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count) + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' Extending down and then right from A1 selects the whole header-plus-data block.
                ' Both extensions stop at the first blank cell.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & eachfieldcopy & "").Select()

                ' Transpose turns each of the 57 columns into a row, with labels in column A and
                ' each record's values in columns B, C and onward. In the example it fills rows 3
                ' to 59.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:= _
                Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' '' Removing entire row
                For I = eachfieldcopy - 1 To 1 Step -1

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(I, 1).Entirerow.delete()

                Next

                Try


                    ' Row numbers follow field positions. Rows 1–3 hold the starting, books and
                    ' VAT dates, and row 9 the PIN. Rows 24, 26 and 28 hold code fields, rows
                    ' 33–44 run from mobile numbers to user account ids, and rows 46–53 hold the
                    ' year and quarter dates. Extending right covers every record column.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight


                Catch ex As Exception

                End Try


                ' Splitting after column 1 and freezing keeps the label column in view while
                ' scrolling across record columns.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                ' Refits widths for the transposed layout.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try


                    ' B46 holds This Year Begin Date, field 46, for the first record. The format
                    ' fixes the text that the copy places on the clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()

                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"

                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch ex As Exception
                End Try

                Try
                    ' Reads back the copied cell as text. This is how the date leaves the sheet.
                    Dim tt1 As String = Clipboard.GetText()

                    StartDate1 = tt1

                    Try
                        ' If CDate cannot parse the text, StartingDate keeps its previous value.
                        ' The picker assignments below then fail too and are skipped by the outer
                        ' Catch.
                        tt1 = Format(CDate(tt1), "dd-MM-yyyy")
                        StartingDate = tt1

                    Catch ex As Exception
                    End Try

                    ' Both pickers get the same year-begin date, parsed from the raw clipboard
                    ' text rather than the reformatted string.
                    Dtp_StartDate.Value = CDate(StartDate1)

                    Dtp_StartDate_Inv_New.Value = CDate(StartDate1)

                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' The sheet exists only to derive the date. Alerts are off so Excel asks for no
                ' delete confirmation, and using startYearSheetName means a fallback-named sheet
                ' is removed as well.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(startYearSheetName).delete()

                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' A failure during reshaping or reading skips the sheet deletion above, but the
                ' progress bar still ends.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            ' On the inner-Catch path EndProgressBar runs a second time here.
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            Exit Sub
        Finally
            ' Runs on every exit, including the early Exit Sub calls, so Excel is never left with
            ' updates or alerts off.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Try
                ' State 0 is the ADODB closed state, so this only closes a connection that is
                ' still open. Errors while closing are ignored so they cannot hide the earlier
                ' outcome.
                If oConnection_close IsNot Nothing AndAlso oConnection_close.State <> 0 Then
                    oConnection_close.Close()
                End If
            Catch ex As Exception
            End Try
        End Try

    End Sub


End Class
