' Reads the company profile row from the Tally ODBC data source through ADO and lands it on a new
' Excel sheet with a QueryTable. It then relabels the 57 columns, transposes them so that column A
' holds labels and column B holds values, and reads the "This Year End Date" cell through the
' clipboard into the form's date pickers and ending-period text box. The working sheet is deleted
' at the end. Every exit path stops the progress bar, and the Finally block restores Excel's
' alerts and screen updating.
Imports System.IO.File
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Globalization
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Runtime.InteropServices
Imports fc = System.Globalization.CultureInfo
Imports System.Data.SqlClient
Imports vb = Microsoft.VisualBasic
Imports cl = System.Drawing.Color
Imports System.Data.Odbc
Imports System.Net.Mail
Imports System.Drawing
Imports System.Security
Imports System.Management
Imports T_CAAT.GlobalVariable1
Imports T_CAAT.GlobalVariable
Imports T_CAAT.Structure_Class
Imports Newtonsoft.Json

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

#Region "GetActive Financial Year End"


    ''' <summary>
    ''' Relies on the positional match between the field list, the 57 header labels and the fixed
    ''' rows used after the transpose (B47 for the year end). Any change to the field order must be
    ''' carried through all three.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()

        ' Alerts and redraw stay off for the whole run so that sheet adds, deletes and selections
        ' do not prompt or flicker. The Finally block turns both back on, even after the early
        ' Exit Sub paths.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try
            Dim fields As String = Nothing
            Dim table As String = Nothing

            ' The order here fixes each column's position, and so each row after the transpose.
            ' The 47th field, $_ThisYearEnd, becomes row 47, which is the cell read later as the
            ' end date.
            fields = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName," & _
                                 "$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type]," & _
                                 "$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name]," & _
                                 "$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date]," & _
                                 "$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date]," & _
                                 "$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

            table = "StatCompanyOperations"

            Dim Cnxn, rs As Object
            Dim Qt As Microsoft.Office.Interop.Excel.QueryTable

            Dim IsDB9000List As Integer

            Try
                ' Chooses the DSN by process bitness, with a 4-byte pointer for 32-bit and 8-byte
                ' for 64-bit, because an ODBC DSN is only visible to a process of matching
                ' bitness.
                If IntPtr.Size = 4 Then
                    Cnxn = CreateObject("ADODB.Connection")

                    Cnxn.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then
                    'For 64 Bit Compatibility
                    Cnxn = CreateObject("ADODB.Connection")
                    Cnxn.Open("DSN=TallyODBC64_9000;")

                End If
            Catch ex As Exception
                ' If the connection cannot be opened, the method ends quietly without any message.
                ' ScreenUpdating is restored here, and again by the Finally block.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try


            Try
                ' Any failure of this helper is swallowed so that it never stops the import. The
                ' same pattern repeats after each stage below.
                HttpReplace()
            Catch ex As Exception

            End Try

            IsDB9000List = 1

            rs = CreateObject("ADODB.Recordset")

            ' A client-side cursor lets the QueryTable read the whole recordset after it is
            ' opened.
            rs.CursorLocation = 3 ' adUseClient

            Try

                ' The two numeric ADO arguments are the cursor type 1 (keyset) and the lock type 3
                ' (optimistic).
                rs.Open("Select " & fields & " from  " & table & " ", Cnxn, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception

                Try
                    HttpReplace()
                Catch ex1 As Exception

                End Try


                ' A failed query is treated as Tally not being open with a company selected. The
                ' connection is closed, the user is told, and the form itself is closed before
                ' exiting.
                EndProgressBar()

                Cnxn.Close()
                Cnxn = Nothing

                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Close()
                Exit Sub
            End Try

            ' The progress bar starts only after the query has succeeded. Earlier exits still call
            ' EndProgressBar, so that call must tolerate a bar that was never started.
            STartProgressBar()

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' Passing Missing for every argument adds one sheet before the active sheet, and that
            ' new sheet becomes the active sheet that all the later ActiveSheet calls act on.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(System.Reflection.Missing.Value, _
                                                                    System.Reflection.Missing.Value, _
                                                                    System.Reflection.Missing.Value, _
                                                                    System.Reflection.Missing.Value)

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                ' Renaming throws if an "EndYear" sheet already exists, so the current millisecond
                ' is appended, for example "EndYear_457".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear_" & Now.Millisecond
            End Try
            ' Keeps a reference to the working sheet so it can be deleted at the end, after its
            ' value has been read.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                Delimiters()
            Catch ex As Exception

            End Try


            ' The worksheet index taken from ActiveSheet resolves to the new sheet, so the
            ' recordset is placed starting at A1 with field names in row 1.
            Qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(rs, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))


            GlobalVariable1.cDs = New DataSet
            ' A synchronous refresh ensures the data is on the sheet before the connection is
            ' closed and the cells are reformatted.
            Qt.Refresh(BackgroundQuery:=False)


            Cnxn.Close()
            Cnxn = Nothing

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select

                ' Selects row 1 from A1 to the last filled column, which covers just the header
                ' cells written by the QueryTable.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select

                ' Strips the "$" prefix from any header text. The explicit labels below then
                ' overwrite positions 1 to 57 in the same order as the field list.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", Lookat:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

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
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Dim rowno As Integer

                ' One past the last used row is the paste target. With one header row and one
                ' company row, rowno is 3.
                rowno = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' Extends A1 down and then right to select the full header-plus-data block before
                ' copying it.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rowno & "").Select
                ' The transposed paste turns each of the 57 columns into a row. Labels land in
                ' column A and each company's values fill the next column to the right, starting
                ' at row rowno.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)


                ' Deletes the original rows from the bottom up, row 2 and then row 1 when rowno is
                ' 3, so that the transposed block moves up to start at A1. Deleting bottom-up
                ' means each removal does not shift a row still waiting to be deleted.
                For i As Integer = rowno - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next

                'Date alignment
                Try

                    ' After the transpose, rows 1 to 3, 46 to 53 and the other listed rows hold
                    ' the value cells to right-align. Extending right covers every company column
                    ' if the query returned more than one row.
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
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Catch exB1_B3 As Exception

                End Try


                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' With SplitRow at 0, only column A, the labels, is frozen, so the labels stay
                ' visible when scrolling across several company columns.
                With Globals.ThisAddIn.Application.ActiveWindow
                    'Set frozen first column and rows in data.
                    .SplitColumn = 1
                    .SplitRow = 0

                End With

                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                ' Widths are fitted again because the earlier autofit measured the pre-transpose
                ' layout.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try
                    ' These helpers run after the layout is final. A failure in either is ignored
                    ' so that the year-end read below still happens.
                    HormoniseColName()

                    HormoniseWorksheetName()

                Catch ex As Exception

                End Try


                Try

                    ' B47 is the first company's "This Year End Date" value. Forcing a fixed
                    ' month-name format means the copied text has a known shape whatever the cell
                    ' showed before.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"

                    ' Copying puts the cell's displayed text on the clipboard, which is how the
                    ' date is read back as text instead of through the cell's Value.
                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch exr As Exception

                End Try

                Try

                    Dim strdate As String


                    strdate = Clipboard.GetText()
                    ' EndDate1 keeps the raw clipboard text in the "MMM-dd-yyyy" shape, and the
                    ' date pickers parse it below.
                    EndDate1 = strdate

                    Try
                        ' Converts the month-name form to day-month-year digits for the text box.
                        ' If CDate cannot parse the text under the current culture, strdate keeps
                        ' the raw clipboard text.
                        strdate = Format(CDate(strdate), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try


                    ' If EndDate1 cannot be parsed, this throws and the whole block is skipped. In
                    ' that case neither date picker nor Txt_EndingPeriod is updated.
                    Dtp_EndDate.Value = CDate(EndDate1)
                    Dtp_EndDate1.Value = CDate(EndDate1)
                    Txt_EndingPeriod.Text = strdate
                Catch exR As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try
                    ' Alerts are off so that Excel's delete confirmation does not appear. If
                    ' lookup by name fails, the held sheet object is deleted directly.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch exR As Exception
                    objTempSheet.delete
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' A failure anywhere in the formatting block skips the rest of it, including the
                ' end-date read and the sheet deletion, so the working sheet is left in the
                ' workbook.
                EndProgressBar()


                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try


            ' This is the normal completion path. The inner catch above also calls EndProgressBar,
            ' so the bar is ended twice after a formatting failure.
            EndProgressBar()

        Catch ex As Exception

            EndProgressBar()

        Finally
            ' Runs after every path, including the early Exit Sub calls, so Excel is never left
            ' with redraw or alerts turned off.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

    End Sub

#End Region

End Class
