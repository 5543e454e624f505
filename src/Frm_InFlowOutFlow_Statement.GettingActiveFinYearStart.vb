' Reads company and financial-year settings from a Tally ODBC data source and uses them to fill
' the form's start-date fields. GettingActiveFinYearStart opens an ADODB connection and recordset
' and loads the result through a QueryTable onto a scratch worksheet. It then relabels the result
' and transposes it into a label column and a value column. It reads the This Year Begin Date cell
' back through the clipboard into StartDate1, Mon_Year, Ext_StrDate and Txt_StartingPeriod1, then
' deletes the scratch sheet. Failures in helper calls are swallowed, while a failed connection or
' query ends the progress bar and leaves early.
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_InFlowOutFlow_Statement
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Excel alerts and screen updates stay off for the whole run, and the outer Finally turns both
    ''' back on at every exit, including the early Exit Sub paths, because Finally runs on Exit Sub
    ''' too.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim sFields As String = Nothing
            Dim sTables As String = Nothing
            ' Each Tally field has a $ prefix and most get a bracketed alias. The order of this
            ' list sets the column order that the header labels below and the fixed B-cell
            ' addresses (B9, B24, B46 and so on) depend on, so adding or reordering a field means
            ' updating both. There are 57 fields, matching header cells 1 to 57.
            sFields = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date]," &
            "$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number]," &
            "$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period]," &
            "$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period]," &
            "$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No]," &
            "$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service]," &
            "$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code]," &
            "$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name]," &
            "$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name]," &
            "$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally]," &
            "$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date]," &
            "$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date]," &
            "$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids]," &
            "$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg" &
            " as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date]," &
            "$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date]," &
            "$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"


            'Tally Table Name
            sTables = "StatCompanyOperations"

            Dim qt As Excel.QueryTable
            Dim MyConnection As [Object] = Nothing
            Dim DtSet As [Object] = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN that
                ' matches the host Excel's bitness is picked, and the driver must be registered
                ' under that name.
                If IntPtr.Size = 4 Then
                    MyConnection = CreateObject("ADODB.Connection")
                    MyConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    MyConnection = CreateObject("ADODB.Connection")
                    MyConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection only ends the progress bar and leaves, because no sheet has
                ' been added yet and there is nothing to clean up.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try


            Try

                ' HttpReplace is called at several points with its exceptions swallowed, so a
                ' failure there never stops the import.
                HttpReplace()

            Catch ex As Exception

            End Try

            Dim i As Integer = 1
            Try

                DtSet = CreateObject("ADODB.Recordset")

                ' 3 is the ADO client-side cursor location, and the 1 and 3 passed to Open are the
                ' keyset cursor type and the optimistic lock type.
                DtSet.CursorLocation = 3


                DtSet.Open("Select " & sFields & " from  " & sTables & " ", MyConnection, 1, 3)

                Try

                    HttpReplace()

                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' A failed query closes the connection here because the close after Refresh is
                ' never reached, and no sheet exists yet to remove.
                MyConnection.Close()
                HttpReplace()

                EndProgressBar()

                Exit Sub

            End Try


            Try

                HttpReplace()

            Catch ex As Exception

            End Try


            ' Sheets.Add makes the new sheet active, and every later step reaches it through
            ' ActiveSheet and Selection, so nothing may activate another sheet before it is
            ' deleted.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                ' If a sheet named StartYear already exists, the first rename throws and a
                ' millisecond suffix is added, giving a name such as StartYear_347.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond
            End Try
            ' The name can vary, so this reference is kept for the final delete and for the
            ' cleanup in the Catch below.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try

                Delimiters()

            Catch ex As Exception

            End Try

            ' Indexing Worksheets by ActiveSheet.index resolves to the new sheet. Refresh writes
            ' the recordset's field names into row 1 from A1 and one row per record below them.
            Dim qt1 = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=DtSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            qt = CType(qt1, Excel.QueryTable)
            ' cDs is replaced here by a new, empty DataSet, and this method puts nothing into it.
            cDs = New DataSet

            ' The connection is closed only after Refresh, because the recordset reads through it,
            ' and also when Refresh fails.
            Try
                qt.Refresh()
            Finally
                MyConnection.Close()
            End Try
            MyConnection = Nothing


            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select()

                ' Selecting from A1 to End(xlToRight) covers the header row up to its last filled
                ' cell, and the Replace below removes any $ left in those names.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                ' Labels are written by position and must follow the sFields order. They overwrite
                ' the query's headers, so the text shown to users comes from here, not from the
                ' SQL aliases.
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

                ' Colour the tab, size the columns, align the cells top-left and bold the header
                ' row before the block is transposed.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' irow is the first empty row below the data. With the header plus one company
                ' record the used range has 2 rows, so irow is 3.
                Dim irow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The block from A1 down and then right is copied and pasted transposed at A and
                ' irow. In the two-row case a block 57 columns wide and 2 rows high becomes 2
                ' columns by 57 rows starting at row 3, with labels in column A and values in
                ' column B.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & irow & "").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Rows irow-1 down to 1 are deleted from the bottom up, so each index still names
                ' an original row. This moves the transposed block up to row 1, so that row n
                ' holds field n. With irow 3, row 2 is deleted and then row 1.
                For i = irow - 1 To 1 Step -1
                    Dim myrng = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1)
                    myrng.Entirerow.delete()
                Next


                Try

                    ' These addresses follow field positions after the transpose. B1:B3 are the
                    ' first three dates, B9 is PIN, and B24, B26 and B28 are the service tax
                    ' codes. B33:B44 run from Mobile Numbers to User Account Ids, and B46:B53 are
                    ' the year and quarter dates. Extending right also covers the value columns of
                    ' any further records.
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
                Dim mywin As Excel.Window = Globals.ThisAddIn.Application.ActiveWindow
                ' SplitColumn 1 with SplitRow 0, followed by FreezePanes, keeps label column A in
                ' view while the user scrolls through the value columns.
                mywin.SplitColumn = 1
                mywin.SplitRow = 0
                mywin = Nothing
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                ' Autofit runs again because the transpose changed what each column holds.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Failures in these two calls are ignored, so the date is still read
                    ' afterwards.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try


                Try
                    ' After the transpose, B46 holds This Year Begin Date. Formatting it as
                    ' MMM-dd-yyyy and copying it puts the cell's displayed text on the clipboard,
                    ' and that text is how the date is read back as a string.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()

                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try
                Try
                    ' Trace: clipboard text such as Apr-01-2023 is kept raw in StartDate1, becomes
                    ' 01-04-2023 if CDate accepts it, and its last four characters give Mon_Year
                    ' 2023. If CDate rejects it, sdstring stays raw and Mon_Year is still cut from
                    ' it. The CDate for Ext_StrDate then throws as well, so Ext_StrDate and
                    ' Txt_StartingPeriod1 keep their old values. A string shorter than four
                    ' characters makes Substring throw, and that is also swallowed.
                    Dim sdstring As String = System.Windows.Forms.Clipboard.GetText
                    StartDate1 = sdstring
                    Try
                        sdstring = Format(CDate(sdstring), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    Mon_Year = sdstring.Substring(sdstring.Length - 4)
                    Ext_StrDate.Value = CDate(StartDate1)
                    Txt_StartingPeriod1.Text = sdstring
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try
                    ' The scratch sheet is deleted by its recorded name with alerts off, so Excel
                    ' shows no confirmation. If the name lookup fails, the held reference is
                    ' deleted instead.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True


            Catch ex As Exception
                ' A failure after the sheet was added skips the delete step above, so the
                ' temporary sheet is deleted here.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    objTempSheet.delete()
                Catch ex2 As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try


            ' This is the success path. The error paths above call EndProgressBar themselves
            ' before leaving.
            EndProgressBar()


        Catch ex As Exception
            ' This catches errors not handled inside, such as a failure while adding the sheet or
            ' in the fallback rename. The progress bar is ended here, and Finally restores alerts
            ' and screen updating.
            EndProgressBar()
            Exit Sub
        Finally
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub

End Class
