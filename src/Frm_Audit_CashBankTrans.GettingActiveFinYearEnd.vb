' Reads one company record from an ODBC data source, lays it out on a temporary worksheet as a
' list of field names and values, and takes the current financial year's end date from it. The
' single method opens the connection and queries a fixed field list. It pulls the recordset onto a
' new sheet through a QueryTable, rewrites the headers, transposes the block and reads the
' year-end cell back through the clipboard. It fills EndDate1, Mon_YearEnd and Txt_EndingPeriod1,
' then deletes the sheet. Excel alerts and screen updating are off for the run and restored in the
' Finally block.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Imports System.Data.OleDb
Imports Newtonsoft.Json.JsonConvert
Imports System.Data.SqlClient


Imports Newtonsoft.Json
Imports VB = Microsoft.VisualBasic
Imports T_CAAT.GlobalVariable1
Imports T_CAAT.GlobalVariable
Imports T_CAAT.Frm_BalanceRemedy
Imports System.IO.Directory
Imports System.Windows.Forms
Imports Microsoft.Office.Tools
Imports WINCER_PF
Imports T_CAAT.ModuleDeclaration
Imports System.Data.OleDb.OleDbDataAdapter


Partial Public Class Frm_Audit_CashBankTrans


    ''' <summary>
    ''' Everything below works on the active sheet and the active selection, so the steps must run
    ''' in this order with nothing else activating another sheet in between.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()


        ' Alerts stay off so the sheet rename and the sheet deletion at the end do not raise Excel
        ' prompts.
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' The ADO objects are late bound through CreateObject and declared outside the Try so that
        ' the Finally block can close whatever is still open on any exit path.
        Dim rs As Object = Nothing
        Dim conn As Object = Nothing

        Try

            Dim The_Query1 As Microsoft.Office.Interop.Excel._QueryTable


            'Fields
            Dim S_Fields As String
            ' The order of these fields fixes the column of each header, and after the transpose
            ' below it fixes the row of each value. Adding, removing or reordering a field shifts
            ' the hard-coded columns 1 to 57, the right-aligned rows and the B47 cell read later.
            S_Fields = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            'Table Name
            Dim S_Table_Name As String
            S_Table_Name = "StatCompanyOperations"

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the bitness of the host Office process. Any other size leaves conn as
                ' Nothing, and the query below then fails into its catch.
                If System.IntPtr.Size = 4 Then
                    conn = CreateObject("ADODB.Connection")
                    conn.Open("DSN=TallyODBC_9000;")
                ElseIf System.IntPtr.Size = 8 Then
                    conn = CreateObject("ADODB.Connection")
                    conn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection returns without a message. The Finally block still runs on
                ' Exit Sub and restores alerts and screen updating.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            Dim i As Integer
            i = 1

            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is the ADO client-side cursor location, so the whole result is fetched when
                ' the recordset opens.
                rs.CursorLocation = 3

                ' Any failure to open the query is treated as the data source not being available.
                ' The form shows a message and closes.
                rs.Open("Select " & S_Fields & " from  " & S_Table_Name & " ", conn)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                HttpReplace()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' After Me.Close, Exit Sub still passes through Finally, which closes the
                ' connection opened above.
                Me.Close()
                Exit Sub


            End Try
            'To Start the Progress bar
            STartProgressBar()
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' Sheets.Add makes the new sheet the active one, and every following ActiveSheet
            ' reference depends on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' The rename throws if a sheet already has this name. The fallback appends the
                ' current millisecond (0 to 999). A collision there is not caught here and goes to
                ' the outer catch.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear" & "_" & CStr(Now.Millisecond)
            End Try
            ' A reference is kept so that the sheet can still be deleted at the end, whichever
            ' sheet is active by then.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' The QueryTable takes the open recordset as its connection and writes at A1 of the
            ' active sheet: the aliased headers go in row 1 and one row per record follows.
            The_Query1 = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables _
                    .Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New System.Data.DataSet


            ' Refresh copies the data onto the sheet. Only after this can the recordset and
            ' connection be closed.
            The_Query1.Refresh()

            rs.Close()
            conn.Close()
            conn = Nothing

            'Removing $ prefix 

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' Selects the header row from A1 to the last contiguous filled cell on the right.
                Globals.ThisAddIn.Application.Cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select

                Try
                    ' The dollar signs are stripped only when the Office version string matches.
                    ' The headers are overwritten just below in every case.
                    If msoffice = "Excel.Application.14" Then
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    End If
                Catch ex As Exception

                End Try
                ' Headers are set by position, matching the order of S_Fields. Column 47, "This
                ' Year End Date", is the value read back later from B47.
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

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft


                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Dim dRowCount As Integer
                ' This is the first row below the data. Example: a header row plus one record
                ' gives 2 used rows, so dRowCount is 3.
                dRowCount = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' Extends from A1 down and then right to cover the header row and all record rows.
                ' This assumes column A and row 1 have no gaps.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select

                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & dRowCount & "").Select
                ' With Transpose, the 57 columns become 57 rows: column A holds the field names
                ' and each record takes one column from B onward.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                    SkipBlanks:=False, Transpose:=True)
                ' Deletes the original rows from the bottom up so that the indices still to be
                ' deleted do not shift. Example: with dRowCount 3, the block pasted at A3:B59 is
                ' left at A1:B57 after rows 2 and 1 are deleted, so row n now holds field n.
                For i = dRowCount - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next

                Try
                    ' The row numbers follow the header positions. Examples: rows 1 to 3 hold the
                    ' three leading dates, row 9 the PIN, and rows 46 to 53 the year and quarter
                    ' begin and end dates. Only the value columns from B are right-aligned.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' A split after column 1 plus FreezePanes keeps the field-name column in view
                ' while scrolling right through the records.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try

                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' After the transpose, B47 is This Year End Date of the first record. The
                    ' number format controls the text that the copy places on the clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch ex As Exception

                End Try


                Try
                    Dim EndDate As String

                    ' Copying a cell puts its displayed text on the clipboard followed by a line
                    ' break. EndDate1 receives that untrimmed text, while the local copy is
                    ' trimmed before parsing.
                    EndDate = Clipboard.GetText
                    EndDate1 = EndDate
                    EndDate = EndDate.Trim()
                    Try
                        ' CDate parses the text under the current culture. If it fails, EndDate
                        ' keeps the clipboard text, trimmed of its line break, and the year below
                        ' is cut from that instead.
                        EndDate = Format(CDate(EndDate), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    ' In dd-MM-yyyy the last four characters are the year. Example: "Mar-31-YYYY"
                    ' becomes "31-03-YYYY", which gives "YYYY". A text shorter than four
                    ' characters makes Substring throw, so the text box is left unchanged.
                    Mon_YearEnd = EndDate.Substring(EndDate.Length - 4)

                    Txt_EndingPeriod1.Text = EndDate
                Catch ex As Exception

                End Try

                ' Resetting the selection to A1 leaves the sheet in a plain state before it is
                ' removed. Alerts are switched off again here because the calls above may have
                ' changed them.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try
                    ' The sheet is looked up by its current name and deleted without a
                    ' confirmation prompt. If that fails, it is deleted through the reference kept
                    ' earlier.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As System.Exception

                    objTempSheet.delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' A failure anywhere in the layout or the date read ends the progress bar and
                ' turns alerts back on. EndDate1, Mon_YearEnd and the text box may then be left
                ' unset or partly set.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' This runs after the inner catch as well, so on that path the progress bar is ended
            ' twice.
            EndProgressBar()


        Catch ex As Exception
            ' Errors outside the layout steps, such as a failed sheet add or QueryTable refresh,
            ' end up here. The progress bar is closed, and Finally restores Excel's state.
            EndProgressBar()
        Finally
            ' State 0 means closed. On the normal path the recordset is already closed and conn is
            ' Nothing, so these lines act only when an exception or an early exit left them open.
            If rs IsNot Nothing AndAlso rs.State <> 0 Then rs.Close()
            If conn IsNot Nothing AndAlso conn.State <> 0 Then conn.Close()
            ' Restores both application settings on every exit path, including the early Exit Sub
            ' returns.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

    End Sub

End Class
