' Reads company details from an ODBC data source through ADO and loads them onto a temporary
' worksheet. It then takes the current financial year's begin date from that sheet and puts it in
' the form's start-date picker. The recordset goes into the sheet through a QueryTable, the header
' row is relabelled, and the block is transposed so each field becomes a row with its label in
' column A. The "This Year Begin Date" cell is formatted and copied through the clipboard into
' StartDate1 and Dtp_StartDate. Alerts and screen updating are switched off on entry and restored
' in Finally, which also closes any connection left open.
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports S = System.IO
Imports System.Management
Imports System.Data.SqlClient
Imports System.Xml

Partial Public Class Frm_MultipleCompanyTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs as one pass with no parameters and leaves its result in StartDate1 and Dtp_StartDate.
    ''' When the pass completes, the worksheet it created is deleted again.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()

        ' Alerts stay off for the whole pass so the later sheet deletion does not stop for a
        ' confirmation prompt.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Both are declared outside the Try so that the outer Catch can remove the added sheet and
        ' Finally can close the connection.
        Dim Cnndata As Object = Nothing
        Dim AddedSheet As Object = Nothing

        Try

            Dim StrFieldnames As String = Nothing
            Dim StrTableName As String = Nothing

            ' Each field except the five Name and Address fields gets a bracketed alias, so the
            ' QueryTable header shows readable names. The unaliased fields keep their leading "$",
            ' which is stripped from row 1 later. There are 57 fields, matching the 57 header
            ' cells written below.
            StrFieldnames = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            StrTableName = "StatCompanyOperations"

            Dim qtClosing As QueryTable

            Dim RecData As Object = Nothing

            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. ODBC data sources are
            ' registered per bitness, so the DSN is chosen to match the process. If the open
            ' fails, the method leaves early; Finally still runs and restores alerts and screen
            ' updating.
            Try
                '******** FOR 32 BIT USERS ************
                If IntPtr.Size = 4 Then
                    Cnndata = CreateObject("ADODB.Connection")
                    Cnndata.Open("DSN=TallyODBC_9000;")
                    '******** FOR 64 BIT USERS ************
                ElseIf IntPtr.Size = 8 Then
                    Cnndata = CreateObject("ADODB.Connection")
                    Cnndata.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try

            Dim i As Integer = 1

            Try

                RecData = CreateObject("ADODB.Recordset")

                ' 3 is ADO's client-side cursor. The Open arguments 1 and 3 are a keyset cursor
                ' and optimistic locking. A client cursor keeps the full result available for the
                ' QueryTable to read.
                RecData.CursorLocation = 3
                RecData.Open("Select " & StrFieldnames & " from  " & StrTableName & " ", Cnndata, 1, 3)

                Try

                    Call HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception

                Call HttpReplace()
                EndProgressBar()
                Exit Sub

            End Try

            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try
            '''''''''''''''''''''''''''''''''''''''''''''''''''''Copy Data to Sheet

            AddedSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            ' If a sheet named "StartYear" already exists, the rename fails. The fallback appends
            ' the current millisecond, for example "StartYear_437". StrSheetName keeps whichever
            ' name succeeded so the same sheet can be deleted at the end.
            Dim StrSheetName As String = "StartYear"
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = StrSheetName
            Catch ex As Exception
                StrSheetName = "StartYear_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = StrSheetName

            End Try

            Try
                Call Delimiters()
            Catch ex As Exception

            End Try

            ' The recordset is bound to cell A1 of the active sheet. Refresh writes a header row
            ' followed by one row per record.
            qtClosing = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RecData, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet

            qtClosing.Refresh()
            ' The connection is set to Nothing after closing so Finally does not try to close it a
            ' second time.
            Cnndata.Close()

            Cnndata = Nothing

            ' -----------------------------------------------------------
            'Formatting

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Only the contiguous header cells from A1 to the right are searched, so a "$" in
                ' the data rows is left unchanged.
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart,
                SearchOrder:=XlSearchOrder.xlByRows,
                MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Every header cell in columns 1 to 57 is overwritten in the order of the query's
                ' field list. After the transpose, this column number becomes the row number of
                ' each field, and the cell addresses used below depend on that order.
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

                Dim Rws1 As Integer

                ' Rws1 is the first row below the data. With a header and one company, the used
                ' range is 2 rows, so Rws1 is 3.
                Rws1 = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                ' The block from A1 down and to the right is copied, covering the header and every
                ' record.
                Globals.ThisAddIn.Application.Selection.Copy()

                Dim rwcd As String
                rwcd = "A" & Rws1
                Globals.ThisAddIn.Application.ActiveSheet.Range(rwcd & "").Select()
                ' The block is pasted transposed at row Rws1, so each field becomes a row and each
                ' record becomes a column. In the 2-row example, 57 columns by 2 rows become
                ' A3:B59.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:= _
                Excel.XlPasteType.xlPasteAll, Operation:= _
                Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, _
                SkipBlanks:=False, Transpose:=True)

                ' Deleting from the bottom up keeps each index pointing at an original row. Once
                ' rows Rws1-1 to 1 are removed, the transposed block moves up to start at A1. In
                ' the example, rows 2 and 1 are deleted, leaving labels in A1:A57 and values in
                ' B1:B57.
                For i = Rws1 - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next

                Try

                    ' These row addresses follow the header order. Rows 1 to 3, 9, 24, 26, 28, 33
                    ' to 44 and 46 to 53 hold the fields given right alignment. Extending to the
                    ' right covers every record's column. Any failure here only skips alignment.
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
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                With Globals.ThisAddIn.Application.ActiveWindow
                    ' Splitting after column A and freezing keeps the field labels visible while
                    ' scrolling across records.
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
                    ' After the transpose, row 46 holds "This Year Begin Date", and column B holds
                    ' the first record's value. Setting the number format first fixes the text
                    ' form that Copy places on the clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try

                Try
                    ' The date is read back as clipboard text, so its format is the one just set
                    ' on B46.
                    Dim paste1 As String = System.Windows.Forms.Clipboard.GetText()

                    ' StartDate1 receives the raw clipboard text, and that text is what the picker
                    ' below parses.
                    StartDate1 = paste1

                    Try
                        paste1 = Format(CDate(paste1), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' If CDate cannot parse the text, the Catch leaves the picker's previous value
                    ' in place.
                    Dtp_StartDate.Value = CDate(StartDate1)
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try
                    ' The worksheet was only a staging area for the date and is deleted once the
                    ' value has been read. A failed delete is ignored.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(StrSheetName).delete()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            EndProgressBar()

        Catch ex As Exception
            ' For errors outside the inner block, the sheet added earlier is removed if it was
            ' created.
            EndProgressBar()
            Try
                If AddedSheet IsNot Nothing Then AddedSheet.Delete()
            Catch ex2 As Exception

            End Try

        Finally
            ' Finally runs on every exit, including the early Exit Sub paths. It closes a
            ' connection that is still open and restores both application settings.
            If Cnndata IsNot Nothing Then
                Try
                    Cnndata.Close()
                Catch ex2 As Exception

                End Try
            End If
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub

End Class
