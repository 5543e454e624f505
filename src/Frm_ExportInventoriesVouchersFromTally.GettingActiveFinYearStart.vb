' Reads company details from the Tally ODBC table StatCompanyOperations and uses them to set the
' form's financial-year start date. It opens a late-bound ADO connection and a client-side
' recordset, and an Excel QueryTable writes the rows to a temporary sheet. The 57 columns are
' relabelled, then the block is transposed so each field becomes a row and each company a column.
' The This Year Begin Date cell is formatted and copied, and its clipboard text fills StartDate1,
' StartingDate, Mon_Year and four date pickers before the sheet is deleted. Excel alerts and
' screen updating stay off throughout and are restored in the Finally block.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Data.SqlClient
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting.DataPoint
Imports excel = Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Word
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.Logging
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.Runtime.InteropServices
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs an active workbook in the host Excel and a Tally ODBC DSN matching the process
    ''' bitness. Every failure path ends the progress bar. Many steps swallow their own exceptions
    ''' so that later steps still run.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Alerts and screen updating stay off while the temporary sheet is built and deleted, so
        ' the user sees no prompts or flicker; both are turned back on at the end.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Both are declared as Object outside the Try so that the Finally block can still reach
        ' them and close them whatever path is taken.
        Dim Rs2 As Object = Nothing
        Dim Cn2 As Object = Nothing
        Try
            Dim ListOfFields As String = Nothing
            Dim SourceTable As String = Nothing
            Dim TallyCrtObj As excel.QueryTable
            Dim nVal As Integer

            ' The order of these 57 fields fixes the column order. The header labels written below
            ' and the row addresses used after the transpose (B9, B24, B46 and so on) depend on
            ' this order, so any field added or moved here must be matched there.
            ListOfFields = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            SourceTable = "StatCompanyOperations"

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN is picked
                ' to match the bitness of the Excel process hosting the add-in.
                If IntPtr.Size = 4 Then ' 32 bit
                    Cn2 = CreateObject("ADODB.Connection")
                    Cn2.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then ' 64 bit
                    Cn2 = CreateObject("ADODB.Connection")
                    Cn2.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection leaves no sheet behind, so only the progress bar and screen
                ' updating need restoring before leaving. The Finally block still runs on Exit
                ' Sub.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            nVal = 1
            Try
                Rs2 = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient. The recordset is opened with CursorType 1 (adOpenKeyset) and
                ' LockType 3 (adLockOptimistic).
                Rs2.CursorLocation = 3
                Rs2.Open("Select " & ListOfFields & " from  " & SourceTable & " ", Cn2, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' This call is not wrapped, so an exception here goes to the outer Catch, which
                ' also ends the progress bar.
                HttpReplace()
                EndProgressBar()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet active. All the ActiveSheet references below rely on
            ' it staying active.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                ' If a sheet named StartYear already exists, the rename throws, and the current
                ' millisecond is appended to get a different name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond
            End Try
            ' The sheet object is kept so that it can be deleted at the end, first by its name
            ' and, if that fails, through the object itself.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' Worksheets(ActiveSheet.index) is the new sheet. The QueryTable takes the open
            ' recordset as its source and writes headers in row 1 and one row per company below.
            TallyCrtObj = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs2, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet()
            TallyCrtObj.Refresh()

            ' Refresh has already written the rows to the sheet, so the connection is no longer
            ' needed. Cn2 is set to Nothing, so the Finally block will not try to close it again.
            Cn2.Close()
            Cn2 = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' The selection runs from A1 to the last contiguous filled header cell, so the
                ' replace acts only on the header row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Labels 1 to 57 follow the field order in ListOfFields and replace the raw
                ' headers from the query.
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
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Dim NumForBlankrows As Integer
                ' This is the first row below the data. For example, with one company row under
                ' the header, the used range has 2 rows, so the transposed copy goes to row 3.
                NumForBlankrows = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' The selection expands down and then right to cover the whole header-and-data
                ' block before it is copied.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & NumForBlankrows & "").Select
                ' Transpose turns each field into a row and each company into a column. Column A
                ' now holds the labels, and from column B onward each column holds one company's
                ' values.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False _
                        , Transpose:=True)
                ' Deleting the original rows from the bottom up keeps the remaining row numbers
                ' stable. In the one-company example, rows 2 and 1 are deleted, and the transposed
                ' block moves up to A1:B57.
                For nVal = NumForBlankrows - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(nVal, 1).Entirerow.delete
                Next

                Try
                    ' After the transpose, row N holds field N. These rows are Starting From
                    ' through VAT Applicable Date, PIN, Service Tax Division, Range and Commrt
                    ' codes, Mobile Numbers through User Account Ids, and the eight year and
                    ' quarter dates. Extending each range to the right right-aligns the values for
                    ' every company column.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' Splitting after column 1 and freezing keeps the label column in view while
                    ' scrolling across company columns.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' B46 is the This Year Begin Date of the first company column. Formatting it
                    ' and copying it puts the cell's displayed text, in MMM-dd-yyyy form, on the
                    ' clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception

                End Try
                Try
                    Dim StartDate As String
                    ' StartDate1 keeps the text exactly as copied. The date pickers are later
                    ' parsed from this text.
                    StartDate = System.Windows.Forms.Clipboard.GetText
                    StartDate1 = StartDate
                    Try
                        ' If CDate cannot parse the text, StartDate stays as the raw clipboard
                        ' text and StartingDate is left unchanged.
                        StartDate = Format(CDate(StartDate), "dd-MM-yyyy")
                        StartingDate = StartDate
                    Catch ex As Exception

                    End Try

                    ' After a successful reformat, the string is in dd-MM-yyyy form, so its last
                    ' four characters are the year. Otherwise it takes the last four characters of
                    ' the raw text.
                    Mon_Year = StartDate.Substring(StartDate.Length - 4)

                    ' If StartDate1 does not parse, this line throws. The catch then skips all
                    ' four picker assignments, while Mon_Year has already been set.
                    Dtp_StartDate.Value = CDate(StartDate1)
                    Dtp_StartDate1.Value = CDate(StartDate1)
                    Dtp_StartDate_Inv_New.Value = CDate(StartDate1)
                    DTP_EM_StartingYr.Value = CDate(StartDate1)
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' Alerts are off, so the deletion runs without a confirmation prompt. After
                    ' this, the values exist only in the form variables and pickers.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' Reaching this catch skips the sheet deletion, so the temporary sheet stays in
                ' the workbook. The progress bar is ended here and again at the next step.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        Finally
            ' Whichever way the routine ends, the recordset and connection are closed and Excel's
            ' screen updating and alerts are turned back on.
            Try
                ' A State of 0 is adStateClosed, so only objects that are still open get closed.
                ' Errors while closing are ignored so that the Excel settings below are always
                ' restored.
                If Rs2 IsNot Nothing AndAlso Rs2.State <> 0 Then Rs2.Close()
            Catch ex As Exception
            End Try
            Try
                If Cn2 IsNot Nothing AndAlso Cn2.State <> 0 Then Cn2.Close()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

End Class
