' Reads one company-settings query from an ODBC data source into a temporary Excel sheet, reshapes
' it, and copies the current financial year end date into this form's end-date fields. The routine
' opens an ADO connection and recordset, then binds the recordset to a QueryTable on a new sheet.
' It relabels the 57 columns, transposes them so each field becomes a row, and reads the year-end
' cell back through the clipboard. The sheet is deleted afterwards, so the form controls and
' EndDate1 are the only lasting output. Excel alerts and screen updating are switched off for the
' whole run and restored on every exit path.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Runtime
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Math
Imports System.Management
Imports System.Net.NetworkInformation
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports System.Web
Imports Newtonsoft.Json.Linq
Partial Public Class Frm_InOutFlow_Monthly_Report1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing: its results are EndDate1, Ext_EndDate and
    ''' Txt_EndingPeriod1. Along the way it adds a worksheet, which it deletes again, overwrites the
    ''' clipboard, and may close the form.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Both settings stay off until the outer Finally turns them back on. That Finally also
        ' runs on the early Exit Sub paths below.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim FromList, WhereList As String
            Dim cn As Object = Nothing
            Dim rs As Object = Nothing
            Dim qt As Excel.QueryTable
            Dim e As Integer
            FromList = Nothing
            WhereList = Nothing
            ' The order of these 57 fields fixes the column order of the query result. Both the
            ' header labels written by position further down and the row numbers used after the
            ' transpose (B9, B24, B47 and others) depend on this order. Adding, removing or
            ' reordering a field shifts all of them.
            FromList = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            ' Despite its name, this holds the table that follows "from" in the SQL. No WHERE
            ' clause is built, so every row of the table is returned.
            WhereList = "StatCompanyOperations"
            Try
                ' An IntPtr size of 4 means a 32-bit process and 8 means a 64-bit one, and each
                ' uses its own DSN. If neither branch runs, cn stays Nothing and the later Open
                ' fails into the error path. If Open throws here, the routine hides the progress
                ' bar and leaves without any message.
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' This starting value is not read. e is reused as the row counter of the deletion loop
            ' further down.
            e = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is the ADO client-side cursor location, so the recordset is fetched to the
                ' client. In the Open call, 1 and 3 are the ADO keyset cursor type and optimistic
                ' lock type.
                rs.CursorLocation = 3
                rs.Open("Select " & FromList & " from  " & WhereList & " ", cn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' A failing query is treated as the data source not being open. The user is told,
                ' the connection is closed, and the whole form is closed, not just this routine.
                HttpReplace()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                cn.Close()
                cn = Nothing
                Close()
                Exit Sub
            End Try
            STartProgressBar()

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' The new sheet becomes the active sheet. Every later ActiveSheet, Cells and Selection
            ' call relies on it staying active.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim TempSheetName As String = "EndYear"
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = TempSheetName
            Catch ex As Exception
                ' Excel refuses a sheet name that already exists in the workbook. In that case the
                ' name gets the current millisecond (0 to 999) as a suffix, and TempSheetName
                ' keeps the name actually used so the sheet can be deleted later.
                TempSheetName = "EndYear" & "_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = TempSheetName
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' The QueryTable is anchored at A1 of the new sheet and fed by the open recordset.
            ' Refresh writes the field names in row 1 and one row per record beneath.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            Try
                qt.Refresh()
            Finally
                ' The connection is closed whether or not Refresh succeeded. A Refresh error still
                ' propagates to the Catch below, which removes the sheet.
                cn.Close()
                cn = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' A1 extended to the right selects the header row only. Removing every "$" there
                ' strips the prefix that the field names carry.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Labels are assigned by column number. Column n must stay the nth field of
                ' FromList. For example, column 47 is $_ThisYearEnd, and that is the cell read
                ' back at B47 after the transpose.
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
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' UsedRange starts at A1 on this fresh sheet, so this is the first empty row below
                ' the data. Example: a header plus one company row uses 2 rows, giving RowCount 3.
                Dim RowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' Going down from A1 and then right selects the whole contiguous result block,
                ' header included.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & RowCount & "").Select()
                ' Pasting with Transpose turns each of the 57 columns into a row below the
                ' original block. Column A then holds the labels, and columns B onward hold one
                ' company's values each.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Rows are deleted from the bottom up, from RowCount - 1 to 1, so the transposed
                ' block moves up to start at row 1. Example: with RowCount 3, rows 2 and 1 are
                ' deleted, and the label from column n ends up in row n.
                For e = RowCount - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(e, 1).Entirerow.delete()
                Next
                Try
                    ' After the transpose, the row number equals the field's position. Rows 1 to 3
                    ' are the three opening dates, row 9 is the PIN, and rows 24, 26 and 28 are
                    ' the division, range and commrt codes. Each value range is extended right so
                    ' that every company column is right-aligned.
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

                    ' Rows 33 to 44 run from Mobile Numbers to User Account Ids. Rows 46 to 53
                    ' below are the year and quarter begin and end dates.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Splitting after column 1 with no split row freezes the label column only, so the
                ' labels stay in view while scrolling across companies.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' B47 is This Year End Date for the first company column. It is given a fixed
                    ' display format before copying, so that the clipboard text below follows that
                    ' format.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception
                End Try
                Try
                    Dim ClipBoardTextEndDate As String
                    ' The clipboard holds the copied cell's displayed text, in MMM-dd-yyyy form.
                    ' EndDate1 keeps this text as it is.
                    ClipBoardTextEndDate = Windows.Forms.Clipboard.GetText
                    EndDate1 = ClipBoardTextEndDate
                    Try
                        ' If CDate cannot parse the text, the Catch leaves the clipboard text
                        ' unchanged. Txt_EndingPeriod1 then shows it without reformatting.
                        ClipBoardTextEndDate = Format(CDate(ClipBoardTextEndDate), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    ' Ext_EndDate receives the MMM-dd-yyyy text, while the text box receives the
                    ' dd-MM-yyyy form.
                    Ext_EndDate.Value = EndDate1
                    Txt_EndingPeriod1.Text = ClipBoardTextEndDate
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The sheet was only a staging area, so it is deleted once the date has been
                    ' read. With alerts off, Excel skips its delete confirmation. If deletion
                    ' fails, the sheet is left behind without any error.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TempSheetName).delete()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' Any failure while laying out the sheet lands here. The temporary sheet is then
                ' removed from the workbook.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' If the failure came after the sheet was already deleted, looking the sheet up by
                ' name throws. That error is swallowed here.
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TempSheetName).delete()
                Catch ex2 As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            ' This is the normal-path end of the progress bar started after the recordset opened.
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        Finally
            ' Runs on every exit path, including the early Exit Sub returns and swallowed errors.
            ' Alerts and screen updating always come back on.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

End Class
