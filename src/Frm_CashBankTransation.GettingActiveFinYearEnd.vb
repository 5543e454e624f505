' Reads a company's settings and period dates through an ADO connection to an ODBC data source,
' and uses the current financial year's end date to fill the form's ending-period text boxes and
' date pickers. The data passes through a temporary worksheet. A query table pulls the recordset
' into the active Excel workbook, the sheet is relabelled and transposed so each field sits in its
' own row, and the year-end value is read back from cell B47 through the clipboard. The recordset
' and connection are closed once the refresh ends, and the temporary sheet is deleted afterwards.
' Excel alerts and screen updating stay off for the run, and the progress bar started before
' connecting is ended on each path out.
Imports Microsoft.VisualBasic.FileIO
Imports System.Math
Imports System.Data.OleDb
Imports Microsoft.Office.Interop

Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

#Region "Get Active Financial Year End date"
    ''' <summary>
    ''' Takes no input and returns nothing; its result is the values left in EndDate1, the three
    ''' ending-period text boxes and the three date pickers. A failed connection returns without
    ''' touching any of them, and a failed query closes the form.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Both switches stay off while the sheet is created, transposed and deleted, so those
        ' steps are not redrawn and the deletion does not prompt. Screen updating is switched back
        ' on at the end and on the early exits.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try
            Dim strField As String = Nothing
            Dim strTable As String = Nothing

            ' The order of this select list fixes the column order of the result, and everything
            ' later depends on it. Field n lands in column n, then in row n after transposing, so
            ' the 47th field, This Year End Date, ends up in B47. Adding, removing or reordering
            ' fields shifts the header texts, the right-aligned rows and the cell read as the year
            ' end.
            strField = _
            "$StartingFrom as [Starting From]," & _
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

            ' The table is queried with no WHERE clause; only the first record's value in B47 is
            ' used later.
            strTable = "StatCompanyOperations"

            GlobalVariable1.STartProgressBar()

            Dim TallyConn As Object = Nothing
            Dim rs As Object = Nothing
            Dim i As Integer

            Try
                ' IntPtr.Size gives the process bitness: 4 bytes picks the 32-bit DSN and 8 bytes
                ' the 64-bit one. The DSN must therefore exist for the bitness Excel runs in. If
                ' neither case matches, TallyConn stays Nothing and the recordset open below fails
                ' into its handler.
                If IntPtr.Size = 4 Then
                    TallyConn = CreateObject("ADODB.Connection")
                    TallyConn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    TallyConn = CreateObject("ADODB.Connection")
                    TallyConn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection ends quietly: the progress bar stops, drawing resumes, and
                ' the method returns with no message and the form unchanged.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Failures of this call are swallowed here and at each later call, so the flow
                ' never depends on it succeeding.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            i = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                rs.CursorLocation = 3    ' 3 = adUseClient 
                ' Cursor type 1 and lock type 3 are the ADO keyset and optimistic values. The
                ' client-side cursor set above keeps the fetched rows in the recordset for the
                ' query table to read.
                rs.Open("Select " & strField & " from  " & strTable & " ", TallyConn, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Any failure opening the recordset is treated as the source not being open. The
                ' connection is closed if it exists, the user is told, and the form is closed, so
                ' none of the later steps run.
                If TallyConn IsNot Nothing Then TallyConn.Close()
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Me.Close()
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet the active one. Every later ActiveSheet reference
            ' relies on that, so switching sheets in between would send the writes elsewhere.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim strTempSheet As String = "EndYear"
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = strTempSheet
            Catch ex As Exception
                ' Renaming fails when the workbook already has a sheet with that name. The
                ' fallback appends the current millisecond, giving a name such as EndYear_482, and
                ' strTempSheet keeps whichever name was used so the sheet can be deleted later.
                strTempSheet = "EndYear" & "_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = strTempSheet
            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            Try
                ' Worksheets(ActiveSheet.index) is the active sheet itself. The query table is
                ' bound to the open recordset and anchored at A1, so field names go to row 1 and
                ' each record to a row below. Refresh has to finish before the Finally block
                ' closes rs and the connection.
                With CType(Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1")), Excel.QueryTable)
                    GlobalVariable1.cDs = New Data.DataSet
                    .Refresh()
                End With
            Finally
                ' The recordset and connection are released once the refresh ends, whether or not
                ' it succeeded.
                If rs.State <> 0 Then rs.Close()
                rs = Nothing
                If TallyConn.State <> 0 Then TallyConn.Close()
                TallyConn = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Starting at A1 and extending to the last filled cell on the right covers the
                ' whole header row, and the partial-match replace removes every "$" in it.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    .Select()
                End With
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
                            :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                            ReplaceFormat:=False)
                ' Headers are set by position. The 57 texts line up with the 57 selected fields
                ' only while the select list keeps its order.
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
                Dim pasteRow As Integer
                ' pasteRow is the first row below the used range. With the header plus one record,
                ' UsedRange has 2 rows, so pasteRow is 3 and the transposed block starts at A3.
                pasteRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The copied block grows from A1 down column A and then right along row 1. A blank
                ' cell in column A would stop End there and leave later records out of the copy.
                With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown))
                    .Select()
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    .Select()
                End With
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & pasteRow & "").Select()
                ' Transposing puts the field labels in column A and each record's values in column
                ' B onward, so field n sits in row pasteRow + n - 1.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, _
                Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, _
                SkipBlanks:=False, Transpose:=True)
                ' Deleting from pasteRow - 1 down to 1, bottom first, keeps the remaining row
                ' numbers valid during the loop. With pasteRow 3, rows 2 and then 1 go, and the
                ' block shifts up so field n sits in row n.
                For i = pasteRow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next
                Try
                    ' These rows follow the field order. Rows 1 to 3 are the first three date
                    ' fields, 9 is PIN, 24, 26 and 28 are the division, range and Commrt codes, 33
                    ' to 44 run from Mobile Numbers to User Account Ids, and 46 to 53 are the year
                    ' and quarter dates. Each selection extends right to cover every record
                    ' column, and a failure only skips the remaining alignments.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                        .Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                        .Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                        .Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                        .Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                        .Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                        .Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                        .Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' A split at column 1 with no row split, then frozen, keeps the labels in
                    ' column A visible while scrolling across the record columns.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With

                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' Failures of these two calls are ignored and the layout continues.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' B47 holds This Year End Date for the first record. Giving it a
                    ' three-letter-month format and copying it puts that displayed text on the
                    ' clipboard, which is where the value is read from next.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try


                Try
                    ' Clipboard.GetText returns the copied cell as text in the format set above.
                    ' EndDate1 keeps that raw text, while pstDate is converted to day-month-year
                    ' with dashes whenever CDate can parse it. If parsing fails, the text boxes
                    ' receive the raw clipboard text.
                    Dim pstDate As String = Clipboard.GetText()

                    EndDate1 = pstDate
                    Try
                        pstDate = Format(CDate(pstDate), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    Txt_EndingPeriod.Text = pstDate
                    Txt_EndingPeriod_CT.Text = pstDate
                    Txt_EndingPeriod_BT.Text = pstDate

                    ' The pickers get EndDate1, not the reformatted pstDate. If that value cannot
                    ' become a date, the assignment throws, the text boxes keep their new values,
                    ' and the remaining pickers are left unset.
                    Dtp_EndDate.Value = EndDate1
                    Dtp_EndDate_CT.Value = EndDate1
                    Dtp_EndDate_BT.Value = EndDate1
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try
                    ' With alerts off, the temporary sheet is deleted without a confirmation
                    ' prompt. It only carried the data used to read B47, and a failed delete is
                    ' ignored.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(strTempSheet).delete
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' Any failure in the layout steps lands here. The temporary sheet is removed if it
                ' exists, alerts are restored and the exception message is shown. Execution then
                ' continues to the progress bar call below rather than returning.
                GlobalVariable1.EndProgressBar()
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(strTempSheet).delete
                Catch ex2 As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            ' Reached both on the normal path and after the inner handler has already ended the
            ' progress bar.
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception

            ' The outer handler only stops the progress bar; screen updating is still restored on
            ' the next line.
            GlobalVariable1.EndProgressBar()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub


#End Region

End Class
