' Reads company and period settings from Tally over ODBC and uses the current financial year's end
' date to set the form's end-date picker. The query result goes onto a new scratch worksheet
' through a QueryTable. It is then relabelled and transposed, so each field sits on its own row
' with its value in column B. The value at row 47 is copied to the clipboard as text and assigned
' to the end-date picker, and the scratch sheet is then deleted. Excel alerts and screen updating
' are off throughout, and the outer Finally turns both back on.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Ribbon
Imports WINCER_GRD
Imports WINCER_Tab.CustomTabControl
Imports System.Security.Cryptography
Imports System.Windows.Forms.AxHost
Imports itextsharp.text
Imports itextsharp.text.pdf
Imports System.Data.OleDb
Imports Microsoft.Win32.TaskScheduler
Imports WINCER_PF

Partial Public Class Frm_PurchaseRegisters_AllOrders

    '************** Function for getting active financial year end date *************

    Private Sub GettingActiveFinYearEnd()

        ' Both settings stay off until the outer Finally restores them; that Finally also runs
        ' after the early Exit Sub in the connection handler.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim CN As Object = Nothing
        Dim Rs As Object = Nothing
        Try
            Dim SQLstring As String = Nothing
            Dim SQLstringTitle As String = Nothing

            ' The order of these fields fixes the column order on the sheet. The header labels
            ' written later and the row numbers used after transposing (B47 for the year end, the
            ' right-aligned rows) all depend on it, so inserting a field here shifts every one of
            ' them.
            SQLstring = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

            ' The table queried on the Tally ODBC source; only the fields listed above are
            ' selected from it.
            SQLstringTitle = "StatCompanyOperations"

            Dim CNStr As QueryTable
            Dim i As Integer

            Try
                ' An ODBC DSN must match the bitness of the Excel process, so the pointer size
                ' picks the 32-bit (4 bytes) or 64-bit (8 bytes) data source name.
                If IntPtr.Size = 4 Then
                    CN = CreateObject("ADODB.Connection")
                    CN.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    CN = CreateObject("ADODB.Connection")
                    CN.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception
                ' If the connection fails, the form stays open and no message is shown. Screen
                ' updating and alerts are restored before leaving.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' i is set here but is reused later only as the row counter of the delete loop.
            i = 1
            Try
                Rs = CreateObject("ADODB.Recordset")
                ' ADO constants: 3 is a client-side cursor, and in Open 1 is a keyset cursor and 3
                ' is optimistic locking; the recordset is later handed to an Excel QueryTable.
                Rs.CursorLocation = 3 'Client-Side Cursor
                Rs.Open("Select " & SQLstring & " from  " & SQLstringTitle & " ", CN, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failed query is reported to the user as Tally not being open, even though the
                ' connection itself succeeded. The form is closed and the outer Finally closes the
                ' connection.
                HttpReplace()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End Try
            ' The progress bar starts only once the query has succeeded, so the two earlier
            ' failure paths never show it.
            STartProgressBar()
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet active, and every later ActiveSheet call in this
            ' method relies on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                ' Renaming fails if a sheet called EndYear already exists, so a suffix of the
                ' current millisecond (0 to 999) is added to make the name unique.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear" & "_" & Now.Millisecond
            End Try
            ' The sheet object is kept so it can be deleted at the end even if the active sheet or
            ' its name changes in between.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' The QueryTable writes the recordset onto the new sheet starting at A1; the sheet is
            ' looked up again by the active sheet's index.
            CNStr = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' The shared dataset is replaced with an empty one before the data is refreshed.
            GlobalVariable1.cDs = New DataSet()
            ' Refresh writes the field names into row 1 and the returned rows below it, one column
            ' per selected field.
            CNStr.Refresh()
            ' On the normal path the connection is closed after Refresh, once the data is on the sheet.
            CN.Close()
            CN = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                ' Only the header row, from A1 to the last filled cell on its right, is searched,
                ' and any "$" is removed from the field names.
                Globals.ThisAddIn.Application.Selection.replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' These labels overwrite the headers in the same order as the SELECT list, 57
                ' columns in all; for example, column 47 becomes "This Year End Date".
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
                ' Cosmetic formatting of the used range before the transpose: tab colour, column
                ' widths, top and left alignment, and a bold header row.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' lastrow is the first empty row below the data; for a single returned row the
                ' used range has 2 rows, so lastrow is 3.
                Dim lastrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The selection grows down column A and then to the right, so it takes in the
                ' whole block of headers and values, provided column A and row 1 have no gaps.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lastrow & "").Select()
                ' Pasting with Transpose below the original block turns each column into a row:
                ' the labels end up in column A and each returned record in the next column.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False,
     Transpose:=True)
                ' Rows are deleted from the bottom up so that each deletion does not shift the
                ' rows still to be removed. With lastrow 3, rows 2 and 1 go, and the block pasted
                ' at A3:B59 moves up to A1:B57.
                For i = lastrow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next i
                Try
                    ' The rows right-aligned here are the transposed date, PIN, code and number
                    ' fields (rows 1 to 3, 9, 24, 26, 28, 33 to 44 and 46 to 53). Each range is
                    ' extended to the right to cover every returned record, and any failure only
                    ' skips the remaining alignments.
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
                ' Splitting after column 1 and freezing keeps the field labels in view while
                ' scrolling across the value columns.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' The results of these two helpers are not used here; failures in either are
                    ' ignored so that the end date can still be read.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As System.Exception
                End Try
                Try
                    ' After the transpose, B47 holds "This Year End Date". Giving it a text date
                    ' format means the clipboard text copied next is in MMM-dd-yyyy form.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.copy()
                Catch ex As Exception
                End Try
                Try
                    ' The clipboard text is what Excel put there from the copy of B47. If that
                    ' copy failed, this holds whatever text was already on the clipboard.
                    Dim Masterstring As String = System.Windows.Forms.Clipboard.GetText
                    EndDate1 = Masterstring
                    Try
                        ' The reformatted string is kept only in Masterstring, and a value that
                        ' cannot be parsed as a date is left unchanged.
                        Masterstring = Format(CDate(Masterstring), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    ' The picker takes the value from EndDate1. If this assignment throws, the
                    ' error is swallowed and the picker keeps its previous date.
                    Me.Dtp_EndDate.Value = EndDate1
                Catch ex As Exception
                End Try
                ' Selecting A1 before the delete leaves the selection in a known place.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' DisplayAlerts is off so that Excel does not ask for confirmation before deleting.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).Delete()
                Catch ex As Exception
                    ' If the lookup by name fails, the sheet is deleted through the reference kept
                    ' when it was created.
                    objTempSheet.Delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' Any failure during relabelling or transposing stops the formatting, removes the
                ' scratch sheet and turns alerts back on. The date picker is not updated on this
                ' path.
                EndProgressBar()
                Try
                    objTempSheet.Delete()
                Catch ex1 As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' The progress bar is closed once, after either the success path or the inner failure
            ' path.
            EndProgressBar()
        Catch ex As Exception
            ' Errors not caught by an inner handler end up here and only close the progress bar;
            ' the Finally below still cleans up.
            EndProgressBar()
        Finally
            Try
                ' The recordset and connection are closed separately, each in its own Try, so a
                ' failure closing one (for example, one already closed) does not stop the other or
                ' the restoring of the Excel settings.
                If Rs IsNot Nothing Then Rs.Close()
            Catch ex As Exception
            End Try
            Try
                If CN IsNot Nothing Then CN.Close()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub

End Class
