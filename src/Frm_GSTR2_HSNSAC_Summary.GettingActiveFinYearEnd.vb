' Reads the open company's details from Tally over ODBC into a temporary Excel sheet, then uses
' that sheet to pick up the current year end date and load it into the form's Dtp_EndDate picker.
' GettingActiveFinYearEnd opens an ADO connection and recordset and pours the recordset into a new
' sheet through a QueryTable. It then relabels the 57 columns and transposes them, so each field
' becomes a row with its label in column A, and reads cell B47 back through the clipboard. The
' temporary sheet is deleted after a successful read and when the refresh or the later formatting
' fails. The outer Finally turns Excel alerts and screen updating back on for every exit,
' including the early Exit Sub paths. The field order in the select list, the header labels, the
' right-alignment row numbers and B47 all depend on one another.
Partial Class Frm_GSTR2_HSNSAC_Summary
    Inherits System.Windows.Forms.Form

    Private Sub GettingActiveFinYearEnd()

        ' Alerts are turned off so that the sheet deletions further down run without a
        ' confirmation prompt, and screen updating is turned off so the sheet work is not
        ' repainted step by step; the outer Finally restores both.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try
            'Be careful before you change the Select Query
            Dim Sfd As String = Nothing
            Dim sTbl As String = Nothing
            ' The field order here fixes the column order after the refresh, so column n (and row
            ' n after the transpose) is field n. Adding, removing or reordering a field means
            ' matching edits to the header labels, the right-alignment rows and the B47 read,
            ' because "This Year End Date" is the 47th field.
            Sfd = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            ' Tally's ODBC table that the fields above are selected from; the query is built as
            ' "Select " & Sfd & " from " & sTbl.
            sTbl = "StatCompanyOperations"

            ' CREATING ODBC CONNECTION
            Dim cnt As Object
            Dim q1 As Microsoft.Office.Interop.Excel.QueryTable
            Dim Rs As Object
            cnt = Nothing
            Rs = Nothing

            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN is picked to
            ' match the bitness of the Excel process hosting the add-in.
            If IntPtr.Size = 4 Then

                Try
                    cnt = CreateObject("ADODB.Connection")
                    ' If the DSN cannot be opened, the method quietly stops; Exit Sub still runs
                    ' the outer Finally, so DisplayAlerts is restored as well.
                    cnt.Open("DSN=TallyODBC_9000;")

                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

            ElseIf IntPtr.Size = 8 Then

                Try
                    cnt = CreateObject("ADODB.Connection")
                    ' Same handling as the 32-bit branch, but with the 64-bit DSN name.
                    cnt.Open("DSN=TallyODBC64_9000;")

                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

            End If

            Try
                ' Any error from this call is swallowed so the read carries on.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try


            Dim i As Integer
            i = 1


            Try
                Rs = CreateObject("ADODB.Recordset")
                ' ADO CursorLocation 3 is adUseClient. Open then uses cursor type 1 (adOpenKeyset)
                ' and lock type 3 (adLockOptimistic), and the client-side cursor lets the whole
                ' result be handed to the QueryTable below.
                Rs.CursorLocation = 3
                ' A failure here, rather than at the connection, is taken to mean Tally has no
                ' company open. The Catch closes the connection, shows the message and closes this
                ' form.
                Rs.Open("Select " & Sfd & " from  " & sTbl & " ", cnt, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                GlobalVariable1.HttpReplace()
                cnt.Close()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' The form is closed before Exit Sub, so the caller should not expect the form to
                ' stay open after this failure.
                Me.Close()
                Exit Sub
            End Try


            'Initializing the Company information PART 1
            GlobalVariable1.STartProgressBar()

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference relies
            ' on it staying active until it is deleted.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' Excel rejects a second sheet with the same name. In that case a suffix from the
                ' current millisecond (0 to 999) is added, giving a name such as "EndYear_457".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear_" & Now.Millisecond
            End Try
            ' The reference is kept so the sheet can still be deleted in the error paths, whatever
            ' its final name is.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet


            Try
                ' Errors from this call are ignored, as with the other GlobalVariable1 helpers
                ' here.
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            ' The QueryTable is bound to the open recordset and targets A1 of the sheet just
            ' added.
            q1 = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' Replaces the shared cDs with an empty DataSet before the refresh.
            GlobalVariable1.cDs = New DataSet
            Try
                ' Refresh writes a header row of field names and then one row per record. If it
                ' fails, the temporary sheet is removed and the error is rethrown to the outer
                ' Catch, which ends the progress bar. The Finally closes the recordset and
                ' connection on both paths.
                q1.Refresh()
            Catch ex As Exception
                objTempSheet.delete
                Throw
            Finally
                Rs.Close()
                cnt.Close()
                cnt = Nothing
            End Try


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selects row 1 from A1 to the last contiguous filled cell on the right and strips
                ' "$" from it, which covers the fields selected without an alias.
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' The explicit labels overwrite the whole header row anyway, in the same order as
                ' Sfd; column 47 is the year end date that is read later.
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
                ' These formats are applied before the transpose. Because the paste below uses
                ' xlPasteAll, the bold header row comes out as a bold column A of labels.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Dim rowend As Integer
                ' One past the last used row, so the transposed block lands below the original.
                ' With a header plus one company row, the used range has 2 rows and rowend is 3.
                rowend = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                'Columns By Rows transpose the Data 
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Selects from A1 down and then right, which is the whole header-plus-data block,
                ' as the copy source.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rowend & "").Select()

                ' Transpose turns the 57 columns into 57 rows. With rowend 3 the labels fill
                ' A3:A59 and the values fill column B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Deletes the original rows bottom-up (2, then 1) so each row index still points
                ' at an original row. Deleting top-down would shift the pasted block up and remove
                ' its first label row. Afterwards the transposed block starts at row 1, so row n
                ' holds field n.
                For i = rowend - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete

                Next


                Try

                    ' Right-aligns the value cells of chosen field rows (1 to 3, 9, 24, 26, 28, 33
                    ' to 44 and 46 to 53). End(xlToRight) widens each selection across further
                    ' value columns when more than one record came back. Any error in this block
                    ' is ignored.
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

                ' After the transpose, column A holds the labels, so splitting after column 1 and
                ' freezing keeps the labels in view while scrolling across values.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                'The Following Code fix the heading Pannel
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Errors from these two calls are ignored so the year end date can still be
                    ' read.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try
                    ' B47 holds the "This Year End Date" value after the transpose. The format
                    ' fixes how the date appears as text, and that text is what the clipboard
                    ' receives from the copy.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.copy()
                Catch ex As Exception
                End Try

                Try
                    Dim sCopyPasteEndDate As String
                    ' The date therefore reaches the form as the cell's displayed text rather than
                    ' as the cell's value. If the copy above failed, whatever text is on the
                    ' clipboard is used instead.
                    sCopyPasteEndDate = Clipboard.GetText()
                    EndDate1 = sCopyPasteEndDate
                    Try
                        sCopyPasteEndDate = Format(CDate(sCopyPasteEndDate), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    ' CDate parses the copied text. If the text is empty or is not a date, the
                    ' exception is caught and Dtp_EndDate keeps its previous value, while EndDate1
                    ' still holds the raw text.
                    Dtp_EndDate.Value = CDate(EndDate1)
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try
                    ' Alerts are off, so Excel deletes the sheet without asking. If the lookup by
                    ' name fails, the stored object reference is used instead.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' Any formatting or deletion error ends here silently, leaving the progress bar
                ' stopped, the temporary sheet removed and alerts back on.
                GlobalVariable1.EndProgressBar()
                ' A failure while deleting the sheet here is ignored, so that alerts are still
                ' turned back on.
                Try
                    objTempSheet.delete
                Catch
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' Runs after both the success path and the inner Catch, so the progress bar is ended
            ' before the method returns.
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        Finally
            ' Runs on every exit from the outer Try, including the Exit Sub after the Tally
            ' message, so Excel is never left with alerts or screen updating off.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub

End Class
