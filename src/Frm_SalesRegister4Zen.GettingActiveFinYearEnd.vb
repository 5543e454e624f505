' Reads company and financial-year details through an ODBC data source into Excel and pulls out
' the current year's end date for the form's end-date picker. GettingActiveFinYearEnd picks the
' 32- or 64-bit DSN, opens a client-side ADO recordset and pours it into a new sheet with a
' QueryTable. It relabels the header row, then transposes the block so that each field becomes a
' row with its label in column A. It reads the formatted "This Year End Date" cell back through
' the clipboard into EndDate1 and Dtp_EndDate_Vch, then deletes the sheet. Excel alert and
' screen-update flags are switched off for the whole run and put back in the Finally block.
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Office.Tools.Ribbon
Imports System.Net.Mail
Imports Microsoft.Win32.TaskScheduler
Imports Mixpanel
Imports Excel = Microsoft.Office.Interop.Excel


Partial Public Class Frm_SalesRegister4Zen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works only on the active workbook and active sheet, so the user must not switch sheets while
    ''' it runs. Every exit path, including the early Exit Sub calls, passes through the Finally
    ''' block that restores Excel's flags.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()

        ' Alerts stay off so that deleting the work sheet at the end does not raise a confirmation
        ' prompt. Screen updating stays off so the many Select calls below do not redraw the
        ' window.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Declared outside the Try so the Finally block can close a connection that is still open
        ' when something fails midway.
        Dim ADOConn As Object = Nothing

        Try
            Dim StrSelect, StrFrom As String
            ' Selects 57 fields in a fixed order. The header labels written later assume this
            ' order, so a field added, removed or moved here must be matched in those Cells(1, n)
            ' lines and in the row numbers used after the transpose.
            StrSelect = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

            StrFrom = "StatCompanyOperations"


            Dim adoQT As Microsoft.Office.Interop.Excel.QueryTable
            Dim ADOCmd As Object = Nothing
            Dim i As Integer

            Try
                ' A 4-byte pointer means a 32-bit Excel process and an 8-byte pointer a 64-bit
                ' one. Each needs the DSN built for its own bitness. On any other size no
                ' connection is made, and the recordset open below fails into its Catch.
                If IntPtr.Size = 4 Then
                    ADOConn = CreateObject("ADODB.Connection")
                    ADOConn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    ADOConn = CreateObject("ADODB.Connection")
                    ADOConn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            i = 1

            Try
                ADOCmd = CreateObject("ADODB.Recordset")
                ' 3 is the ADO client-side cursor. It keeps the whole result in memory, so the
                ' QueryTable can read it and the connection can be closed right after the refresh.
                ADOCmd.CursorLocation = 3
                ' Cursor type 1 is keyset and lock type 3 is optimistic. A failure here, such as
                ' the data source not answering, is caught below, and the user is told to open the
                ' source program and pick a company.
                ADOCmd.Open("Select " & StrSelect & " from  " & StrFrom & " ", ADOConn, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Closes the form, since nothing can be loaded without the recordset.
                Me.Close()
                Exit Sub
            End Try
            GlobalVariable1.STartProgressBar()

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            'adding new data sheet for save data of Tally

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' Sheets.Add has just made the new sheet active. The rename fails if a sheet
                ' called EndYear already exists, so the fallback adds the current millisecond to
                ' keep the name unique.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear_" & Now.Millisecond
            End Try
            ' Keeps a reference to the work sheet so it can be deleted at the end, even if the
            ' active sheet changes.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            ' Binds the recordset to a QueryTable anchored at A1. Refresh writes the field names
            ' into row 1 and one row per record below.
            adoQT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=ADOCmd, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New DataSet
            adoQT.Refresh()
            ' The data now sits in cells, so the connection is closed and set to Nothing. The
            ' Finally block then skips its own Close.
            ADOConn.Close()
            ADOConn = Nothing

            'populating beginning year and ending year
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects the header row from A1 to the last filled cell on the right, so the
                ' replace touches only the field names.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Removes the "$" prefixes from the raw field names before the fixed labels below
                ' overwrite them.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                            SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                            ReplaceFormat:=False)
                ' Columns 1 to 57 follow the order of the select list. For example, column 47 is
                ' the year-end date that is read back later.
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
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Bolds the header row before the transpose. Since the paste below copies formats
                ' too, the labels stay bold when they move into column A.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Dim LastRow As Integer
                ' The row just below the data, assuming the used range starts at row 1. With one
                ' record, rows 1 and 2 are used, so LastRow is 3.
                LastRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The selection grows down and then right from A1 to cover the header plus every
                ' record row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LastRow & "").Select()
                ' Pasting transposed at A{LastRow} turns each of the 57 columns into a row, with
                ' labels in column A and one column per record from B on. With one record and
                ' LastRow 3, the block lands in A3:B59.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, _
                        SkipBlanks:=False, Transpose:=True)

                ' Deletes the original rows from the bottom up, because deleting row 1 first would
                ' move row 2 up and the loop would then skip it. In the one-record example, rows 2
                ' and 1 go, and the transposed block moves up to A1:B57.
                For i = LastRow - 1 To 1 Step -1
                    With Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1)
                        .Entirerow.delete()
                    End With
                Next i
                Try
                    ' After the transpose, row n holds field n. Rows 1 to 3 are the starting,
                    ' books-from and VAT dates, and they are right-aligned across every record
                    ' column.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    ' Row 9 is the PIN, row 24 the division code, row 26 the range code and row 28
                    ' the commissionerate code.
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

                    ' Rows 33 to 44 run from mobile numbers to user account ids, and rows 46 to 53
                    ' are the year and quarter begin and end dates. Alignment failures are
                    ' ignored, so an unexpected layout does not stop the date extraction.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try
                Dim myWin As Excel.Window

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                myWin = Globals.ThisAddIn.Application.ActiveWindow
                ' Splits after column A and not between rows, so FreezePanes pins the label column
                ' while the record columns scroll.
                myWin.SplitColumn = 1
                myWin.SplitRow = 0
                myWin = Nothing

                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                ' Failures in these shared helpers are swallowed, so the sheet is still processed
                ' if they throw.
                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try


                Try
                    Try
                        ' B47 is "This Year End Date" for the first record after the transpose.
                        ' Setting a fixed format before copying makes the clipboard text
                        ' predictable, such as "Mar-31-2024", whatever the cell's own format was.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                        Globals.ThisAddIn.Application.Selection.Copy()
                    Catch ex As Exception

                    End Try

                    Try
                        ' Copying a cell puts its displayed text on the clipboard, so this reads
                        ' the formatted date string and not the cell's stored value.
                        Dim Str As String = Clipboard.GetText()
                        ' EndDate1 keeps the clipboard text as it is. The dd-MM-yyyy reformat on
                        ' the next lines changes only the local Str.
                        EndDate1 = Str
                        Try
                            Str = (Format(CDate(Str), "dd-MM-yyyy"))
                        Catch ex As Exception

                        End Try
                        ' Assigning the string to the picker's Date value relies on Visual Basic's
                        ' implicit string-to-date conversion. If the text does not parse, the
                        ' catch leaves the picker unchanged.
                        Dtp_EndDate_Vch.Value = EndDate1
                    Catch ex As Exception

                    End Try

                Catch ex As Exception

                End Try


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' Deletes the work sheet by its saved name, which covers the
                    ' millisecond-suffixed fallback too. If lookup by name fails, the sheet is
                    ' deleted through the object reference. Alerts are off, so no prompt appears.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' Reached on success and after the inner Catch, so the progress bar is ended on both
            ' paths.
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        Finally
            ' State 0 is the ADO closed state. This close only matters when an exception hit after
            ' the connection opened but before the explicit Close above.
            If ADOConn IsNot Nothing AndAlso ADOConn.State <> 0 Then ADOConn.Close()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' Restores the Excel flags that were switched off at the start, whichever path ended
            ' the run.
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub


End Class
