' Reads company settings and statutory fields from an ODBC data source into a temporary Excel
' worksheet, and uses that sheet to find the current financial year's begin date for the form's
' start-date picker. One method drives the whole flow. It opens an ADO connection, runs one SELECT
' and lands the result on a new sheet through a QueryTable. It then relabels and transposes the
' sheet so each field becomes a row, and reads one cell back through the clipboard. Excel alerts
' and screen updating stay off while it runs, and the Finally block restores them and closes any
' ADO objects still open.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel.Extensions
Imports Microsoft.Win32
Imports stdole
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports WINCER_GRD.Grd

Partial Public Class Frm_StockSummaryItemwiseGroup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets StartDate1 and Dtp_StartDate from field 46 of the query, the this-year begin date.
    ''' Every failure path ends the progress bar and exits without raising, and the picker is left
    ''' unchanged if the method exits before the assignment.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()

        ' With alerts off, the sheet delete at the end runs without a confirmation prompt. Both
        ' settings are put back in Finally on every exit path, including the early Exit Sub calls.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' The late-bound ADO objects are declared outside the Try so that the Finally block can
        ' test and close whatever was opened before a failure.
        Dim cnt As Object = Nothing
        Dim rst As Object = Nothing

        Try

            Dim dtDate As String = Nothing
            Dim tblName As String = Nothing

            ' The order of this field list fixes the column order on the sheet. The heading labels
            ' written later by position depend on that order, and so do the row addresses used
            ' after transposing (B46 and the right-aligned ranges). Adding or moving a field
            ' shifts all of them. The 57 fields map to columns 1 through 57.
            dtDate = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

            tblName = "StatCompanyOperations"

            Dim QT As Microsoft.Office.Interop.Excel.QueryTable
            Dim cntr As Integer

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching
                ' the process bitness is opened; an ODBC DSN is only visible to processes of the
                ' bitness it was registered for.
                If IntPtr.Size = 4 Then
                    cnt = CreateObject("ADODB.Connection")
                    cnt.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cnt = CreateObject("ADODB.Connection")
                    cnt.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception
                ' A connection failure ends quietly, with no message shown. The progress bar is
                ' closed, and Finally still runs and restores the Excel settings.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' Any exception from HttpReplace is ignored here and at the other guarded calls below.
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            cntr = 1
            Try
                rst = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, a client-side cursor; the 1 and 3 passed to Open are
                ' adOpenKeyset and adLockOptimistic.
                rst.CursorLocation = 3
                ' If this query fails, the Catch below ends the method before any worksheet has
                ' been added.
                rst.Open("Select " + dtDate + " from  " + tblName + " ", cnt, 1, 3)

                Try

                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' This call is not inside its own Try, so if it throws, the outer Catch ends the
                ' progress bar and exits instead.
                HttpReplace()

                GlobalVariable1.EndProgressBar()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch exx As Exception

            End Try


            ' Add makes the new sheet the active one. Everything below relies on that, since it
            ' works through ActiveSheet and Selection rather than a held reference.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets().Add()
            Try
                ' Naming fails if a StartYear sheet already exists, so a millisecond suffix (0 to
                ' 999) is appended. If that name also collides, the error goes to the outer Catch.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now().Millisecond
            End Try
            ' The sheet object is kept so it can be deleted at the end even though its name
            ' varies.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                ' Errors from Delimiters are ignored; it runs after the new sheet is active and
                ' before any data arrives.
                GlobalVariable1.Delimiters()
            Catch

            End Try
            ' The open recordset is passed to Excel as the QueryTable's connection. Refresh then
            ' writes a header row of field names starting at A1 and one row per record beneath it.
            QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rst, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            ' cDs is replaced with an empty DataSet; nothing in this method fills it.
            cDs = New DataSet

            QT.Refresh()

            ' The connection is released once the sheet holds the data, and setting it to Nothing
            ' makes the Finally check skip it.
            cnt.Close()
            cnt = Nothing
            Try
                ' Headings
                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' The $ is stripped from the header row, but only across the contiguous run of
                ' header cells starting at A1.
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()


                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Each heading is then overwritten by position. Label n belongs to field n of the
                ' SELECT list, so the two lists must change together.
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

                ' Tab colour, autofit, alignment and bold row 1 are applied to the wide layout.
                ' The transposed paste below uses xlPasteAll, so these formats move along with the
                ' values.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                'Now insert rows for space and any other entries
                'In A and B, A is head. B may be value.

                Dim rws As Integer

                ' rws is the first row below the used range. With one record, UsedRange has 2
                ' rows, so rws is 3.
                rws = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' The selection extends from A1 down and then right, so it covers the header and
                ' all data rows as long as column A and row 1 have no gaps.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rws.ToString & "").Select()

                ' Transpose turns each column into a row. Continuing the example, the 57 headings
                ' land in A3:A59 and the record's values in B3:B59.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' The original wide rows are deleted from rws-1 up to row 1. In the example rows 2
                ' and 1 are removed, the transposed block moves up to start at A1, and field n of
                ' the SELECT now sits in row n.
                For cntr = rws - 1 To 1 Step -1

                    With Globals.ThisAddIn.Application.ActiveSheet.Cells(cntr, 1)

                        .Entirerow.delete

                    End With

                Next cntr

                Try
                    ' Column B is right-aligned by row address: rows 1-3, 9, 24, 26, 28, 33-44 and
                    ' 46-53, extended to the right. These addresses hold only while the field
                    ' order is unchanged. Errors here are ignored, so a bad range only leaves the
                    ' alignment as it was.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Dim xlwin As Excel.Window
                xlwin = Globals.ThisAddIn.Application.ActiveWindow
                ' SplitColumn 1 with SplitRow 0 freezes only column A, which keeps the field
                ' labels visible while scrolling right.
                xlwin.SplitColumn = 1
                xlwin.SplitRow = 0
                xlwin = Nothing
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                ' Columns are autofitted again because after the transpose each column holds
                ' different content.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Errors from either call are ignored so they cannot stop the date read below.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' After the transpose, B46 holds the This Year Begin Date value. It is given a
                    ' fixed display format and copied, because copying a cell puts its displayed
                    ' text on the clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()

                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"

                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch ex As Exception

                End Try

                Try
                    ' This reads back the text placed by the Copy above, so it depends on that
                    ' Copy succeeding. If the Copy failed, the clipboard still holds whatever was
                    ' there before.
                    Dim str1 As String = Clipboard.GetText

                    StartDate1 = str1

                    Try
                        str1 = Format(CDate(str1), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' The picker's Date value is set here. If this fails, the error is swallowed:
                    ' StartDate1 has already been set, but the picker keeps its previous value.
                    Dtp_StartDate.Value = StartDate1
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                ' Alerts are switched off again just before the delete so Excel does not ask for
                ' confirmation.
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try

                    ' Deleting by the stored name is tried first. If that lookup fails, the held
                    ' sheet object is deleted directly.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete

                Catch ex As Exception
                    objTempSheet.delete
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' A failure anywhere in the sheet work skips the delete, so the temporary sheet
                ' stays in the workbook.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            ' This is the normal exit, and the Finally block still runs after Exit Sub.
            GlobalVariable1.EndProgressBar()
            Exit Sub
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            Exit Sub
        Finally
            ' State 0 is adStateClosed, so only objects still open are closed. On the normal path
            ' cnt is already Nothing here, because it was closed after the refresh.
            If rst IsNot Nothing AndAlso rst.State <> 0 Then rst.Close()
            If cnt IsNot Nothing AndAlso cnt.State <> 0 Then cnt.Close()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub

End Class
