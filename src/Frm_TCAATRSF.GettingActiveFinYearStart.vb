' Reads one company's settings through the Tally ODBC data source, lays them on a scratch
' worksheet and copies the current year's start date into the form's date picker and text fields.
' The ADO connection is opened first, a recordset is queried from StatCompanyOperations, and an
' Excel QueryTable writes that recordset to a new sheet with headers in row 1. The sheet is then
' relabelled, transposed so that each field sits in its own row, formatted, and read back through
' the clipboard. Excel alerts and screen redraw stay off throughout and are switched back on in
' the outer Finally. The scratch sheet is deleted at the end, so the only lasting results are
' StartDate1, Mon_Year, Dtp_StartDate and Txt_StartingPeriod.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.XlVAlign
Imports Microsoft.VisualBasic
Imports System.Security.Cryptography
Imports System.IO
Imports System
Imports Microsoft.Office.Interop.Excel.Application
Imports System.Drawing
Imports Microsoft.Office.Core

Partial Public Class Frm_TCAATRSF
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works entirely on the active workbook and active sheet, so the sheet added below must remain
    ''' active until the clipboard step has run.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Turned off so that sheet creation, renaming and deletion run without prompts or flicker;
        ' the Finally block restores both settings on every exit, including the early Exit Sub
        ' paths.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim strFields As String = Nothing
            Dim strTables As String = Nothing
            ' The order of this list is load-bearing: the nth field becomes column n, gets the nth
            ' fixed header below, and after the transpose becomes row n. The date read later from
            ' B46 depends on $_ThisYearBeg being the 46th entry, so inserting or removing a field
            ' shifts every row reference further down.
            strFields = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            strTables = "StatCompanyOperations"
            Dim objQueryTable As Excel.QueryTable
            Dim Con3 As Object = Nothing
            Dim Rs3 As Object = Nothing
            Dim rowcount As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN that
                ' matches the process bitness is chosen. With any other size Con3 stays Nothing
                ' and the recordset open below fails.
                If IntPtr.Size = 4 Then
                    Con3 = CreateObject("ADODB.Connection")
                    Con3.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    Con3 = CreateObject("ADODB.Connection")
                    Con3.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the connection cannot be opened the method stops here without touching the
                ' workbook; the outer Finally still runs and restores the alert setting.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            rowcount = 1
            Try
                Rs3 = CreateObject("ADODB.Recordset")
                ' Uses the ADO client-side cursor (3); the open call then passes keyset cursor
                ' type 1 and optimistic lock type 3.
                Rs3.CursorLocation = 3
                Rs3.Open("Select " & strFields & " from  " & strTables & " ", Con3, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failed query closes the connection and ends the method before any sheet is
                ' added.
                HttpReplace()
                Con3.Close()
                EndProgressBar()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add() 'add worksheet
            Try
                ' Renaming fails if a sheet called StartYear already exists, so the fallback
                ' appends the current millisecond to get a different name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear" & "_" & Now.Millisecond
            End Try
            ' Holds the scratch sheet so it can still be deleted at the end, whatever name it
            ' received.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' Binds the recordset to A1 of the active sheet, which is the sheet just added.
            objQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs3, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            ' Refresh writes the field headers into row 1 and the records below it; it must run
            ' before Con3 is closed.
            objQueryTable.Refresh()
            Con3.Close()
            Con3 = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select() 'select cell for data entry
                ' Extends the selection from A1 rightwards to the last non-blank header cell, so
                ' the replace only touches the contiguous header row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                                       SearchFormat:=False, ReplaceFormat:=False)

                ' Labels are assigned by column position and must stay in the same order as the
                ' field list above; 57 labels match 57 fields.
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

                ' Column autofit, alignment and bold text are applied to the horizontal layout
                ' before it is copied, so the transposed copy keeps these cell formats.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' One past the last used row gives the first free row for the transposed copy. For
                ' example, a header row plus one record gives 2 used rows, so the copy starts at
                ' row 3.
                Dim lastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select() 'select cell for data entry
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lastRow & "").Select() 'For reversing the dataretrieved


                ' Transpose turns the 57 header cells into column A and each record's values into
                ' the columns next to them, so row n holds field n.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)


                'Starting row of the data grid
                For rowcount = lastRow - 1 To 1 Step -1
                    ' Deletes every original row from the bottom up, which moves the transposed
                    ' block up to start at row 1. In the example, rows 2 and then 1 are deleted,
                    ' and the copy moves from row 3 to row 1.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(rowcount, 1).Entirerow.delete
                Next

                Try
                    ' After the transpose, each row number is a field's position in the list, so
                    ' these ranges right-align the value cells of specific fields. For example,
                    ' rows 1 to 3 are the first three date fields, row 9 is PIN, and rows 46 to 53
                    ' are the year and quarter dates. Formatting errors here are ignored.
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
                Dim App As Excel.Window
                App = Globals.ThisAddIn.Application.ActiveWindow
                ' A split after column 1, followed by FreezePanes, keeps the label column visible
                ' while the value columns scroll.
                App.SplitColumn = 1
                App.SplitRow = 0
                App = Nothing
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                'Replace the underscore in Header of the Field by Blank Space
                Try
                    ' Failures in these renaming helpers are swallowed so that the date extraction
                    ' below still runs.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                '========================================================================
                'Date Format conversion from Tally to Defined
                '==========================================================================================
                'Starting Date format
                'Formating the cell to text and copied the value of the selected cells to Start Date text box
                'Used selection method that reads the value of excel sheet so that user can view the date in DatePicker and string in TextBox
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select() 'select cell for data entry
                    ' Giving the cell a fixed month-name format means the clipboard text is in a
                    ' known shape that CDate can parse; the copy puts that displayed text on the
                    ' clipboard.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"

                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch ex As Exception
                End Try

                Try
                    ' This String local hides the class-level cDs only inside this block. Any
                    ' clipboard failure skips all the form updates below.
                    Dim cDs As String = System.Windows.Forms.Clipboard.GetText()
                    ' StartDate1 keeps the raw clipboard text in the MMM-dd-yyyy shape; only the
                    ' text box gets the reformatted value.
                    StartDate1 = cDs
                    Try
                        ' If CDate cannot parse the text, cDs keeps the clipboard string unchanged
                        ' and the next lines use it as is.
                        cDs = Strings.Format(CDate(cDs), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' Dtp_StartDate is given StartDate1, which holds the raw clipboard text, not
                    ' the reformatted cDs.
                    Dtp_StartDate.Value = StartDate1
                    ' Takes the last four characters, which in the dd-MM-yyyy form is the
                    ' four-digit year. A string shorter than four characters throws, and the catch
                    ' below then skips the text box update.
                    Mon_Year = cDs.Substring(cDs.Length - 4)
                    Txt_StartingPeriod.Text = cDs
                Catch ex As Exception

                End Try

                '=================================
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select() 'select cell for data entry
                Globals.ThisAddIn.Application.DisplayAlerts = False  ' Setting AlertBeforeOverwriting Property of Excel to false for quiting the pop-up while overwriting the saved file
                ' Deletes the scratch sheet by the name captured after renaming; if that lookup
                ' fails, it deletes through the stored object reference instead.
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' Any failure while laying out or reading the sheet leaves the scratch sheet in
                ' place. The progress bar is still ended and alerts are restored.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        Finally
            ' Runs on every path out of the method, including early exits, so Excel is never left
            ' with redraw or alerts switched off.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

End Class
