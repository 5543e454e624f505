' Reads a company record from an ODBC data source through ADO and lays it out in Excel as a
' two-column label and value sheet. It then takes the current year's start date from that sheet
' into the form's date fields. GettingActiveFinYearStart opens the connection and fills a new
' worksheet with a QueryTable. It relabels and transposes the result so each of the 57 queried
' fields sits on its own row, reads row 46 back through the clipboard, and deletes the sheet.
' Excel's DisplayAlerts and ScreenUpdating are switched off on entry, and the outer Finally
' restores both on every exit path.
Imports System.Data.Odbc
Imports System.Management
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json
Imports text = System.Text
Partial Public Class Frm_BillWiseTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns nothing. Its results are side effects on the form: StartDate1, Mon_Year, MonEndYear,
    ''' Input_StrDate and Txt_StartingPeriod are assigned only near the end, so an earlier failure
    ''' leaves them as they were.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' With alerts and redraw off, adding and deleting sheets shows no prompts and the sheet is
        ' not repainted at each step. The Finally at the end turns both back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Declared outside the outer Try so the outer Catch can still close the connection if a
        ' later step throws.
        Dim oCon As Object = Nothing
        Try
            Dim StrFields As String = Nothing
            Dim StrTables As String = Nothing
            ' Each entry is a source field with an optional alias. The position of each of the 57
            ' entries is what the header labels written to columns 1 to 57 and the fixed rows B1
            ' to B53 depend on, so adding, removing or reordering a field shifts all of them.
            StrFields = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            StrTables = "StatCompanyOperations"

            Dim oQT As Excel.QueryTable
            Dim oRS As Object = Nothing
            Dim iStart As Integer
            Try
                ' The DSN is chosen by process bitness: IntPtr.Size is 4 in a 32-bit Excel process
                ' and 8 in a 64-bit one, and each process can only use a data source registered
                ' for its own bitness.
                If IntPtr.Size = 4 Then
                    oCon = CreateObject("ADODB.Connection")
                    oCon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    oCon = CreateObject("ADODB.Connection")
                    oCon.Open("DSN=TallyODBC64_9000;")
                End If
            Catch exc As Exception
                ' If the connection cannot be opened the method quietly gives up: the progress bar
                ' is ended, redraw is restored here, and the Finally restores alerts.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            iStart = 1
            Try
                oRS = CreateObject("ADODB.Recordset")
                ' ADO constant 3 is adUseClient, and the Open arguments 1 and 3 are adOpenKeyset
                ' and adLockOptimistic. A client-side cursor holds the whole result locally for
                ' the QueryTable to read.
                oRS.CursorLocation = 3
                oRS.Open("Select " & StrFields & " from  " & StrTables & " ", oCon, 1, 3)
                Try
                    HttpReplace()
                Catch cexc As Exception

                End Try
            Catch cexc As Exception
                ' After a failed query the connection is closed here. HttpReplace is called
                ' without its own guard, so an exception from it falls through to the outer Catch.
                If oCon IsNot Nothing Then oCon.Close()
                HttpReplace()
                EndProgressBar()
                Return
            End Try
            Try
                HttpReplace()
            Catch bexc As Exception

            End Try

            ' Sheets.Add makes the new sheet active. Everything below works through ActiveSheet,
            ' Selection and ActiveWindow, so no other sheet may become active before this one is
            ' deleted.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming throws if a sheet with this name already exists. The fallback appends
                ' the current millisecond (0 to 999) to get a different name.
                Globals.ThisAddIn.Application.ActiveSheet.name = "StartYear"
            Catch exc As Exception
                Globals.ThisAddIn.Application.ActiveSheet.name = "StartYear_" & Now.Millisecond
            End Try
            ' Kept so the sheet can be deleted later by reference, even if its name had to change.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                Delimiters()

            Catch cexc As Exception

            End Try

            ' The recordset is the data source and A1 the top-left target. The sheet is looked up
            ' by the active sheet's index, so it is the one just added.
            oQT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            Call Globals.ThisAddIn.Application.Range("A1").Select

            cDs = New DataSet
            ' BackgroundQuery:=False makes Refresh block until every row is written. This is
            ' needed because the connection is closed right after and the layout code reads the
            ' filled cells.
            oQT.Refresh(BackgroundQuery:=False)

            ' The data is already on the sheet after the blocking refresh, so the connection can
            ' go. Setting oCon to Nothing keeps the outer Catch from closing it a second time.
            oCon.Close()
            oCon = Nothing

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Call Globals.ThisAddIn.Application.Cells(1, 1).select()

                ' Selects row 1 from A1 to the last filled header cell before the first blank, and
                ' removes every "$" from those headers.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", lookat:=Excel.XlLookAt.xlPart, searchorder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Labels are written by column position, so column n must match the nth entry of
                ' StrFields.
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

                ' These alignments apply while the data is still a horizontal block. Right
                ' alignment of value rows is set after the transpose below.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Dim cIntCount As Integer
                ' The used range starts at A1, so its row count plus one is the first empty row
                ' below the data. With a header and one record the used range has 2 rows, and the
                ' transposed copy is pasted from row 3.
                cIntCount = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Call Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' End stops at the first blank cell, so the copied block is column A's filled run
                ' down by row 1's filled run across.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & cIntCount & "").Select()
                ' Transpose swaps rows and columns: each of the 57 columns becomes a row, with the
                ' labels in column A and the record's values in column B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Deletes the original block, rows cIntCount-1 down to 1, working upward. With
                ' cIntCount 3, rows 2 and 1 go, and the copy pasted at row 3 moves up to row 1, so
                ' field n ends up in row n. For example, This Year Begin Date, the 46th field,
                ' lands in row 46.
                For iStart = cIntCount - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(iStart, 1).Entirerow.delete()
                Next
                Try

                    ' Right-aligns values by fixed row: rows 1 to 3 are the first three dates, 9
                    ' is the PIN, and 24, 26 and 28 are the Service Tax division, range and commrt
                    ' codes. Rows 33 to 44 run from mobile numbers to user account ids, and rows
                    ' 46 to 53 hold the year and quarter dates. Each selection is widened to the
                    ' right edge, and any failure here is ignored.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    Call Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    Call Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Call Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    Call Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Call Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    Call Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Call Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    Call Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Call Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Call Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' SplitColumn 1 and SplitRow 0 with FreezePanes freeze column A only, so the
                ' labels stay in view while scrolling across.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Any exception from these two calls is swallowed, so the date read below
                    ' still runs.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' After the transpose B46 holds This Year Begin Date. It is given a fixed
                    ' display format and copied so its displayed text can be read from the
                    ' clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()

                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch ex As Exception

                End Try
                Try
                    Dim DateValue As String
                    ' Clipboard.GetText returns the text Excel placed for the copied cell, in the
                    ' MMM-dd-yyyy display form set above. StartDate1 keeps that text unchanged.
                    DateValue = Clipboard.GetText
                    StartDate1 = DateValue

                    Try
                        ' Reformats to dd-MM-yyyy when CDate can parse the text; otherwise
                        ' DateValue stays as the clipboard text.
                        DateValue = Format(CDate(DateValue), "dd-MM-yyyy")
                    Catch extd As Exception

                    End Try
                    ' In dd-MM-yyyy the last four characters are the year, and MonEndYear is that
                    ' year plus one. If CInt cannot convert them, the Catch skips the remaining
                    ' assignments.
                    Mon_Year = DateValue.Substring(DateValue.Length - 4)

                    MonEndYear = CInt(Mon_Year) + 1
                    ' Input_StrDate is parsed from the clipboard text, while Txt_StartingPeriod
                    ' shows the reformatted dd-MM-yyyy text.
                    Input_StrDate.Value = CDate(StartDate1)

                    Txt_StartingPeriod.Text = DateValue

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' Deletes by name with alerts off, so Excel shows no delete confirmation. If
                    ' the lookup by name fails, the stored reference is used instead.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()

                Catch ex As Exception
                    objTempSheet.delete()

                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch exc As Exception

                ' Any failure while laying out or reading the sheet ends here, and the
                ' temporary sheet is deleted.
                EndProgressBar()
                Try
                    objTempSheet.delete()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

                ' This Return skips the EndProgressBar after the Try, which already ran above. The
                ' Finally still restores redraw and alerts.
                Return
            End Try
            ' Reached only when every step above completed or had its exception swallowed.
            EndProgressBar()

        Catch ex As Exception

            EndProgressBar()
            ' Catches whatever escapes the inner handlers, such as the unguarded HttpReplace after
            ' a failed query. The connection is closed only if it is still held.
            If oCon IsNot Nothing Then oCon.Close()

        Finally
            ' Runs on every exit, including the early Returns, so Excel always gets redraw and
            ' alerts back.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub
End Class
