' Reads company settings from an ODBC data source through late-bound ADO, loads them onto a
' scratch worksheet with an Excel QueryTable, and uses that sheet to set the form's start-date
' picker. GettingActiveFinYearStart opens a connection whose DSN matches the process bitness and
' selects a fixed list of 57 aliased fields from one table. It then refreshes a QueryTable bound
' to that recordset into A1 of a newly added sheet. The header row is relabelled and the block is
' transposed, so labels sit in column A and values in column B; B46 is then passed through the
' clipboard into Dtp_StartDate. The scratch sheet is deleted at the end, and the Finally block
' restores DisplayAlerts and ScreenUpdating, which were turned off at the start.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports System.Management
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.Application
Imports Microsoft.Office.Interop.Excel.XlVAlign
Imports Microsoft.Office.Interop.Excel.XlHAlign
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports System.Linq
Imports Newtonsoft.Json
Imports System.Net.Http
Imports Microsoft.Win32.TaskScheduler


Partial Public Class Frm_BankSummary
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Does its work through side effects instead of a return value: it adds and later deletes a
    ''' worksheet in the active workbook, overwrites the clipboard, and sets Dtp_StartDate and
    ''' StartDate1. Most failures are caught and either swallowed or turned into an early exit that
    ''' calls EndProgressBar, so a caller cannot tell whether the picker was updated.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Alerts and screen updating stay off for the whole run so that sheet insertion, pasting
        ' and deletion neither flicker nor prompt; the Finally block turns both back on on every
        ' path.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Both COM objects are declared as Object outside the Try so the Finally block can see
        ' them, and every ADO call on them is late-bound.
        Dim _Connection As Object = Nothing
        Dim _RecordSet As Object = Nothing
        Try

            Dim _StatCompanyOperationsContent As String = Nothing
            Dim _StatCompanyOperationsName As String = Nothing
            ' Column order in the result follows this list, and the header labels written later
            ' and the fixed cell addresses B46 and B1:B53 depend on it; inserting or reordering a
            ' field shifts all of them.
            _StatCompanyOperationsContent = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            _StatCompanyOperationsName = "StatCompanyOperations"

            Dim _QueryTble As Microsoft.Office.Interop.Excel.QueryTable

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen is
                ' the one whose ODBC driver matches the bitness of the host Excel process.
                If IntPtr.Size = 4 Then
                    _Connection = CreateObject("ADODB.Connection")
                    _Connection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    _Connection = CreateObject("ADODB.Connection")
                    _Connection.Open("DSN=TallyODBC64_9000;")

                End If
            Catch ex As Exception
                ' Exit Sub inside the Try still runs the outer Finally, which closes whatever was
                ' opened and restores ScreenUpdating.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' Any exception from HttpReplace is discarded here and in the later wrapped calls, so
            ' the import carries on regardless.
            Try
                HttpReplace()
            Catch
            End Try

            ' _k has no use before the transpose step, where it becomes the loop counter for
            ' deleting rows.
            Dim _k As Integer = 1

            Try
                _RecordSet = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is ADO's client-side cursor, so the whole result is fetched
                ' into the recordset that the QueryTable later reads.
                _RecordSet.CursorLocation = (3)

                ' The ADO arguments 1 and 3 request a keyset cursor with optimistic locking. The
                ' SQL is built by plain concatenation of the field list and the table name.
                _RecordSet.Open("Select " & _StatCompanyOperationsContent & " from  " & _StatCompanyOperationsName & " ", _Connection, 1, 3)
                Try
                    HttpReplace()
                Catch
                End Try
            Catch ex As Exception
                ' This HttpReplace call is not wrapped, so an exception from it reaches the outer
                ' Catch, which also calls EndProgressBar.
                HttpReplace()
                EndProgressBar()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch
            End Try

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming throws if a sheet called StartYear already exists; the fallback appends
                ' the current millisecond (0 to 999), giving for example StartYear_417.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond
            End Try
            ' A direct reference is kept so the sheet can still be deleted at the end even if the
            ' name lookup fails.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                Delimiters()
            Catch
            End Try

            ' The QueryTable writes the recordset into A1 of the sheet just added, and it is only
            ' populated when Refresh is called below.
            _QueryTble = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=_RecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet
            _QueryTble.Refresh()
            ' The connection is closed once Refresh has written the rows to the sheet, and it is
            ' set to Nothing so the Finally block skips it on the normal path.
            _Connection.Close()
            _Connection = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Starting at A1, the selection is extended right across the contiguous header row
                ' and every "$" is removed from it. The explicit labels written next overwrite all
                ' 57 headers anyway.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Labels are assigned by column number and must stay in step with the field order
                ' of the SELECT. Column 46 must be This Year Begin Date because its value is read
                ' from B46 after the transpose.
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
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                ' Bolding row 1 before the copy means PasteAll carries the bold format over, so
                ' after the transpose the labels in column A are the bold ones.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' _LastRowNo is the first empty row below the data, where the transposed copy is
                ' pasted. With a header and one data row, the used range has 2 rows, so _LastRowNo
                ' is 3.
                Dim _LastRowNo As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").select
                ' The copy range runs down column A and right along row 1 from A1 through
                ' contiguous cells, so a blank in A2 or in the header row would shorten the block
                ' that gets copied.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & _LastRowNo).select
                ' With Transpose, the 57-column header row becomes column A and each data row
                ' becomes a further column. In the one-row example, labels fill A3:A59 and values
                ' fill B3:B59.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Rows are deleted from _LastRowNo - 1 up to row 1, bottom first, so each deletion
                ' leaves the rows still to be deleted in place. In the example, row 2 and then row
                ' 1 go, which moves the transposed block up to start at A1.
                For _k = _LastRowNo - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(_k, 1).Entirerow.delete
                Next

                Try
                    ' After the transpose, row n holds field n. These ranges right-align the
                    ' values of the three opening dates (rows 1 to 3), PIN (9), the service-tax
                    ' code rows 24, 26 and 28, rows 33 to 44, and the year and quarter dates (46
                    ' to 53). Each range also reaches across any further company columns through
                    ' End(xlToRight).
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try


                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                'freeze the top rows 
                'Cannot call FreezePanes by using the Range object when multiple ranges are selected.
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' SplitColumn 1 with SplitRow 0 freezes column A, so the labels stay visible
                    ' while the value columns scroll.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' Errors from either helper are swallowed, and the date read below does not
                    ' depend on them succeeding.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' B46 holds the This Year Begin Date value. It is formatted as MMM-dd-yyyy
                    ' before copying, so the clipboard receives the value as displayed in that
                    ' format.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception

                End Try
                Try
                    ' GetText returns the copied cell's text. If CDate cannot parse StartDate1,
                    ' the exception is swallowed and Dtp_StartDate keeps its previous value.
                    Dim _Copy As String = System.Windows.Forms.Clipboard.GetText()
                    StartDate1 = _Copy
                    Try

                        _Copy = Strings.Format(CDate(_Copy), "dd-MM-yyyy")

                    Catch ex As Exception

                    End Try
                    Dtp_StartDate.Value = CDate(StartDate1)

                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The sheet is only scratch space for reading the date, so it is removed with
                    ' alerts off to avoid the confirmation prompt. If the lookup by name fails,
                    ' the reference kept earlier is used instead.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()

        Catch ex As Exception

            EndProgressBar()

        Finally
            ' State 0 is ADO's closed state, so only objects left open are closed. On the normal
            ' path the connection is already Nothing and only the recordset is closed here.
            If _RecordSet IsNot Nothing AndAlso _RecordSet.State <> 0 Then _RecordSet.Close()
            If _Connection IsNot Nothing AndAlso _Connection.State <> 0 Then _Connection.Close()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub


End Class
