' Loads one row of company and financial-year details from an ODBC data source into a temporary
' Excel worksheet, then uses that row to fill the form's starting-period controls. An ADODB
' connection and recordset feed an Excel QueryTable on a newly added sheet. The sheet's 57 headers
' are relabelled, and the single-row table is transposed into a label/value list so that field
' number k sits in row k. The "This Year Begin Date" value in B46 is formatted, copied to the
' clipboard and read back into the form fields StartYear, StartDate1 and Mon_Year and three date
' controls. The temporary sheet is deleted afterwards, and every exit path calls EndProgressBar.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Interop.Excel
Imports WINCER_GRD
Imports Microsoft.Win32
Imports WINCER_Tab.CustomTabControl
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports Microsoft.Win32.TaskScheduler
Imports System.Runtime.InteropServices
Imports Mixpanel

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    Private Sub GettingActiveFinYearStart()
        ' Alerts are turned off here so that the sheet deletions near the end, and the one in the
        ' refresh-failure branch, run without Excel asking for confirmation.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim QT As Microsoft.Office.Interop.Excel.QueryTable

        Try

            Dim SqlColNames As String
            Dim TName As String


            ' Each expression is a $-prefixed field, mostly aliased to a bracketed display name.
            ' The order here fixes the column order of the result, and that order is relied on by
            ' the header rewrite (columns 1 to 57) and by the row-based alignment and the B46 read
            ' after the transpose. Adding, removing or reordering a field means updating all of
            ' those together.
            SqlColNames = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            TName = "StatCompanyOperations"

            Dim i As Int32

            Dim cn As Object = Nothing
            Dim rs As Object = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN is chosen
                ' to match the bitness of the host Excel process. The 32-bit and 64-bit ODBC data
                ' sources are registered separately.
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' Only used later as the counter of the row-deletion loop.
            i = 1
            Try

                rs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, a client-side cursor. In the Open call, 1 is adOpenKeyset and
                ' 3 is adLockOptimistic.
                rs.CursorLocation = 3


                rs.Open("Select " & SqlColNames & " " & "from" & "  " & TName & " ", cn, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception 'Connection failed
                If cn IsNot Nothing Then cn.Close()
                HttpReplace()
                EndProgressBar()
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ach As Exception

            End Try

            ' Sheets.Add makes the new sheet the active one, which is what the ActiveSheet
            ' references below depend on.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try

                ' Renaming throws if a sheet called StartYear already exists. The fallback appends
                ' the current millisecond (0 to 999), for example "StartYear_347".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond
            End Try
            ' A direct reference to the sheet is kept, so it can still be deleted if it is later
            ' renamed or is no longer active.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try

                Delimiters()
            Catch ex As Exception

            End Try
            ' The QueryTable is bound to the open recordset and writes into A1 of the active
            ' sheet. Headers go to row 1 and the data row below them.
            QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            Try
                ' If the refresh fails, the connection is closed and the temporary sheet removed.
                ' The exception is then rethrown to the outermost Catch, which only ends the
                ' progress bar.
                QT.Refresh()
            Catch ex As Exception
                cn.Close()
                objTempSheet.delete
                Throw
            End Try
            ' The refresh has already copied the data into cells, so the recordset and connection
            ' are released before the sheet is reshaped.
            rs.Close()
            rs = Nothing
            cn.Close()
            cn = Nothing


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selects the contiguous header run in row 1, starting at A1, and strips every "$"
                ' from it. For example, "$Name" becomes "Name".
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart _
                                         , SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False _
                                         , SearchFormat:=False, ReplaceFormat:=False)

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
                ' The remaining formatting is applied before the transpose, so the PasteSpecial
                ' with xlPasteAll carries it along to the new layout.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' The row just below the used range becomes the paste target. With one header row
                ' and one data row the used range has 2 rows, so EDRowNo is 3.
                Dim EDRowNo As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Extends the selection down column A and then right, covering the whole
                ' header-plus-data block to be copied.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & EDRowNo).Select()
                ' Transpose turns the 2-row by 57-column block into 57 rows by 2 columns. With
                ' EDRowNo 3 it fills A3:B59, with labels in column A and values in column B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                Dim j = EDRowNo - 1
                ' Rows are deleted from the bottom up (2, then 1) so that deleting one row does
                ' not shift the index of the next. The transposed block then moves up to rows 1 to
                ' 57.
                For i = j To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next

                Try
                    ' The row numbers follow the field order after the transpose. Rows 1 to 3 are
                    ' the three opening dates, 9 is PIN, and 24, 26 and 28 are the division, range
                    ' and commrt codes. Rows 33 to 44 run from mobile numbers to the ESI due date,
                    ' and rows 46 to 53 are the year and quarter boundary dates. These value cells
                    ' are right-aligned, and any failure here is ignored.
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
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' Freezing after a one-column split keeps the label column A visible while
                    ' scrolling right.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True


                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try

                    ' Failures in these two calls are ignored, so the rest of the method continues
                    ' either way.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try

                    ' B46 holds "This Year Begin Date" because that is field 46 in the list. The
                    ' cell is given a "MMM-dd-yyyy" number format, and the copy places its
                    ' displayed text on the clipboard for the next block to read.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try

                Try
                    ' StartDate1 keeps the clipboard text exactly as copied. StartYear is then
                    ' converted to "dd-MM-yyyy" if CDate accepts it; otherwise it keeps the raw
                    ' clipboard text.
                    StartYear = Clipboard.GetText
                    StartDate1 = StartYear
                    Try
                        StartYear = Format(CDate(StartYear), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    ' For a "dd-MM-yyyy" string of length 10, Substring(6) returns the last four
                    ' characters, which are the year. A string shorter than 4 characters throws
                    ' here, is caught, and leaves the three controls below unchanged.
                    Mon_Year = StartYear.Substring(StartYear.Length - 4)
                    ' The same text goes to all three controls, so they show the same starting
                    ' date.
                    Txt_StartingPeriod.Text = StartYear
                    Dtp_StartDate.Text = StartYear
                    Ext_StrDate.Text = StartYear

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The sheet is deleted by name through the workbook first, with the saved
                    ' object reference as a fallback. DisplayAlerts is forced off again just
                    ' before this, so no prompt appears, and is turned back on afterwards.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        End Try

    End Sub

End Class
