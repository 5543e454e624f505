' Pulls the query result from an ODBC data source through ADO into a temporary worksheet, then
' takes the current-year begin date from it to fill the form's start date fields and picker. The
' DSN is chosen by the bitness of the process. The recordset is fed to an Excel QueryTable at A1,
' and its 57 columns are relabelled, transposed into label and value rows, and formatted. Row 46
' of the transposed block holds the year-begin value, which is formatted, copied and read back
' from the clipboard into StartDate1, StartingDate and Dtp_StartDate. The temporary sheet is then
' deleted, and the Finally block restores Excel's alert and screen-updating flags and closes any
' connection an early return left open.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Runtime
Imports System.Security.Cryptography
Imports System.Net.Mail

Partial Public Class Frm_LedgersWithDailyBreakUps
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every failure is caught inside, so a caller can only see that it failed because the start
    ''' date fields and the picker keep their previous values. It needs an active workbook in the
    ''' host Excel instance.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        'THE FOLLOWING CODE WILL SHOW THE ACTIVE FINANCIAL YEAR FROM TALLY
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Declared outside the Try so the Finally block can still reach it and close it after a
        ' Return or an exception.
        Dim objConnection As Object = Nothing
        Try
            Dim CHECKSTRING1 As String = Nothing
            Dim objRecordSet As Object = Nothing
            Dim mSQL1 As String = Nothing
            ' The 57 $-prefixed fields map one to one, in order, to the 57 header cells written
            ' further down and, after the transpose, to rows 1 to 57. Adding, removing or
            ' reordering a field means changing those labels, the alignment row numbers and the
            ' B46 lookup.
            CHECKSTRING1 = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            mSQL1 = "StatCompanyOperations"
            Dim pt As QueryTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one; the ODBC driver has
                ' to match the bitness of the Excel process, so each case opens its own DSN.
                If IntPtr.Size = 4 Then
                    objConnection = CreateObject("ADODB.Connection")
                    objConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    objConnection = CreateObject("ADODB.Connection")
                    objConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection ends the run here, before any sheet is created; the Finally
                ' block still runs on this Return.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try
            ' Exceptions from HttpReplace are ignored at each of these calls, so none of them can
            ' stop the import.
            Try
                GlobalVariable1.HttpReplace()
            Catch ns As Exception

            End Try

            ' i is only used as the counter of the row-delete loop further down, which overwrites
            ' this 1.
            Dim i As Integer = 1
            Try
                objRecordSet = CreateObject("ADODB.Recordset")
                ' In ADO, CursorLocation 3 is a client-side cursor, and the Open arguments 1 and 3
                ' ask for a keyset cursor with optimistic locking.
                objRecordSet.CursorLocation = 3
                '-- Open recordset with SQL
                objRecordSet.Open("Select " & CHECKSTRING1 & " from  " & mSQL1 & " ", objConnection, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ms As Exception

                End Try

            Catch ex As Exception
                ' A failed query also returns before any sheet is added. The connection opened
                ' above is closed on the way out.
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                Return
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch js As Exception

            End Try
            ' Sheets.Add makes the new sheet the active one, and every ActiveSheet reference below
            ' relies on that until the sheet is deleted.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim TempSheetName As String = "StartYear"
            Try
                ' If a sheet named StartYear already exists, the rename throws and the current
                ' millisecond (0 to 999) is appended, giving a name such as StartYear_417.
                ' TempSheetName keeps the final name because the sheet is deleted by that name at
                ' the end.
                Globals.ThisAddIn.Application.ActiveSheet.Name = TempSheetName
            Catch ex As Exception
                TempSheetName = "StartYear" & "_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = TempSheetName
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch jt As Exception

            End Try
            ' The QueryTable takes the open recordset directly as its connection and writes at A1
            ' of the active sheet, with field names in row 1 and one row per record below.
            pt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application().ActiveSheet.index).QueryTables _
                     .Add(Connection:=objRecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New DataSet
            ' Refresh writes the records into the sheet, and only after this is the connection
            ' closed.
            pt.Refresh()

            '-- Close database connection
            objConnection.Close()
            ' Clearing the reference after Close makes the check in the Finally block skip a
            ' second Close on the normal path.
            objConnection = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Row 1 is selected from A1 to its last contiguous filled cell, and any $ in those
                ' header cells is removed.
                Globals.ThisAddIn.Application().Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet().Range(Globals.ThisAddIn.Application.Selection(), Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:= _
                    XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False _
                    )
                ' The labels are then overwritten by position in the order of the field list.
                ' After the transpose, column n becomes row n, so label 46 ends up in A46 beside
                ' its value in B46.
                Globals.ThisAddIn.Application().Cells(1, 1).value = "Starting From"
                Globals.ThisAddIn.Application().Cells(1, 2).value = "Books From"
                Globals.ThisAddIn.Application().Cells(1, 3).value = "VAT Applicable Date"
                Globals.ThisAddIn.Application().Cells(1, 4).value = "Name"
                Globals.ThisAddIn.Application().Cells(1, 5).value = "Company Name"
                Globals.ThisAddIn.Application().Cells(1, 6).value = "Address"
                Globals.ThisAddIn.Application().Cells(1, 7).value = "EMail"
                Globals.ThisAddIn.Application().Cells(1, 8).value = "State Name"
                Globals.ThisAddIn.Application().Cells(1, 9).value = "PIN"
                Globals.ThisAddIn.Application().Cells(1, 10).value = "Phone No"
                Globals.ThisAddIn.Application().Cells(1, 11).value = "Country"
                Globals.ThisAddIn.Application().Cells(1, 12).value = "VAT Paymentt Period"
                Globals.ThisAddIn.Application().Cells(1, 13).value = "CST Paymentt Period"
                Globals.ThisAddIn.Application().Cells(1, 14).value = "Service Tax Payment Period"
                Globals.ThisAddIn.Application().Cells(1, 15).value = "TDS Payment Period"
                Globals.ThisAddIn.Application().Cells(1, 16).value = "TCS Payment Period"
                Globals.ThisAddIn.Application().Cells(1, 17).value = "Provident Fund  Payment Period"
                Globals.ThisAddIn.Application().Cells(1, 18).value = "Prof. Tax Payment Period"
                Globals.ThisAddIn.Application().Cells(1, 19).value = "ESI Payment Period"
                Globals.ThisAddIn.Application().Cells(1, 20).value = "Service Tax Reg. No."
                Globals.ThisAddIn.Application().Cells(1, 21).value = "Service Tax Assessee Code"
                Globals.ThisAddIn.Application().Cells(1, 22).value = "Service Tax Entity Type"
                Globals.ThisAddIn.Application().Cells(1, 23).value = "Service Tax Major Service"
                Globals.ThisAddIn.Application().Cells(1, 24).value = "Service Tax Division Code"
                Globals.ThisAddIn.Application().Cells(1, 25).value = "Service Tax Division Name"
                Globals.ThisAddIn.Application().Cells(1, 26).value = "Service Tax Range Code"
                Globals.ThisAddIn.Application().Cells(1, 27).value = "Service Tax Range Name"
                Globals.ThisAddIn.Application().Cells(1, 28).value = "Service Tax Commrt. Code"
                Globals.ThisAddIn.Application().Cells(1, 29).value = "Service Tax Commrt. Name"
                Globals.ThisAddIn.Application().Cells(1, 30).value = "Service Tax Premises Code No."
                Globals.ThisAddIn.Application().Cells(1, 31).value = "VAT Dealer Type"
                Globals.ThisAddIn.Application().Cells(1, 32).value = "Connect Name"
                Globals.ThisAddIn.Application().Cells(1, 33).value = "Mobile Numbers"
                Globals.ThisAddIn.Application().Cells(1, 34).value = "Company Number in Tally"
                Globals.ThisAddIn.Application().Cells(1, 35).value = "Statutory Version of Tally"
                Globals.ThisAddIn.Application().Cells(1, 36).value = "VAT Payment Due Date"
                Globals.ThisAddIn.Application().Cells(1, 37).value = "CST Paymentt Due Date"
                Globals.ThisAddIn.Application().Cells(1, 38).value = "ST Payment Due Date"
                Globals.ThisAddIn.Application().Cells(1, 39).value = "TDS Payment Due Date"
                Globals.ThisAddIn.Application().Cells(1, 40).value = "TCS Payment Due Date"
                Globals.ThisAddIn.Application().Cells(1, 41).value = "PF Payment Due Date"
                Globals.ThisAddIn.Application().Cells(1, 42).value = "Prof. Tax Payment Due Date"
                Globals.ThisAddIn.Application().Cells(1, 43).value = "ESI Payment Due Date"
                Globals.ThisAddIn.Application().Cells(1, 44).value = "User Account Ids"
                Globals.ThisAddIn.Application().Cells(1, 45).value = "DataBase Name in Tally"
                Globals.ThisAddIn.Application().Cells(1, 46).value = "This Year Begin Date"
                Globals.ThisAddIn.Application().Cells(1, 47).value = "This Year End Date"
                Globals.ThisAddIn.Application().Cells(1, 48).value = "Previous Year Begin Date"
                Globals.ThisAddIn.Application().Cells(1, 49).value = "Previous Year End Date"
                Globals.ThisAddIn.Application().Cells(1, 50).value = "This Quarter Begin Date"
                Globals.ThisAddIn.Application().Cells(1, 51).value = "This Quarter End Date"
                Globals.ThisAddIn.Application().Cells(1, 52).value = "Previous Quarter Begin Date"
                Globals.ThisAddIn.Application().Cells(1, 53).value = "Previous Quarter End Date"
                Globals.ThisAddIn.Application().Cells(1, 54).value = "Name"
                Globals.ThisAddIn.Application().Cells(1, 55).value = "Address1"
                Globals.ThisAddIn.Application().Cells(1, 56).value = "Address2"
                Globals.ThisAddIn.Application().Cells(1, 57).value = "Address3"
                ' This formatting is applied before the transpose; PasteSpecial with xlPasteAll
                ' carries it over to the copy.
                Globals.ThisAddIn.Application.ActiveSheet().Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet().columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet().UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet().UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet().Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Dim RowCount As Integer
                ' RowCount is one past the used rows. With one record, the used range is rows 1
                ' and 2, so RowCount is 3 and the paste lands at A3, just below the original
                ' block.
                RowCount = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet().Range("A1").Select()
                ' A1 extended down and then right selects the whole header-plus-data block. With
                ' 57 columns and one record, A1:BE2 is pasted transposed as A3:B59, with labels in
                ' column A and values in column B.
                Globals.ThisAddIn.Application.ActiveSheet().Range(Globals.ThisAddIn.Application.Selection(), Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet().Range(Globals.ThisAddIn.Application.Selection(), Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection().Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & RowCount & "").Select()
                Globals.ThisAddIn.Application.Selection().PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' The original rows, RowCount-1 down to 1, are deleted from the bottom up so that
                ' no deletion shifts a row still waiting its turn. With RowCount 3, row 2 and then
                ' row 1 go, and the transposed block moves up to A1, so row n holds field n.
                For i = RowCount - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet().Cells(i, 1).Entirerow.delete()
                Next
                Try
                    ' These rows are field positions after the transpose: 1 to 3 are the Starting
                    ' From, Books From and VAT Applicable Date values, 9 is PIN, 24, 26 and 28 are
                    ' the division, range and commrt codes, 33 to 44 run from Mobile Numbers to
                    ' User Account Ids, and 46 to 53 are the year and quarter dates. Any failure
                    ' here skips only the rest of this alignment.
                    Globals.ThisAddIn.Application.ActiveSheet().Range("B1:B3").Select()
                    Globals.ThisAddIn.Application.ActiveSheet().Range(Globals.ThisAddIn.Application.Selection(), Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet().Range("B9").Select()
                    Globals.ThisAddIn.Application.ActiveSheet().Range(Globals.ThisAddIn.Application.Selection(), Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet().Range("B24").Select()
                    Globals.ThisAddIn.Application.ActiveSheet().Range(Globals.ThisAddIn.Application.Selection(), Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet().Range("B26").Select()
                    Globals.ThisAddIn.Application.ActiveSheet().Range(Globals.ThisAddIn.Application.Selection(), Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet().Range("B28").Select()
                    Globals.ThisAddIn.Application.ActiveSheet().Range(Globals.ThisAddIn.Application.Selection(), Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet().Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet().Range(Globals.ThisAddIn.Application.Selection(), Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet().Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet().Range(Globals.ThisAddIn.Application.Selection(), Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch w As Exception

                End Try


                Globals.ThisAddIn.Application.ActiveSheet().Range("A1").Select()
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' SplitColumn 1 with SplitRow 0 puts the split just right of column A, so
                    ' freezing it keeps the label column in view while scrolling right.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With

                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet().columns.autofit()
                Try
                    ' After the transpose, B46 holds the This Year Begin Date value. Setting the
                    ' MMM-dd-yyyy format before copying fixes the text that reaches the clipboard,
                    ' for example Apr-01-2023 for the first of April.
                    Globals.ThisAddIn.Application.ActiveSheet().Range("B46").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try

                Try
                    ' The date travels as clipboard text. StartDate1 gets the copied text as it
                    ' is, and StartingDate gets it reformatted as dd-MM-yyyy, so a text
                    ' Apr-01-2023 that CDate accepts becomes 01-04-2023. If CDate fails,
                    ' StartingDate keeps its old value and the code goes on.
                    Dim clipString As String = Clipboard.GetText
                    StartDate1 = clipString
                    Try
                        clipString = Format(CDate(clipString), "dd-MM-yyyy")
                        StartingDate = clipString
                    Catch ex As Exception

                    End Try
                    ' The picker is set from StartDate1, not from StartingDate; if that assignment
                    ' throws, the picker keeps its previous value.
                    Dtp_StartDate.Value = StartDate1
                Catch ex As Exception

                End Try


                Globals.ThisAddIn.Application.ActiveSheet().cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' With DisplayAlerts off, Excel deletes the sheet without asking for
                    ' confirmation. Deleting by TempSheetName removes the same sheet whether or
                    ' not the millisecond suffix was added.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TempSheetName).delete()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' An exception anywhere in the sheet work lands here and leaves the temporary
                ' sheet in place, because its deletion is inside the failed block.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            ' This is also reached after the inner Catch has already called EndProgressBar.
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        Finally
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' State 0 is ADO's closed state. On the normal path objConnection is already Nothing.
            ' After a failed Open the state is 0 and the check skips it. On the early Return after
            ' a failed query the connection is still open and is closed here.
            If objConnection IsNot Nothing AndAlso objConnection.State <> 0 Then objConnection.Close()
        End Try
    End Sub

End Class
