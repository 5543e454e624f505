' Reads one company record from an ODBC data source into a temporary worksheet, picks out the
' current year's end date and shows it on the form. An ADO recordset over many company fields
' fills the sheet through a QueryTable. The header row is relabelled and the block is transposed,
' so column A holds labels and column B holds values. The year-end value, which lands in B47, is
' formatted, copied and read back from the clipboard into EndDate1 and Txt_EndingPeriod, and then
' the sheet is deleted. Excel alerts and screen updating stay off during the run, and the exit
' paths turn them back on.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Net.NetworkAccess

Imports Excel = Microsoft.Office.Interop.Excel
Imports Scripting


Partial Public Class Frm_LedgerVoucherNew
    Inherits Form

    ''' <summary>
    ''' The field order in sFields1, the 57 header labels written below and the fixed row numbers
    ''' used after the transpose must stay in step. Adding, removing or reordering a field shifts
    ''' each later label and row, including the B47 row that is read as the year end.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Alerts stay off so that the sheet deletions at the end happen without a confirmation
        ' prompt, and screen updating stays off so the user does not see the intermediate sheet.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Dim oConn As Object = Nothing
        Try
            Dim sFields1 As String = Nothing
            Dim sFrom1 As String = Nothing

            ' Each field's position in this list is the column it occupies after Refresh. After
            ' the transpose, that position is also the row it occupies. For example, $_ThisYearEnd
            ' is the 47th field, so its value ends up in B47.
            sFields1 = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            sFrom1 = "StatCompanyOperations"

            GlobalVariable1.STartProgressBar()
            Dim objmypivottable As Excel.QueryTable
            Dim oRs As Object = Nothing
            Dim iCtr As Integer
            Dim qExcel As Object

            ' The process bitness decides which DSN is opened: a pointer size of 4 means a 32-bit
            ' process and 8 means 64-bit. Any other size opens nothing, and oConn stays Nothing.
            If IntPtr.Size = 4 Then
                Try
                    oConn = CreateObject("ADODB.Connection")
                    oConn.Open("DSN=TallyODBC_9000;")
                Catch ex As Exception
                    ' A connection failure tells the user and returns.
                    GlobalVariable1.EndProgressBar()
                    ' On this early exit the settings turned off at the start are restored here,
                    ' because Exit Sub skips the restore at the end of the method.
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

            ElseIf IntPtr.Size = 8 Then
                Try
                    oConn = CreateObject("ADODB.Connection")
                    oConn.Open("DSN=TallyODBC64_9000;")

                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

            End If

            ' HttpReplace is called several times at fixed points in the sequence, and any
            ' exception it raises is ignored so the import continues.
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            iCtr = 1

            Try
                oRs = CreateObject("ADODB.Recordset")
                ' The ADO constants are 3 = adUseClient for the cursor location, then 1 =
                ' adOpenKeyset and 3 = adLockOptimistic in Open. A client-side cursor loads the
                ' rows locally so the QueryTable can read them.
                oRs.CursorLocation = 3

                ' The text after Select is the fixed field list, so nothing from the user goes
                ' into this query.
                oRs.Open("Select " & sFields1 & " from  " & sFrom1 & " ", oConn, 1, 3)

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' When the query fails, the connection is closed and the progress bar ended, and
                ' then the form itself is closed. Without a result the form has nothing to show.
                oConn.Close()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Me.Close()
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            'endYear
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Sheet names in a workbook must be unique, so the rename throws if a sheet named
                ' "EndYear" already exists. In that case the fallback appends the current
                ' millisecond, for example "EndYear_417".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear_" & Now.Millisecond
            End Try
            ' The reference to the new sheet is kept so it can be deleted on failure and at the
            ' end, even after it stops being the active sheet.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            ' ActiveSheet.index is used to look up the same new sheet through Worksheets. The
            ' QueryTable takes the open recordset as its connection and writes the header row plus
            ' data starting at A1.
            qExcel = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            With qExcel
                ' The shared DataSet is replaced with a new empty one before the refresh.
                GlobalVariable1.cDs = New DataSet()
                objmypivottable = qExcel
                ' The recordset and connection are closed only after Refresh, because Refresh
                ' reads from the open recordset. A failed Refresh removes the sheet.
                Try
                    objmypivottable.Refresh()
                Catch
                    objTempSheet.delete()
                    Throw
                Finally
                    oRs.Close()
                    oConn.Close()
                End Try
            End With

            ' The connection was already closed in the Finally block, so only the reference is
            ' cleared here.
            oConn = Nothing
            Try
                ' Everything from here to the end of this Try is layout work. If any step throws,
                ' the handler below deletes the temporary sheet, so a half-built sheet is not left
                ' behind.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' The header row is selected from A1 to its last contiguous cell, and any "$" is
                ' stripped from the field names.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' The header labels are then overwritten one by one in the same order as sFields1.
                ' Column n of row 1 names field n, and after the transpose it becomes the label in
                ' A(n).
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

                ' The tab colour, column widths, alignment and a bold header row are set before
                ' the transpose. These formats travel with the xlPasteAll paste below.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Dim icounter As Integer
                ' icounter is the first empty row below the data. With a header plus one record
                ' the used range is 2 rows, so icounter is 3.
                icounter = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' The selection grows down from A1 and then right, which covers the whole
                ' header-plus-data block, and that block is copied.
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & icounter & "").Select()
                ' The block is pasted transposed below the original. In the 2-row example, 57
                ' columns by 2 rows become 57 rows by 2 columns at A3:B59, with labels in column A
                ' and values in column B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' The original rows are deleted from the bottom up, from icounter - 1 down to 1.
                ' Each deletion then leaves the rows still to be deleted in place. In the example,
                ' rows 2 and then 1 go, so the transposed block moves up to A1:B57.
                For iCtr = icounter - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(iCtr, 1).Entirerow.delete()

                Next

                Try

                    ' Value cells are right-aligned by row number, and each row is the field at
                    ' that position in sFields1. Rows 1–3 are the start, books and VAT dates, and
                    ' rows 46–53 are the year and quarter dates. A failure here only skips the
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

                ' The split at column 1 and the frozen panes keep the label column A visible while
                ' the user scrolls sideways.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Failures in these two helpers are ignored, so the date is still read from
                    ' B47 afterwards.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' B47 is "This Year End Date", the 47th field. Giving it a fixed date format
                    ' makes the text copied to the clipboard a predictable date string rather than
                    ' a raw serial number.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try
                Try
                    ' The clipboard text is the cell as displayed. Its unconverted form goes into
                    ' EndDate1 first.
                    Dim retrivedText As String = Clipboard.GetText()
                    EndDate1 = retrivedText
                    Try
                        ' If CDate accepts the text, it is shown as day-month-year. For example, a
                        ' cell shown as Mar-31-2024 becomes 31-03-2024. If CDate rejects it, the
                        ' raw clipboard text is shown unchanged.
                        retrivedText = Strings.Format(CDate(retrivedText), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    Txt_EndingPeriod.Text = retrivedText
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' Alerts are turned off again right before the deletion, because Excel would
                ' otherwise ask the user to confirm deleting a sheet that holds data.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The sheet is deleted first through a name lookup. If that throws, the kept
                    ' object reference is used instead. The sheet only served to extract the date,
                    ' so it does not remain in the workbook.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' A failure anywhere in the layout steps still removes the temporary sheet.
                GlobalVariable1.EndProgressBar()
                Try
                    objTempSheet.delete()
                Catch
                End Try
                ' This handler turns alerts back on itself, because the temporary sheet has just
                ' been deleted with them off.
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            ' This outer handler also catches a failed Refresh, which the inner block rethrows
            ' after deleting the sheet. The connection is already closed in that case, so the
            ' error from closing it again is swallowed.
            GlobalVariable1.EndProgressBar()
            Try
                oConn.Close()
            Catch
            End Try
        End Try
        ' Both settings are restored here on every path that reaches the end of the method,
        ' whether it succeeded or went through a handler above.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub
End Class
