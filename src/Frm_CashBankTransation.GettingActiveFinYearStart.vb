' Reads company settings through an ODBC data source into a temporary Excel worksheet, then uses
' the sheet to find the active financial-year start date and fill this form's start-date fields.
' The steps run in order: ADO connection and recordset, a QueryTable refresh into a new sheet,
' relabelling and transposing the result into a field/value list, and reading one cell back
' through the clipboard. The sheet is deleted at the end, so only the form fields and the
' StartDate1, Mon_Year and MonEndYear members keep the result. Every Excel step works on the
' active sheet and the current selection, so nothing may change which sheet is active while the
' method runs.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Win32
Partial Public Class Frm_CashBankTransation
    Inherits Form

    Private Sub GettingActiveFinYearStart()
        ' Alerts and screen redraw are turned off for the whole run; the early exits and the end
        ' of the method turn screen updating back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim cols, TableName As String

            ' The order of these fields sets the column order of the query result, so the header
            ' labels written below and the row numbers used after the transpose both depend on
            ' this list staying in the same order with the same count.
            cols = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            TableName = "StatCompanyOperations"

            GlobalVariable1.STartProgressBar()

            Dim qt As Microsoft.Office.Interop.Excel.QueryTable
            Dim Constr As Object = Nothing
            Dim oRs As Object = Nothing

            Dim iRow As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the data source
                ' name is picked to match the process bitness.
                If IntPtr.Size = 4 Then
                    Constr = CreateObject("ADODB.Connection")
                    Constr.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    Constr = CreateObject("ADODB.Connection")
                    Constr.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the connection cannot be opened, the method stops quietly, with no sheet
                ' created and no form fields changed.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True

                Exit Sub
            End Try
            Try
                ' Failures here and in the other GlobalVariable1 helper calls wrapped in empty
                ' Catch blocks are ignored, so they never stop the import.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            iRow = 1

            Try
                oRs = CreateObject("ADODB.Recordset")
                ' A client-side cursor (value 3) loads the rows locally. The Open arguments 1 and
                ' 3 are the ADO keyset cursor and optimistic lock values.
                oRs.CursorLocation = 3 'adUseClient

                oRs.Open("Select " & cols & " from  " & TableName & " ", Constr, 1, 3)

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                ' If the query fails, only the connection is open at this point, so it is closed
                ' before the method leaves without adding a sheet.
                If Constr IsNot Nothing Then Constr.Close()
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True

                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            ' Sheets.Add makes the new sheet the active one, and every later ActiveSheet reference
            ' relies on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                ' Renaming fails if a sheet called StartYear already exists, so the current
                ' millisecond is appended to get a different name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear" & "_" & Now.Millisecond
            End Try
            ' A reference to the temporary sheet is kept so it can still be deleted at the end,
            ' even if it is no longer the active sheet by then.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            ' The QueryTable is bound directly to the open recordset and writes its header row and
            ' data starting at A1 of the new sheet.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            ' cDs is given a new, empty DataSet here and is not used again in this method.
            cDs = New DataSet

            Try
                ' If Refresh throws, the Finally block still closes the recordset and connection,
                ' and the outer Catch ends the progress bar.
                qt.Refresh()
            Finally
                ' The recordset and connection are closed only after Refresh, because the
                ' QueryTable reads from the open recordset.
                oRs.Close()
                Constr.Close()
                Constr = Nothing
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                With Globals.ThisAddIn.Application.ActiveSheet
                    ' The header row is selected from A1 to its last filled cell on the right, so
                    ' the replace below only touches the field names.
                    .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlToRight)).Select()

                    With Globals.ThisAddIn.Application.Selection
                        ' Any dollar signs left in the header cells are removed. These headers are
                        ' then overwritten with fixed labels.
                        .Replace(What:="$", Replacement:="", LookAt:=excel.XlLookAt.xlPart, _
                                    SearchOrder:=excel.XlSearchOrder.xlByRows, MatchCase:=False, _
                                 SearchFormat:=False, ReplaceFormat:=False)


                        ' The labels are written by column position, 1 to 57, so each one must
                        ' match the field at the same position in cols.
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

                        Globals.ThisAddIn.Application.ActiveSheet.columns().autofit()


                        ' Everything in the used range is aligned top-left first. Selected value
                        ' rows are right-aligned later, after the transpose.
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = excel.XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = excel.XlHAlign.xlHAlignLeft


                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True


                        ' iRow1 is the first empty row below the query result. For a header row
                        ' plus one data row it is 3, and that is where the transposed copy is
                        ' pasted.
                        Dim iRow1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        With Globals.ThisAddIn.Application.ActiveSheet
                            ' The selection grows down from A1 and then right, covering the whole
                            ' header and data block before it is copied.
                            .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlDown)).Select()
                            .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlToRight)).Select()

                            Globals.ThisAddIn.Application.Selection.Copy()

                            .Range("A" & CStr(iRow1)).Select()

                            ' Pasting with Transpose turns each column into a row. Column 46 (This
                            ' Year Begin Date) becomes row 46, with its label in column A and its
                            ' value in column B.
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=excel.XlPasteType.xlPasteAll, Operation:=excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                            ' The original rows are deleted from the bottom up, so rows not yet
                            ' deleted keep their numbers. With iRow1 = 3, rows 2 and 1 are removed
                            ' and the transposed block moves up to start at A1.
                            For iRow = iRow1 - 1 To 1 Step -1
                                .Cells(iRow, 1).Entirerow.delete()
                            Next iRow
                        End With

                        Try


                            ' Row numbers now equal the original field positions. For example,
                            ' B1:B3 are the three date fields, B9 is PIN and B46:B53 are the year
                            ' and quarter dates. Their values, and anything filled to the right of
                            ' them, are right-aligned. Any failure in this block only skips the
                            ' remaining alignment.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlToRight)).Select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlToRight)).Select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlToRight)).Select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlToRight)).Select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlToRight)).Select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight


                            Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlToRight)).Select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlToRight)).Select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight
                        Catch ex As Exception

                        End Try


                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        With Globals.ThisAddIn.Application.ActiveWindow
                            ' A split after column 1 with no row split, once frozen, keeps the
                            ' field-label column visible while scrolling right.
                            .SplitColumn = 1
                            .SplitRow = 0
                        End With
                        Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                    End With
                End With
                Globals.ThisAddIn.Application.ActiveSheet.columns().autofit()
                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' B46 holds the This Year Begin Date value after the transpose. The cell is
                    ' formatted as month-day-year and then copied, so the clipboard gets its
                    ' displayed text.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception
                End Try
                Try
                    Dim str As String
                    ' The clipboard text is stored unchanged in StartDate1, and the date pickers
                    ' below are set from that stored text.
                    str = Clipboard.GetText
                    StartDate1 = str
                    Try
                        ' If the text cannot be parsed as a date, str keeps the clipboard text as
                        ' it is and the steps below work on that.
                        str = Format(CDate(str), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    ' In dd-MM-yyyy form the last four characters are the year, and MonEndYear is
                    ' one more than that year. If the text is shorter than four characters or not
                    ' numeric, the Catch below skips every remaining form update.
                    Mon_Year = str.Substring(str.Length - 4)
                    MonEndYear = CDbl(Mon_Year) + 1
                    ' The same formatted start date is written to all three starting-period text
                    ' boxes and all three date pickers, so these six controls always show the same
                    ' value.
                    Txt_StartingPeriod.Text = str
                    Txt_StartingPeriod_CT.Text = str
                    Txt_StartingPeriod_BT.Text = str
                    Dtp_StartDate.Value = CDate(StartDate1)
                    Dtp_StartDate_CT.Value = CDate(StartDate1)
                    Dtp_StartDate_BT.Value = CDate(StartDate1)
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' DisplayAlerts is False so Excel does not ask to confirm the delete. If the
                    ' lookup by name fails, the sheet is deleted through the stored object
                    ' instead.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True


            Catch ex As Exception
                ' A failure anywhere in the formatting and read-back steps ends the progress bar
                ' and turns alerts back on. Execution then continues to the end-of-method cleanup.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            GlobalVariable1.EndProgressBar()


        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        End Try
        ' ScreenUpdating is turned back on for every path that reaches the end of the method. The
        ' two early exits turn it back on themselves.
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

End Class
