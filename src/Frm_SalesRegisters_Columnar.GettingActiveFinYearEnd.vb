' Reads the company's master data from Tally through an ODBC data source and uses it to set the
' form's financial-year end date. The query result lands on a temporary worksheet and is
' transposed so that each field fills one row, with its label in column A and its value in column
' B. The value in row 47 (This Year End Date) is formatted, read back and copied into EndDate1 and
' the Ext_EndDate picker. The temporary sheet is then deleted. Excel alerts and screen updating
' are switched off for the whole run and switched back on in the Finally block on every exit path.
Imports System.Windows.Forms.DataVisualization.Charting
Imports Excel = Microsoft.Office.Interop.Excel ' Imports the Excel Object Library
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Management

Imports System.Data.Odbc
Imports System.Net.Mail
Imports System.Net.Mime.MediaTypeNames
Imports System.Drawing.Printing
Imports System.Web
Imports System.Net.Http


Partial Public Class Frm_SalesRegisters_Columnar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs as one sequence: connect, query, paste, transpose, format, read the date, then delete
    ''' the sheet. Nearly every step has its own Try, so a failure in formatting or in helper calls
    ''' is ignored and the steps after it still run.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Alerts and screen updating stay off until the Finally block, which also runs after the
        ' early Exit Sub statements below.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim mydbConnection1 As Object = Nothing
        Dim rs As Object = Nothing
        Try
            Dim BlankMasterString As String
            Dim SubBlankMasterString As String
            ' Lists 57 fields, each with a $ prefix; most have a bracketed alias. Their order
            ' fixes the column order and, after transposing, the row order that later steps rely
            ' on by position (rows 1–3, 9, 24, 26, 28, 33–44, 46–53 and 47).
            BlankMasterString = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            SubBlankMasterString = "StatCompanyOperations"

            Dim MyData_QueryTable As Excel.QueryTable
            Dim ItemCount As Integer

            Try
                ' The pointer size picks the DSN for the process bitness: 4 bytes uses the 32-bit
                ' data source name and 8 bytes uses the 64-bit one.
                If IntPtr.Size = 4 Then
                    mydbConnection1 = CreateObject("ADODB.Connection")
                    mydbConnection1.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    mydbConnection1 = CreateObject("ADODB.Connection")
                    mydbConnection1.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex_file10 As System.Exception
                ' If the connection fails, the method stops with no message to the user. The
                ' Finally block still restores screen updating and alerts.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' Any error from this helper is swallowed, so it can never stop the import.
                GlobalVariable1.HttpReplace()
            Catch ex_http10 As Exception

            End Try

            ' Only a starting value; ItemCount is used again as the row counter of the delete loop
            ' further down.
            ItemCount = 1

            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is the ADO constant adUseClient, which makes a client-side cursor. In the Open
                ' call, 1 and 3 are adOpenKeyset and adLockOptimistic.
                rs.CursorLocation = 3
                ' Sends the text "Select <field list> from  StatCompanyOperations " over the open
                ' connection. Any failure here is taken to mean Tally is not running or no company
                ' is selected.
                rs.Open("Select " & BlankMasterString & " from  " & SubBlankMasterString & " ", mydbConnection1, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex_http12 As Exception

                End Try

            Catch ex_file As System.Exception
                ' A failed query closes the form after the message. The connection is still open
                ' at this point, so the Finally block closes it.
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Me.Close()
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex_http13 As Exception

            End Try

            ' The new sheet becomes the active sheet, and every later ActiveSheet reference
            ' targets it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Dim EndYearSheetName As String = "EndYear"
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = EndYearSheetName
            Catch ex_http11 As Exception
                ' If a sheet named EndYear already exists, the rename fails and a millisecond
                ' suffix is added, giving for example EndYear_437. The chosen name is kept so the
                ' same sheet can be deleted at the end.
                EndYearSheetName = "EndYear_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = EndYearSheetName
            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex_delim As Exception
            End Try

            ' The query table takes the ADO recordset itself as its connection and writes at A1 of
            ' the active sheet: a header row, then one row for each record.
            MyData_QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs,
                Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' Replaces the shared cDs on GlobalVariable1 with a new, empty DataSet before the
            ' sheet is filled.
            GlobalVariable1.cDs = New DataSet

            '          Write data to the spreadsheet
            MyData_QueryTable.Refresh()

            ' Refresh has already copied the data onto the sheet, so the connection can close
            ' here. Setting it to Nothing stops the Finally block from closing it a second time.
            mydbConnection1.Close()
            mydbConnection1 = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Removes the $ prefix from row-1 headers that had no alias. The 57 assignments
                ' below then overwrite every header with a fixed label anyway.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Each label's column number equals the field's position in the select list. After
                ' transposing, that number becomes the row number, so any change to the field list
                ' must be matched here.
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
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' The used range starts at A1. With a header and one company row, the count is 2
                ' and LastRow is 3, which is the first empty row below the data.
                Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Extends the selection from A1 down and then right to take the whole contiguous
                ' block. A blank cell in column A or in row 1 would cut the block short.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LastRow & "").Select()
                ' The transposed paste writes the block at A{LastRow}. With 57 columns and 2 rows
                ' in, it produces 57 rows and 2 columns: labels in A, values in B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Deletes the original rows from the bottom up so the remaining row numbers stay
                ' valid. With LastRow = 3, rows 2 and 1 go, and the transposed block moves up so
                ' that row n holds field n.
                For ItemCount = LastRow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(ItemCount, 1).Entirerow.delete()
                Next

                Try
                    ' Right-aligns the values in the rows that hold dates, codes and numbers. Each
                    ' selection runs from column B rightwards. Any failure here only skips the
                    ' remaining alignment steps.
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

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch ex_align As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Sets the window split after column 1, so freezing panes keeps the field labels
                ' in column A in view while scrolling right.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Both helpers run on the active sheet. Any error they raise is ignored, so
                    ' the date read below still takes place.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex_harmonise As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' Turns on AutoFilter from A1; errors are ignored.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex_filter As Exception
                End Try

                Try
                    ' Row 47 holds This Year End Date. It is shown with a month name, in the same
                    ' format that the date is read in below.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    ' Setting this format changes only how the cell is displayed. The stored value
                    ' that CDate reads below is not affected.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                Catch ex_copy As Exception
                End Try

                Try
                    ' The date is read from the cell itself, in the same format. If the cell holds
                    ' no parsable date, CDate throws and the picker keeps its previous value.
                    Dim EndDateText As String = Format(CDate(Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Value), "MMM-dd-yyyy")
                    ' EndDate1 holds the month-name text, not a Date value. The picker below is
                    ' set by converting that text back with CDate.
                    EndDate1 = EndDateText
                    Try
                        EndDateText = Format(CDate(EndDateText), "dd-MM-yyyy")
                    Catch ex_format As Exception
                    End Try
                    ' Runs only when both CDate conversions above succeed. Otherwise the catch
                    ' leaves Ext_EndDate and, if the first conversion failed, EndDate1 unchanged.
                    Ext_EndDate.Value = CDate(EndDate1)
                Catch ex_date As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' With alerts off, Excel deletes the sheet without asking for confirmation. The
                ' sheet exists only to produce the date, and its name was fixed when it was
                ' created.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(EndYearSheetName).delete()
                Catch ex_delete As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex_sheet As System.Exception
                ' An error anywhere in the sheet-processing block skips the rest, including the
                ' sheet deletion, so the temporary sheet stays in the workbook.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

        Catch ex_outer As System.Exception
            ' Any other error only ends the progress bar; no message is shown.
            GlobalVariable1.EndProgressBar()
        Finally
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' 1 is the ADO constant adStateOpen.
            If rs IsNot Nothing AndAlso rs.State = 1 Then rs.Close()
            ' The connection is closed here only when it is still open. This covers the paths that
            ' exit before it is closed and set to Nothing after the refresh.
            If mydbConnection1 IsNot Nothing AndAlso mydbConnection1.State = 1 Then mydbConnection1.Close()
        End Try
    End Sub

End Class
