' Reads the current company's settings from Tally through the Tally ODBC data source and takes the
' financial year end date from them for this form. One ADO query against StatCompanyOperations is
' loaded into a new worksheet by an Excel QueryTable. Its header row is replaced with readable
' labels, and the block is transposed so each field sits on its own row with the label in column
' A. The cell holding This Year End Date is then read back through the clipboard and stored in
' EndDate1, EndingDate, Mon_YearEnd and Txt_EndingPeriod1, after which the scratch sheet is
' deleted. Excel alerts and screen updating are switched off at the start and restored in the
' Finally block on every exit path.
Imports Microsoft.VisualBasic.FileIO
Imports System.Net.Http
Imports System.Reflection
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_Compliances
    Inherits Form

    ''' <summary>
    ''' The method returns nothing; its results are the form-level values assigned near the end. If
    ''' the query or the sheet reshaping fails, those values are not assigned and keep what they
    ''' held before.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()

        ' With alerts off, the later worksheet delete runs without a confirmation prompt. With
        ' screen updating off, the add, paste and delete steps are not redrawn one by one.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Declared outside the Try so the Finally block can still close it if a later step throws
        ' while it is open.
        Dim TallyConnection As Object = Nothing

        Try

            Dim Fields As String = Nothing
            Dim FromTable As String = Nothing
            ' Each column is aliased and must stay in the same order as the 57 header labels
            ' written later. The reshaping turns column position n into worksheet row n, and the
            ' end date is read from row 47 by position, so inserting or removing a field here
            ' shifts that row.
            Fields = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber " &
                    "as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as " &
                    "[CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment " &
                    "Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as " &
                    "[PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee " &
                    "Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName " &
                    "as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code]," &
                     "$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber " &
                    "as [Company Number in " &
                    "Tally],$StatutoryVersion as [Statutory " &
                    "Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment " &
                    "Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as " &
                    "[PF Payment Due Date],$PTPymtDueDate as [PT Payment " &
                    "Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database " &
                    "Name],$_ThisYearBeg as " &
                    "[This Year Begin " &
                    "Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End " &
                    "Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin " &
                    "Date],$_PrevQuarterEnd as [Previous Quarter End " &
                    "Date],$_Name,$_Address1,$_Address2,$_Address3"

            FromTable = "StatCompanyOperations"

            Dim qt As Excel.QueryTable
            Dim RecordSet As Object = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. This picks the DSN
                ' whose name matches the bitness of the Office host: the one without 64 for 32-bit
                ' and the 64 one for 64-bit.
                If IntPtr.Size = 4 Then
                    TallyConnection = CreateObject("ADODB.Connection")
                    TallyConnection.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then
                    TallyConnection = CreateObject("ADODB.Connection")
                    TallyConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch Ex As Exception
                ' A failed connection ends the progress bar and returns without any message. The
                ' Finally block still runs and restores the alert and screen settings.
                EndProgressBar()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Errors raised by GlobalVariable1.HttpReplace are ignored here so they cannot
                ' stop the import.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            Dim iCount As Integer = 1
            Try
                RecordSet = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is adUseClient, and the open arguments 1 and 3 are adOpenKeyset
                ' and adLockOptimistic. The rows are therefore held in a client-side cursor for
                ' the QueryTable to read.
                RecordSet.CursorLocation = 3
                RecordSet.Open("Select " & Fields & " from  " & FromTable & " ", TallyConnection, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch Ex As Exception
                ' Any failure to open the recordset is reported as Tally not being open, and then
                ' the form closes. The connection may still be open at this point; the Finally
                ' block closes it because it checks State, not only Nothing.
                GlobalVariable1.HttpReplace()
                EndProgressBar()

                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End Try

            ' The progress bar starts only after data access succeeded, and each later exit path
            ' calls EndProgressBar.
            Call STartProgressBar()
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            ' The new sheet becomes the active sheet, and every later step works through
            ' ActiveSheet and Selection. Code added before the sheet is deleted must not change
            ' the active sheet or the selection.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(Before:=Missing.Value, After:=Missing.Value, Count:=Missing.Value, Type:=Missing.Value)
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                ' Renaming fails if a sheet called EndYear already exists, so a millisecond suffix
                ' (0 to 999) is appended instead. A clash on that name as well escapes to the
                ' outer handler.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear" & "_" & Now.Millisecond
            End Try
            ' The actual name is captured so the sheet can be found and deleted later, whichever
            ' of the two names it got.
            Dim TempSheetName As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' The QueryTable is bound to the open recordset and anchored at A1. Refresh writes a
            ' header row of the aliased column names followed by one row per record.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' cDs is reset to an empty DataSet; nothing in this method fills it.
            cDs = New DataSet()
            qt.Refresh()

            ' Closing and clearing the connection once the data is on the sheet also stops the
            ' Finally block from closing it a second time.
            TallyConnection.Close()
            TallyConnection = Nothing

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Spans row 1 from A1 to its last filled cell on the right, which is the header
                ' written by the QueryTable.
                Dim rng As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                rng.Select()
                Dim row As Integer
                Try
                    ' Dollar signs are stripped from the header only when msoffice equals
                    ' "Excel.Application.14". The labels written next overwrite those cells in
                    ' every case.
                    If msoffice = "Excel.Application.14" Then
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, _
     SearchFormat:=False, ReplaceFormat:=False)
                    End If
                Catch ex As Exception
                End Try
                ' Fixed labels replace the header by position, columns 1 to 57, in the order of
                ' Fields. A field added to the query needs its label here at the same position.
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


                ' This formatting is applied before the transpose. PasteSpecial with xlPasteAll
                ' carries formats too, so the bold header row becomes a bold column A.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' row is the first empty row below the data. With the header plus one company
                ' record, the used range has 2 rows, so row is 3 and the transposed copy starts at
                ' A3.
                row = CInt(Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The block is found by going down column A from A1 and then right along the top
                ' row. Its extent therefore follows the filled cells in column A and row 1.
                Dim rng1 As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown))
                rng1.Select()
                Dim rng2 As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                rng2.Select()
                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & row & "").Select()

                ' Transpose:=True turns the 57 columns by N rows into N columns by 57 rows. The
                ' copy is placed below the original so source and target do not overlap; with N =
                ' 2 the target is A3:B59.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Deleting from row-1 up to row 1 removes the original block bottom first, so each
                ' remaining index still points at an original row. The transposed block then moves
                ' up to row 1. In the example, rows 2 and 1 go, and field n ends up in row n with
                ' its label in A and its value in B.
                For iCount = row - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(iCount, 1).Entirerow.delete()
                Next iCount

                Try
                    ' Right-aligns the value cells in rows 1 to 3, 9, 24, 26, 28, 33 to 44 and 46
                    ' to 53, each extended to the right to cover further record columns. Errors in
                    ' this layout step are ignored.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    Dim rng3 As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    rng3.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    Dim rng4 As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    rng4.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    Dim rng5 As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    rng5.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    Dim rng6 As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    rng6.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    Dim rng7 As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    rng7.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Dim rng8 As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    rng8.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Dim rng9 As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    rng9.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception
                End Try


                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Dim x As Excel.Window
                x = Globals.ThisAddIn.Application.ActiveWindow
                ' SplitColumn 1 with SplitRow 0 places a vertical split after column A, and
                ' FreezePanes fixes it so the labels stay visible while scrolling across record
                ' columns.
                x.SplitColumn = 1
                x.SplitRow = 0
                x = Nothing
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' Errors from these two calls are ignored so they cannot stop the end date
                    ' from being read.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' After the transpose, B47 holds This Year End Date: field 47 in Fields, first
                    ' record in column B. Setting the MMM-dd-yyyy format fixes the cell's
                    ' displayed text, which is what Copy places on the clipboard as text.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()

                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception
                End Try
                Try
                    ' The clipboard text is the cell's displayed text, so EndDate1 receives the
                    ' date in the MMM-dd-yyyy form, not a Date value.
                    Dim EndDate As String = Clipboard.GetText
                    EndDate1 = EndDate
                    Try
                        ' CDate parses the text using the current culture, and Format rewrites it
                        ' as dd-MM-yyyy for EndingDate. If parsing fails, EndDate keeps the raw
                        ' clipboard text and EndingDate is not updated.
                        EndDate = Format(CDate(EndDate), "dd-MM-yyyy")
                        EndingDate = EndDate
                    Catch ex As Exception

                    End Try
                    ' After the reformat the text ends with the four-digit year, so Mon_YearEnd
                    ' takes its last four characters. Text shorter than four characters makes
                    ' Substring throw, and the handler below then skips setting Txt_EndingPeriod1.
                    Mon_YearEnd = EndDate.Substring(EndDate.Length - 4)
                    Txt_EndingPeriod1.Text = EndDate
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try
                    ' The sheet served only as a scratch area and is deleted once the date is
                    ' read. Alerts are off, so Excel does not ask for confirmation, and errors
                    ' here are ignored.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TempSheetName).delete
                Catch Exce As Exception
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception

                ' On a failure during the reshaping or reading, the scratch sheet is removed and
                ' the error text is shown to the user.
                Call EndProgressBar()
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TempSheetName).delete
                Catch Exce As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            ' Also reached after the inner handler above, so EndProgressBar runs twice on that
            ' path.
            Call EndProgressBar()

        Catch ex As Exception

            ' Failures outside the inner blocks, such as adding the sheet or refreshing the
            ' QueryTable, only end the progress bar here. No message is shown and the scratch
            ' sheet stays in the workbook.
            Call EndProgressBar()

        Finally
            ' State 0 is adStateClosed, so this closes the connection only when a path left it
            ' open, such as a failed recordset open. The normal path has already set it to
            ' Nothing.
            If TallyConnection IsNot Nothing AndAlso TallyConnection.State <> 0 Then TallyConnection.Close()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub

End Class
