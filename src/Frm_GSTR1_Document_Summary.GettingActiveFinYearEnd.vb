' Pulls a company's settings and period dates from an ODBC data source into a temporary Excel
' sheet, then uses the "This Year End Date" field to set the form's end-date picker.
' GettingActiveFinYearEnd opens an ADODB connection and selects a fixed list of fields from
' StatCompanyOperations. An Excel QueryTable copies the rows onto a new sheet, which is relabelled
' and transposed so each field sits on its own row, and row 47 is read back through the clipboard.
' Alerts and screen updating are off for the whole run and are restored by the outer Finally. On
' the normal path the helper sheet is deleted before returning.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Newtonsoft.Json
Imports System.Net.Http
Imports Microsoft.Win32.TaskScheduler
Imports T_CAAT.DevCheck
Imports System.Data.OleDb
Imports System.Math
Partial Public Class Frm_GSTR1_Document_Summary
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Most steps swallow their own exceptions, so a caller never sees an error from this method.
    ''' The only feedback is the message box when the query fails. Dtp_EndDate changes only if the
    ''' clipboard text reaches CDate and parses.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim cons As String = Nothing
            ' Each field is written with a $ prefix and given an alias. The order matters: the 57
            ' header labels written later by column number, and the row numbers used after the
            ' transpose, both assume exactly this order.
            cons = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            Dim Sql_Table As String
            Sql_Table = "StatCompanyOperations"


            Dim queryTable As Excel.QueryTable
            Dim r As Integer
            Dim acConn As Object = Nothing
            Dim acCmd As Object = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The DSN chosen
                ' therefore matches the bitness of the Excel process hosting the code, and an ODBC
                ' driver must match the bitness of the process that loads it.
                If IntPtr.Size = 4 Then
                    acConn = CreateObject("ADODB.Connection")
                    acConn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    acConn = CreateObject("ADODB.Connection")
                    acConn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection ends quietly, with no message to the user. Screen updating
                ' is restored here, and again by the outer Finally, which still runs on Exit Sub.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Any exception from this call is ignored, so it cannot abort the load; the same
                ' pattern follows the query and the progress-bar start.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            r = 1

            Try
                acCmd = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is adUseClient, and Open's arguments 1 and 3 are adOpenKeyset
                ' and adLockOptimistic. A client-side cursor keeps the fetched rows on the client,
                ' where QueryTables.Add can read them as its data source.
                acCmd.CursorLocation = 3
                acCmd.Open("Select " & cons & " from  " & Sql_Table & " ", acConn, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Any failure of the query, whatever its cause, is reported with the same message.
                ' The connection is closed, the form closes and the method exits, and the outer
                ' Finally still restores Excel's settings.
                GlobalVariable1.HttpReplace()
                acConn.Close()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End Try
            ' The progress bar starts only after the query has succeeded, so the earlier failure
            ' paths end it without it having been started here.
            GlobalVariable1.STartProgressBar()
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            '----------------------------Worksheet Creating and naming ------------------------------------------------

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            ' Sheets.Add makes the new sheet active, so ActiveSheet refers to it. If a sheet named
            ' EndYear already exists, the rename throws and the current millisecond is appended,
            ' giving a name such as EndYear_437.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex2 As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear" & "_" & Now.Millisecond
            End Try
            ' This reference lets the same sheet be deleted at the end even if its name or the
            ' active sheet has changed.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            ' The QueryTable is anchored at A1 of the worksheet found through the active sheet's
            ' index, which is the new sheet. Its first row receives the field names and each
            ' record fills one row below.
            queryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(acCmd, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet

            Try
                queryTable.Refresh()
            Finally
                ' The recordset and connection are closed only after Refresh, because the rows
                ' are copied onto the sheet during Refresh.
                acCmd.Close()
                acConn.Close()
                acConn = Nothing
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select
                ' The header row is selected from A1 rightwards to the last contiguous filled
                ' cell, and any "$" left in the field names is removed.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Label n must describe field n of the select list. Reordering or adding a field
                ' on one side without the other mislabels the data and shifts the row numbers used
                ' below.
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
                ' Widths and alignments are set on the original layout; the transposed paste below
                ' does not carry these column widths with it, hence the second AutoFit further
                ' down.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                'VerticalAlignment
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                'HorizontalAlignment
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' iAcount is the first empty row below the loaded block. With one record, the used
                ' range is 2 rows (header plus data), so iAcount is 3.
                Dim iAcount As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
                iAcount += 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' The selection grows from A1 down and then right, covering the header row and
                ' every record row across all 57 columns.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & iAcount & "").Select
                ' The transposed paste turns each column into a row. Labels land in column A
                ' starting at row iAcount, the first record's values in column B, a second
                ' record's in column C, and so on.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Transpose:=True)
                Dim k As Integer = iAcount - 1

                ' Deleting rows k down to 1 removes the original block and lifts the transposed
                ' one to row 1. Going bottom-up matters, because deleting row 1 first would shift
                ' the pasted rows up into the range still to be deleted. Example: iAcount 3 gives
                ' k 2; rows 2 and then 1 go, the labels start at A1, and field 47 ends up in row
                ' 47.
                For i = k To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next
                Try
                    ' After the transpose, row n holds field n. These ranges cover fields 1–3, 9,
                    ' 24, 26, 28, 33–44 and 46–53. Each is extended right across all record
                    ' columns and right-aligned, and a failure here skips only the remaining
                    ' alignments.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' SplitColumn 1 with SplitRow 0, followed by FreezePanes, keeps column A (the
                ' field labels) visible while scrolling across record columns.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' These run once the layout is final; any exception from them is ignored.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As exception
                End Try
                Try
                    ' B47 holds the first record's This Year End Date after the transpose. Setting
                    ' the number format before Copy fixes the text that Clipboard.GetText reads
                    ' back, because a copied cell puts its displayed text on the clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception
                End Try
                Try
                Dim DataObj = Clipboard.GetText()
                ' EndDate1 receives the raw copied text. CDate parses it using the current
                ' culture, and if parsing fails the exception is swallowed and Dtp_EndDate keeps
                ' its previous value.
                EndDate1 = DataObj
                Try
                    DataObj = Format(CDate(DataObj), "dd-MM-yyyy")
                Catch ex As exception
                End Try
                    Dtp_EndDate.Value = CDate(EndDate1)
                Catch ex As exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The helper sheet is deleted once the date has been read, first by name
                    ' through the workbook, then through the saved reference if that fails.
                    ' DisplayAlerts is off so Excel's confirmation prompt does not block the
                    ' delete.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' An error anywhere in the layout steps lands here. Alerts are switched back on
                ' and the helper sheet is not deleted, so it stays in the workbook.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' Reached after the inner block either completes or fails, so in the failure case
            ' EndProgressBar is called a second time here.
            GlobalVariable1.EndProgressBar()

        Catch ex As exception
            GlobalVariable1.EndProgressBar()
        Finally
            ' This Finally also runs on the Exit Sub paths above, so alerts and screen updating
            ' are restored on every exit from the outer Try.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub
End Class
