' Reads the active company's settings record from an ODBC data source through late-bound ADO
' objects, lands it on a temporary Excel worksheet and takes the current financial year's end date
' from it to set Dtp_EndDate. The flow is fixed: open the connection, open the recordset, add a
' scratch sheet, write the recordset onto it with a QueryTable, relabel and transpose the data
' into label/value rows, then copy cell B47 through the clipboard. The scratch sheet is deleted at
' the end of the normal path. Excel's alerts and screen updating are switched off at the start and
' switched back on in the Finally block, which runs on every exit, including the early Exit Sub
' paths.
Imports System
Imports Microsoft.Office.Interop
Imports lcs_Database_BCL_new1
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data
Imports DBase
Imports WINCER_PF
Imports BL_BusinessLogics
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net.Http
Imports System.Xml.Serialization
Imports WINCER_GRD
Imports Mixpanel.CSharp
Imports Mixpanel
Imports WINCER_Tab
Imports lcs_Database_BCL_new_1

Partial Public Class Frm_LedgersWithDailyBreakUps
    Inherits System.Windows.Forms.Form

#Region "Connect With Tally Using ODBC Connections"
    ''' <summary>
    ''' Takes no arguments and returns nothing; its only results are the EndDate1 field and the
    ''' Dtp_EndDate value. A failed connection exits silently, while a failed query shows a message
    ''' and closes the form.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        Try

            ' Turned off before any sheet work so that sheet adds, renames and deletes neither
            ' flash on screen nor raise prompts; the outer Finally turns both back on.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' Declared outside the inner Try so the catch at the bottom can close the connection
            ' and delete the scratch sheet when a later step fails.
            Dim objConnection As Object = Nothing
            Dim tempSheet As Object = Nothing
            Try

                Dim objRecordSet As Object
                Dim GetByName As String
                Dim field_names As String
                Dim SwitchVal As Integer

                ' Fifty-seven fields in a fixed order; the header labels written into row 1 later
                ' are matched to these by column position (field 47, the this-year end date,
                ' becomes row 47 after the transpose), so adding, removing or reordering a field
                ' here means changing those labels and the cell addresses that follow.
                field_names = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

                GetByName = "StatCompanyOperations"

                Dim qt As Excel.QueryTable

                objConnection = Nothing
                objRecordSet = Nothing

                Try
                    ' The data source name is chosen by process bitness (4-byte pointers for
                    ' 32-bit, 8 for 64-bit), because an ODBC driver has to match the bitness of
                    ' the process that loads it.
                    If IntPtr.Size = 4 Then
                        objConnection = CreateObject("ADODB.Connection")
                        objConnection.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        objConnection = CreateObject("ADODB.Connection")
                        objConnection.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' A failed connection ends silently: no message is shown and the form stays
                    ' open, unlike the query failure below.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                SwitchVal = 1
                Try

                    objRecordSet = CreateObject("ADODB.Recordset")
                    ' 3 is the ADO client-side cursor, and the Open arguments 1 and 3 are a keyset
                    ' cursor with optimistic locking, so the rows are buffered on the client
                    ' before the QueryTable reads them.
                    objRecordSet.CursorLocation = 3
                    objRecordSet.Open("Select " & field_names & " from  " & GetByName & " ", objConnection, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                Catch ex As Exception

                    ' Reaching here usually means the source application is not running or has no
                    ' company selected, so the connection is closed, the user is told, and the
                    ' form is closed.
                    If objConnection IsNot Nothing Then objConnection.Close()
                    HttpReplace()
                    EndProgressBar()

                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Exit Sub

                End Try
                STartProgressBar()

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                ' Sheets.Add makes the new sheet the active one, which is why every later step
                ' works through ActiveSheet rather than through tempSheet.
                tempSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Dim str_SheetName As String = "EndYear"
                ' Renaming fails if a sheet named EndYear already exists; the fallback appends the
                ' current millisecond (0 to 999) to make a different name, and str_SheetName keeps
                ' whichever name was used so the final delete finds the right sheet.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = str_SheetName
                Catch ex As Exception
                    str_SheetName = "EndYear" & "_" & Now.Millisecond
                    Globals.ThisAddIn.Application.ActiveSheet.Name = str_SheetName
                End Try

                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables

                    ' The QueryTable is anchored at A1, so Refresh writes the recordset's field
                    ' headers into row 1 and the record values from row 2 down.
                    qt = .Add(objRecordSet, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                End With
                cDs = New DataSet

                qt.Refresh()

                ' The data now sits on the sheet, so the connection is no longer needed and is
                ' released before the formatting work.
                objConnection.Close()
                objConnection = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    ' Clears any "$" left in the header row, which the fixed labels below then
                    ' overwrite column by column.
                    Globals.ThisAddIn.Application.Selection.Replace("$", "", Excel.XlLookAt.xlPart, Excel.XlSearchOrder.xlByRows, False, False, False)

                    ' Labels are written by position: column n gets the friendly name of field n
                    ' in field_names, for all 57 columns.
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


                    ' 33 is an Excel palette colour index for the sheet tab.
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Dim i As Integer
                    ' With one header row and one data row the used range has 2 rows, so i = 3 and
                    ' the transposed copy starts at A3, just below the original block.
                    i = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' Extends down column A and then right to the first blank, which selects the
                    ' header row and the data rows (A1:BE2 for a single record).
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select() 'go Down to last row in Column A
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & CStr(i) & "").Select()
                    ' The final True argument is Transpose, so the 2 x 57 block becomes 57 x 2:
                    ' column A holds the labels and column B the values.
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, False, True)

                    ' Deletes the original rows from the bottom up (rows 2 then 1 when i started
                    ' at 3), so earlier deletes never shift the rows still to be removed and the
                    ' transposed block moves up to A1:B57.
                    For i = i - 1 To 1 Step -1
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                    Next i
                    ' After the transpose each row is one field, so these ranges pick rows by
                    ' field number: 1 to 3 are the start, books and VAT dates, 9 the PIN, 24, 26
                    ' and 28 codes, 33 to 44 the numbers and due dates, and 46 to 53 the year and
                    ' quarter dates. Their values are right-aligned from column B rightward, and
                    ' any failure here is ignored because it is only layout.
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight


                        Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Catch ex As Exception
                    End Try

                    'Freeze the first column
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' Freezing a single column keeps the field labels in column A visible while
                    ' scrolling through the values.
                    With Globals.ThisAddIn.Application.ActiveWindow
                        .SplitColumn = 1
                        .SplitRow = 0
                    End With
                    Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Try

                        ' B47 is the value of the 47th field, This Year End Date. Formatting it
                        ' before copying means the clipboard receives the text as the cell shows
                        ' it, for example a month abbreviation, day and four-digit year.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                        Globals.ThisAddIn.Application.Selection.Copy()
                    Catch ex As Exception

                    End Try


                    Try
                        ' Clipboard.GetText returns the copied cell as text, and EndDate1 keeps
                        ' that text unchanged. If the copy above failed, this is whatever was on
                        ' the clipboard before, and a bad value only trips the surrounding catch.
                        Dim EndDate As String = Clipboard.GetText()
                        EndDate1 = EndDate
                        Try
                            EndDate = Format(CDate(EndDate), "dd-MM-yyyy")
                        Catch ex As Exception
                        End Try
                        ' Assigning the string to the picker's Value relies on implicit
                        ' string-to-date conversion; when it cannot be converted the exception is
                        ' swallowed and the picker keeps its previous date.
                        Dtp_EndDate.Value = EndDate1
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    ' Alerts are switched off again just before the delete so Excel does not ask
                    ' to confirm removing the sheet.
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' Deleted by the name actually used, so the scratch sheet disappears after the
                    ' date has been read.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(str_SheetName).delete()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception
                    ' Failures in the formatting and date steps end here, after the progress bar
                    ' is stopped and alerts are turned back on.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

                EndProgressBar()
            Catch ex As Exception
                ' Errors outside the formatting block, such as a failed sheet add or QueryTable
                ' refresh, close any open connection and remove the scratch sheet before exiting.
                If objConnection IsNot Nothing Then objConnection.Close()
                If tempSheet IsNot Nothing Then tempSheet.Delete()
                EndProgressBar()
                Exit Sub
            End Try
        Catch ex1 As Exception

        Finally
            ' Runs on every way out of the method, including each Exit Sub above, so Excel is
            ' never left with screen updating or alerts switched off.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

#End Region

End Class
