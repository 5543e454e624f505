' Reads company and financial-year details from Tally through an ODBC data source into a temporary
' Excel sheet and uses that sheet to set the form's start date. The routine queries one row set
' from StatCompanyOperations and loads it with a QueryTable. It replaces the raw `$` field headers
' with fixed labels, then transposes the block so each field becomes one row. After that it reads
' the This Year Begin Date cell through the clipboard and deletes the sheet. Excel alerts and
' screen updating are turned off for the run, and the outer Finally turns them back on.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop

Partial Public Class Frm_JournalReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Overwrites the shared field cDs with a new DataSet, sets StartDate1 and the value of
    ''' Dtp_StartDate_Vch, and calls EndProgressBar on each exit path. A failed connection or query
    ''' returns quietly without changing the start date.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' These two settings sit before the Try, but the Finally at the end restores both on every
        ' exit, including the early Exit Sub paths.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim Strsql, ColumnNames As String
            Strsql = Nothing
            ColumnNames = Nothing
            ' The position of each field in this list matters. After transposition, field n lands
            ' in row n of the sheet. The header labels written further down and the fixed cells B1
            ' to B53 and B46 all assume exactly this order of 57 fields.
            Strsql = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name," _
                & "$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN]," _
                & "$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period]," _
                & "$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period]," _
                & "$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period]," _
                & "$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code]," _
                & "$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code]," _
                & "$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code]," _
                & "$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code]," _
                & "$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type]," _
                & "$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers]," _
                & "$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally]," _
                & "$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date]," _
                & "$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date]," _
                & "$PTPymtDueDate as [Prof. Tax Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date]," _
                & "$UserAccountIds as [User Account Ids],$_DBName as [Database Name]," _
                & "$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date]," _
                & "$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date]," _
                & "$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date]," _
                & "$_Name,$_Address1,$_Address2,$_Address3"
            ' Despite its name, this holds the table used in the FROM clause, not column names.
            ColumnNames = "StatCompanyOperations"
            Dim qtTallyConnection As Excel.QueryTable
            Dim cnTallyConnection As Object = Nothing
            Dim rsTallyRecordset As Object = Nothing
            Dim XcelColLoop As Integer
            Try
                ' The DSN is chosen by process bitness: a 4-byte pointer means a 32-bit Excel
                ' process, and an 8-byte pointer means a 64-bit one. ADO is late-bound through
                ' CreateObject, so no reference to the ADO type library is needed.
                If IntPtr.Size = 4 Then
                    cnTallyConnection = CreateObject("ADODB.Connection")
                    cnTallyConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cnTallyConnection = CreateObject("ADODB.Connection")
                    cnTallyConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the data source cannot be opened, the routine gives up without showing an
                ' error; the Finally block still restores alerts.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' Errors from HttpReplace are swallowed here and at its other calls, so its
                ' outcome never stops the import.
                HttpReplace()
            Catch
            End Try

            XcelColLoop = 1
            Try
                rsTallyRecordset = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, so the whole result is fetched to the client; the later Open
                ' uses cursor type 1 (adOpenKeyset) and lock type 3 (adLockOptimistic).
                rsTallyRecordset.CursorLocation = 3
                ' The statement text becomes "Select $StartingFrom as [Starting From], … from
                ' StatCompanyOperations ".
                rsTallyRecordset.Open("Select " & Strsql & " from  " & ColumnNames & " ", cnTallyConnection, 1, 3)
                Try
                    HttpReplace()
                Catch
                End Try
            Catch
                ' A failed query closes the connection and leaves before any sheet has been added,
                ' so nothing needs to be cleaned up in the workbook.
                cnTallyConnection.Close()
                HttpReplace()
                EndProgressBar()
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch
            End Try

            ' The new sheet becomes the active sheet, and every later ActiveSheet reference relies
            ' on that. StartSheet keeps a handle to it, so it can still be deleted after later
            ' renaming.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim StartSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                ' Setting a name already used in the workbook throws, so the fallback adds the
                ' current millisecond, for example StartYear_437.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond
            End Try

            Try
                Delimiters()
            Catch
            End Try

            Try
                ' The QueryTable is bound directly to the open ADO recordset and writes its output
                ' from A1 on the sheet just added.
                qtTallyConnection = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rsTallyRecordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                cDs = New DataSet
                ' BackgroundQuery False makes the refresh finish before the next line runs.
                ' Without it, the recordset and connection could be closed while data is still
                ' being fetched.
                qtTallyConnection.Refresh(BackgroundQuery:=False)
            Catch
                ' On a load failure the helper sheet is removed and the exception is rethrown. The
                ' outer Catch then ends the progress bar, and Finally restores Excel settings.
                StartSheet.Delete
                rsTallyRecordset.Close()
                cnTallyConnection.Close()
                Throw
            End Try
            ' The data already sits on the sheet, so the recordset and connection are no longer needed.
            rsTallyRecordset.Close()
            rsTallyRecordset = Nothing
            cnTallyConnection.Close()
            cnTallyConnection = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' This selects row 1 from A1 to the last filled cell and strips any `$` still left
                ' in the header text.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' The labels are written by fixed column index, so a change to the select list
                ' order must be repeated here.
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

                ' This colours the sheet tab, autofits columns and aligns the used range top-left
                ' before the layout is changed.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' This row is the first free row below the data, where the transposed copy goes.
                ' With one header row and one company row, UsedRange has 2 rows, so the value is
                ' 3. The range A1 to BE2 is pasted transposed at A3, giving A3:B59: labels in
                ' column A, values in column B.
                Dim getInteger2 As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & getInteger2 & "").Select
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Rows are deleted from getInteger2-1 back to 1, so each index still points at an
                ' original row when it is removed. In the example, rows 2 and then 1 are deleted,
                ' which moves the transposed block up to A1:B57.
                For XcelColLoop = getInteger2 - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(XcelColLoop, 1).Entirerow.delete
                Next

                Try
                    ' Right alignment is applied only to rows holding date, code or number fields
                    ' in the transposed layout (rows 1–3, 9, 24, 26, 28, 33–44 and 46–53).
                    ' Extending to the right also covers any further value columns. Any failure
                    ' here only loses formatting.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try

                ' Splitting after column 1 and freezing panes keeps the label column visible while
                ' scrolling across value columns.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try
                    ' Failures in these two calls are ignored so that the date can still be read
                    ' afterwards.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' Row 46 holds This Year Begin Date, according to the field order. Formatting
                    ' B46 as MMM-dd-yyyy before copying means the clipboard receives the date as
                    ' displayed text in that pattern.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception
                End Try
                Try
                    ' The clipboard text is the displayed cell text, so StartDate1 gets the
                    ' MMM-dd-yyyy form. This overwrites whatever the user had on the clipboard.
                    Dim qq As String = Windows.Forms.Clipboard.GetText

                    StartDate1 = qq

                    Try
                        qq = Format(CDate(qq), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' Any failure while reading or assigning the date is swallowed, so the control
                    ' keeps its previous value.
                    Dtp_StartDate_Vch.Value = StartDate1
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                ' With alerts off, Excel deletes the helper sheet without asking for confirmation;
                ' the sheet only served as a conversion area.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    StartSheet.Delete
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' If the formatting or transposition fails, the helper sheet is still removed and
                ' the progress bar is ended. The exception is not passed on, so the routine then
                ' continues to the EndProgressBar call below it.
                Try
                    StartSheet.Delete
                Catch
                End Try
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            EndProgressBar()
        Catch ex As Exception
            ' Exceptions rethrown from the QueryTable load, or raised anywhere else in the outer
            ' block, end here without any message.
            EndProgressBar()
        Finally
            ' Runs on every exit from the outer Try, so Excel is never left with screen updating
            ' or alerts turned off.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

End Class
