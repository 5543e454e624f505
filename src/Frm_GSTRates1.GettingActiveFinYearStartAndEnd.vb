' Pulls the company settings record from an ODBC data source into Excel and uses it to set the
' form's financial-year start and end date pickers. Each of the two methods opens its own ADO
' connection, chosen by the bitness of the Excel process, and runs a 57-field query. It loads the
' rows into a scratch sheet through a QueryTable, relabels the headers, and transposes the block
' so that field n lands in row n. It then copies one date cell through the clipboard into the
' picker and deletes the scratch sheet. Both methods work on whatever sheet is active, and both
' overwrite the user's clipboard. Excel's DisplayAlerts and ScreenUpdating flags are switched off
' for the whole run and restored in Finally.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Drawing2D
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.IO.Directory
Imports System.Threading.Thread
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO.Packaging
Imports System.Web
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Web.HttpUtility
Imports System.Xml.Serialization

Partial Public Class Frm_GSTRates1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets Dtp_StartDate from cell B46 of the transposed import, which holds This Year Begin Date.
    ''' If the connection or the query fails, it returns without showing any message.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()

        ' Alerts stay off so that deleting or renaming the scratch sheet never prompts the user.
        ' Screen updating stays off so the long select/copy/paste sequence does not redraw. The
        ' Finally block turns both back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim FldDetailsVB As String = Nothing
            Dim Table1 As String = Nothing

            ' The order of this select list matters. The header labels written later, the
            ' right-aligned row ranges and the B46 read all assume that field n of this list ends
            ' up in row n after the transpose. Adding, removing or reordering a field means moving
            ' those row addresses as well.
            FldDetailsVB = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            Table1 = "StatCompanyOperations"
            Dim qT1 As Microsoft.Office.Interop.Excel.QueryTable
            Dim Cn1 As Object = Nothing
            Dim Rs1 As Object = Nothing
            Dim k As Integer
            Try
                ' IntPtr.Size reports the bitness of the hosting Excel process, not of the
                ' machine. A 32-bit process can only load a 32-bit ODBC driver, so the DSN has to
                ' match the process. If neither branch runs, Cn1 stays Nothing and the recordset
                ' open below fails.
                If System.IntPtr.Size = 4 Then 'FOR 32Bit PC
                    Cn1 = CreateObject("ADODB.Connection")
                    Cn1.Open("DSN=TallyODBC_9000;")
                ElseIf System.IntPtr.Size = 8 Then 'For 64 bit PC
                    Cn1 = CreateObject("ADODB.Connection")
                    Cn1.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' Any exception from HttpReplace is swallowed here and at each later call, so it can
            ' never stop the import.
            Try
                HttpReplace()

            Catch ex As Exception

            End Try
            ' k is later reused as the row index of the deletion loop, which overwrites this
            ' value.
            k = 1

            Try
                ' These are ADO constants: CursorLocation 3 is a client-side cursor, and the Open
                ' arguments 1 and 3 are a keyset cursor and optimistic locking.
                Rs1 = CreateObject("ADODB.Recordset")
                Rs1.CursorLocation = 3
                ' The query text is built by plain concatenation of the field list and the table
                ' name. Nothing from the user goes into it.
                Rs1.Open("Select " & FldDetailsVB & " from  " & Table1 & " ", Cn1, 1, 3)

                Try
                    HttpReplace()

                Catch ex As Exception

                End Try
            Catch Exx As Exception
                HttpReplace()
                EndProgressBar()

                Exit Sub
            End Try

            Try
                HttpReplace()

            Catch ex As Exception
            End Try
            ' The added sheet becomes the active sheet. Everything below addresses ActiveSheet,
            ' Selection and ActiveWindow, so nothing may activate another sheet before the scratch
            ' sheet is deleted.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear" & "_" & Now.Millisecond
            End Try
            ' This reference is kept so the scratch sheet can still be deleted at the end, by name
            ' or directly as an object.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                Delimiters()

            Catch ex As Exception

            End Try

            ' The open recordset itself is passed as the QueryTable connection. Refresh writes the
            ' field names into row 1 and one row per record below, starting at A1.
            ' Worksheets(ActiveSheet.Index) resolves to the sheet just added.
            qT1 = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs1, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' cDs is replaced by an empty DataSet before the refresh. Nothing else in this method
            ' reads it.
            cDs = New DataSet()
            qT1.Refresh()
            ' The connection is closed right after Refresh, because the data is already on the
            ' sheet and nothing later reads from the source.
            Cn1.Close()
            Cn1 = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                ' From A1, End(xlToRight) extends the selection to the last contiguous header
                ' cell. As a result, the "$" prefix of unaliased fields such as $Name is stripped
                ' only in row 1.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' The 57 labels are written by position, and column n must stay in step with field
                ' n of FldDetailsVB. After the transpose these labels become the row captions in
                ' column A.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Starting From" : Globals.ThisAddIn.Application.Cells(1, 2).value = "Books From" : Globals.ThisAddIn.Application.Cells(1, 3).value = "VAT Applicable Date" : Globals.ThisAddIn.Application.Cells(1, 4).value = "Name" : Globals.ThisAddIn.Application.Cells(1, 5).value = "Company Name" : Globals.ThisAddIn.Application.Cells(1, 6).value = "Address" : Globals.ThisAddIn.Application.Cells(1, 7).value = "EMail" : Globals.ThisAddIn.Application.Cells(1, 8).value = "State Name" : Globals.ThisAddIn.Application.Cells(1, 9).value = "PIN" : Globals.ThisAddIn.Application.Cells(1, 10).value = "Phone No" : Globals.ThisAddIn.Application.Cells(1, 11).value = "Country" : Globals.ThisAddIn.Application.Cells(1, 12).value = "VAT Paymentt Period" : Globals.ThisAddIn.Application.Cells(1, 13).value = "CST Paymentt Period" : Globals.ThisAddIn.Application.Cells(1, 14).value = "Service Tax Payment Period" : Globals.ThisAddIn.Application.Cells(1, 15).value = "TDS Payment Period" : Globals.ThisAddIn.Application.Cells(1, 16).value = "TCS Payment Period" : Globals.ThisAddIn.Application.Cells(1, 17).value = "Provident Fund  Payment Period" : Globals.ThisAddIn.Application.Cells(1, 18).value = "Prof. Tax Payment Period" : Globals.ThisAddIn.Application.Cells(1, 19).value = "ESI Payment Period" : Globals.ThisAddIn.Application.Cells(1, 20).value = "Service Tax Reg. No." : Globals.ThisAddIn.Application.Cells(1, 21).value = "Service Tax Assessee Code" : Globals.ThisAddIn.Application.Cells(1, 22).value = "Service Tax Entity Type" : Globals.ThisAddIn.Application.Cells(1, 23).value = "Service Tax Major Service" : Globals.ThisAddIn.Application.Cells(1, 24).value = "Service Tax Division Code" : Globals.ThisAddIn.Application.Cells(1, 25).value = "Service Tax Division Name" : Globals.ThisAddIn.Application.Cells(1, 26).value = "Service Tax Range Code" : Globals.ThisAddIn.Application.Cells(1, 27).value = "Service Tax Range Name" : Globals.ThisAddIn.Application.Cells(1, 28).value = "Service Tax Commrt. Code" : Globals.ThisAddIn.Application.Cells(1, 29).value = "Service Tax Commrt. Name" : Globals.ThisAddIn.Application.Cells(1, 30).value = "Service Tax Premises Code No." : Globals.ThisAddIn.Application.Cells(1, 31).value = "VAT Dealer Type" : Globals.ThisAddIn.Application.Cells(1, 32).value = "Connect Name" : Globals.ThisAddIn.Application.Cells(1, 33).value = "Mobile Numbers" : Globals.ThisAddIn.Application.Cells(1, 34).value = "Company Number in Tally" : Globals.ThisAddIn.Application.Cells(1, 35).value = "Statutory Version of Tally" : Globals.ThisAddIn.Application.Cells(1, 36).value = "VAT Payment Due Date" : Globals.ThisAddIn.Application.Cells(1, 37).value = "CST Paymentt Due Date" : Globals.ThisAddIn.Application.Cells(1, 38).value = "ST Payment Due Date" : Globals.ThisAddIn.Application.Cells(1, 39).value = "TDS Payment Due Date" : Globals.ThisAddIn.Application.Cells(1, 40).value = "TCS Payment Due Date" : Globals.ThisAddIn.Application.Cells(1, 41).value = "PF Payment Due Date" : Globals.ThisAddIn.Application.Cells(1, 42).value = "Prof. Tax Payment Due Date" : Globals.ThisAddIn.Application.Cells(1, 43).value = "ESI Payment Due Date" : Globals.ThisAddIn.Application.Cells(1, 44).value = "User Account Ids" : Globals.ThisAddIn.Application.Cells(1, 45).value = "DataBase Name in Tally" : Globals.ThisAddIn.Application.Cells(1, 46).value = "This Year Begin Date" : Globals.ThisAddIn.Application.Cells(1, 47).value = "This Year End Date" : Globals.ThisAddIn.Application.Cells(1, 48).value = "Previous Year Begin Date" : Globals.ThisAddIn.Application.Cells(1, 49).value = "Previous Year End Date" : Globals.ThisAddIn.Application.Cells(1, 50).value = "This Quarter Begin Date" : Globals.ThisAddIn.Application.Cells(1, 51).value = "This Quarter End Date" : Globals.ThisAddIn.Application.Cells(1, 52).value = "Previous Quarter Begin Date" : Globals.ThisAddIn.Application.Cells(1, 53).value = "Previous Quarter End Date" : Globals.ThisAddIn.Application.Cells(1, 54).value = "Name" : Globals.ThisAddIn.Application.Cells(1, 55).value = "Address1" : Globals.ThisAddIn.Application.Cells(1, 56).value = "Address2" : Globals.ThisAddIn.Application.Cells(1, 57).value = "Address3"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' This gives the first empty row below the imported block. Example: a header plus
                ' one company record fills 2 rows, so i = 3 and the transposed copy starts at A3.
                Dim i As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1


                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' These two extensions select from A1 down to the last record row, then right to
                ' the last header column. With one record this is A1:BE2, which is 2 rows by 57
                ' columns.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & i & "").Select()
                ' Transpose turns that 2 by 57 block into 57 rows by 2 columns at A3:B59. Column A
                ' then holds the labels and column B the values, with one further column for each
                ' extra record.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' The original rows are deleted from i-1 up to row 1. Working bottom-up keeps the
                ' indices of the rows still to be deleted valid. In the example, row 2 and then
                ' row 1 go, which moves the transposed block up to A1:B57.
                For k = i - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(k, 1).Entirerow.delete()
                Next


                Try
                    ' Value cells are right-aligned in the rows that, by field order, hold dates
                    ' and codes. These are rows 1-3 (opening and VAT dates), 9 (PIN), 24, 26 and
                    ' 28 (tax office codes), 33-44 (mobile numbers through user account ids) and
                    ' 46-53 (year and quarter dates). Any formatting error is ignored.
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

                Catch EX As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' SplitColumn 1 with SplitRow 0 freezes only column A, so the field labels stay
                ' visible while scrolling across the value columns.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True


                ' Columns are autofitted a second time because the transpose moved the long labels
                ' into column A.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Exceptions from these calls are ignored. If HormoniseColName throws,
                ' HormoniseWorksheetName does not run.
                Try
                    HormoniseColName()

                    HormoniseWorksheetName()
                Catch ex1 As Exception
                End Try

                Try
                    ' After the transpose, B46 holds This Year Begin Date. The month-name number
                    ' format makes the copied text spell out the month, so the day and the month
                    ' cannot be confused when CDate parses it.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    ' Copying a cell puts its displayed text on the Windows clipboard, which is
                    ' how the formatted date is read back below. This replaces whatever the user
                    ' had on the clipboard.
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try


                Try
                    Dim CopiedText1 As String


                    CopiedText1 = Clipboard.GetText()
                    ' StartDate1 keeps the raw text copied from the cell, and that text is what
                    ' the picker is set from.
                    StartDate1 = CopiedText1
                    Try
                        CopiedText1 = Format(CDate(CopiedText1), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' CDate parses with the current culture. If the clipboard holds no text, the
                    ' text does not parse, or the date falls outside the picker's MinDate/MaxDate,
                    ' the exception is swallowed and Dtp_StartDate keeps its previous value.
                    Dtp_StartDate.Value = CDate(StartDate1)

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                ' With alerts off, Delete removes the sheet without Excel's confirmation prompt,
                ' which the user could otherwise cancel.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The sheet is deleted by name first. If that lookup fails, the saved object
                    ' reference is deleted instead.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True


            Catch Exx As Exception
                ' Errors raised while reshaping the sheet land here. The progress bar is also
                ' ended again just after this block, and alerts are switched back on.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch Ex1 As Exception
            ' This handler catches failures outside the inner block: the sheet add, a repeated
            ' rename clash, the QueryTable refresh and the connection close.
            EndProgressBar()
        Finally
            ' Finally runs on every exit path, including each Exit Sub inside the Try blocks, so
            ' Excel always gets alerts and screen updating back.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same steps as GettingActiveFinYearStart but reads cell B47 (This Year End Date)
    ''' into Dtp_EndDate. It starts the progress bar only after the query succeeds. On a failed
    ''' query it tells the user and closes the form rather than returning silently.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try

            Dim StrQuery As String = Nothing
            Dim StrSheetName As String = Nothing
            ' This field list matches FldDetailsVB field for field. The B47 read and the aligned
            ' row ranges depend on this exact order.
            StrQuery = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            StrSheetName = "StatCompanyOperations"
            Dim mQ As QueryTable
            Dim connSrc As Object = Nothing
            Dim CommandExcel As Object = Nothing
            Dim i As Integer
            Try
                ' The DSN is chosen by process bitness in the same way as in the start-date
                ' method: 4 bytes means a 32-bit process.
                If IntPtr.Size = 4 Then
                    connSrc = CreateObject("ADODB.Connection")
                    connSrc.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    connSrc = CreateObject("ADODB.Connection")
                    connSrc.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A connection failure returns silently, without the message used for a query
                ' failure. The Finally block still restores the Excel flags.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' i is overwritten later by the row-deletion loop.
            i = 1
            Try
                CommandExcel = CreateObject("ADODB.Recordset")
                CommandExcel.CursorLocation = 3
                ' These ADO arguments match the start-date method: a client-side cursor, a keyset
                ' cursor and optimistic locking.
                CommandExcel.Open("Select " & StrQuery & " from  " & StrSheetName & " ", connSrc, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                HttpReplace()
                EndProgressBar()
                ' This message is shown only when the recordset query fails, not when the
                ' connection open fails.
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' The form is closed before Exit Sub. The Finally block still runs afterwards and
                ' switches Excel's alerts and screen updating back on.
                Me.Close()
                Exit Sub
            End Try
            ' The progress bar starts only once the query has succeeded. The earlier failure paths
            ' call EndProgressBar all the same.
            STartProgressBar()

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' The added sheet becomes active, and every step below depends on it staying the
            ' active sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                ' If a sheet named EndYear already exists, a millisecond suffix is added. A second
                ' clash goes to the outermost handler.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear" & "_" & Now.Millisecond
            End Try
            ' This reference is kept so the scratch sheet can be deleted at the end, with or
            ' without its name.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' The recordset is used as the QueryTable source, and Refresh writes the headers plus
            ' one row per record from A1.
            mQ = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=CommandExcel, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' GlobalVariable1.cDs is reset to an empty DataSet. Nothing in this method reads it
            ' afterwards.
            GlobalVariable1.cDs = New DataSet
            mQ.Refresh()
            connSrc.Close()
            connSrc = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                ' Only the header row is selected, so the "$" prefix of unaliased field names is
                ' stripped there and nowhere else.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Labels are written by column position and must stay aligned with field n of
                ' StrQuery. They become the column A captions after the transpose.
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
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' This is the first empty row below the data. With a header and one record, counti
                ' is 3.
                Dim counti As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & counti & "").Select
                ' The 2 by 57 block is transposed into 57 rows starting at column A of row counti.
                ' Each field becomes a row, with labels in column A and values from column B on.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' The original rows are deleted bottom-up so that the remaining indices stay
                ' valid. This moves the transposed block up so field n sits in row n.
                For i = counti - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next
                Try
                    ' The same date, PIN, code and period rows as in the start-date method are
                    ' right-aligned. Any error is ignored.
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
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' SplitColumn 1 with SplitRow 0 freezes column A only. The window reference is
                ' released before FreezePanes is applied.
                Dim XLW33 As Microsoft.Office.Interop.Excel.Window = Globals.ThisAddIn.Application.ActiveWindow
                XLW33.SplitColumn = 1
                XLW33.SplitRow = 0
                XLW33 = Nothing
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                ' Columns are autofitted again because the labels now sit in column A.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' Exceptions from these calls are ignored. HormoniseWorksheetName is skipped
                    ' if HormoniseColName throws.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try
                    ' After the transpose, B47 holds This Year End Date, which is field 47 of
                    ' StrQuery. The month-name format keeps the copied text clear about which part
                    ' is the month.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    ' Copy puts the displayed text on the clipboard, replacing its previous
                    ' contents. That text is read back just below.
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception
                End Try

                Try
                    Dim ad As String = Clipboard.GetText
                    ' EndDate1 keeps the raw text copied from the cell.
                    EndDate1 = ad
                    Try
                        ad = Format(CDate(ad), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' Any error converting EndDate1 or assigning it to the picker, such as empty
                    ' clipboard text or a date outside MinDate/MaxDate, is swallowed. In that case
                    ' Dtp_EndDate keeps its previous value.
                    Dtp_EndDate.Value = (EndDate1)
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                ' Alerts are off so that Delete does not prompt, letting the scratch sheet be
                ' removed unattended.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The sheet is deleted by name first, with the saved object reference used as
                    ' the fallback.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).Delete
                Catch ex As Exception
                    objTempSheet.Delete
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' Failures while reshaping the sheet end the progress bar and switch alerts back
                ' on. EndProgressBar is then called again after this block.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch ex As Exception
            ' This catches failures in the sheet add, a repeated rename clash, the refresh and the
            ' connection close.
            EndProgressBar()
        Finally
            ' These flags are restored on every exit path, including the Exit Sub taken after
            ' Me.Close.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub
End Class
