' Builds an Excel worksheet of company statutory details read over ODBC. One ADO query selects a
' fixed list of fields, a QueryTable writes the result onto a new sheet, and the sheet is then
' transposed so each field sits on its own row with its label in column A. The connection and
' recordset exist only inside StatutoryInfo and are closed in a Finally once the QueryTable has
' refreshed. A failure to connect or query shows a message, stops the progress display and returns
' early. Several later steps have their own Try blocks, so a failure there leaves the sheet as far
' as it got rather than aborting.
Imports System.Windows.Forms

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports WINCER_Tab
Imports WINCER_PF

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole import and layout in one pass. It writes the form-level names GFName,
    ''' Act_SheetName and cDs, and it reads Act_SheetName_Dup and GlobalVariable1.Act_SheetName to
    ''' copy a block from another sheet. The outermost Try swallows anything left over, so the
    ''' caller never sees an exception.
    ''' </summary>
    Public Sub StatutoryInfo()
        Try
            ' Shows the wait message before the ODBC work starts, because the query and QueryTable
            ' refresh block this thread until they finish.
            Call processThread.Show("Loading Statutory Info Results...Please Wait")
            Try

                Dim strFields As String = Nothing
                Dim strSheetName As String = Nothing

                ' Each "$Field as [Alias]" term fixes a column by position. The later header
                ' writes and the right-alignment rows rely on exactly this order of 56 fields.
                ' Adding, removing or reordering a field here means updating both the Cells(1, n)
                ' captions and the B-column row numbers further down.
                strFields = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
                ' Used as the FROM target of the query, so it names the ODBC source's collection
                ' or table rather than an Excel sheet.
                strSheetName = "StatCompanyOperations"
                Dim qt As QueryTable
                Dim objcn = Nothing
                Dim objrs = Nothing
                Dim I As Integer

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The DSN must
                    ' match the bitness of the running Excel process, so each branch opens a
                    ' different data source name.
                    If IntPtr.Size = 4 Then

                        objcn = CreateObject("ADODB.Connection")
                        objcn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then

                        objcn = CreateObject("ADODB.Connection")
                        objcn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' On a failed Open, the method cleans up the progress display, tells the user
                    ' and puts ScreenUpdating back to True so Excel redraws before the early Exit
                    ' Sub.
                    HttpReplace()
                    EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    ' Called again after each stage. Any error it raises is deliberately ignored
                    ' so it cannot stop the import.
                    HttpReplace()
                Catch ex As Exception
                End Try

                I = 1
                Try
                    objrs = CreateObject("ADODB.Recordset")
                    ' CursorLocation 3 is adUseClient, and Open's arguments 1 and 3 are
                    ' adOpenKeyset and adLockOptimistic. With a client-side cursor, the QueryTable
                    ' can read the full recordset after it is handed over below.
                    objrs.CursorLocation = 3
                    ' The SQL is built by plain concatenation of the two fixed strings above. A
                    ' single stray character in strFields makes Open throw, which lands in the
                    ' catch below and is reported as the data source not being open.
                    objrs.Open("Select " & strFields & " from  " & strSheetName & " ", objcn, 1, 3)

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' Both connection failure and query failure end the same way: close the
                    ' connection, show the same message and return before any sheet is created.
                    objcn.Close()
                    HttpReplace()
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

                Try
                ' The Finally of this Try closes the recordset and connection even if adding the
                ' sheet or refreshing the QueryTable throws. The error then goes to the outer
                ' catch, which only ends the progress bar.
                GFName = "StatutoryInformation"
                ' Sheets.Add makes the new sheet active, and every ActiveSheet reference that
                ' follows relies on it staying active.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' Renaming throws if a sheet with this name already exists in the workbook.
                    ' Act_SheetName records whichever name actually stuck.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_StatutoryInfo"
                    Act_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                    ' The fallback appends the current millisecond (0 to 999), for example
                    ' Mst_StatutoryInfo_437. A clash is still possible, and if it happens this
                    ' line throws out to the outer catch.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_StatutoryInfo" & "_" & Now.Millisecond
                    Act_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End Try
                Try
                    Call Delimiters()
                Catch ex As Exception
                End Try

                ' The QueryTable reads straight from the open ADO recordset and writes field names
                ' in row 1 with data starting in row 2, anchored at A1 of the new sheet.
                qt = Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=objrs, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))
                cDs = New DataSet()

                ' Refresh pulls the rows synchronously. It must finish before the Finally closes
                ' objrs and objcn, otherwise the QueryTable would have no source to read.
                Call qt.Refresh()
                Finally
                    objrs.Close()
                    Call objcn.Close()
                    objcn = Nothing
                End Try

                Try
                    ' Alerts stay off for the whole layout phase so that the row deletes and the
                    ' later sheet delete do not stop for confirmation. They are switched back on
                    ' at the end of this block or in its catch.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    ' Strips any "$" left in the header row by the field expressions. The captions
                    ' are then overwritten one by one below anyway.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, Matchcase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    ' Captions are set by column position, matching the order of strFields, so
                    ' column n here must describe the nth selected field.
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
                    Globals.ThisAddIn.Application.Cells(1, 44).value = "DataBase Name in Tally"
                    Globals.ThisAddIn.Application.Cells(1, 45).value = "This Year Begin Date"
                    Globals.ThisAddIn.Application.Cells(1, 46).value = "This Year End Date"
                    Globals.ThisAddIn.Application.Cells(1, 47).value = "Previous Year Begin Date"
                    Globals.ThisAddIn.Application.Cells(1, 48).value = "Previous Year End Date"
                    Globals.ThisAddIn.Application.Cells(1, 49).value = "This Quarter Begin Date"
                    Globals.ThisAddIn.Application.Cells(1, 50).value = "This Quarter End Date"
                    Globals.ThisAddIn.Application.Cells(1, 51).value = "Previous Quarter Begin Date"
                    Globals.ThisAddIn.Application.Cells(1, 52).value = "Previous Quarter End Date"
                    Globals.ThisAddIn.Application.Cells(1, 53).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 54).value = "Address1"
                    Globals.ThisAddIn.Application.Cells(1, 55).value = "Address2"
                    Globals.ThisAddIn.Application.Cells(1, 56).value = "Address3"

                    ' ColorIndex 4 picks an entry of Excel's default colour palette for the sheet
                    ' tab.
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    ' UsedRange starts at A1 on this fresh sheet, so its row count is header plus
                    ' data rows. R is the first empty row below them. For example, a header and
                    ' one data row give a count of 2, so R = 3.
                    Dim R As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' This Select and the next one expand from A1 down and then right, selecting
                    ' the header and data block that was just written, so that block is what gets
                    ' copied.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & R & "").Select()
                    ' Transpose:=True pastes the block turned on its side at A{R}. With one data
                    ' row, 2 rows by 56 columns becomes 56 rows by 2 columns: captions in A and
                    ' values in B, starting at row 3.
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                    ' Deletes the original rows from R-1 back to 1. Working bottom-up keeps each
                    ' remaining index valid while rows shift, and when the loop ends the
                    ' transposed block has moved up to start at row 1.
                    For I = R - 1 To 1 Step -1
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(I, 1).Entirerow.delete()
                    Next

                    Try
                        ' After the transpose, sheet row n holds field n. Rows 1 to 3 are the
                        ' three date fields, and B through the last filled column is right-aligned
                        ' for them.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                        ' Row 9 is PIN. Rows 24, 26 and 28 below are the Service Tax division,
                        ' range and commissionerate codes, so these numeric-looking values line up
                        ' on the right.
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

                        ' Rows 33 to 45 run from Mobile Numbers to This Year Begin Date, and rows
                        ' 46 to 53 from This Year End Date to the second Name field. These row
                        ' numbers only stay correct while strFields keeps its current order.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B45").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' A split at column 1 with no row split, then frozen, keeps the caption column
                    ' A visible while the user scrolls right across values.
                    With Globals.ThisAddIn.Application.ActiveWindow
                        .SplitColumn = 1
                        .SplitRow = 0
                    End With
                    Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Try
                        ' Called between layout and the cross-sheet copy below. Any error it
                        ' raises is ignored, and the copy still runs.
                        Regn_Config_Info_Gen()
                    Catch ex As Exception

                    End Try
                    Try

                        ' Copies A1:B17 from the sheet named by Act_SheetName_Dup onto the result
                        ' sheet, and then deletes that source sheet. If the sheet is missing, the
                        ' whole step is skipped by the empty catch.
                        Globals.ThisAddIn.Application.Sheets(Act_SheetName_Dup).Select()
                        Globals.ThisAddIn.Application("A1:B17").Select()
                        Globals.ThisAddIn.Application.Selection.Copy()

                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(GlobalVariable1.Act_SheetName).Select()
                        ' A58 sits below the 56 transposed rows, leaving row 57 empty as a gap
                        ' between the two blocks.
                        Globals.ThisAddIn.Application("A58").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Paste()
                        Globals.ThisAddIn.Application("B1").Select()
                        Globals.ThisAddIn.Application.Sheets(Act_SheetName_Dup).Select()
                        Globals.ThisAddIn.Application.Application.CutCopyMode = False
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        ' Deletes whichever sheets are selected in the active window. The source
                        ' sheet is selected again just before this line so the delete targets it
                        ' rather than the result sheet. DisplayAlerts is False here, so no
                        ' confirmation is shown.
                        Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                        Globals.ThisAddIn.Application.Sheets(GlobalVariable1.Act_SheetName).Select()

                    Catch ex As Exception

                    End Try
                    Try
                        ' Puts the A1 and B1 alignment back explicitly after the pasted block and
                        ' earlier ranges changed it: caption left, value right, both vertically
                        ' centred and unwrapped.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        With Globals.ThisAddIn.Application.Selection
                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                            .WrapText = False
                            .Orientation = 0
                            .AddIndent = False
                            .IndentLevel = 0
                            .ShrinkToFit = False
                            .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                            .MergeCells = False
                        End With
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                        With Globals.ThisAddIn.Application.Selection
                            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                            .WrapText = False
                            .Orientation = 0
                            .AddIndent = False
                            .IndentLevel = 0
                            .ShrinkToFit = False
                            .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                            .MergeCells = False
                        End With
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    ' Alerts come back on only on this success path. The catch below restores them
                    ' when any earlier step in the layout block throws.
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception
                    ' A layout failure stops the progress display and leaves the partly formatted
                    ' sheet in place. The recordset and connection have already been closed by the
                    ' earlier Finally.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
            Catch ex As Exception
                ' Reached when adding the sheet or refreshing the QueryTable throws past that
                ' Finally. In that case only the progress display is ended.
                EndProgressBar()
            End Try

        Catch ex As Exception
        End Try
    End Sub
End Class
