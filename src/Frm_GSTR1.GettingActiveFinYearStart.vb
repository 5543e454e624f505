' Loads one company's settings and period dates from an ODBC data source into Excel and uses the
' current-year begin date to set the form's start-date picker. GettingActiveFinYearStart opens an
' ADO connection, runs one 57-column SELECT, and pours the recordset into a new worksheet through
' a QueryTable. It then relabels and transposes the block so each field becomes a row, formats it,
' and reads the value in B46 back through the clipboard. The worksheet is temporary and is deleted
' at the end. The outer Finally turns alerts and screen updating back on whichever way the method
' leaves.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports System.Data.OleDb

Partial Public Class Frm_GSTR1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The only result is Dtp_StartDate and StartDate1. Each step that can fail is wrapped in its
    ''' own Try, so a failed formatting or date step does not stop the temporary sheet from being
    ''' removed. Only a failed connection or query ends the method early, and then it first ends the
    ''' progress bar.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Alerts are switched off so that renaming and deleting sheets never stop for a
        ' confirmation prompt, and screen updating is off while the sheet is built. The outer
        ' Finally restores both.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim i_row_Cnt As Integer
        Try
            Dim selectedlist_StartYear As String = Nothing
            Dim FromTable_StartYear As String = Nothing
            ' The order of this list fixes the layout used later. Field n becomes column n after
            ' the load, then row n after the transpose. For example, _ThisYearBeg is the 46th
            ' field, which is why the date is later read from B46. The header labels written below
            ' are also tied to this order, so adding, removing or reordering a field shifts every
            ' row reference.
            selectedlist_StartYear = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

            FromTable_StartYear = "StatCompanyOperations"

            Dim QT_TrialBalance As Microsoft.Office.Interop.Excel.QueryTable
            Dim ADODB_conn1 As Object = Nothing
            Dim ADODB_rs1 As Object = Nothing

            Try

                ' The pointer size tells a 32-bit process from a 64-bit one, and each uses its own
                ' DSN. Under any other size no connection is opened, and the query below fails and
                ' exits.
                If IntPtr.Size = 4 Then
                    ' 32 bit machine
                    ADODB_conn1 = CreateObject("ADODB.Connection")
                    ADODB_conn1.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    ' 64 bit machine
                    ADODB_conn1 = CreateObject("ADODB.Connection")
                    ADODB_conn1.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex1 As Exception
                ' If the connection cannot be opened, the method gives up before any sheet is
                ' created. Exit Sub still passes through the outer Finally.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try


            Try
                Call HttpReplace()
            Catch ex1 As Exception

            End Try

            i_row_Cnt = 1

            Try
                ADODB_rs1 = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, 1 is adOpenKeyset and 3 is adLockOptimistic. This gives a
                ' client-side keyset recordset that the QueryTable can read.
                ADODB_rs1.CursorLocation = 3
                ADODB_rs1.Open("Select " + selectedlist_StartYear + " from  " + FromTable_StartYear + " ", ADODB_conn1, 1, 3)

                Try
                    Call HttpReplace()
                Catch ex1 As Exception

                End Try

            Catch ex As Exception
                ' If the query fails, the connection opened above is closed before leaving. No
                ' worksheet has been added at this point.
                Call HttpReplace()
                ADODB_conn1.Close()
                EndProgressBar()
                Exit Sub
            End Try
            Try
                Call HttpReplace()
            Catch ex1 As Exception

            End Try
            ' The new sheet becomes the active sheet, and every later ActiveSheet reference
            ' depends on it staying active.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                ' Renaming raises an error when the name is already taken, for example by a
                ' StartYear sheet left from an earlier run. The millisecond suffix then makes a
                ' different name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear" & "_" & Now.Millisecond
            End Try
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                Call Delimiters()
            Catch ex As Exception

            End Try
            ' The ADO recordset itself is the QueryTable's connection, so Refresh writes the field
            ' names into row 1 and the records below them, starting at A1.
            QT_TrialBalance = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=ADODB_rs1, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New DataSet()
            Try
                QT_TrialBalance.Refresh()
            Finally
                ' The recordset and connection are closed even if Refresh throws. Everything after
                ' this works only on the worksheet copy.
                ADODB_rs1.Close()
                ADODB_conn1.Close()
                ADODB_conn1 = Nothing
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' The header row runs from A1 to the last contiguous filled column. Removing "$"
                ' there strips the prefix from field names that had no alias, such as $Name.
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' All 57 header cells are then overwritten with fixed labels in select-list order.
                ' Once transposed, these labels become column A, the readable field names.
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

                Dim ij As Integer
                Dim moveto As Integer
                ' moveto is the first empty row under the loaded block. With a header and one
                ' record, UsedRange has 2 rows and moveto is 3.
                moveto = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Extending down and then right from A1 selects the whole loaded block. With one
                ' record that is A1:BE2, which is 2 rows by 57 columns.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & moveto).Select()
                ' Pasting with Transpose turns the block on its side below the original. In the
                ' example, A1:BE2 becomes A3:B59, with labels in column A and values in column B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, _
                         Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, _
                         SkipBlanks:=False, _
                         Transpose:=True)


                ' The original rows 1 to moveto-1 are then deleted, from the highest row down, so
                ' the transposed block moves up to start at row 1. In the example, rows 2 and 1
                ' are removed and the block ends up at A1:B57, so row n again holds field n.
                For ij = moveto - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(ij, 1).Entirerow.delete()
                Next

                Try

                    '"Starting From"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    ' Each selection is stretched right across the value columns of the listed
                    ' rows. By field order these are rows 1 to 3, 9, 24, 26, 28, 33 to 44 and 46
                    ' to 53, which get right alignment, while other rows keep the left alignment
                    ' set earlier.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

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

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' Splitting after column 1 with no row split, and then freezing, keeps the label
                ' column in view while scrolling across values.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0

                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex2 As Exception

                End Try

                Try
                    ' date conversion
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                    ' B46 holds the current-year begin date after the transpose. The fixed
                    ' month-name format makes the copied text unambiguous for CDate, whatever the
                    ' cell held before.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try

                Try
                    ' The clipboard text is the cell's displayed text in the format set above, for
                    ' example a value shown as Apr-01-2024. StartDate1 keeps that text as copied.
                    Dim startDateText As String = Clipboard.GetText()
                    StartDate1 = startDateText
                    Try
                        startDateText = Format(CDate(startDateText), "dd-MM-yyyy")
                    Catch ex As Exception


                    End Try

                    ' CDate parses the copied text into the picker's value. If the copy, the
                    ' clipboard read or the parse fails, the picker keeps its previous value and
                    ' the method carries on.
                    Me.Dtp_StartDate.Value = CDate(StartDate1)
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try
                    ' objTempSheet is the sheet added at the start, so the whole transposed table
                    ' is thrown away here. Deleting by name is tried first, and if that fails the
                    ' sheet object is deleted directly. Alerts are off, so Excel does not ask for
                    ' confirmation.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception

                ' A failure anywhere in the sheet-building block lands here. The temporary sheet
                ' may then stay in the workbook, and the picker keeps whatever value it had
                ' reached.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try

            EndProgressBar()

        Catch ex As Exception

            ' Errors outside the inner handlers, such as a failed Sheets.Add or a failed
            ' QueryTable refresh, end up here. The progress bar is still ended before the Finally
            ' runs.
            EndProgressBar()

        Finally
            ' This runs on every exit, including the early Exit Sub paths, so Excel is never left
            ' with alerts or screen updating switched off.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub

End Class
