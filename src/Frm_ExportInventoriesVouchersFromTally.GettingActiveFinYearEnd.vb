' Reads the open company's details from a local ODBC data source into a temporary Excel sheet and
' takes the current financial year's end date from it. That date is pushed into four date pickers
' on this form. A client-side ADO recordset feeds an Excel QueryTable, which writes the one-row
' result as a header row plus a value row. That block is then transposed so labels sit in column A
' and values in column B. The year-end value is read from B47 through the clipboard, and the
' temporary sheet is deleted. Progress bar, alert and screen-update state are restored on every
' exit path.
Imports System.Data.SqlClient
Imports System.Windows.Forms.Design
Imports System.Math
Imports System.Data
Imports System.Globalization.CultureInfo
Imports System.Management
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon
Imports Newtonsoft.Json
Imports Microsoft.Win32
Imports System.Net.Mail
Imports Microsoft.Office.Tools.Excel
Imports TaskScheduler
Partial Public Class Frm_ExportInventoriesVouchersFromTally

    Private Sub GettingActiveFinYearEnd()
        ' Alerts and screen updates are turned off up front so the sheet insertion, reshaping and
        ' deletion run without prompts or flicker; both are turned back on at the end.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Both are late-bound ADO objects declared outside the Try so the Finally block can close
        ' whichever of them got opened.
        Dim cnn As Object = Nothing
        Dim rs As Object = Nothing
        Try
            Dim FieldsNeeded_Str As String = Nothing
            Dim ActiveSheetorTableName As String = Nothing

            ' Each field is aliased and the aliases are listed in a fixed order. That order
            ' decides column positions, which later become row positions after the transpose.
            ' Adding, removing or reordering a field shifts every hard-coded cell address below,
            ' including B47 and the right-aligned rows.
            FieldsNeeded_Str = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3" 'should be alias name in TallyCollection
            ActiveSheetorTableName = "StatCompanyOperations"
            Dim Qtable As Excel.QueryTable
            Dim i As Integer
            Try
                ' The DSN is picked by process bitness: a 4-byte pointer means a 32-bit process
                ' and the plain DSN, 8 bytes means the 64-bit DSN. A 32-bit process cannot load a
                ' 64-bit ODBC driver, and the reverse also fails.
                If IntPtr.Size = 4 Then
                    cnn = CreateObject("ADODB.Connection")
                    cnn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cnn = CreateObject("ADODB.Connection")
                    cnn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If Tally Is Not Opened Then
                EndProgressBar()
                ' When the connection cannot be opened the routine leaves silently. Screen
                ' updating is restored here, and the Finally block restores it again along with
                ' alerts.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try

            Try
                ' HttpReplace is called at several points with its exceptions swallowed, so a
                ' failure inside it never stops the export.
                HttpReplace()
            Catch ex As Exception

            End Try
            i = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' A client-side cursor (3), opened as keyset (1) with optimistic locking (3),
                ' keeps the full result in memory. QueryTables.Add then receives it as its
                ' Connection argument.
                rs.CursorLocation = 3 'adUseClient
                'The Predefined ODBC Query
                rs.Open("Select " & FieldsNeeded_Str & " from  " & ActiveSheetorTableName & " ", cnn, 1, 3) 'adOpenKeyset, adLockOptimistic
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failed query is reported as the data source not being open. The form is then
                ' closed, and the Finally block still closes the connection.
                HttpReplace()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Return
            End Try
            ' The progress bar starts only once both the connection and the query have succeeded.
            ' Each exit after this point calls EndProgressBar.
            STartProgressBar()
            '======================================================================= '

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add inserts the new sheet and makes it the active sheet. All later
            ' ActiveSheet references depend on that, so nothing may activate another sheet in
            ' between.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"

            Catch
                ' Renaming fails if a sheet called EndYear already exists, so a millisecond suffix
                ' is appended instead, giving a name such as EndYear_347.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear" & "_" & Now.Millisecond
            End Try
            ' A reference to the temporary sheet is kept so it can be deleted at the end whatever
            ' name it received.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                Delimiters()
            Catch
            End Try

            '======================================================================= '
            Qtable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' Refresh runs the query and writes the recordset into the sheet from A1: header row
            ' in row 1, values from row 2. The connection is no longer needed after this and is
            ' closed.
            cDs = New DataSet
            Qtable.Refresh()
            cnn.Close()
            cnn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select()


                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Any literal dollar sign is stripped from the header row across to the last
                ' contiguous column.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
          :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
         ReplaceFormat:=False)

                ' The header row is overwritten cell by cell with display labels for columns 1
                ' through 57. Each label must match the position of its field in the query.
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
                ' Tab colour, column widths, top-left alignment and a bold header row are applied
                ' before the transpose, so the formatting travels with the pasted block.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' The paste target is the first empty row below the data. With one header row and
                ' one value row, the used range has 2 rows, so the target is row 3.
                Dim icountofRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & icountofRows & "").Select()
                ' The contiguous block from A1 is copied and pasted transposed at the target row.
                ' The 57 labels land in column A and their values in column B, each on its own
                ' row.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' The original rows are then deleted bottom-up, from row icountofRows-1 down to
                ' row 1, so the transposed block moves up to start at A1. With a target of row 3,
                ' rows 2 and 1 are removed. Going bottom-up keeps the remaining row numbers valid
                ' while deleting.
                For i = icountofRows - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next
                Try
                    ' After the transpose, row n holds field n. Rows 1-3, 9, 24, 26, 28, 33-44 and
                    ' 46-53 are the date, PIN, code, number and year or quarter rows, and their
                    ' values are right-aligned. These addresses follow the field order.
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


                Dim w As Excel.Window = Globals.ThisAddIn.Application.ActiveWindow
                ' A split after column A with no row split, then frozen, keeps the label column
                ' visible while scrolling right.
                w.SplitColumn = 1
                w.SplitRow = 0
                w = Nothing
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' HormoniseColName and HormoniseWorksheetName run on the active sheet. Their
                    ' failures are ignored, and the routine carries on to read the date.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' B47 holds the value of field 47, the current year's end date. It is given a
                    ' month-name format and copied, so the clipboard carries the displayed text
                    ' rather than the cell's serial number.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch ex As Exception

                End Try
                Try
                    ' The clipboard text is stored in EndDate1. Only EndDate1 is used further on,
                    ' not the reformatted local string.
                    Dim Text As String = Clipboard.GetText
                    EndDate1 = Text
                    Try
                        Text = Strings.Format(CDate(Text), "dd-MM-yyyy")

                    Catch ex As Exception

                    End Try
                    ' All four end-date pickers receive the same value. If the conversion fails,
                    ' none of the later pickers in this block is set, because the exception skips
                    ' the rest.
                    Dtp_EndDate.Value = EndDate1
                    Dtp_EndDate1.Value = EndDate1
                    Dtp_EndDate_Inv_New.Value = EndDate1
                    DTP_EM_EndingYr.Value = EndDate1
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The temporary sheet is looked up by its stored name first. If that lookup
                    ' fails, the kept sheet reference is deleted directly. Alerts stay off so
                    ' Excel does not ask to confirm the deletion.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' Any failure while reshaping or reading the sheet ends the progress bar and turns
                ' alerts back on. The temporary sheet is then left in the workbook.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' EndProgressBar is reached here on the normal path and also after the inner Catch, so
            ' it may run twice after a failure.
            EndProgressBar()
        Catch ex As Exception
            ' Errors outside the inner blocks, such as a failed sheet insert, query table or
            ' refresh, only end the progress bar. The Finally block then handles the cleanup.
            EndProgressBar()
        Finally
            ' Whichever way the routine ends, including a failed query or query table, the
            ' recordset and connection are closed and Excel's screen updating and alerts are
            ' turned back on.
            Try
                If rs IsNot Nothing AndAlso rs.State <> 0 Then rs.Close()
            Catch ex As Exception
            End Try
            Try
                If cnn IsNot Nothing AndAlso cnn.State <> 0 Then cnn.Close()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub


End Class
