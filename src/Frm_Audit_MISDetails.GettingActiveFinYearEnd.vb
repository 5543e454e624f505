' Reads company details from an ODBC data source through ADODB and writes them to a new scratch
' worksheet with a QueryTable. The sheet is then reshaped so that each field becomes a row, with
' its caption in column A and values from column B onward. The only lasting result is the "This
' Year End Date" value. It is read back from cell B47 via the clipboard into EndDate1, Mon_YearEnd
' and Txt_EndingPeriod1, and then the scratch sheet is deleted. If the connection or query fails,
' a message is shown, the form closes and the method returns; most later formatting failures are
' ignored.
Imports System.Timers.Timer
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Word
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports VB2PDF.Word2PDF
Imports System.Data.SqlClient
Imports stdole


Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Precondition: an active workbook must exist, since the scratch sheet is added to it and
    ''' every later step works on the active sheet and selection.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try
            Dim cSqlQueryFields As String
            Dim csqlTableName As String
            ' The 57 selected fields, in this order, set the column order of the QueryTable
            ' output. The captions written later and the row numbers used after transposing (B47
            ' for This Year End Date, B46:B53 for the period dates) depend on this order, so
            ' adding, removing or reordering a field must be matched there. Fields without an
            ' alias, such as $Name, keep their dollar prefix as column names.
            cSqlQueryFields = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            csqlTableName = "StatCompanyOperations"


            Dim cn = Nothing
            Dim rs = Nothing
            Dim Qt As QueryTable
            Dim counter As Integer

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the bitness of the host Excel process, and a DSN with that name must
                ' exist for that bitness.
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Opening the connection fails when the data source application is not running. In
                ' that case the user is told to open it and select a company, and the form closes.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            counter = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is the ADO client-side cursor, and the Open arguments 1 and 3
                ' request a keyset cursor with optimistic locking.
                rs.CursorLocation = 3
                rs.Open("Select " & cSqlQueryFields & " from  " & csqlTableName & " ", cn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' A failed query gets the same message as a failed connection, after the
                ' connection already opened is closed.
                cn.Close()
                HttpReplace()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End Try
            ' The progress bar starts only once the query has succeeded, so the two early exits
            ' above have nothing of their own to stop.
            STartProgressBar()
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' Sheets.Add makes the new sheet the active one, and every ActiveSheet reference below
            ' relies on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming fails if a sheet called EndYear already exists, so the fallback appends
                ' the current millisecond (0 to 999) to get a different name. The sheet is deleted
                ' at the end either way.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear_" & Now.Millisecond
            End Try
            ' Holding the sheet object lets it be deleted at the end through the object itself,
            ' even if its name changes in between.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                Call Delimiters()

            Catch ex As Exception
            End Try

            With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables
                ' With the open recordset as its connection, the QueryTable writes the field names
                ' into row 1 and each record into the rows below, starting at A1. The recordset
                ' and connection are closed only after Refresh, once the data is in the sheet.
                Qt = .Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            End With

            ' cDs is reset to an empty DataSet here; nothing else in this method fills it.
            cDs = New DataSet
            Qt.Refresh()
            rs.Close()
            cn.Close()
            cn = Nothing

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Try
                    ' The dollar prefix is removed from the header row only when msoffice equals
                    ' this string. Either way, the 57 captions written next overwrite every header
                    ' cell.
                    If msoffice = "Excel.Application.14" Then
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    End If
                Catch ex As Exception
                End Try
                ' Captions are written by column number and must stay aligned with the field order
                ' in cSqlQueryFields. Column 47 is This Year End Date, which becomes row 47 after
                ' the transpose.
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

                'Filling Restoring Data
                Dim MaxRow As Integer
                ' Worked example: with one record the used range has 2 rows (header plus data), so
                ' MaxRow is 3. The block A1:BE2 (BE is column 57) is copied and pasted transposed
                ' at A3, filling A3:B59 with captions in column A and the record in column B.
                MaxRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The copied block runs down and right from A1 only as far as the first empty
                ' cell. A blank Starting From value or a blank header cell would therefore cut it
                ' short.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & MaxRow & "").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                'Delete the Required data
                For i As Integer = MaxRow - 1 To 1 Step -1
                    ' Deleting rows MaxRow-1 down to 1 removes the original header and data rows,
                    ' which shifts the transposed block up to start at A1. In the example, rows 2
                    ' and 1 go and the captions land in A1:A57.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next

                Try
                    ' After the transpose, row numbers equal the original column numbers. These
                    ' ranges right-align the value cells for the dates in rows 1 to 3 and 46 to
                    ' 53, the PIN in row 9, the service-tax codes in rows 24, 26 and 28, and rows
                    ' 33 to 44 (mobile numbers through user account ids). Each range extends right
                    ' to cover every record's column.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' SplitColumn 1 with SplitRow 0 freezes only column A, so the field captions
                    ' stay visible while scrolling across record columns.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' Any failure in these two calls is ignored so the year-end value below is
                    ' still read.
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()

                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    ' B47 holds the first record's This Year End Date. Formatting it as
                    ' MMM-dd-yyyy before Copy fixes the text placed on the clipboard, which is the
                    ' cell's displayed text rather than its stored date value.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy

                Catch ex2 As Exception

                End Try
                Try
                    Dim object3 As String = Clipboard.GetText

                    ' EndDate1 receives the clipboard text as copied. object3 is then reformatted
                    ' to dd-MM-yyyy, and if CDate cannot parse the text, object3 keeps it
                    ' unchanged.
                    EndDate1 = object3
                    Try
                        object3 = Format(CDate(object3), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' Mon_YearEnd takes the last four characters, which after reformatting are the
                    ' four-digit year. Text shorter than four characters throws here; the catch
                    ' then skips the text box update, and EndDate1 keeps the value already
                    ' assigned.
                    Mon_YearEnd = object3.Substring(object3.Length - 4)

                    Txt_EndingPeriod1.Text = object3
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' Deleting by the sheet's current name is tried first, with deletion through
                    ' the object as the fallback. DisplayAlerts is off so Excel asks no
                    ' confirmation, and the reshaped data is discarded, leaving only the form
                    ' fields with the result.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' On a failure in the formatting steps the progress bar is closed and alerts are
                ' restored. The scratch sheet stays in the workbook because its deletion sits
                ' inside this Try.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' Normal completion also ends the progress bar here. After a failure caught just
            ' above, EndProgressBar therefore runs a second time.
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        Finally
            ' The Finally block runs on every exit from the outer Try, including the early Exit
            ' Sub after a connection or query failure, so screen updating and alerts are switched
            ' back on in each of those cases.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub
End Class
