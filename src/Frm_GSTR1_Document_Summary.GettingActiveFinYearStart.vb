' Reads the company's settings and period dates over ODBC into a scratch worksheet and uses it to
' set the form's start-date picker. GettingActiveFinYearStart opens an ADODB connection, runs one
' SELECT on StatCompanyOperations, and loads the result into a new sheet through an Excel
' QueryTable. It then relabels the columns and transposes the block so each field becomes a row,
' with labels in column A and values in column B. The value in row 46 (this year's begin date)
' goes through the clipboard into StartDate1 and Dtp_StartDate, after which the scratch sheet is
' deleted. Alerts and screen updating are off for the whole run and are turned back on in the
' outer Finally.
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Data
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_GSTR1_Document_Summary
    Inherits System.Windows.Forms.Form

    Private Sub GettingActiveFinYearStart()
        ' Both settings are set back to True in the outer Finally, whatever they were before the
        ' call, so the caller's own settings are not preserved.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim SSource, STbl As String
            Dim rsSls As Object = Nothing
            Dim ObjConn As Object = Nothing

            ' Field list for the SELECT. Its order matters: the header labels written further down
            ' are placed by column position, and after the transpose field n lands in row n. For
            ' example, $_ThisYearBeg is the 46th field, so it ends up in row 46, the row read for
            ' the start date.
            SSource = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            STbl = "StatCompanyOperations"
            Dim TallyQ As Excel.QueryTable

            Try
                ' ODBC data source names are registered separately for 32-bit and 64-bit
                ' processes, so the pointer size of the running process picks the matching DSN.
                If IntPtr.Size = 4 Then
                    ObjConn = CreateObject("ADODB.Connection")
                    ObjConn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    ObjConn = CreateObject("ADODB.Connection")
                    ObjConn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the connection cannot open, the method leaves early. The outer Finally still
                ' runs, so alerts and screen updating are restored either way.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()

            Catch ex As Exception

            End Try
            ' i is set here but only takes a real value later, as the counter of the row-deletion
            ' loop.
            Dim i As Integer
            i = 1
            Try
                rsSls = CreateObject("ADODB.Recordset")
                ' 3 is the ADO client-side cursor (adUseClient). In the Open call, 1 and 3 are the
                ' keyset cursor type and optimistic locking.
                rsSls.CursorLocation = 3
                rsSls.Open("Select " & SSource & " from  " & STbl & " ", ObjConn, 1, 3)
                Try
                    HttpReplace()

                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' If the query fails, the connection is closed before the early exit, so it is not
                ' left open. Nothing is written to the workbook before this point.
                HttpReplace()
                ObjConn.Close()
                EndProgressBar()
                Exit Sub
            End Try

            Try
                HttpReplace()

            Catch ex As Exception

            End Try
            ' The new sheet becomes the active sheet, and every later ActiveSheet and Selection
            ' call relies on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                ' Renaming fails when a sheet called StartYear already exists. The current
                ' millisecond (0 to 999) is then added as a suffix to make a different name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear" & "_" & Now.Millisecond
            End Try
            ' The sheet reference is kept so this exact sheet can be deleted at the end, even if
            ' the active sheet has changed by then.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' The recordset itself is the QueryTable's data source, and the results land with
            ' their header row starting at A1 of the new sheet.
            TallyQ = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rsSls, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' The form's cDs field is replaced with an empty DataSet. Nothing in this method fills
            ' it.
            cDs = New DataSet
            Try
                ' Refresh copies the recordset rows into the sheet. The Finally closes the
                ' connection whether or not Refresh throws; a throw then reaches the outermost
                ' Catch, which ends the progress bar.
                TallyQ.Refresh()
            Finally
                ObjConn.Close()
                ObjConn = Nothing
            End Try
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Removes any dollar signs left in the header cells from A1 to the last filled
                ' cell on the right, before the labels are rewritten.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart _
                    , SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False _
                    , ReplaceFormat:=False)

                ' Labels are written by position, columns 1 to 57, one for each of the 57 SELECT
                ' fields. Adding or reordering a field in the field list means changing these
                ' lines in step.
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
                ' LastRrrr is the first empty row under the data. For one company the used range
                ' is 2 rows (header plus values), so LastRrrr is 3 and the transposed copy starts
                ' at A3.
                Dim LastRrrr As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Going down from A1 and then right selects the contiguous header-and-values
                ' block.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LastRrrr).Select()

                ' Transpose turns the 2-by-57 block into 57 rows by 2 columns at A3:B59, so each
                ' field becomes a label in column A with its value beside it.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone _
                        , SkipBlanks:=False, Transpose:=True)

                ' Deletes the original rows bottom-up so the shifting rows do not change the index
                ' of any row still to be deleted. With LastRrrr = 3, rows 2 and then 1 go, moving
                ' the transposed block up to start at row 1.
                For i = LastRrrr - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next
                Try
                    ' Right-aligns the value cells by row number, which equals field position:
                    ' rows 1 to 3 are the three dates, 9 the PIN, 24, 26 and 28 the division,
                    ' range and commissionerate codes, 33 to 44 mobile numbers through user
                    ' account ids, and 46 to 53 the year and quarter dates. Each selection is
                    ' stretched to the right with End(xlToRight). Any failure here is ignored, and
                    ' the alignment is cosmetic only.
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
                ' One split column with no split rows, then freezing, keeps the label column A in
                ' view while scrolling right.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try

                    ' Errors from these two calls are swallowed, so the start-date step below
                    ' still runs if they fail.
                    HormoniseColName()
                    HormoniseWorksheetName()


                Catch ex As Exception

                End Try
                Try
                    ' B46 holds the value of field 46, this year's begin date. It is given a
                    ' month-name format and then copied, so the clipboard receives the cell's
                    ' displayed text.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try
                Try
                    ' The date is read as the clipboard's text. StartDate1 gets that raw text, and
                    ' any other clipboard content present at this point would be read instead.
                    Dim strDateFromClipboard As String = Windows.Forms.Clipboard.GetText()
                    StartDate1 = strDateFromClipboard
                    Try
                        strDateFromClipboard = Format(CDate(strDateFromClipboard), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' The picker is set from StartDate1. If the text cannot be turned into a date,
                    ' the error is swallowed and the picker keeps its earlier value.
                    Me.Dtp_StartDate.Value = StartDate1
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' DisplayAlerts is False here so Excel does not ask for confirmation. The
                    ' sheet is first deleted by its (possibly suffixed) name; if that fails, the
                    ' saved object reference is used.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' On success the progress bar is ended here. Each failure path ends it in its own
            ' Catch or early exit.
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        Finally
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try


    End Sub


End Class
