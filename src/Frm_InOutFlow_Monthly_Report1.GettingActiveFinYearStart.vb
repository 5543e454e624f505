' Reads the single company record from the StatCompanyOperations table over ODBC, lays it out on a
' temporary worksheet and pulls the current financial-year start date from it into the form. The
' form's helper runs all the steps in order. It opens an ADO connection and recordset, then binds
' the recordset to an Excel QueryTable on a new sheet. Next it relabels the columns and transposes
' them into a label/value list, so that field number n sits in row n. It then copies cell B46
' through the clipboard into the form's date fields. Finally it deletes the sheet, and Excel's
' alert and screen-update settings are restored whatever the outcome.
Imports Microsoft.Office.Interop
Imports clsApp
Imports clsApp.InOutFlow_Monthly_Report

Partial Public Class Frm_InOutFlow_Monthly_Report1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing. Its results are side effects: the form fields
    ''' StartDate1 and Mon_Year, the controls Ext_StrDate and Txt_StartingPeriod1, and
    ''' GlobalVariable1.cDs.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Both settings are switched off for the whole run and switched back on by the outer
        ' Finally. Because Exit Sub inside a Try still runs Finally, the early exits below restore
        ' them too.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try

            Dim StrFieldName$ = Nothing
            Dim StrTableName$ = Nothing
            ' The order of these 57 fields is load-bearing. After the transpose, field n lands in
            ' row n, so the header labels written below must follow the same positions. Row 46,
            ' the "This Year Begin Date" alias, is the value read back at the end.
            StrFieldName = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

            StrTableName = "StatCompanyOperations"

            Dim DBSource As Excel.QueryTable 'for getting the query table created on the worksheet.
            Dim oConn As Object = Nothing
            Dim oRs As Object = Nothing 'As ADODB.Recordset
            Dim i As Integer

            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. It picks the ODBC DSN
            ' registered for the bitness Excel is running under.
            If IntPtr.Size = 4 Then
                Try
                    oConn = CreateObject("ADODB.Connection")
                    oConn.Open("DSN=TallyODBC_9000;")
                Catch ex As Exception
                    ' If the DSN can't be opened, the progress bar is ended and the method returns
                    ' before any sheet has been created, so nothing needs cleaning up.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
            ElseIf IntPtr.Size = 8 Then
                Try
                    oConn = CreateObject("ADODB.Connection")
                    oConn.Open("DSN=TallyODBC64_9000;")
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
            End If

            ' Failures of this helper are swallowed so they don't stop the import; the same
            ' pattern repeats after each later call to it.
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            i = 1

            Try
                oRs = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is ADO's client-side cursor, so the whole result is fetched
                ' into the recordset. The open uses a keyset cursor (1) with optimistic locking
                ' (3).
                oRs.CursorLocation = 3
                oRs.Open("Select " & StrFieldName & " from  " & StrTableName & " ", oConn, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' When the query fails, the connection is closed and the method leaves before any
                ' sheet is added.
                oConn.Close()
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet active. All later ActiveSheet, Cells and Selection
            ' calls depend on it staying the active sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                ' Renaming fails when a sheet called StartYear already exists, so the current
                ' millisecond (0 to 999) is appended to get a different name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond
            End Try
            ' A reference is kept so the sheet can still be deleted at the end or on failure,
            ' whatever its final name.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            ' Worksheets(ActiveSheet.Index) is the sheet just added. The QueryTable is anchored at
            ' A1, so field names fill row 1 and records start in row 2.
            DBSource = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRs, Destination:= _
                Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' Replaces the shared DataSet in GlobalVariable1 with an empty one.
            GlobalVariable1.cDs = New DataSet()
            ' Refresh copies the recordset onto the sheet, so it has to run before the connection
            ' is closed below. The connection is closed also when Refresh fails.
            Try
                DBSource.Refresh()
            Finally
                oConn.Close()
            End Try
            oConn = Nothing

            ' Any failure from here on jumps to the Catch that deletes the temporary sheet.
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects row 1 from A1 rightwards up to the first blank cell, which covers the
                ' header cells the refresh wrote.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt _
                        :=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:= _
                        False, SearchFormat:=False, ReplaceFormat:=False)
                ' The 57 labels are written by column position, in the same order as the SELECT
                ' list, which replaces whatever header text the refresh left there.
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
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Dim NextRow%
                ' NextRow is one past the used rows. With a header plus one record it is 3, so the
                ' transposed copy goes below the original block without overlapping it.
                NextRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' These two selections grow from A1 down to the last contiguous filled row, then
                ' right to the last contiguous filled column.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & NextRow & "").Select()
                ' The paste transposes the block. For example, a 2 x 57 block (header plus one
                ' record) becomes 57 rows x 2 columns starting at A3, with labels in column A and
                ' values in column B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Deleting from NextRow - 1 down to 1 removes the original rows bottom-up so the
                ' indexes don't shift mid-loop. With NextRow = 3, row 2 is deleted, then row 1,
                ' and the transposed list moves up to start at A1.
                For i = NextRow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next
                Try

                    ' Value cells in rows 1-3, 9, 24, 26, 28, 33-44 and 46-53 are right-aligned.
                    ' End(xlToRight) extends each selection across any further filled value
                    ' columns. Errors here are ignored because the layout is cosmetic.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' A split after column 1 plus FreezePanes keeps the label column visible while
                ' scrolling right.
                Dim xlWindow As Excel.Window = Globals.ThisAddIn.Application.ActiveWindow
                With xlWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Errors from these helpers are ignored, so the date extraction below still
                    ' runs.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' After the transpose, B46 holds the "This Year Begin Date" value. The cell is
                    ' given a date format before it is copied, so the clipboard receives its
                    ' displayed date text.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception
                End Try
                Try
                    ' StartDate1 keeps the clipboard text as copied, while ClipText is reformatted
                    ' below.
                    Dim ClipText As String = Clipboard.GetText()
                    StartDate1 = ClipText
                    Try
                        ' The text is normalised to dd-MM-yyyy. If CDate can't parse it, the
                        ' exception is swallowed and ClipText stays as copied.
                        ClipText = Format(CDate(ClipText), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    ' In dd-MM-yyyy form, the last four characters are the four-digit year.
                    Mon_Year = ClipText.Substring(ClipText.Length - 4)
                    ' CDate on the raw clipboard text can throw. That skips the text-box update
                    ' below, and the outer Catch here swallows the error.
                    Ext_StrDate.Value = CDate(StartDate1)
                    Txt_StartingPeriod1.Text = ClipText
                Catch ex As Exception
                End Try
                ' A1 is selected again, and alerts are suppressed so the sheet deletion below runs
                ' without a confirmation prompt.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The sheet is deleted by name through the active workbook. If that fails, the
                    ' saved object reference is used instead.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch rt As Exception
                ' On a failure after the sheet was created, the progress bar is ended and the
                ' temporary sheet is deleted silently. Errors during that deletion are ignored.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    objTempSheet.delete()
                Catch ex2 As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' The progress bar is ended on the normal path as well as on each failure path.
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' This catches failures outside the formatting block, such as sheet creation,
            ' QueryTable binding or a failed Refresh.
            GlobalVariable1.EndProgressBar()
        Finally
            ' This runs on every exit, including each Exit Sub above, so Excel is never left with
            ' alerts or screen updating switched off.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub

End Class
