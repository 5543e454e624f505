' Reads the open company's details from Tally over ODBC into a new worksheet, reshapes them into a
' two-column label/value list, and takes the current financial year's end date from that list into
' the form's date picker and text box. An ADODB connection is opened on a DSN chosen by process
' bitness, a recordset is opened on the StatCompanyOperations fields, and an Excel QueryTable
' pulls that recordset into a fresh sheet. The header row is relabelled, transposed under the
' data, and the original rows are deleted. The end date is then read from cell B47 through the
' clipboard, and the temporary sheet is deleted. Excel alerts and screen updating stay off for the
' whole run and are switched back on in the outer Finally.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_InOutFlow_LedgerWise
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills EndDate1, Ext_EndDate and Txt_EndingPeriod1 from Tally's "This Year End Date" for the
    ''' open company. It needs Tally running with a company selected and an active workbook to add
    ''' the sheet to. Each failure ends in a message box or is swallowed, so callers get no error.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        'To Find End Date of Financial Year In Tally for the opened company.

        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Declared outside the inner Try so that the outer Catch can still see the connection and
        ' close it if it is open.
        Dim cn As Object = Nothing
        Try
            Dim db_fields As String = Nothing
            Dim tbl As String = Nothing

            ' The order of these fields is relied on later. Headers 1 to 57 are overwritten by
            ' position, and after the transpose field n lands in row n, column B. For example,
            ' $_ThisYearEnd is the 47th field, which is why the end date is read from B47.
            db_fields = "$StartingFrom as [Starting From],$BooksFrom as [Books From]," +
                "$VatApplDate as [Vat Applicable Date]," +
                "$Name," +
                "$BasicCompanyFormalName as [Company Name]," +
                "$Address," +
                "$EMail," +
                "$StateName," +
                "$PINCode as [PIN]," +
                "$PhoneNumber as [Phone Number]," +
                "$CountryName as [Country]," +
                "$VATPymtPeriod as [Vat Payment Period]," +
                "$CSTPymtPeriod as [CST Payment Period]," +
                "$STPymtPeriod as [ST Payment Period]," +
                "$TDSPymtPeriod as [TDS Payment Period]," +
                "$TCSPymtPeriod as [TCS Payment Period]," +
                "$PFPymtPeriod as [PF Payment Period]," +
                "$PTPymtPeriod as [PT Payment Period]," +
                "$ESIPymtPeriod as [ESI Payment Period]," +
                "$STRegNumber as [Service Tax Reg No]," +
                "$STAssesseeCode as [Service Tax Assessee Code]," +
                "$STOrgType as [Service Tax Entity Type]," +
                "$STMajorService as [Service Tax Major Service]," +
                "$STDivisionCode as [Service Tax Division Code]," +
                "$STDivisionName as [Service Tax Division Name]," +
                "$STRangeCode as [Service Tax Range Code]," +
                "$STRangeName as [Service Tax Range Name]," +
                "$STCommrtCode as [Service Tax Commrt Code]," +
                "$STCommrtName as [Service Tax Commrt Name]," +
                "$STPremisesCodeNo as [Service Tax Premises Code No]," +
                "$VATDealerType as [VAT Dealer Type]," +
                "$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers]," +
                "$CompanyNumber as [Company Number in Tally]," +
                "$StatutoryVersion as [Statutory Version of Tally]," +
                "$VATPymtDueDate as [VAT Payment Due Date]," +
                "$CSTPymtDueDate as [CST Payment Due Date]," +
                "$STPymtDueDate as [ST Payment Due Date]," +
                "$TDSPymtDueDate as [TDS Payment Due Date]," +
                "$TCSPymtDueDate as [TCS Payment Due Date]," +
                "$PFPymtDueDate as [PF Payment Due Date]," +
                "$PTPymtDueDate as [PT Payment Due Date]," +
                "$ESIPymtDueDate as [ESI Payment Due Date]," +
                "$UserAccountIds as [User Account Ids]," +
                "$_DBName as [Database Name]," +
                "$_ThisYearBeg as [This Year Begin Date]," +
                "$_ThisYearEnd as [This Year End Date]," +
                "$_PrevYearBeg as [Previous Year Begin Date]," +
                "$_PrevYearEnd as [Previous Year End Date]," +
                "$_ThisQuarterBeg as [This Quarter Begin Date]," +
                "$_ThisQuarterEnd as [This Quarter End Date]," +
                "$_PrevQuarterBeg as [Previous Quarter Begin Date]," +
                "$_PrevQuarterEnd as [Previous Quarter End Date]," +
                "$_Name,$_Address1,$_Address2,$_Address3"
            tbl = "StatCompanyOperations"

            Dim qt As Excel.QueryTable
            Dim Rst As Object = Nothing

            Dim ER As Integer

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the bitness of the host Excel process. Any failure to open is reported as Tally
                ' not being open, and the method returns before any sheet is created.
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try

            ER = 1
            Try

                Rst = CreateObject("ADODB.Recordset")
                ' 3 is the ADO client-side cursor. The 1 and 3 passed to Open are the keyset
                ' cursor type and optimistic locking.
                Rst.CursorLocation = 3

                Rst.Open("Select " + db_fields + " from  " + tbl + " ", cn, 1, 3)

                Try
                    Call HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' When the query fails, the connection is closed and the form itself is closed,
                ' not just the method exited. HttpReplace here sits outside any Try, so if it
                ' throws, the outer Catch takes over.
                cn.Close()
                Call HttpReplace()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End Try

            STartProgressBar()
            Try

                Call HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add leaves the new sheet active, so every later ActiveSheet reference means
            ' this sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                ' Renaming to an existing sheet name throws, so a suffix from the current
                ' millisecond (0 to 999) is tried instead. This second rename is not guarded and
                ' would fall to the outer Catch.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear_" + Now().Millisecond.ToString
            End Try
            ' Kept so that the sheet can be deleted at the end, or after a failure, without
            ' depending on which sheet is active then.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try

                Call Delimiters()
            Catch ex As Exception

            End Try

            ' The QueryTable writes the field names as row 1 and one row per record below it,
            ' starting at A1 of the new sheet, once Refresh runs.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rst, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet
            qt.Refresh()

            ' The data now lives in the sheet, so the connection is closed and cleared. From here
            ' on the outer Catch sees Nothing and skips the close.
            cn.Close()

            cn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Strips any "$" from the header row. The following lines then overwrite headers 1
                ' to 57 by column position anyway.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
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

                ' ColorIndex 33 is an entry in Excel's built-in 56-colour palette.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' This is the first row below the query output. With a header and one record, used
                ' rows are 2 and lastrows is 3, so the transposed block starts at A3.
                Dim lastrows As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1


                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' Selects from A1 down to the last filled row and across to the last filled
                ' column, which is the whole header-plus-data block, for the transposing copy.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lastrows & "").Select()

                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Deletes the original rows from the bottom up, so each index still points at an
                ' untouched row. In the one-record example, rows 2 and 1 go, and the transposed
                ' block moves up to A1:B57, with labels in column A and values in column B.
                For ER = lastrows - 1 To 1 Step -1
                    Dim aty As Object = Globals.ThisAddIn.Application.ActiveSheet
                    aty.Cells(ER, 1).Entirerow.delete
                Next

                ' After the transpose each row is one field, so these ranges pick fields by
                ' number: 1 to 3, 9, 24, 26, 28, 33 to 44 and 46 to 53. Their values are
                ' right-aligned from column B rightwards. A failure here skips the remaining
                ' alignments only.
                Try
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
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' A split at column 1 with no row split, followed by FreezePanes, keeps the
                    ' label column A fixed when scrolling right across several records.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True


                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' Both calls act on the active sheet at this point. Any exception from either
                    ' is ignored, and the date extraction still runs.
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex1 As Exception

                End Try

                Try
                    ' B47 holds "This Year End Date", per the field order above. The number format
                    ' is set before Copy because the clipboard receives the cell's displayed text,
                    ' so the text read back follows this format.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"

                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch e As Exception
                End Try

                Dim d1 As String
                Try
                    'Getting EndDate From Clipboard
                    d1 = Clipboard.GetText()
                    EndDate1 = d1

                    Try
                        d1 = Format(CDate(d1), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    ' If the raw text cannot be converted to a date, this throws, and the text box
                    ' is left unchanged as well, because both assignments share this Try.
                    Ext_EndDate.Value = CDate(EndDate1)
                    Txt_EndingPeriod1.Text = d1
                Catch e As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                ' Alerts are turned off so that Excel's delete confirmation does not block.
                ' Deletion is tried by name first, then through the saved sheet object.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True


            Catch ex As Exception
                ' On any failure after the sheet was built, the progress bar is stopped and the
                ' temporary sheet is removed without a prompt. Execution then continues to the
                ' EndProgressBar call below as well.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    objTempSheet.delete()
                Catch ex2 As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch ex As Exception
            ' Closes the connection only if one was created and it is not closed. State 0 is ADO's
            ' closed state.
            If cn IsNot Nothing AndAlso cn.State <> 0 Then cn.Close()
            EndProgressBar()
        Finally
            ' Runs on every path, including the early Exit Sub calls, and restores the two
            ' settings turned off at the start.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub
End Class
