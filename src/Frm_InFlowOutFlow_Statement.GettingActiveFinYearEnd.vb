' Fetches company settings from an ODBC data source through ADO, lays them out on a temporary
' Excel worksheet and reads the current year's end date back into the form. The routine picks a
' connection by process bitness, runs one SELECT over a fixed column list, and lets a QueryTable
' write the recordset to a new sheet. It then relabels the header row, transposes the block so
' that each field becomes a row holding a label and a value, and formats it. The end date is taken
' from the transposed sheet through the clipboard. The sheet is then deleted, so only the form's
' end-date fields keep the result.
Imports Microsoft.Office.Interop

Imports System.Data.OleDb
Imports System.Drawing.Imaging

Imports Microsoft.VisualBasic.Logging
Imports Mixpanel

Imports Newtonsoft.Json
Imports System.Drawing.Text
Imports Newtonsoft.Json.Linq
Imports System.Net.Http
Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography


Partial Public Class Frm_InFlowOutFlow_Statement
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' On success this sets EndDate1, Ext_EndDate and Txt_EndingPeriod1. If the connection fails it
    ''' returns with no message. If the query fails it shows a message and closes the form.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Alerts and screen updating are turned off for the whole routine. The Finally below turns
        ' both back on at every exit.
        With (Globals.ThisAddIn.Application)
            .DisplayAlerts = False
            .ScreenUpdating = False
            Try
                Dim strSQL As String = Nothing
                Dim Report_Name As String = Nothing

                ' The rest of the routine depends on the column order of this select list. After
                ' the transpose, column N of the query lands in row N, so column 47,
                ' $_ThisYearEnd, ends up in B47. Adding, removing or reordering fields shifts
                ' every label and every hard-coded row below.
                strSQL = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
                Report_Name = "StatCompanyOperations"

                'Checking if Bit version is 32 or 64 and create SQL connection
                Dim qtData As Excel.QueryTable
                Dim ADOConn As Object : ADOConn = Nothing
                Dim rsTMP As Object : rsTMP = Nothing
                Dim i As Integer
                Dim strSheetName As String = "EndYear"
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN name
                    ' is chosen to match the bitness of the running host.
                    If IntPtr.Size = 4 Then
                        ADOConn = CreateObject("ADODB.Connection")
                        ADOConn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        ADOConn = CreateObject("ADODB.Connection")
                        ADOConn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' A failed connection ends the routine with no message to the user. The
                    ' Finally block still restores alerts and screen updating.
                    EndProgressBar()
                    .ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

                i = 1

                Try
                    rsTMP = CreateObject("ADODB.Recordset")
                    ' CursorLocation 3 is adUseClient. The 1 and 3 passed to Open are adOpenKeyset
                    ' and adLockOptimistic.
                    rsTMP.CursorLocation = 3
                    rsTMP.Open("Select " & strSQL & " from  " & Report_Name & " ", ADOConn, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' Any failure to open the recordset gets the same handling: the connection is
                    ' closed, the user sees a message, and the form itself is closed.
                    ADOConn.Close()
                    HttpReplace()
                    EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Exit Sub
                End Try
                ' The progress bar starts only after the recordset has opened. Every path from
                ' here, whether success, a rethrow or a caught error, calls EndProgressBar.
                STartProgressBar()

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

                Try
                    ' Sheets.Add makes the new sheet active, so every later ActiveSheet call
                    ' targets it. If the rename fails, for example because the name is already
                    ' taken, a millisecond suffix is used, as in EndYear_417. strSheetName must
                    ' hold the final name because both delete calls find the sheet by it.
                    .ActiveWorkbook.Sheets.Add() ' Add a new worksheet
                    Try
                        .ActiveSheet.Name = strSheetName ' Name a new worksheet
                    Catch ex As Exception
                        strSheetName = "EndYear_" & Now.Millisecond
                        .ActiveSheet.Name = strSheetName
                    End Try

                    Try
                        Delimiters()
                    Catch ex As Exception
                    End Try
                    ' When the ADO recordset is passed as Connection, Refresh writes the field
                    ' names in row 1 from A1 and one row per record beneath them.
                    qtData = .Worksheets(.ActiveSheet.index).QueryTables.Add(Connection:=rsTMP, Destination:=.Worksheets(.ActiveSheet.index).Range("A1"))
                    cDs = New DataSet
                    qtData.Refresh()
                Catch ex As Exception
                    ' The connection is closed before rethrowing. The rethrown error reaches the
                    ' outermost Catch, which only ends the progress bar.
                    ADOConn.Close()
                    Throw
                End Try

                ADOConn.Close()
                ADOConn = Nothing
                ''TO SLECT NUMBER OF USED FILEDS IN RAW DATA
                Try
                    .DisplayAlerts = False

                    .Cells(1, 1).select()
                    ' Extending right from A1 covers the header row, so the Replace strips $ from
                    ' the field names before the fixed labels below are written over them.
                    .ActiveSheet.Range(.Selection, .Selection.End(Excel.XlDirection.xlToRight)).Select  ''' this will used to select columns in rawdata
                    .Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                        SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    ' These 57 labels replace the field names one for one, in the order of the
                    ' select list, so they must stay in step with strSQL.
                    .Cells(1, 1).value = "Starting From"
                    .Cells(1, 2).value = "Books From"
                    .Cells(1, 3).value = "VAT Applicable Date"
                    .Cells(1, 4).value = "Name"
                    .Cells(1, 5).value = "Company Name"
                    .Cells(1, 6).value = "Address"
                    .Cells(1, 7).value = "EMail"
                    .Cells(1, 8).value = "State Name"
                    .Cells(1, 9).value = "PIN"
                    .Cells(1, 10).value = "Phone No"
                    .Cells(1, 11).value = "Country"
                    .Cells(1, 12).value = "VAT Paymentt Period"
                    .Cells(1, 13).value = "CST Paymentt Period"
                    .Cells(1, 14).value = "Service Tax Payment Period"
                    .Cells(1, 15).value = "TDS Payment Period"
                    .Cells(1, 16).value = "TCS Payment Period"
                    .Cells(1, 17).value = "Provident Fund  Payment Period"
                    .Cells(1, 18).value = "Prof. Tax Payment Period"
                    .Cells(1, 19).value = "ESI Payment Period"
                    .Cells(1, 20).value = "Service Tax Reg. No."
                    .Cells(1, 21).value = "Service Tax Assessee Code"
                    .Cells(1, 22).value = "Service Tax Entity Type"
                    .Cells(1, 23).value = "Service Tax Major Service"
                    .Cells(1, 24).value = "Service Tax Division Code"
                    .Cells(1, 25).value = "Service Tax Division Name"
                    .Cells(1, 26).value = "Service Tax Range Code"
                    .Cells(1, 27).value = "Service Tax Range Name"
                    .Cells(1, 28).value = "Service Tax Commrt. Code"
                    .Cells(1, 29).value = "Service Tax Commrt. Name"
                    .Cells(1, 30).value = "Service Tax Premises Code No."
                    .Cells(1, 31).value = "VAT Dealer Type"
                    .Cells(1, 32).value = "Connect Name"
                    .Cells(1, 33).value = "Mobile Numbers"
                    .Cells(1, 34).value = "Company Number in Tally"
                    .Cells(1, 35).value = "Statutory Version of Tally"
                    .Cells(1, 36).value = "VAT Payment Due Date"
                    .Cells(1, 37).value = "CST Paymentt Due Date"
                    .Cells(1, 38).value = "ST Payment Due Date"
                    .Cells(1, 39).value = "TDS Payment Due Date"
                    .Cells(1, 40).value = "TCS Payment Due Date"
                    .Cells(1, 41).value = "PF Payment Due Date"
                    .Cells(1, 42).value = "Prof. Tax Payment Due Date"
                    .Cells(1, 43).value = "ESI Payment Due Date"
                    .Cells(1, 44).value = "User Account Ids"
                    .Cells(1, 45).value = "DataBase Name in Tally"
                    .Cells(1, 46).value = "This Year Begin Date"
                    .Cells(1, 47).value = "This Year End Date"
                    .Cells(1, 48).value = "Previous Year Begin Date"
                    .Cells(1, 49).value = "Previous Year End Date"
                    .Cells(1, 50).value = "This Quarter Begin Date"
                    .Cells(1, 51).value = "This Quarter End Date"
                    .Cells(1, 52).value = "Previous Quarter Begin Date"
                    .Cells(1, 53).value = "Previous Quarter End Date"
                    .Cells(1, 54).value = "Name"
                    .Cells(1, 55).value = "Address1"
                    .Cells(1, 56).value = "Address2"
                    .Cells(1, 57).value = "Address3"


                    .ActiveSheet.Tab.ColorIndex = 33 ''Tab color for common data
                    .ActiveSheet.columns.autofit
                    .ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop              ''Set used range top aligned
                    .ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft                 'Set used range left aligned
                    .ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft   'Set used range left aligned
                    ' Row 1 is made bold before the transpose, so the bold carries over to the
                    ' label column A when the block is pasted with xlPasteAll.
                    .ActiveSheet.cells(1, 1).EntireRow.font.bold = True               'Make Bold first row of used range

                    Dim intLastRowNr_Dashboard As Integer
                    ' The block is pasted one row below the used range so that it cannot overlap
                    ' itself. With one data record the used range is 2 rows, so the paste starts
                    ' at A3 and the 57 transposed rows fill A3:B59.
                    intLastRowNr_Dashboard = .ActiveSheet.usedrange.rows.count + 1
                    .ActiveSheet.Range("A1").Select
                    ' Extending down from A1 and then right selects the header row plus the record
                    ' rows as one block for copying.
                    .ActiveSheet.Range(.Selection, .Selection.End(Excel.XlDirection.xlDown)).Select  ' down
                    .ActiveSheet.Range(.Selection, .Selection.End(Excel.XlDirection.xlToRight)).Select  ' toright

                    .Selection.Copy
                    .ActiveSheet.Range("A" & intLastRowNr_Dashboard & "").Select
                    ' Transpose turns each column into a row. Column A of the result holds the
                    ' labels and column B the first record's values, with any later records going
                    ' to C, D and onward.
                    .Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                    ''''''''''''''DELETING RAW DATA AFTER USAGE
                    For i = intLastRowNr_Dashboard - 1 To 1 Step -1
                        .ActiveSheet.Cells(i, 1).Entirerow.delete
                    Next

                    ''Formatting the End Date Sheet.Now
                    Try
                        ' Because row N now holds field N, these ranges right-align values such as
                        ' the three start dates in B1:B3, PIN in B9 and the year and quarter dates
                        ' in B46:B53. Errors here are ignored, since they only affect the layout.
                        .ActiveSheet.Range("B1:B3").Select
                        .ActiveSheet.Range(.Selection, .Selection.End(Excel.XlDirection.xlToRight)).Select  ' toright
                        .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        .ActiveSheet.Range("B9").Select
                        .ActiveSheet.Range(.Selection, .Selection.End(Excel.XlDirection.xlToRight)).Select  ' toright
                        .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        .ActiveSheet.Range("B24").Select
                        .ActiveSheet.Range(.Selection, .Selection.End(Excel.XlDirection.xlToRight)).Select  ' toright
                        .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        .ActiveSheet.Range("B26").Select
                        .ActiveSheet.Range(.Selection, .Selection.End(Excel.XlDirection.xlToRight)).Select  ' toright
                        .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        .ActiveSheet.Range("B28").Select
                        .ActiveSheet.Range(.Selection, .Selection.End(Excel.XlDirection.xlToRight)).Select  ' toright
                        .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        .ActiveSheet.Range("B33:B44").Select
                        .ActiveSheet.Range(.Selection, .Selection.End(Excel.XlDirection.xlToRight)).Select  ' toright
                        .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        .ActiveSheet.Range("B46:B53").Select
                        .ActiveSheet.Range(.Selection, .Selection.End(Excel.XlDirection.xlToRight)).Select  ' toright
                        .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Catch ex As Exception
                    End Try
                    .ActiveSheet.Range("A1").Select
                    With .ActiveWindow
                        ' Splitting after column 1 and freezing panes keeps the label column in
                        ' view while scrolling across record columns.
                        .SplitColumn = 1
                        .SplitRow = 0
                    End With
                    .ActiveWindow.FreezePanes = True      ''FREEZ THE ROW AND HEADING
                    .ActiveSheet.columns.autofit

                    Try
                        HormoniseColName()
                        HormoniseWorksheetName()

                    Catch ex As Exception
                    End Try


                    Try
                        ' B47 holds This Year End Date (field 47). Copy puts the cell's displayed
                        ' text on the clipboard, so this number format decides the text the next
                        ' block reads.
                        .ActiveSheet.Range("B47").Select()
                        .Selection.NumberFormat = "MMM-dd-yyyy"

                        .Selection.Copy()

                    Catch ex As Exception
                    End Try
                    Try
                        ' If the reformat to dd-MM-yyyy fails, sText keeps the raw clipboard text.
                        ' In that case the CDate on EndDate1 throws as well, and the Catch leaves
                        ' both form fields unchanged, although EndDate1 has already been set.
                        Dim sText As String = Windows.Forms.Clipboard.GetText()
                        EndDate1 = sText
                        Try
                            sText = Format(CDate(sText), "dd-MM-yyyy")
                        Catch ex As Exception
                        End Try
                        Ext_EndDate.Value = CDate(EndDate1)
                        Txt_EndingPeriod1.Text = sText
                    Catch ex As Exception
                    End Try


                    .ActiveSheet.cells(1, 1).select()
                    ' Deleting thos sheeets 
                    .DisplayAlerts = False
                    ' The sheet is only scratch space. With alerts off, Excel deletes it without
                    ' asking for confirmation.
                    .ActiveWorkbook.Worksheets(strSheetName).delete
                    .DisplayAlerts = True

                Catch ex As Exception
                    ' On a failure after the sheet was created, the routine still tries to delete
                    ' the sheet by name, ignoring any error, so a half-built sheet is not left in
                    ' the workbook.
                    EndProgressBar()
                    .DisplayAlerts = False
                    Try
                        .ActiveWorkbook.Worksheets(strSheetName).delete
                    Catch ex2 As Exception
                    End Try
                    .DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
            Finally
                .DisplayAlerts = True
                .ScreenUpdating = True
            End Try
        End With
    End Sub

End Class
