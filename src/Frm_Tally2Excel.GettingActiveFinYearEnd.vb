' Reads one company-details query from an ODBC data source into a scratch worksheet and reshapes
' it so that each field becomes a row. It then takes the This Year End Date value and loads it
' into the form's Dtp_EndDate picker. The scratch sheet is deleted afterwards. The work runs in
' order: open the connection, open a recordset, bind it to an Excel QueryTable, refresh, relabel
' and transpose, read cell B47 through the clipboard, then clean up. GlobalVariable1 supplies the
' shared progress bar and helper steps, and the outer Finally always restores Excel's alert and
' screen-updating flags.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Security.Cryptography

Partial Public Class Frm_Tally2Excel
    Inherits System.Windows.Forms.Form

    ' Start: Manupulation % QCs % Controls _ BG

    ' Start: GettingEndYear

    Private Sub GettingActiveFinYearEnd()
        ' Alerts and repainting stay off for the whole run, so the sheet add, transpose and delete
        ' steps happen without prompts or flicker; the Finally at the end turns both back on, even
        ' after an early Exit Sub.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' The connection is declared outside the Try so that the Finally can still see it and
        ' close it if a later step fails while it is open.
        Dim oODBCConn As Object = Nothing

        Try

            Dim sFields As String = Nothing
            Dim sTables As String = Nothing
            ' These are the 57 columns that are selected, in this order. The header cells written
            ' later by column number (1 to 57) and the row numbers used after the transpose (for
            ' example B47) all depend on this exact order, so adding, removing or moving a field
            ' here shifts every one of them.
            sFields = "$StartingFrom as [Starting From]," & _
                "$BooksFrom as [Books From]," & _
                  "$VatApplDate as [Vat Applicable Date]," & _
              "$Name," & _
            "$BasicCompanyFormalName as [Company Name]," & _
            "$Address," & _
            "$EMail," & _
            "$StateName," & _
            "$PINCode as [PIN]," & _
            "$PhoneNumber as [Phone Number]," & _
            "$CountryName as [Country]," & _
            "$VATPymtPeriod as [Vat Payment Period]," & _
            "$CSTPymtPeriod as [CST Payment Period]," & _
            "$STPymtPeriod as [ST Payment Period]," & _
            "$TDSPymtPeriod as [TDS Payment Period]," & _
            "$TCSPymtPeriod as [TCS Payment Period]," & _
            "$PFPymtPeriod as [PF Payment Period]," & _
            "$PTPymtPeriod as [PT Payment Period]," & _
            "$ESIPymtPeriod as [ESI Payment Period]," & _
            "$STRegNumber as [Service Tax Reg No]," & _
            "$STAssesseeCode as [Service Tax Assessee Code]," & _
            "$STOrgType as [Service Tax Entity Type]," & _
            "$STMajorService as [Service Tax Major Service]," & _
            "$STDivisionCode as [Service Tax Division Code]," & _
            "$STDivisionName as [Service Tax Division Name]," & _
            "$STRangeCode as [Service Tax Range Code]," & _
            "$STRangeName as [Service Tax Range Name]," & _
            "$STCommrtCode as [Service Tax Commrt Code]," & _
            "$STCommrtName as [Service Tax Commrt Name]," & _
            "$STPremisesCodeNo as [Service Tax Premises Code No]," & _
            "$VATDealerType as [VAT Dealer Type]," & _
            "$ConnectName as [Connect Name]," & _
            "$MobileNumbers as [Mobile Numbers]," & _
            "$CompanyNumber as [Company Number in Tally]," & _
            "$StatutoryVersion as [Statutory Version of Tally]," & _
            "$VATPymtDueDate as [VAT Payment Due Date]," & _
            "$CSTPymtDueDate as [CST Payment Due Date]," & _
            "$STPymtDueDate as [ST Payment Due Date]," & _
            "$TDSPymtDueDate as [TDS Payment Due Date]," & _
            "$TCSPymtDueDate as [TCS Payment Due Date]," & _
            "$PFPymtDueDate as [PF Payment Due Date]," & _
            "$PTPymtDueDate as [PT Payment Due Date]," & _
            "$ESIPymtDueDate as [ESI Payment Due Date]," & _
            "$UserAccountIds as [User Account Ids]," & _
            "$_DBName as [Database Name]," & _
            "$_ThisYearBeg as [This Year Begin Date]," & _
            "$_ThisYearEnd as [This Year End Date]," & _
            "$_PrevYearBeg as [Previous Year Begin Date]," & _
            "$_PrevYearEnd as [Previous Year End Date]," & _
            "$_ThisQuarterBeg as [This Quarter Begin Date]," & _
            "$_ThisQuarterEnd as [This Quarter End Date]," & _
            "$_PrevQuarterBeg as [Previous Quarter Begin Date]," & _
            "$_PrevQuarterEnd as [Previous Quarter End Date]," & _
            "$_Name," & _
            "$_Address1," & _
            "$_Address2," & _
            "$_Address3"

            ' This is the only source table queried; the SELECT has no WHERE clause, so every row
            ' it returns lands on the sheet.
            sTables = "StatCompanyOperations"

            Dim clsODBC As Object, i As Integer
            Dim qt As Microsoft.Office.Interop.Excel.QueryTable

            oODBCConn = Nothing
            clsODBC = Nothing

            Try
                ' The pointer size shows whether the host process is 32-bit (4 bytes) or 64-bit (8
                ' bytes), and the matching DSN is chosen from that. For any other size no
                ' connection is opened, and the recordset step below then fails into its "not
                ' opened" message.
                If IntPtr.Size = 4 Then
                    oODBCConn = CreateObject("ADODB.Connection") ' Used when working with 32 Bit OS
                    oODBCConn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    oODBCConn = CreateObject("ADODB.Connection") ' Used when working with 64 Bit OS
                    oODBCConn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the connection fails, the method gives up silently with no message; the
                ' progress bar is ended here, and the Finally still runs after Exit Sub.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' Errors from HttpReplace are deliberately ignored here and at each later call, so a
            ' failure in that helper never stops the import.
            Try
                Call GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try


            i = 1
            Try


                ' A client-side cursor (3) is set before Open, so the whole result is fetched into
                ' the recordset that the QueryTable will read. The Open arguments 1 and 3 are the
                ' ADO keyset cursor type and optimistic lock type.
                clsODBC = CreateObject("ADODB.Recordset")

                clsODBC.CursorLocation = 3 ' adUseClient
                ' >> Open recordset for output
                clsODBC.Open("Select " & sFields & " from  " & sTables & " ", oODBCConn, 1, 3)
                Try
                    Call GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' Any failure to open the recordset, including a missing or unusable connection,
                ' is reported as the application not being open. The form is then closed, and the
                ' Finally still closes the connection.
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub 'Optional 
            End Try
            ' The progress bar starts only after the data source has answered, so the early-exit
            ' paths above never leave a bar that was never started.
            GlobalVariable1.STartProgressBar()
            Try
                Call GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try


            '''For NewSheet1
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try

                ' Adding a sheet makes it active, so ActiveSheet is the new sheet here.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                ' If "EndYear" already exists, the rename fails and a millisecond suffix is used
                ' instead (for example EndYear_417). Two runs in the same millisecond could still
                ' clash, and that error goes to the outer Catch.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear" & "_" & Now.Millisecond
            End Try
            ' The sheet object is kept so that it can be deleted at the end even if its name is
            ' not "EndYear".
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            ' The open ADO recordset itself is passed as the QueryTable connection, with the
            ' output anchored at A1 of the new sheet. Refresh then writes one header row followed
            ' by one row per record.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=clsODBC, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' A fresh shared DataSet is assigned to GlobalVariable1.cDs before the refresh,
            ' replacing whatever that shared field held before.
            GlobalVariable1.cDs = New DataSet()
            qt.Refresh()


            ' After the refresh the connection is no longer needed. Setting it to Nothing makes
            ' the Finally skip a second Close.
            oODBCConn.Close()
            oODBCConn = Nothing
            '''Tab Color 
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Row 1 is selected from A1 to its last filled cell on the right, and any "$" left
                ' in the field names is stripped. The explicit labels written next then overwrite
                ' all 57 header cells in any case.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Each label here is tied to its column number, and so to the position of the
                ' matching field in sFields; the numbers must stay in step with that list.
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

                ' The formatting below is applied before the transpose. After the transpose, only
                ' the alignment settings for specific rows and the autofit that runs later decide
                ' the final look.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' X is the first empty row under the data. For a single record, the used range is
                ' 2 rows, so X = 3.
                Dim X As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                  ' The selection grows from A1 down to the last data row and then right to the
                  ' last column. For one record that is A1:BE2, the 57 columns by 2 rows.
                  Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).select
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & X & "").Select()
                ' The copied block is pasted transposed starting at column A of row X. For one
                ' record, A1:BE2 becomes A3:B59, with labels in column A and values in column B;
                ' each extra record adds another value column.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Rows X-1 down to 1 are deleted, bottom first, which removes the original
                ' untransposed block and lifts the transposed one to row 1. For X = 3, rows 2 and
                ' then 1 go, leaving A1:B57, so row n now holds field n of sFields.
                For i = X - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next i
                Try
                    ' After the transpose, these row numbers map to fields. Rows 1 to 3 hold the
                    ' starting, books and VAT dates, 9 holds PIN, and 24, 26 and 28 hold the
                    ' service-tax codes. Rows 33 to 44 run from mobile numbers to user account
                    ' IDs, and rows 46 to 53 hold the year and quarter dates. Each selection
                    ' extends right across every value column. Alignment failures are ignored.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)) _
                    .Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)) _
                    .Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)) _
                    .Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)) _
                    .Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)) _
                    .Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)) _
                   .Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)) _
                    .Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception
                End Try

                ' A1 is selected before freezing so that the split lands at column A only.
                ' SplitColumn 1 with SplitRow 0 keeps the label column fixed while the value
                ' columns scroll.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                '----FREEZE ROW----
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                Try
                    ' The shared helpers for column names and the worksheet name run against the
                    ' now active reshaped sheet; any error they raise is ignored.
                    Call GlobalVariable1.HormoniseColName()
                    Call GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' B47 is "This Year End Date" for the first record, after the transpose. It
                    ' gets a fixed month-name format so that the text copied to the clipboard can
                    ' be read back as a date.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception
                End Try


                ' The value is read back as the clipboard text, which is the cell's displayed,
                ' formatted text, not its underlying value. For example, "Mar-31-2024" would come
                ' back as that string.
                Dim EndDate As String = Nothing
                Try
                    EndDate = Clipboard.GetText
                    ' The raw clipboard text goes into the class-level EndDate1, and the date
                    ' picker is filled from that text.
                    EndDate1 = EndDate
                    Try
                        ' The reformatting to dd-MM-yyyy is attempted in its own Try, so text that
                        ' cannot be parsed leaves EndDate unchanged without skipping the picker
                        ' assignment.
                        EndDate = Format(CDate(EndDate), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    ' If CDate cannot parse the copied text, for example when B47 is empty, the
                    ' picker keeps its previous value, because the error is swallowed.
                    Dtp_EndDate.Value = CDate(EndDate1)
                Catch ex As Exception
                End Try

                ''' Delete Temp Sheet -ActiveFinYearEnd
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                ' Alerts are turned off again just before the delete, because deleting a sheet
                ' with data would otherwise show a confirmation prompt.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The sheet is deleted first by its saved name, then through the saved object
                    ' if lookup by name fails. The reshaped data is therefore never left in the
                    ' workbook on the success path.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' On any failure in the sheet steps, the temporary sheet may remain; screen
                ' updating is restored by the Finally below.
                GlobalVariable1.EndProgressBar()
                ' Alerts are restored here, but the progress bar is also ended again just after
                ' this block. A failure in the sheet steps therefore calls EndProgressBar twice.
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' On the success path this is the only place the progress bar is ended.
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        Finally
            ' State 0 is the ADO closed state. The connection is closed only if it still exists
            ' and is open, which happens when a step between opening it and the explicit Close
            ' failed.
            If oODBCConn IsNot Nothing AndAlso oODBCConn.State <> 0 Then oODBCConn.Close()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub

    ' End: GettingEndYear

End Class
