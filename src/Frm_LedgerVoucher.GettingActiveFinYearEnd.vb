' Reads the active company's current financial-year end date from Tally over ODBC and puts it in
' Txt_EndingPeriod, using a temporary Excel sheet as its working area. GettingActiveFinYearEnd
' opens an ADO connection through a DSN chosen by process bitness and queries the
' StatCompanyOperations report for 57 company fields. It loads the recordset into a new sheet
' through a QueryTable, relabels the header row and transposes the block so each field becomes a
' row. It then copies cell B47 through the clipboard into the text box and deletes the sheet.
' Excel alerts and screen updating are switched off at the start and turned back on before the
' method returns, on success and on each handled failure.
Imports System
Imports System.Data
Imports Microsoft.Office.Interop
Imports Scripting
Imports System.Drawing
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports Microsoft.Office.Core
Imports Microsoft

Imports System.Data.Odbc
Imports WINCER_PF
Imports Microsoft.Office.Interop.Excel
Imports System.Xml.Schema
Imports System.Runtime.Serialization.Formatters.Binary
Imports WINCER_GRD
Imports System.Linq
Imports WINCER_Tab.CustomTabControl
Imports System.Management
Imports System.Drawing.Color
Imports System.Drawing.Imaging
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports Mixpanel
Imports System.Net.Http
Imports Newtonsoft.Json
Imports System.Web
Imports WINCER_PDF
Imports Microsoft.Office.Interop.Word
Partial Public Class Frm_LedgerVoucher
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Errors are handled inside the method rather than passed to the caller. A failed connection
    ''' returns silently, while a failed query shows a message and closes this form.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Alerts are off so the sheet deletions further down run without Excel's confirmation
        ' prompt. Screen updating is off so building the temporary sheet is not drawn step by
        ' step.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try

            Dim testFinal As String = Nothing
            Dim rptName As String = Nothing
            ' The field order must match the positional header writes further down, because column
            ' k of the result is given the k-th label. The end date this method reads is the 47th
            ' field, $_ThisYearEnd, which is why cell B47 is copied after the transpose.
            testFinal = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number]," & _
                "$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period]," & _
                "$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No]," & _
                "$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code]," & _
                "$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code]," & _
                "$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type]," & _
                "$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally]," & _
                "$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date]," & _
                "$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date]," & _
                "$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date]," & _
                "$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date]," & _
                "$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            ' The Tally report is queried like a table, giving the statement "Select <fields> from
            ' StatCompanyOperations".
            rptName = "StatCompanyOperations"
            STartProgressBar()

            Dim localConnection As Object = Nothing
            Dim objRecordset As Object = Nothing
            Dim qt As Microsoft.Office.Interop.Excel.QueryTable
            Dim counterForFilter As Integer
            Dim icount As Integer


            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN that matches
            ' the host's bitness is opened.
            If IntPtr.Size = 4 Then
                Try

                    localConnection = CreateObject("ADODB.Connection")
                    localConnection.Open("DSN=TallyODBC_9000;")
                Catch ex As System.Exception
                    ' A connection failure returns quietly, with no message, after ending the
                    ' progress bar and restoring Excel's settings.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

            ElseIf IntPtr.Size = 8 Then
                Try


                    localConnection = CreateObject("ADODB.Connection")
                    localConnection.Open("DSN=TallyODBC64_9000;")
                Catch ex As System.Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try
            End If

            Try
                ' Failures from HttpReplace are ignored and do not stop the query.
                HttpReplace()
            Catch ex As Exception
            End Try

            counterForFilter = 1
            Try


                objRecordset = CreateObject("ADODB.Recordset")

                ' 3 is adUseClient, so the recordset uses a client-side cursor. In the Open call,
                ' 1 and 3 are adOpenKeyset and adLockOptimistic.
                objRecordset.CursorLocation = 3
                objRecordset.Open("Select " & testFinal & " from  " & rptName & " ", localConnection, 1, 3)


            Catch ex As Exception
                ' A failure here is treated as Tally not running with a company selected. The user
                ' is told, the connection is closed if it was created, and the form itself closes.
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                If localConnection IsNot Nothing Then localConnection.Close()
                Me.Close()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' Sheets.Add makes the new sheet active. Everything below works through ActiveSheet
            ' and Selection, so no other sheet may be activated before this sheet is deleted.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim endYearSheetName As String = "EndYear"
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = endYearSheetName
            Catch ex As Exception
                ' Renaming fails when a sheet named EndYear already exists. The fallback appends
                ' the current millisecond (0 to 999), for example EndYear_437. The chosen name is
                ' kept in endYearSheetName so the same sheet can be deleted later.
                endYearSheetName = "EndYear_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = endYearSheetName
            End Try
            Try
                ' Errors from Delimiters are ignored, so the load goes ahead either way.
                Delimiters()
            Catch ex As Exception

            End Try

            Try
                ' The open recordset is bound as the QueryTable's connection, and Refresh writes
                ' the header row and data rows starting at A1 of the new sheet.
                qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRecordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet

                qt.Refresh()
            Catch
                ' If the load fails, the temporary sheet is deleted with alerts off and the
                ' exception is rethrown. The outermost Catch then ends the progress bar and
                ' restores both Excel settings.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(endYearSheetName).delete()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Throw
            Finally
                ' This runs on both success and failure. Once Refresh has written the data into
                ' cells, the recordset and connection are no longer read.
                objRecordset.Close()
                localConnection.Close()
            End Try
            localConnection = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selects row 1 from A1 to the last contiguous filled cell on the right and strips
                ' any "$" left in the field names.
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                      SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                      ReplaceFormat:=False)
                ' Headers are written by position, so cell (1, k) labels the k-th query field.
                ' Adding or reordering fields in the query needs the same change here, or labels
                ' and values drift apart.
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
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Dim LastRowNumber As Integer
                ' This is the first empty row under the loaded block, so the transposed copy does
                ' not overlap its source. With a header row and one data row, LastRowNumber is 3.
                LastRowNumber = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Extends the selection down column A and then to the right, covering the
                ' contiguous block of headers and values.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LastRowNumber & "").Select()
                ' The transposed paste turns each field into a row, with its label in column A and
                ' its values from column B onward.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, _
                    Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:= _
                    False, Transpose:=True)
                ' Rows are deleted bottom-up so each deletion does not shift the rows still to be
                ' removed. Example: a 2 x 57 block pasted at A3 fills A3:B59. Deleting rows 2 and
                ' 1 moves it to A1:B57, so field k sits in row k.
                For icount = LastRowNumber - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(icount, 1).Entirerow.delete()
                Next
                Try
                    ' Right-aligns the value cells of rows holding dates, codes and numbers. These
                    ' are rows 1-3 (opening dates), row 9 (PIN), rows 24, 26 and 28 (division,
                    ' range and Commrt codes), rows 33-44 (mobile numbers through user account
                    ' ids) and rows 46-53 (year and quarter dates). A formatting error here is
                    ' ignored.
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

                ' Freezes column A so the field labels stay visible while scrolling across the
                ' values.
                Globals.ThisAddIn.Application.ActiveWindow.SplitColumn = 1
                Globals.ThisAddIn.Application.ActiveWindow.SplitRow = 0
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Errors from these two calls are swallowed so the end date is still read
                    ' afterwards.
                    HormoniseColName()
                    HormoniseWorksheetName()

                Catch ex As Exception
                End Try
                Try
                    ' After the transpose, B47 holds the 47th field, this year's end date. It is
                    ' taken through Excel's copy rather than the cell value, so the text box
                    ' receives the cell's displayed text.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception
                End Try
                Try
                    Dim txt As String = Clipboard.GetText()
                    ' Text copied from Excel ends with a line break, which is trimmed here. If the
                    ' clipboard read fails, the text box keeps its previous value.
                    Txt_EndingPeriod.Text = txt.TrimEnd(ControlChars.Cr, ControlChars.Lf)
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The temporary sheet is removed once the value is captured, so on success the
                    ' workbook ends up with no extra sheet. Alerts are off to skip the delete
                    ' confirmation.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(endYearSheetName).delete()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' An error while shaping the sheet still removes the temporary sheet.
                EndProgressBar()
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(endYearSheetName).delete()
                Catch
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            ' Reached after normal completion and after the shaping Catch, so screen updating is
            ' restored on both paths.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True

        Catch ex As Exception
            ' Catches the rethrown QueryTable failure and any other unhandled error. In the
            ' QueryTable case the sheet has already been deleted, and the error is not shown to
            ' the user.
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub
End Class
