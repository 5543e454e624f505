' Reads company details from the Tally ODBC source into a scratch worksheet, reshapes them into a
' two-column label/value list, and takes the current financial year's start date into the form's
' start-date picker. The connection and recordset are late-bound ADO objects, and the Excel query
' table is filled straight from the open recordset. After the fill, the sheet's header row is
' relabelled and the block is transposed, so each value's sheet address depends on its position in
' the field list. The scratch sheet is deleted once the date is read. Alerts and screen updating
' are switched off at the start and restored in the Finally block on every exit path.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.StartPanel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Partial Public Class Frm_GSTUQC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Steps must run in order. Connect, query, add the sheet, fill it, relabel the headers,
    ''' transpose, then read the date. Later steps find their data by fixed cell addresses made by
    ''' earlier ones.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Alerts stay off so that sheet renaming and the later sheet deletion do not stop for
        ' confirmation.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Declared outside the Try as untyped late-bound COM objects so the Finally block can
        ' still close whatever was opened.
        Dim cn = Nothing
        Dim rs = Nothing
        Try ''getting the active financial year
            ' Each entry maps a Tally field to a bracketed alias. The 57 entries must keep the
            ' same order as the 57 header labels written below, because headers are overwritten by
            ' column position and not by name.
            Dim StartingFromFields As String = Nothing
            Dim StartingFromTables As String = Nothing
            ''added for new fields
            StartingFromFields = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            StartingFromTables = "StatCompanyOperations"
            Dim queryTable As Microsoft.Office.Interop.Excel.QueryTable
            Dim iterate As Integer

            Try
                ' The DSN is chosen by process bitness: a 4-byte pointer means a 32-bit process
                ' and an 8-byte pointer a 64-bit one, and each needs its own ODBC driver
                ' registration.
                If IntPtr.Size = 4 Then ''32 bit
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the connection cannot be opened, the method ends the progress bar and leaves
                ' early. The Finally block still runs and restores alerts and screen updating.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' Any failure in this call is swallowed so it can never stop the import.
                Call HttpReplace()
            Catch ex As Exception

            End Try


            ' This starting value is overwritten when the variable is reused as the row-deletion
            ' loop counter.
            iterate = 1

            Try


                rs = CreateObject("ADODB.Recordset")
                ' ADO constants: cursor location 3 is a client-side cursor. In Open, 1 is a keyset
                ' cursor and 3 is optimistic locking. A client-side recordset is what lets Excel
                ' read it as a query table source.
                rs.CursorLocation = 3
                rs.Open("Select " & StartingFromFields & " from  " & StartingFromTables & " ", cn, 1, 3)

                Try
                    Call HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception

                Call HttpReplace()
                GlobalVariable1.EndProgressBar()
                Exit Sub

            End Try


            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference relies
            ' on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Excel rejects a duplicate sheet name. The fallback appends the current
                ' millisecond, 0 to 999, to make a distinct name likely.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear" & "_" & Now.Millisecond
            End Try
            ' The sheet object is kept so that it can still be deleted at the end if lookup by
            ' name fails.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet


            Try
                ' Failures here are ignored. It runs before the query table is filled.
                Call Delimiters()
            Catch ex As Exception

            End Try


            ' The open recordset itself is the query table's connection, with output anchored at
            ' A1 of the new sheet. Field aliases become row 1 and each record a row below.
            queryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))


            cDs = New DataSet() ''
            ' Refresh copies the recordset rows into the sheet. The recordset stays open and is
            ' closed in the Finally block.
            queryTable.Refresh()

            '' After updating the spreadsheet, clean up by closing the ODBC recordset and connection objects

            cn.Close()

            ' Clearing the reference makes the Finally block's connection check skip it.
            cn = Nothing


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select

                ' Selects the contiguous header row from A1 rightwards and strips any "$" left in
                ' the field names.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Every header in columns 1 to 57 is overwritten with a fixed display label,
                ' matched by position to the field list above.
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


                ' Colour index 33 comes from Excel's indexed palette.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True


                ' One row past the used range, so the transposed copy lands below the original
                ' block without overlapping it.
                Dim intRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' Extends the selection from A1 down and then right. This captures the contiguous
                ' header-plus-data block, stopping at the first empty cell in each direction.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy

                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & intRow & "").Select

                ' Pasting with Transpose turns each field into a row and each record into a
                ' column. Example: one record fills rows 1–2, so intRow is 3 and the 57×2
                ' transposed block lands at A3:B59.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Deletes the original rows from the bottom up so the row numbers still to be
                ' deleted do not shift. In the example, rows 2 then 1 go, and the transposed block
                ' moves up to A1:B57. Labels end up in column A and values in column B.
                For iterate = intRow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(iterate, 1).Entirerow.delete

                Next


                ' After transposing, row n holds field n, so these rows right-align the value
                ' cells of selected fields. Each row is extended to the right to cover any further
                ' records. Formatting failures are ignored.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight


                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    ' Rows 33–44 cover mobile numbers through user account IDs, and rows 46–53
                    ' cover the year and quarter begin/end dates.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight


                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' SplitColumn 1 with SplitRow 0 freezes only column A, so the field labels
                    ' stay visible when scrolling across records.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Failures in either call are ignored. The sheet is deleted later by the name
                    ' it has at that point, not by the name given above.
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                ''copy that date start copy and paste the date filter in start date filed
                Try
                    ' B46 holds "This Year Begin Date" for the first record, because the transpose
                    ' maps field 46 to row 46. The number format decides the text that the copy
                    ' puts on the clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"

                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch ex As Exception

                End Try


                Try
                    Dim CopyFRMFIRSTCELLstart As String
                    ' The clipboard text is the cell as Excel displays it, in the MMM-dd-yyyy
                    ' format set above.
                    CopyFRMFIRSTCELLstart = Clipboard.GetText
                    ' StartDate1 receives the raw clipboard text, not the reformatted local string
                    ' below.
                    StartDate1 = CopyFRMFIRSTCELLstart

                    Try
                        CopyFRMFIRSTCELLstart = Format(CDate(CopyFRMFIRSTCELLstart), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    ' The picker is set from StartDate1. If the value cannot be used as a date,
                    ' the exception is caught and the picker keeps its previous value.
                    Dtp_StartDate.Value = StartDate1


                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The scratch sheet is deleted under its current name, with the held sheet object
                ' as a fallback. Alerts are off so Excel does not ask for confirmation.
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try

            ' The progress bar is closed on the success path as well as on each failure path.
            GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            GlobalVariable1.EndProgressBar()

        Finally
            ' ADO State 0 means closed, so only objects still open are closed. This block runs
            ' after both early Exit Sub paths as well as normal completion.
            If rs IsNot Nothing AndAlso rs.State <> 0 Then rs.Close()
            If cn IsNot Nothing AndAlso cn.State <> 0 Then cn.Close()
            ' Restores the application settings switched off at the start, whichever path led
            ' here.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub
End Class
