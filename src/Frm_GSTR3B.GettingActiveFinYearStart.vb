' Pulls the company settings record from an ODBC data source into a temporary Excel worksheet,
' reshapes it into a label/value list, and uses one value to set the form's start-date picker.
' Control runs in a fixed order: open an ADO connection, open a recordset, drop it into a new
' sheet through a QueryTable, relabel and transpose the block, read the This Year Begin Date
' through the clipboard, then delete the sheet. State touched outside the method is cDs,
' StartDate1, Dtp_StartDate and the Excel application's DisplayAlerts and ScreenUpdating flags.
' Each failure stage ends the progress bar and leaves early, removing the sheet if it was already
' added.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_GSTR3B
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing; its output lies in StartDate1, Dtp_StartDate and
    ''' cDs. It needs Globals.ThisAddIn.Application to have an active workbook, because the staging
    ''' sheet is added there.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Alerts are off so the later sheet deletion does not prompt, and screen updating is off
        ' so the staging sheet is built out of view; the outer Finally turns both back on.
        With Globals.ThisAddIn.Application
            .DisplayAlerts = False
            .screenupdating = False
        End With
        Try
            Dim vQuery As String = Nothing
            Dim vTbl As String = Nothing
            ' Field list in the source's $-prefixed form. The bracketed aliases end up
            ' overwritten, because row 1 is relabelled by position below, so the order of these 57
            ' fields must match the order of the Cells(1, n) labels.
            vQuery = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            vTbl = "StatCompanyOperations"

            Dim qts As Excel.QueryTable
            Dim oConn As Object = Nothing
            Dim oRs As Object = Nothing
            Dim iCounter As Integer

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching
                ' the host's bitness is chosen; an ODBC driver can only be loaded into a process
                ' of the same bitness.
                If IntPtr.Size = 4 Then
                    oConn = CreateObject("ADODB.Connection")
                    oConn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    oConn = CreateObject("ADODB.Connection")
                    oConn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Without a connection there is no data, so the method leaves before any sheet is
                ' created.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Failures of HttpReplace are ignored here and at each later call, so it never
                ' stops the import.
                HttpReplace()
            Catch ex As Exception
            End Try
            iCounter = 1
            Try
                oRs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, so the whole result is fetched into a client-side cursor; the
                ' 1 and 3 passed to Open are adOpenKeyset and adLockOptimistic.
                oRs.CursorLocation = 3
                ' Builds a statement of the form "Select $StartingFrom as [Starting From], ...
                ' from StatCompanyOperations".
                oRs.Open("Select " & vQuery & " from  " & vTbl & " ", oConn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' The recordset failed but the connection is open, so it is closed before leaving;
                ' no sheet exists yet.
                oConn.Close()
                HttpReplace()
                EndProgressBar()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            Dim vNewSheet As Object = Nothing
            Dim vSheetName As String = "StartYear"
            Try
                ' Sheets.Add makes the new sheet active, which is why the following code works
                ' through ActiveSheet; vNewSheet keeps a reference so a failure can delete it.
                vNewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                ' A workbook cannot hold two sheets with the same name, so a leftover "StartYear"
                ' sheet makes the rename throw. The fallback adds the current millisecond, e.g.
                ' "StartYear_417", and a second clash goes to the handler below, which deletes the
                ' new sheet.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = vSheetName
                Catch
                    vSheetName = "StartYear_" & Now.Millisecond
                    Globals.ThisAddIn.Application.ActiveSheet.Name = vSheetName
                End Try
                Try
                    ' Delimiters runs before the QueryTable fills the sheet, and any error from it
                    ' is ignored.
                    Delimiters()
                Catch
                End Try
                ' A QueryTable whose Connection is an open ADO recordset writes the field names
                ' into row 1 and each record into the rows below, starting at A1.
                qts = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                ' cDs is replaced with an empty DataSet whenever the import gets this far.
                cDs = New DataSet
                ' Refresh copies the recordset into the sheet; the recordset and connection can
                ' only be closed after this, since the QueryTable reads from them.
                qts.Refresh()
                oRs.Close()
                oConn.Close()
                oConn = Nothing
            Catch ex As Exception
                ' oConn is set to Nothing right after a successful close, so this check closes the
                ' connection only when it is still open, for example when oRs.Close failed.
                If oConn IsNot Nothing Then oConn.Close()
                If vNewSheet IsNot Nothing Then vNewSheet.Delete()
                EndProgressBar()
                Exit Sub
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Cells and Selection on the Application act on the active sheet, the new one; the
                ' row from A1 to its last filled cell on the right is selected as the header row.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                ' Strips any leftover $ from the header text, so a header written as $Name would
                ' become Name.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:= _
                    XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                    ReplaceFormat:=False)
                ' Row 1 is then overwritten by position, so label n must describe field n of
                ' vQuery. Adding, removing or reordering a field needs the matching change here
                ' and in the row numbers used for right alignment and for B46 further down.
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
                ' Tab colour, column widths, top-left alignment and a bold header are applied
                ' before the block is transposed.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Dim vRws As Integer
                ' One past the last used row. With the header and one record, UsedRange has 2
                ' rows, so vRws is 3 and the transposed copy lands below the original block
                ' without overlapping it.
                vRws = (Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count) + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' Extends the selection from A1 down to the last record and then right to the last
                ' column, covering the header and every record.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & vRws & "").Select
                ' Transpose turns the 57 columns into 57 rows starting at column A of row vRws:
                ' column A holds the labels and column B onwards holds the values of each record.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:= _
                        XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:= _
                        False, Transpose:=True)
                ' Deletes the original block row by row from vRws - 1 up to 1. With vRws = 3, rows
                ' 2 and 1 go and the transposed block moves up to start at row 1, so label n now
                ' sits in row n.
                For iCounter = vRws - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(iCounter, 1).Entirerow.delete
                Next iCounter
                Try
                    ' Right-aligns value cells by row of the transposed layout: rows 1-3 run from
                    ' Starting From to VAT Applicable Date, row 9 is PIN, rows 24, 26 and 28 are
                    ' the Service Tax Division, Range and Commrt. codes, rows 33-44 run from
                    ' Mobile Numbers to User Account Ids, and rows 46-53 hold the year and quarter
                    ' dates. An error only skips the remaining alignment steps.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' SplitColumn 1 with SplitRow 0, followed by FreezePanes, keeps column A, the
                ' labels, in view while scrolling across the values.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' Both calls act on the reshaped active sheet. A failure in the first skips
                    ' the second, and neither stops the import.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' After the transpose, B46 holds the This Year Begin Date value. The format is
                    ' set before copying so that the text placed on the clipboard has a
                    ' month-name, day, year layout.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception
                End Try
                Try
                    Dim STRText As String
                    ' The clipboard text is the B46 value in the format set above, and StartDate1
                    ' keeps it as text.
                    STRText = Clipboard.GetText()
                    StartDate1 = STRText
                    Try
                        STRText = Microsoft.VisualBasic.Format(CDate(STRText), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    ' CDate parses that text. If the clipboard holds no date, this throws and the
                    ' picker keeps its previous value.
                    Dtp_StartDate.Value = CDate(StartDate1)
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                ' The sheet was only a staging area. Alerts are off so Excel deletes it without
                ' asking, and it is looked up by vSheetName so a sheet renamed with the
                ' millisecond suffix is found too.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(vSheetName).delete
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' A failure while reshaping removes the staging sheet, and the inner Try ignores a
                ' failure of the delete itself.
                Try
                    vNewSheet.Delete()
                Catch
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' Reached after success and after the reshaping failure above, so the progress bar is
            ' ended on each path through this method.
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        Finally
            ' Restores both application flags on every path, including the early Exit Sub returns,
            ' which still pass through Finally.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub

End Class
