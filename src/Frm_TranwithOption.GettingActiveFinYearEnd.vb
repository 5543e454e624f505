' Reads the company and period settings for the open Tally company over ODBC and copies the
' current financial year's end date into the form's two date controls. An ADODB recordset is
' loaded into a new worksheet through a QueryTable. The header row is relabelled and the data is
' transposed, so labels sit in column A and values in column B. The "This Year End Date" value is
' taken from cell B47 through the clipboard. The sheet is then deleted, and Excel alert and screen
' settings are restored in the Finally block.
Imports System.Data
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop.Excel
Imports excel = Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Threading.Thread
Imports System.Net.Mail
Imports Microsoft.Office.Interop
Imports System.Management

Partial Public Class Frm_TranwithOption
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works only through the active workbook, the active sheet and the selection. Each step
    ''' depends on the sheet created below still being active, and on row and column numbers that
    ''' follow the order of the SELECT list.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Alerts are turned off so that renaming and deleting sheets never raises a prompt. Screen
        ' updating is off while the sheet is built. The outer Finally turns both back on on every
        ' exit path, including the Exit Sub branches.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim conn2 As Object = Nothing
        Dim rs2 As Object = Nothing
        Try
            Dim strSQL As String = Nothing
            Dim RecSet As String = Nothing

            ' Every column alias in this list decides a header position. Column n of the query
            ' result becomes row n after the transpose. The fixed labels, the right-aligned row
            ' ranges and the B47 lookup further down all rely on this order.
            strSQL = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date]," &
                "$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number]" &
                ",$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period]" &
                ",$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period]" &
                ",$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code]" &
                ",$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code]" &
                ",$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name]" &
                ",$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No]" &
                ",$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally]" &
                ",$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date]" &
                ",$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date]" &
                ",$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name]" &
                ",$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date]" &
                ",$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date]" &
                ",$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

            RecSet = "StatCompanyOperations"
            Dim QT As QueryTable

            Try

                ' The DSN is chosen to match the process bitness: pointer size 4 selects the
                ' 32-bit data source and 8 selects the 64-bit one. With any other size conn2 stays
                ' Nothing, and the recordset open below then fails and goes down its error branch.
                If IntPtr.Size = 4 Then
                    conn2 = CreateObject("ADODB.Connection")
                    conn2.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    conn2 = CreateObject("ADODB.Connection")
                    conn2.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection shows the message and leaves without closing the form. The
                ' Finally block still runs after Exit Sub and restores alerts and screen updating.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim I As Integer = 1
            Try
                rs2 = CreateObject("ADODB.Recordset")
                rs2.CursorLocation = 3
                ' The query text is the alias list above run against the StatCompanyOperations
                ' collection through the open connection.
                rs2.Open("Select " & strSQL & " from  " & RecSet & " ", conn2, 1, 3)
                Try
                    HttpReplace()
                Catch ex1 As Exception

                End Try
            Catch ex As Exception
                ' If opening the recordset fails, the form itself is closed, unlike the connection
                ' failure above. The HttpReplace call here is not wrapped, so an error from it
                ' skips the message and ends in the outer Catch.
                HttpReplace()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End Try
            Call STartProgressBar()
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet the active one, and every later ActiveSheet reference
            ' means this sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                ' Renaming fails when a sheet called "EndYear" already exists. The millisecond
                ' suffix (0 to 999) gives a different name, for example "EndYear_417".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear" & "_" & Now.Millisecond
            End Try
            ' Keeps a direct reference to the new sheet, so it can still be deleted after its name
            ' has changed.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                Call Delimiters()
            Catch ex As Exception

            End Try
            ' The recordset is bound as the QueryTable's data source with its top-left corner at
            ' A1. Nothing is written to the sheet until Refresh runs.
            QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs2, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            QT.Refresh()
            ' After Refresh the rows are in the sheet, so the connection is closed here. Setting
            ' it to Nothing makes the Finally block skip it; the recordset is still closed there.
            conn2.Close()
            conn2 = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                ' Strips every "$" from the header row, from A1 rightwards to the last filled
                ' cell. The labels written next overwrite these cells anyway, in the same column
                ' order as the query.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' These labels must stay in step with the SELECT list: 57 aliases give 57 header
                ' columns. Adding or reordering a field means editing this block, the row ranges
                ' right-aligned below and the B47 reference together.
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

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' LastRow is one past the used rows. This assumes the used range starts at row 1.
                ' For example, a header plus one data row gives 2 + 1 = 3.
                Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' Selects from A1 down to the last filled row and then right to the last filled
                ' column, which is the whole block the QueryTable wrote.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LastRow & "").Select
                ' Pastes the block transposed just below the original data. With LastRow = 3, the
                ' 2-row by 57-column block lands as 57 rows by 2 columns starting at A3.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll,
                                                       Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                                                       SkipBlanks:=False,
                                                       Transpose:=True)

                ' Deletes the original rows from the bottom up so that row numbers not yet visited
                ' do not shift. In the example, row 2 and then row 1 are removed and the
                ' transposed block moves up to start at A1.
                For I = LastRow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(I, 1).Entirerow.delete

                Next
                ' Row numbers here match the header order. Rows 1 to 3 are the starting, books and
                ' VAT dates, 9 is PIN, 24, 26 and 28 are the division, range and commissionerate
                ' codes, 33 to 44 run from Mobile Numbers to User Account Ids, and 46 to 53 are
                ' the year and quarter dates. Each range is extended right from its first column
                ' to the last filled cell and right-aligned.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight


                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                ' A split of one column and no rows, followed by FreezePanes, keeps the label
                ' column A in view while scrolling sideways.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True


                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' Errors from the two helper calls are ignored and the steps after them still
                    ' run.
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try
                    ' B47 is the value next to the "This Year End Date" label. The month-name
                    ' format makes the copied text carry the month as a word, so the day and month
                    ' cannot be swapped when CDate reads it back.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try
                Try
                    ' Copying a cell puts its displayed text on the clipboard, and that text is
                    ' the only way the date reaches the form here.
                    Dim E_Dt As String = Windows.Forms.Clipboard.GetText
                    EndDate1 = E_Dt
                    Try
                        ' The reformatted E_Dt is not used afterwards. The date controls are set
                        ' from EndDate1, which holds the raw clipboard text.
                        E_Dt = Format(CDate(E_Dt), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    ' If the text cannot be converted by CDate, the error is swallowed and both
                    ' date controls keep their previous values.
                    Me.Dtp_EndDate.Value = CDate(EndDate1)
                    Me.Input_EndDate_XML.Value = CDate(EndDate1)
                Catch ex As Exception

                End Try

                ' Alerts stay off so the sheet can be deleted below without a confirmation prompt.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The sheet is first looked up by its current name, which the renaming helper
                    ' above may have changed. The fallback deletes it through the saved reference.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' Any failure while laying out the sheet ends the progress bar, deletes the
                ' temporary sheet and restores alerts.
                EndProgressBar()
                Try
                    objTempSheet.delete()
                Catch ex1 As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' Reached after both a normal layout and a handled layout failure, so the progress bar
            ' is ended in both cases.
            EndProgressBar()
        Catch ex As Exception
            ' Any error not caught by an inner handler lands here and only ends the progress bar.
            ' Cleanup is left to Finally.
            EndProgressBar()
        Finally
            Try
                ' The recordset is closed only while it is still open (non-zero state). The
                ' connection is usually already Nothing, because it was closed after the
                ' QueryTable refresh.
                If rs2 IsNot Nothing AndAlso rs2.State <> 0 Then rs2.Close()
                If conn2 IsNot Nothing AndAlso conn2.State <> 0 Then conn2.Close()
            Catch ex As Exception
            End Try
            ' Turns screen updating and alerts back on whatever path was taken, including the
            ' early Exit Sub branches.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

End Class
