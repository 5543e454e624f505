' Reads one company record from an ODBC data source into the form's financial-year end date. An
' ADO recordset is bound to an Excel QueryTable on a temporary sheet, which receives the data. The
' sheet's header row is then relabelled, and the block is transposed so that each field becomes a
' row, with its label in column A and its value in column B. Cell B47, which holds "This Year End
' Date", is then read through the clipboard into Dtp_EndDate, Txt_EndingPeriod and the form field
' EndDate1, and the temporary sheet is deleted. Progress bar and helper calls go through
' GlobalVariable1.
Imports Microsoft.Office.Interop
Partial Public Class Frm_RepeatedTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the end-date controls from the active company. Every failure is caught here: the
    ''' connect and query failures show a message, and the others only end the progress bar.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Alerts stay off so that adding, renaming and deleting sheets raises no prompts. They are
        ' turned back on at 269 or 273, and screen updating is restored only on the
        ' connect-failure path at 36.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try

            ' sqlQuery holds only the column list; "Select" and the "from" clause are wrapped
            ' around it at 52.
            Dim sqlQuery As String = Nothing, tableName As String = Nothing

            ' The 57 fields here are positional. Headers 1 to 57 at 106–166, the right-alignment
            ' rows at 193–212 and the B47 lookup at 239 all depend on this order, so adding,
            ' removing or reordering a field means updating all of those together.
            sqlQuery = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            tableName = "StatCompanyOperations"

            Dim objConnection_AutoRecover As Object = Nothing


            'Open Connection
            Dim objRecordSet_AutoRecover As Object = Nothing
            ' i is reused as the row counter of the delete loop at 187; the value set at 46 is
            ' overwritten there.
            Dim myQueryTable As Excel.QueryTable
            Dim i As Integer

            Try

                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN is picked
                ' to match the process bitness. Any other size leaves the connection Nothing, and
                ' the open at 52 then fails.
                If IntPtr.Size = 4 Then
                    objConnection_AutoRecover = CreateObject("ADODB.Connection")
                    objConnection_AutoRecover.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    objConnection_AutoRecover = CreateObject("ADODB.Connection")
                    objConnection_AutoRecover.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Connect-failure path: end the progress bar, re-enable screen updating, tell the
                ' user and leave. Unlike the query-failure path at 60, this one leaves the form
                ' open.
                Call GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                Call GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            i = 1
            Try

                'open query
                objRecordSet_AutoRecover = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is the ADO client-side cursor, and the open uses 1 (keyset) and
                ' 3 (optimistic lock). This gives a recordset that Excel's QueryTables.Add can
                ' take as its connection.
                objRecordSet_AutoRecover.CursorLocation = 3
                objRecordSet_AutoRecover.Open("Select " & sqlQuery & " from  " & tableName & " ", objConnection_AutoRecover, 1, 3)
                Try

                    Call GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Query-failure path: close the connection, end the progress bar, tell the user,
                ' and close the form entirely.
                objConnection_AutoRecover.Close()
                Call GlobalVariable1.HttpReplace()
                Call GlobalVariable1.EndProgressBar()

                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Me.Close()

                Exit Sub
            End Try
            ' The progress bar starts only once the recordset is open, so the early-exit paths
            ' above never need to stop a bar that was never started.
            Call GlobalVariable1.STartProgressBar()

            Try
                Call GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            ' Sheets.Add makes the new sheet active. Every later step addresses ActiveSheet or
            ' Selection, so nothing may switch the active sheet before the delete at 264.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming fails if a sheet called "EndYear" already exists. The fallback then
                ' appends the current millisecond (0 to 999), giving a name such as "EndYear_417".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear" & "_" & Now.Millisecond
            End Try
            ' This reference is kept so the sheet can still be deleted at 267 whatever name it
            ' ended up with.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                Call GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            'get query table
            myQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRecordSet_AutoRecover, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' cDs is replaced with an empty DataSet here, and nothing else in this method reads
            ' it.
            cDs = New DataSet
            Try
                ' Refresh writes the field names into row 1 and one row per record below them. The
                ' Finally block closes the connection whether or not Refresh throws; if it does
                ' throw, the error reaches the outer catch at 280.
                myQueryTable.Refresh()
            Finally
                'Close connection for Query Table 
                objConnection_AutoRecover.Close()
            End Try
            objConnection_AutoRecover = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Strips "$" from the contiguous header cells of row 1. This affects only fields
                ' without an alias, such as $Name, and the cells are then overwritten by position
                ' anyway.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Headers are rewritten by column number. Column n must match the nth field of
                ' sqlQuery.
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

                ' ColorIndex 33 is a position in the workbook's colour palette, used here as a tab
                ' colour.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Dim lastrow As Integer
                ' lastrow is the first empty row below the data, assuming the used range starts at
                ' row 1. For example, a header plus one record gives 2 used rows, so lastrow is 3.
                lastrow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' Selecting down from A1 and then right selects the whole header-plus-data block.
                ' The selection stops at the first blank cell in each direction.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lastrow & "").Select()
                ' Transposed paste: the 57 columns become 57 rows starting at A{lastrow}. Labels
                ' go in column A and the record values in column B onward.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Deletes the original block from the bottom up, so rows not yet deleted keep
                ' their numbers. With lastrow 3, row 2 and then row 1 are removed, and the
                ' transposed block moves up to start at A1.
                For i = lastrow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next

                Try

                    ' After the transpose, row n holds field n. These ranges right-align the
                    ' values of rows 1–3, 9, 24, 26, 28, 33–44 and 46–53, extending to the right
                    ' across every value column. Any error here only skips the remaining
                    ' alignment.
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
                ' Splitting after column 1 and freezing keeps the label column visible while the
                ' value columns scroll.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True


                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try

                    ' Errors from these helpers are ignored so that the date lookup below still
                    ' runs.
                    Call GlobalVariable1.HormoniseColName()
                    Call GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' B47 is the value of field 47, "This Year End Date". It is given a fixed
                    ' display format before copying, because the clipboard receives the cell's
                    ' displayed text rather than its underlying value.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch ex As Exception
                End Try

                Dim pt As String
                Try


                    ' EndDate1 keeps the raw clipboard text. pt is reformatted to day-month-year
                    ' only if CDate can parse it, and otherwise keeps that raw text.
                    pt = Windows.Forms.Clipboard.GetText()
                    EndDate1 = pt
                    Try
                        pt = Format(CDate(pt), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try

                    ' The picker is set before the text box. If CDate(EndDate1) fails, the catch
                    ' skips both assignments, so neither control changes.
                    Dtp_EndDate.Value = CDate(EndDate1)
                    Txt_EndingPeriod.Text = pt
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' Deletes the temporary sheet by its recorded name, falling back to the held
                    ' reference. DisplayAlerts is off so that Excel asks for no delete
                    ' confirmation. Afterwards the result exists only in the form's controls and
                    ' EndDate1.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete

                Catch ex As Exception
                    objTempSheet.delete
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' Any failure while reshaping the sheet lands here. It ends the progress bar and
                ' restores alerts, but leaves the temporary sheet in place.
                Call GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try

            ' Normal completion. The bar is ended here, after the reshaping block has finished or
            ' failed.
            Call GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            ' The outer catch handles failures outside the inner blocks, such as sheet creation or
            ' Refresh. It only ends the progress bar.
            Call GlobalVariable1.EndProgressBar()
        End Try
    End Sub
End Class
