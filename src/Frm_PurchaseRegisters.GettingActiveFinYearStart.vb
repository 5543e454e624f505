' Reads company settings from an ODBC data source into a temporary worksheet and uses them to set
' the purchase-register form's start dates. GettingActiveFinYearStart opens an ADO connection and
' runs a single-table query. A QueryTable pours the rows onto a new sheet, where they are
' relabelled and transposed so that each field sits on its own row. The This Year Begin Date cell
' is then copied to the clipboard and read back to set the form's year fields and three date
' pickers, and the sheet is deleted. Connection or query failures end the method early, and the
' Finally block closes any open recordset or connection and turns screen updating back on.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32.TaskScheduler
Imports Newtonsoft.Json
Imports System.Net.Http
Imports Microsoft.Office.Tools.Ribbon

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works through the form's StartDate1, Mon_Year, MonEndYear, cDs and three date pickers, and
    ''' through the helpers EndProgressBar, HttpReplace, Delimiters and the two Hormonise methods;
    ''' it returns nothing and shows no message itself.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Screen updating is restored in Finally on every path, but DisplayAlerts is turned back
        ' on only along the paths that reach the end of the layout block or its catch.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Both objects are declared outside the Try as late-bound Objects so that the Finally
        ' block can see and close them.
        Dim conQbj As Object = Nothing
        Dim rs As Object = Nothing
        Try
            Dim RCNames As String = Nothing : Dim TableName As String = Nothing


            ' The column order is positional. The 57 labels written to row 1 later, and fixed
            ' cells such as B46 for This Year Begin Date, assume exactly this order, so adding,
            ' removing or reordering a field here means updating both.
            RCNames = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            TableName = "StatCompanyOperations"

            Dim WorksheetExplorer As QueryTable

            Try
                ' IntPtr.Size gives the process bitness: 4 picks the 32-bit DSN name and 8 picks
                ' the 64-bit one. With any other size no connection is created, and the recordset
                ' Open below fails into its catch.
                If IntPtr.Size = 4 Then
                    conQbj = CreateObject("ADODB.Connection")
                    conQbj.Open("DSN=" & "TallyODBC_" & "9000" & ";")

                ElseIf IntPtr.Size = 8 Then
                    conQbj = CreateObject("ADODB.Connection")
                    conQbj.Open("DSN=" & "TallyODBC64_" & "9000" & ";")
                End If
            Catch ex As Exception
                ' If the connection cannot be opened, the progress bar is ended and the method
                ' leaves; the Finally block still runs.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' HttpReplace is called between steps here and below with its errors ignored, so
                ' the method goes on whether or not it succeeds.
                HttpReplace()

            Catch ex As Exception

            End Try

            Dim i As Integer = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, and the Open arguments 1 and 3 are adOpenKeyset and
                ' adLockOptimistic; the opened recordset is then passed straight to
                ' QueryTables.Add as its Connection.
                rs.CursorLocation = 3 ' adUseClient
                rs.Open("Select " & RCNames & " from  " & TableName & " ", conQbj, 1, 3)

                Try
                    HttpReplace()

                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failed query exits from here, and the still-open connection is left for the
                ' Finally block to close.
                HttpReplace()

                EndProgressBar()
                Exit Sub
            End Try

            Try
                HttpReplace()

            Catch ex As Exception

            End Try

            ' The new sheet becomes the active sheet, which every later ActiveSheet reference
            ' relies on.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' Naming fails if a StartYear sheet already exists, so the fallback appends the
                ' current millisecond, 0 to 999, giving for example StartYear_417.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear" & "_" & Now.Millisecond
            End Try
            ' Keeping this reference lets the sheet still be deleted at the end if looking it up
            ' by name fails.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' The sheet is addressed through the active sheet's index, so nothing may change the
            ' active sheet between the Add above and this line.
            WorksheetExplorer = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            ' cDs is replaced with an empty DataSet here; nothing in this method fills it.
            cDs = New DataSet()
            ' Refresh writes a header row at A1 with the recordset rows beneath it. Afterwards the
            ' recordset and connection are closed, and setting conQbj to Nothing makes the Finally
            ' check skip it.
            WorksheetExplorer.Refresh()
            rs.Close()
            conQbj.Close()
            conQbj = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Row 1 from A1 to the last contiguous filled cell is selected and every "$" is
                ' stripped from it before the labels are overwritten.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                     SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                     ReplaceFormat:=False)
                ' Labels go by column number, 1 to 57, one per RCNames field in order; columns 54
                ' to 57 are the underscore-prefixed fields.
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
                ' lastrow1 is one past the used rows. With a header and one company row the used
                ' range has 2 rows, so lastrow1 is 3 and the transposed copy lands at A3.
                Dim lastrow1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' The block from A1 down and then right is copied and pasted transposed below
                ' itself. A 2-row by 57-column block becomes 57 rows by 2 columns, with labels in
                ' column A and each company's values in the columns after it.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lastrow1 & "").Select
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, _
                  Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:= _
                 False, Transpose:=True)
                ' Deleting rows lastrow1-1 down to 1 removes the original block, and going
                ' bottom-up keeps the remaining indexes valid. Afterwards the transposed block
                ' starts at A1, so field n sits on row n.
                For i = lastrow1 - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next i
                Try
                    ' Because field n is on row n, these ranges hit specific fields. Rows 1 to 3
                    ' are the opening dates, 9 is PIN, 24, 26 and 28 are the division, range and
                    ' Commrt codes, 33 to 44 run from mobile numbers to user account ids, and 46
                    ' to 53 are the year and quarter dates. Each range is extended right to cover
                    ' every value column.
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
                ' SplitColumn 1 with SplitRow 0 freezes only column A, keeping the labels in view
                ' while scrolling across the values.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With

                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' The Hormonise calls run after the layout, and their errors are ignored so
                    ' that the date read and the sheet deletion still happen.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' B46 holds This Year Begin Date for the first value column. Its format is set
                    ' before copying so that the text Excel places on the clipboard follows
                    ' MMM-dd-yyyy.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"

                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception

                End Try

                Try
                    Dim strText As String
                    strText = Clipboard.GetText()
                    ' StartDate1 keeps the text exactly as copied. CDate then reformats it to
                    ' dd-MM-yyyy, and if CDate fails the copied text is used as it is.
                    StartDate1 = strText
                    Try
                        strText = Format(CDate(strText), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    ' For a 10-character dd-MM-yyyy string, Substring(10 - 4) takes characters 7
                    ' to 10, the four-digit year, and MonEndYear is that year plus one. Text
                    ' shorter than four characters throws here and skips the picker updates.
                    Mon_Year = strText.Substring(strText.Length - 4)
                    MonEndYear = Mon_Year + 1
                    ' The pickers get StartDate1, the copied text rather than the reformatted
                    ' string, converted implicitly to a date; if a conversion fails, that picker
                    ' and the ones after it keep their previous values.
                    Dtp_StartDate_Vch.Value = StartDate1
                    Dtp_StartDate_Ext.Value = StartDate1
                    Dtp_StartDate.Value = StartDate1


                Catch ex As Exception

                End Try


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' DisplayAlerts is off, so Excel does not ask before deleting the temporary
                    ' sheet.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    ' If lookup by the captured name fails, the sheet is deleted through the
                    ' object reference instead.
                    objTempSheet.delete
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' Errors in the layout steps end up here; the progress bar is ended a second time
                ' just below in either case.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' Ends the progress bar on the normal path, and again after the inner catch.
            EndProgressBar()
        Catch ex As Exception
            ' Errors not handled further in, such as failures while adding the sheet or the
            ' QueryTable, end up here before the Finally block runs.
            EndProgressBar()
            Exit Sub
        Finally
            ' Closes what an error left open and turns screen updating back on on every path.
            If rs IsNot Nothing AndAlso rs.State <> 0 Then rs.Close()
            ' State 0 is adStateClosed. On the normal path conQbj is already Nothing and rs is
            ' already closed, so both checks are skipped.
            If conQbj IsNot Nothing AndAlso conQbj.State <> 0 Then conQbj.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub

End Class
