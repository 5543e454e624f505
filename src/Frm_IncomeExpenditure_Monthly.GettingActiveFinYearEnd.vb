' Reads company settings from Tally through an ODBC connection, loads them into a scratch Excel
' worksheet, and uses that sheet to pick out the current financial year's end date for this form.
' GettingActiveFinYearEnd runs in a fixed order: it opens the connection and recordset, adds the
' scratch sheet, and fills it with a query table. It then closes the connection, relabels and
' transposes the data into label/value rows, and copies cell B47 through the clipboard into
' EndDate1, Ext_EndDate and Txt_EndingPeriod1. Finally it deletes the sheet. Excel's DisplayAlerts
' and ScreenUpdating settings, the active sheet and the clipboard are shared state, so later steps
' depend on what earlier steps selected.
Imports Microsoft.Office.Tools.Excel.ControlExtensions
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms

Partial Public Class Frm_IncomeExpenditure_Monthly
    Inherits System.Windows.Forms.Form

#Region "Getting Active Finanacial Year End Date"

    ''' <summary>
    ''' Every exit path, including the early Exit Sub statements, passes through the outer Finally,
    ''' which turns DisplayAlerts and ScreenUpdating back on.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Alerts stay off so that deleting the scratch sheet later does not show a confirmation
        ' prompt. Screen updating stays off so the many Select calls below are not drawn.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' MyCon is declared outside the Try and late-bound as Object so the outer Catch can still
        ' see it and close an open connection.
        Dim MyCon = Nothing
        Try


            Dim cols As String
            Dim fromtbls As String


            ' This is the list of 57 fields, in order. After the transpose below, field n ends up
            ' in row n, so later fixed addresses such as B47 depend on this order.
            cols = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            fromtbls = "StatCompanyOperations"

            Dim qt As QueryTable
            Dim objCmd
            Dim i As Integer


            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. Each case opens the
                ' DSN name used for that bitness.
                If IntPtr.Size = 4 Then
                    MyCon = CreateObject("ADODB.Connection")
                    MyCon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    MyCon = CreateObject("ADODB.Connection")
                    MyCon.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the connection cannot be opened, the method exits quietly with no message.
                ' Finally still restores the Excel settings.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' Every HttpReplace call in this method is wrapped so that its failure is ignored,
                ' except the one in the recordset failure path.
                HttpReplace()
            Catch ex As Exception

            End Try

            i = 1

            Try
                objCmd = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is the ADO client-side cursor. The open flags 1 and 3 request a
                ' keyset cursor with optimistic locking.
                objCmd.CursorLocation = 3
                objCmd.Open("Select " & cols & " from  " & fromtbls & " ", MyCon, 1, 3)
                Try
                    HttpReplace()
                Catch exc As Exception
                End Try
            Catch ex As Exception
                ' A failed query is reported as Tally not being open. The form is then closed and
                ' the connection released before exiting.
                HttpReplace()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Close()
                MyCon.Close()
                Exit Sub
            End Try

            ' The progress bar starts only after the query has succeeded. The failure paths above
            ' still call EndProgressBar.
            STartProgressBar()
            Try
                HttpReplace()
            Catch exc As Exception
            End Try

            ' Sheets.Add makes the new sheet the active one, and every ActiveSheet reference below
            ' relies on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim tempSheetName As String = "EndYear"
            Try
                Globals.ThisAddIn.Application.ActiveSheet.name = tempSheetName
            Catch ex As Exception
                ' A rename throws if the workbook already has a sheet called EndYear. The retry
                ' adds the current millisecond, giving for example EndYear_417. If this second
                ' rename fails, the error goes to the outer Catch.
                tempSheetName = "EndYear" & "_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.name = tempSheetName
            End Try
            Try


                Delimiters()
            Catch ex As Exception
            End Try
            ' The open ADO recordset is passed directly as the query table's source, with its
            ' output anchored at A1 of the new sheet.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objCmd, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet()
            Try
                ' Refresh copies the recordset rows into the sheet. On failure the scratch sheet
                ' is removed and the exception is rethrown to the outer Catch, which closes the
                ' connection.
                qt.Refresh()
            Catch
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tempSheetName).delete
                Throw
            End Try

            ' The data now lives in the sheet, so the recordset and connection can be closed.
            ' Setting MyCon to Nothing stops the outer Catch from closing it a second time.
            objCmd.Close()
            MyCon.Close()
            MyCon = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The selection runs from A1 rightward to the last contiguous non-empty cell of
                ' row 1. Any "$" characters are then removed from those header cells before fixed
                ' labels are written over all 57 of them.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart _
             , SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False _
             , ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Cells(1, 1).Value = "Starting From"
                Globals.ThisAddIn.Application.Cells(1, 2).Value = "Books From"
                Globals.ThisAddIn.Application.Cells(1, 3).Value = "VAT Applicable Date"
                Globals.ThisAddIn.Application.Cells(1, 4).Value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 5).Value = "Company Name"
                Globals.ThisAddIn.Application.Cells(1, 6).Value = "Address"
                Globals.ThisAddIn.Application.Cells(1, 7).Value = "EMail"
                Globals.ThisAddIn.Application.Cells(1, 8).Value = "State Name"
                Globals.ThisAddIn.Application.Cells(1, 9).Value = "PIN"
                Globals.ThisAddIn.Application.Cells(1, 10).Value = "Phone No"
                Globals.ThisAddIn.Application.Cells(1, 11).Value = "Country"
                Globals.ThisAddIn.Application.Cells(1, 12).Value = "VAT Paymentt Period"
                Globals.ThisAddIn.Application.Cells(1, 13).Value = "CST Paymentt Period"
                Globals.ThisAddIn.Application.Cells(1, 14).Value = "Service Tax Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 15).Value = "TDS Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 16).Value = "TCS Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 17).Value = "Provident Fund  Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 18).Value = "Prof. Tax Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 19).Value = "ESI Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 20).Value = "Service Tax Reg. No."
                Globals.ThisAddIn.Application.Cells(1, 21).Value = "Service Tax Assessee Code"
                Globals.ThisAddIn.Application.Cells(1, 22).Value = "Service Tax Entity Type"
                Globals.ThisAddIn.Application.Cells(1, 23).Value = "Service Tax Major Service"
                Globals.ThisAddIn.Application.Cells(1, 24).Value = "Service Tax Division Code"
                Globals.ThisAddIn.Application.Cells(1, 25).Value = "Service Tax Division Name"
                Globals.ThisAddIn.Application.Cells(1, 26).Value = "Service Tax Range Code"
                Globals.ThisAddIn.Application.Cells(1, 27).Value = "Service Tax Range Name"
                Globals.ThisAddIn.Application.Cells(1, 28).Value = "Service Tax Commrt. Code"
                Globals.ThisAddIn.Application.Cells(1, 29).Value = "Service Tax Commrt. Name"
                Globals.ThisAddIn.Application.Cells(1, 30).Value = "Service Tax Premises Code No."
                Globals.ThisAddIn.Application.Cells(1, 31).Value = "VAT Dealer Type"
                Globals.ThisAddIn.Application.Cells(1, 32).Value = "Connect Name"
                Globals.ThisAddIn.Application.Cells(1, 33).Value = "Mobile Numbers"
                Globals.ThisAddIn.Application.Cells(1, 34).Value = "Company Number in Tally"
                Globals.ThisAddIn.Application.Cells(1, 35).Value = "Statutory Version of Tally"
                Globals.ThisAddIn.Application.Cells(1, 36).Value = "VAT Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 37).Value = "CST Paymentt Due Date"
                Globals.ThisAddIn.Application.Cells(1, 38).Value = "ST Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 39).Value = "TDS Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 40).Value = "TCS Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 41).Value = "PF Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 42).Value = "Prof. Tax Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 43).Value = "ESI Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 44).Value = "User Account Ids"
                Globals.ThisAddIn.Application.Cells(1, 45).Value = "DataBase Name in Tally"
                Globals.ThisAddIn.Application.Cells(1, 46).Value = "This Year Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 47).Value = "This Year End Date"
                Globals.ThisAddIn.Application.Cells(1, 48).Value = "Previous Year Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 49).Value = "Previous Year End Date"
                Globals.ThisAddIn.Application.Cells(1, 50).Value = "This Quarter Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 51).Value = "This Quarter End Date"
                Globals.ThisAddIn.Application.Cells(1, 52).Value = "Previous Quarter Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 53).Value = "Previous Quarter End Date"
                Globals.ThisAddIn.Application.Cells(1, 54).Value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 55).Value = "Address1"
                Globals.ThisAddIn.Application.Cells(1, 56).Value = "Address2"
                Globals.ThisAddIn.Application.Cells(1, 57).Value = "Address3"


                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33


                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Dim a As Integer
                ' a is the first empty row below the query output, where the transposed copy goes.
                ' For example, one data row plus the header gives a used range of 2 rows, so a =
                ' 3.
                a = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The copied block grows from A1 down, then right, to the next blank cell each
                ' way. A blank in column A or in the header row would therefore cut the block
                ' short.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & a & "").Select()
                ' With Transpose set to True, the 2 by 57 block A1:BE2 becomes 57 rows by 2
                ' columns at A3:B59. Column A then holds labels and column B holds values.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Deleting rows from a-1 down to 1 removes exactly the original rows. Going
                ' bottom-up means each deletion leaves the rows not yet visited unshifted. In the
                ' example, rows 2 and 1 are deleted and the table moves up to A1:B57.
                For i = a - 1 To 1 Step -1
                    Dim ik As Object

                    ik = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1)
                    ik.Entirerow.delete
                Next


                Try
                    ' After the transpose, row n holds field n. These rows are the start and VAT
                    ' dates (1–3), PIN (9), service tax codes (24, 26, 28), the numbers, versions
                    ' and due dates (33–44), and the year and quarter dates (46–53), which are
                    ' right-aligned. Failures here are ignored.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' A split after column 1 with no row split, followed by FreezePanes, keeps the
                ' label column visible while scrolling right.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' Failures in these two calls are ignored so the end date can still be read
                    ' afterwards.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' B47 holds field 47, the current year end date. Its number format decides the
                    ' text that Copy places on the clipboard, so the value is read in the
                    ' MMM-dd-yyyy layout.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception
                End Try

                Try
                    ' The date is taken as the cell's displayed text from the clipboard, not as a
                    ' cell value. If the copy above failed, this reads whatever the clipboard
                    ' already held.
                    Dim pasted5 As String = Clipboard.GetText
                    EndDate1 = pasted5
                    Try
                        ' CDate parses the month-name text using the current culture, and Format
                        ' rewrites it day-first with a numeric month. If parsing fails, pasted5
                        ' keeps the raw clipboard text.
                        pasted5 = Format(CDate(pasted5), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    ' Ext_EndDate receives the unconverted clipboard text, while the text box
                    ' receives the reformatted dd-MM-yyyy string.
                    Ext_EndDate.Value = EndDate1
                    Txt_EndingPeriod1.Text = pasted5
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The sheet was only scratch space, so it is deleted once the date has been
                    ' read. The result of this method is what was written into the form's
                    ' controls.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tempSheetName).delete
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' If relabelling, transposing or reading fails, the progress bar is ended and the
                ' scratch sheet is removed, ignoring any failure to delete it.
                EndProgressBar()
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tempSheetName).delete
                Catch exDel As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try

            EndProgressBar()

        Catch ex As Exception
            ' An ADO State of 0 means closed, so only a connection that is still open is closed
            ' here.
            If MyCon IsNot Nothing AndAlso MyCon.State <> 0 Then MyCon.Close()
            EndProgressBar()
        Finally
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub


#End Region

End Class
