' Reads the company record from an ODBC data source into a temporary Excel sheet, only to pull out
' the current financial year's end date for the form. A client-side ADO recordset selects 57
' company fields, and a QueryTable dumps it at A1. The header row is rewritten and the block is
' transposed, so each field sits on its own row with its value in column B. The cell holding the
' year-end date is copied to the clipboard and read back as text. The helper sheet is then
' deleted, so only the form fields and the shared date variables keep the result.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Screen updating is turned off on entry and turned back on in the Finally block, so every
    ''' exit path restores it. The callers of the progress-bar helpers decide what the user sees on
    ''' failure: a silent exit when the connection fails, and a message plus closing the form when
    ''' the query fails.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Both COM objects are declared outside the Try so the Finally block can close whichever
        ' of them was actually opened.
        Dim cnn As Object = Nothing
        Dim recSet As Object = Nothing
        Try
            Dim querry As String = Nothing
            Dim cpy As String = Nothing

            ' The order of these 57 fields is what the rest of the method depends on: after the
            ' transpose, field n ends up on sheet row n. For example, $_ThisYearEnd is the 47th
            ' field, which is why B47 is read later. Adding, removing or reordering a field shifts
            ' every hard-coded row below.
            querry = "$StartingFrom as [Starting From]" & _
",$BooksFrom as [Books From]" & _
",$VatApplDate as [Vat Applicable Date]" & _
",$Name" & _
",$BasicCompanyFormalName as [Company Name]" & _
",$Address" & _
",$EMail" & _
",$StateName" & _
",$PINCode as [PIN]" & _
",$PhoneNumber as [Phone Number]" & _
",$CountryName as [Country]" & _
",$VATPymtPeriod as [Vat Payment Period]" & _
",$CSTPymtPeriod as [CST Payment Period]" & _
",$STPymtPeriod as [ST Payment Period]" & _
",$TDSPymtPeriod as [TDS Payment Period]" & _
",$TCSPymtPeriod as [TCS Payment Period]" & _
",$PFPymtPeriod as [PF Payment Period]" & _
",$PTPymtPeriod as [PT Payment Period]" & _
",$ESIPymtPeriod as [ESI Payment Period]" & _
",$STRegNumber as [Service Tax Reg No]" & _
",$STAssesseeCode as [Service Tax Assessee Code]" & _
",$STOrgType as [Service Tax Entity Type]" & _
",$STMajorService as [Service Tax Major Service]" & _
",$STDivisionCode as [Service Tax Division Code]" & _
",$STDivisionName as [Service Tax Division Name]" & _
",$STRangeCode as [Service Tax Range Code]" & _
",$STRangeName as [Service Tax Range Name]" & _
",$STCommrtCode as [Service Tax Commrt Code]" & _
",$STCommrtName as [Service Tax Commrt Name]" & _
",$STPremisesCodeNo as [Service Tax Premises Code No]" & _
",$VATDealerType as [VAT Dealer Type]" & _
",$ConnectName as [Connect Name]" & _
",$MobileNumbers as [Mobile Numbers]" & _
",$CompanyNumber as [Company Number in Tally]" & _
",$StatutoryVersion as [Statutory Version of Tally]" & _
",$VATPymtDueDate as [VAT Payment Due Date]" & _
",$CSTPymtDueDate as [CST Payment Due Date]" & _
",$STPymtDueDate as [ST Payment Due Date]" & _
",$TDSPymtDueDate as [TDS Payment Due Date]" & _
",$TCSPymtDueDate as [TCS Payment Due Date]" & _
",$PFPymtDueDate as [PF Payment Due Date]" & _
",$PTPymtDueDate as [PT Payment Due Date]" & _
",$ESIPymtDueDate as [ESI Payment Due Date]" & _
",$UserAccountIds as [User Account Ids]" & _
",$_DBName as [Database Name]" & _
",$_ThisYearBeg as [This Year Begin Date]" & _
",$_ThisYearEnd as [This Year End Date]" & _
",$_PrevYearBeg as [Previous Year Begin Date]" & _
",$_PrevYearEnd as [Previous Year End Date]" & _
",$_ThisQuarterBeg as [This Quarter Begin Date]" & _
",$_ThisQuarterEnd as [This Quarter End Date]" & _
",$_PrevQuarterBeg as [Previous Quarter Begin Date]" & _
",$_PrevQuarterEnd as [Previous Quarter End Date]" & _
",$_Name,$_Address1,$_Address2,$_Address3"

            cpy = "StatCompanyOperations"

            Dim qt As Excel.QueryTable
            Try
                ' The DSN name is chosen by process bitness: IntPtr.Size is 4 in a 32-bit process
                ' and 8 in a 64-bit one. A 32-bit Excel host therefore uses the 32-bit DSN. If
                ' neither branch matched, cnn would stay Nothing and the recordset open below
                ' would fail.
                If IntPtr.Size = 4 Then
                    cnn = CreateObject("ADODB.Connection")
                    cnn.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then
                    cnn = CreateObject("ADODB.Connection")
                    cnn.Open("DSN=TallyODBC64_9000;")

                End If

            Catch ex As Exception
                ' If the connection cannot be opened, the method leaves without any message. The
                ' Finally block still runs and restores screen updating.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Dim iTest As Integer = 1
            Try
                recSet = CreateObject("ADODB.Recordset")
                recSet.CursorLocation = 3
                recSet.Open("Select " & querry & " from  " & cpy & " ", cnn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failed SELECT is the case reported to the user as the source not being open or
                ' no company being selected. The form is then closed, so nothing after this point
                ' runs.
                HttpReplace()
                EndProgressBar()

                System.Windows.Forms.MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End Try

            ' The progress bar starts only after the query has succeeded. The earlier failure
            ' paths call EndProgressBar without a matching start.
            StartProgressBar()

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add makes the new sheet active. Every ActiveSheet reference below therefore
            ' targets this sheet, and tmpSheet keeps a handle to it so it can be deleted at the
            ' end.
            Dim tmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                ' Renaming fails if a sheet called EndYear already exists. The millisecond suffix
                ' gives a different name in that case, though it is not guaranteed to be unique.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear" & "_" & Now.Millisecond
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try


            ' The recordset is written onto the active sheet starting at A1. Refresh fills the
            ' cells with a header row of field names followed by the data rows.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(recSet, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            qt.Refresh()
            ' The connection is released as soon as the data is on the sheet. Setting it to
            ' Nothing makes the Finally block skip closing it a second time.
            cnn.Close()
            cnn = Nothing


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selects the header row from A1 rightward to the last contiguous filled cell. The
                ' optional "$" replace below works only on this selection.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Try
                    ' The dollar-sign strip runs only when msoffice holds exactly this string.
                    ' Either way, all 57 header cells are overwritten just below.
                    If msoffice = "Excel.Application.14" Then
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
                            :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                            ReplaceFormat:=False)
                    End If
                Catch ex As Exception

                End Try

                ' Column k's label must describe query field k. These labels later become the row
                ' titles in column A once the block is transposed.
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
                ' The bold on row 1 is copied along with the block by the xlPasteAll transpose, so
                ' it ends up on the labels in column A.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Dim lno As Integer
                ' lno is the first empty row under the QueryTable output. Pasting the transposed
                ' copy there keeps it from overlapping the source block.
                lno = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The selection extends down, then right, from A1, covering the header row plus
                ' every data row as one contiguous rectangle.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lno).Select()
                ' Transpose turns the 57 columns into 57 rows. For a single company record the
                ' source is 2 rows by 57 columns, lno is 3, and the paste fills A3:B59.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll _
                                                             , Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:= _
                                                            False, Transpose:=True)
                ' Deleting from lno-1 up to row 1, bottom first, removes the original horizontal
                ' block. The transposed copy then shifts up to start at row 1. In the one-record
                ' example, rows 2 and 1 are removed and the data sits in A1:B57.
                For i As Integer = lno - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next


                Try
                    ' These right-aligned rows map to date, PIN, code and due-date fields through
                    ' the same field-number rule: rows 1–3 are the start, books and VAT dates, 9
                    ' is PIN, and 46–53 are the year and quarter boundaries. Any failure here only
                    ' loses formatting.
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
                ' A split at column 1 with no row split, followed by FreezePanes, keeps the label
                ' column A visible while scrolling across values.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With

                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try
                    ' B47 is This Year End Date: field 47 in the query, moved to row 47 by the
                    ' transpose. Giving it a fixed display format controls the text the clipboard
                    ' receives on the next copy.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception
                End Try

                Try
                    ' The date is read as the cell's displayed text via the clipboard, not through
                    ' its Value. The result therefore follows the number format set just above.
                    Dim CliPText As String = System.Windows.Forms.Clipboard.GetText
                    ' EndDate1 keeps the unconverted clipboard text, as it was before the
                    ' dd-MM-yyyy reformat below.
                    EndDate1 = CliPText
                    Try
                        ' If CDate cannot parse the text, the reformat is skipped and CliPText
                        ' keeps its original text. For example, text that parses as 31 March 2024
                        ' becomes "31-03-2024".
                        CliPText = Format(CDate(CliPText), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    ' Takes the last four characters as the year. Continuing the example,
                    ' "31-03-2024" gives Mon_YearEnd = "2024". Text shorter than four characters
                    ' throws here, and the outer Catch skips setting the textbox.
                    Mon_YearEnd = CliPText.Substring(CliPText.Length - 4)
                    Me.Txt_EndingPeriod1.Text = CliPText
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Deleting the helper sheet with alerts off avoids Excel's delete confirmation.
                ' Nothing from the sheet outlives this call except the values already copied into
                ' the form and the shared variables.
                tmpSheet.delete()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        Finally
            Try
                ' A State of 0 is adStateClosed. Only objects that are still open get closed, and
                ' errors from closing are swallowed so that the screen-updating reset below always
                ' runs.
                If recSet IsNot Nothing AndAlso recSet.State <> 0 Then recSet.Close()
                If cnn IsNot Nothing AndAlso cnn.State <> 0 Then cnn.Close()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub


End Class
