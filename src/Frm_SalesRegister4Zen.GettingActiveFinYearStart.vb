' Reads one row of company settings from an ODBC data source through late-bound ADO and loads it
' into a scratch worksheet with an Excel QueryTable. It then rewrites the headings and transposes
' the sheet into label/value rows. From that layout it reads the value in cell B46 through the
' clipboard to set StartDate1, Mon_Year, MonEndYear and the form's voucher start date picker.
' Alerts and screen updating are switched off for the run and switched back on in the Finally
' block. The cell addresses used after the transpose depend on the column order of the SELECT
' list, so the field list, the heading cells and those addresses must change together.
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.Office.Core
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Partial Public Class Frm_SalesRegister4Zen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing; its results are the form-level fields StartDate1,
    ''' Mon_Year and MonEndYear plus Dtp_StartDate_Vch.Value, and every failure is swallowed so
    ''' callers cannot tell whether these were set.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Both are late-bound COM objects, so member calls such as Open, Close and State are
        ' resolved at run time; the Finally block relies on Cn being Nothing once it has been
        ' closed normally.
        Dim Cn, rs As Object
        Try

            Dim FgString As String = Nothing
            Dim strsql As String = Nothing

            'Fetching Starting From
            FgString = _
                      "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            ' Used as the FROM target, so the query becomes "Select <fields> from
            ' StatCompanyOperations ".
            strsql = "StatCompanyOperations"

            Dim qS As Excel.QueryTable

            'Create Tally Collection Works begins 
            Cn = Nothing
            rs = Nothing
            Try
                ' The DSN is chosen by process bitness: a 4-byte pointer means a 32-bit process
                ' and the 32-bit DSN, an 8-byte pointer the 64-bit one; for any other size Cn
                ' stays Nothing.
                If IntPtr.Size = 4 Then
                    Cn = CreateObject("ADODB.Connection")
                    Cn.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then
                    Cn = CreateObject("ADODB.Connection")
                    Cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Exit Sub here still runs the outer Finally, which restores DisplayAlerts and
                ' ScreenUpdating, so only the progress bar has to be ended explicitly.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Failures of this helper are deliberately ignored, here and at each later call
                ' wrapped the same way.
                GlobalVariable1.HttpReplace()
            Catch
            End Try
            ' X is reused later as the row counter of the bottom-up delete loop.
            Dim X As Integer = 1 ' Loop variable
            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, a client-side cursor; in the Open call below 1 is adOpenKeyset
                ' and 3 is adLockOptimistic.
                rs.CursorLocation = 3
                rs.Open("Select " + FgString + " from  " + strsql + " ", Cn, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex2 As Exception
                ' Leaving here keeps Cn open; the Finally block closes it because its State is not
                ' 0 (adStateClosed).
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                Exit Sub

            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            ' The added sheet becomes the active sheet, and every later ActiveSheet, Cells and
            ' Selection call works on it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming throws if a sheet called StartYear already exists, so the fallback
                ' appends the current millisecond (0 to 999), giving a name such as StartYear_417.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond
            End Try
            ' Kept so the scratch sheet can be deleted by reference at the end even after other
            ' sheets are activated.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet


            Try
                ' As with the other helpers, any error from this call is ignored and the import
                ' goes on.
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            ' The QueryTable reads from the already-open recordset rather than from a connection
            ' string and writes its result from A1 of the new sheet, with the field names in row
            ' 1.
            qS = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, _
                                                    Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' GlobalVariable1.cDs is replaced by an empty DataSet before the refresh; nothing in
            ' this method fills it.
            GlobalVariable1.cDs = New DataSet()
            ' Refresh is what actually pulls the recordset rows onto the sheet; until it runs the
            ' sheet is empty.
            qS.Refresh()

            ' Setting Cn to Nothing after closing makes the Finally block skip its own Close call.
            Cn.Close()
            Cn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Selects row 1 from A1 to the last filled cell to the right, so the "$" strip
                ' below touches only the heading row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                'TITLE TAKEN FROM CELLS
                Globals.ThisAddIn.Application.Selection.Replace(What:="$",
                                       Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                                       SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                       MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' All 57 headings are then overwritten in SELECT order, so heading n sits in
                ' column n now and lands in row n of column A after the transpose.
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

                ' Vertical and horizontal alignment apply to the whole used range; value rows are
                ' right-aligned separately after the transpose.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop


                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                'set Font 

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
                Dim lastrow1 As Integer = Nothing

                ' With one heading row and one data row the used range has 2 rows, so lastrow1 is
                ' 3 and the transposed block is pasted starting at A3.
                lastrow1 = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' The block is found by running down from A1 and then right, so it covers the
                ' heading row and every data row returned.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()

                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lastrow1 & "").Select()
                ' Transpose turns the 57-column, 2-row block into 57 rows and 2 columns, placed in
                ' A3:B59 for a single company row.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, _
                                                                     Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, _
                                                                     SkipBlanks:=False, Transpose:=True)

                ' Removing the original rows above the transposed data

                For X = lastrow1 - 1 To 1 Step -1


                    ' Rows are deleted from lastrow1 - 1 down to 1 (rows 2 and 1 in the example)
                    ' so earlier deletions do not shift the rows still to be removed; afterwards
                    ' labels sit in A1:A57 and values in B1:B57.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(X, 1).Entirerow.delete()

                Next

                'Setting the alignment of these values to the right

                Try
                    ' These value rows hold the dates, number fields and codes: rows 1 to 3 are
                    ' Starting From to VAT Applicable Date, 9 is PIN, 24, 26 and 28 are the
                    ' division, range and commissionerate codes, 33 to 44 run from Mobile Numbers
                    ' to User Account Ids, and 46 to 53 are the year and quarter dates.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()


                    ' Extending to the right makes the alignment also cover extra value columns
                    ' when more than one company row came back.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.horizontalalignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.horizontalalignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.horizontalalignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.horizontalalignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.horizontalalignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.horizontalalignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.horizontalalignment = Excel.XlHAlign.xlHAlignRight

                Catch ex As Exception

                End Try


                ' SplitColumn 1 with SplitRow 0 and then FreezePanes keeps column A, the labels,
                ' fixed while scrolling across values.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0

                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Special chars replaced while fetching are restored in the column and worksheet names.

                Try
                    ' Errors from these helpers are swallowed so a renaming failure never stops
                    ' the date lookup below.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' B46 holds This Year Begin Date because of the transpose; the number format
                    ' fixes the text form that is copied to the clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"

                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch ex As Exception

                End Try

                Try

                    ' The clipboard text is the cell as just formatted; if the copy above failed,
                    ' whatever was already on the clipboard is read instead.
                    Dim data As String = System.Windows.Forms.Clipboard.GetText()


                    ' StartDate1 keeps the raw clipboard text, and the picker below is set from
                    ' it, not from the reformatted string.
                    StartDate1 = data

                    Try
                        ' If CDate cannot parse the text, data keeps the raw clipboard text and
                        ' the year is taken from that.
                        data = Format(CDate(data), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    ' The year is the last four characters of the dd-MM-yyyy string; text shorter
                    ' than four characters throws here, leaving Mon_Year, MonEndYear and the
                    ' picker unchanged.
                    Mon_Year = data.Substring(data.Length - 4)

                    ' Mon_Year is a string, so the + 1 depends on implicit conversion to a number
                    ' and gives the year after the start year.
                    MonEndYear = Mon_Year + 1

                    ' Assigning text to the DateTimePicker relies on implicit conversion to Date;
                    ' a value it cannot convert, or one outside the picker's range, throws into
                    ' the catch below.
                    Me.Dtp_StartDate_Vch.Value = StartDate1

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select


                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' DisplayAlerts is off so Excel deletes the scratch sheet without asking; only
                    ' the values read into the fields above outlast this call.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    ' Falls back to deleting through the kept sheet reference if lookup by name
                    ' fails.
                    objTempSheet.Delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' An error anywhere in the sheet work lands here; the sheet may stay in the
                ' workbook in that case.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try
            ' The progress bar is also ended on the normal path, so each route that gets past
            ' opening the recordset ends it at least once.
            GlobalVariable1.EndProgressBar()
        Catch exdr As Exception
            GlobalVariable1.EndProgressBar()
        Finally
            ' Closes a connection left open by an early exit; State 0 means closed, and Cn is
            ' Nothing after the normal close.
            If Cn IsNot Nothing AndAlso Cn.State <> 0 Then Cn.Close()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

        End Try

    End Sub


End Class
