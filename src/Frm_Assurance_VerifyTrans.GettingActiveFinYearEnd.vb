' Pulls the company and financial-period settings of the open Tally company over ODBC into Excel
' and uses them to fill this form's year-end fields. One recordset is placed on a new worksheet
' through a query table. The headers are relabelled, and the table is transposed so that column A
' holds labels and column B holds values. The year-end date is then read back from cell B47
' through the clipboard and written to the end-date picker, both ending-period text boxes and
' Mon_YearEnd, after which the scratch worksheet is deleted. Screen updating stays off throughout
' and is restored in the outer Finally block on every exit path.
Imports T_CAAT.ProjCommonFunctions
Imports T_CAAT.GlobalVariable1
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Management
Imports WINCER_GRD
Imports System.Windows.Forms.DataVisualization.Charting


Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns nothing directly; its results are the form controls and the EndDate1 and Mon_YearEnd
    ''' fields. A failed connection or query ends it early, and most later failures are swallowed by
    ''' nested Try blocks so that one bad step does not stop the rest.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Alerts are suppressed so that renaming and deleting sheets raise no prompts in Excel.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        '(7/3/2019) start
        Globals.ThisAddIn.Application.ScreenUpdating = False
        '(7/3/2019) end
        Try


            Dim sSQL As String
            Dim sTable As String

            ' The column order fixes the sheet layout: field n here lands in column n, gets header
            ' cell (1, n) below, and after the transpose becomes row n. This Year End Date is the
            ' 47th field, which is why B47 is read later.
            sSQL = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name]," & _
                           "$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country]," & _
                           "$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period]," & _
                           "$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period]," & _
                           "$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period]," & _
                           "$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type]," & _
                           "$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name]," & _
                           "$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name]," & _
                           "$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No]," & _
                           "$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers]," & _
                           "$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally]," & _
                           "$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date]," & _
                           "$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date]," & _
                           "$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids]," & _
                           "$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date]," & _
                           "$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date]," & _
                           "$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date]," & _
                           "$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

            sTable = "StatCompanyOperations"

            Dim cn As Object = Nothing
            Dim rs As Object = Nothing
            Dim i As Integer

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the bitness of the running process, as ODBC drivers must.
                If IntPtr.Size = 4 Then 'x86 Check
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then 'x64 Check
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception
                ' A failed open ends the method with no message to the user; the Finally block
                ' still runs on this Exit Sub.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' Any exception from HttpReplace is discarded here and at each later call, so it
                ' never stops the import.
                HttpReplace()
            Catch ex As Exception

            End Try

            i = 1

            Try
                rs = CreateObject("ADODB.Recordset")
                rs.CursorLocation = 3  'adUseClient
                ' Builds "Select <column list> from StatCompanyOperations". An exception here,
                ' rather than at connect time, is treated as Tally having no company open.
                rs.Open("Select " & sSQL & " from  " & sTable & " ", cn, 1, 3) 'adOpenKeyset ; adLockOptimistic
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' On query failure the user is told to open Tally, the connection is closed if it
                ' exists, and the whole form is closed before leaving.
                HttpReplace()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                If cn IsNot Nothing Then cn.Close()
                cn = Nothing
                Me.Close()
                Exit Sub
            End Try
            ' The progress bar starts only after the query succeeds, and every exit path from here
            ' on calls EndProgressBar.
            GlobalVariable1.STartProgressBar()

            Dim qt As QueryTable

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add inserts the new sheet and activates it, so every later ActiveSheet
            ' reference points at this scratch sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(Type:=Reflection.Missing.Value)

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                ' Renaming fails if a sheet called EndYear already exists. The current millisecond
                ' (0 to 999) is appended instead, e.g. EndYear_417.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear_" & Now.Millisecond
            End Try
            ' The name actually given is kept so this same sheet can be deleted at the end,
            ' whichever name it got.
            Dim sTempSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                Delimiters()
            Catch ex As Exception

            End Try


            ' The open recordset is the query table's data source, with its field names as the
            ' header row at A1 and one data row per record below.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index). _
                QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            ' A synchronous refresh makes sure the rows are on the sheet before the connection is
            ' closed on the next line and before any cell is read.
            qt.Refresh(BackgroundQuery:=False)
            cn.Close()
            cn = Nothing


            Try
                '(7/3/2019)-start
                Globals.ThisAddIn.Application.DisplayAlerts = False
                '(7/3/2019)-end
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Selects the header row from A1 to the last contiguous filled cell on the right
                ' and strips every "$" left in the field names, e.g. $Name becomes Name.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                             SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                             ReplaceFormat:=False)


                ' All 57 headers are then overwritten by position with display labels, which
                ' become the column A captions after the transpose.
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
                ' Bold is applied to row 1, the labels; because the paste below copies formats
                ' too, the bold ends up on column A.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' i is one past the last used row. With a header plus one data row, the used range
                ' has 2 rows, so i = 3 and the transposed copy lands at A3.
                i = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Extends the selection from A1 down and then right to cover the contiguous
                ' header-and-data block.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & i & "").Select()
                ' Pasting with Transpose turns each column into a row, so 2 rows by 57 columns
                ' become 57 rows by 2 columns at A3:B59.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Deletes the original rows bottom-up from i - 1 to 1. With i = 3, rows 2 and 1
                ' are removed and the transposed block shifts up to A1:B57.
                For i = i - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next i


                Try

                    ' Row numbers follow the field order: rows 1 to 3 are the starting, books-from
                    ' and VAT applicable dates, and row 9 is the PIN. Each range is extended to
                    ' the right and its values right-aligned, and any failure in this formatting
                    ' is ignored.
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


                    ' Rows 33 to 44 are mobile numbers, company number, statutory version, the
                    ' eight payment due dates and user account ids.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    ' Rows 46 to 53 are the year and quarter begin and end dates, including the
                    ' year-end value read from B47 below.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' Freezing at column 1 with no split row keeps the label column visible while
                ' scrolling right.
                Globals.ThisAddIn.Application.ActiveWindow.SplitColumn = 1
                Globals.ThisAddIn.Application.ActiveWindow.SplitRow = 0
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' An exception from either call is discarded, and if HormoniseColName throws,
                    ' HormoniseWorksheetName is skipped.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' B47 holds This Year End Date after the transpose. Setting the format before
                    ' copying fixes the text that Excel places on the clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()  '(7/3/2019)
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch exOB As Exception

                End Try

                Try
                    Dim cbE As String
                    ' The clipboard holds the copied cell as displayed in that format, and
                    ' EndDate1 keeps this raw text.
                    cbE = System.Windows.Forms.Clipboard.GetText '(7/3/2019)
                    EndDate1 = cbE
                    Try
                        ' If the text converts to a date, cbE is rewritten as day-month-year, e.g.
                        ' 31 March 2020 becomes "31-03-2020"; otherwise cbE keeps the copied text.
                        cbE = Format(CDate(cbE), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try


                    ' If EndDate1 cannot be converted, the catch below also skips the text boxes
                    ' and Mon_YearEnd, leaving them as they were.
                    Dtp_EndDate_Inv.Value = CDate(EndDate1)   '(7/3/2019)
                    Txt_EndingPeriod.Text = cbE
                    Txt_EndingPeriod1.Text = cbE
                    ' Takes the last four characters as the year, so "31-03-2020" gives "2020". A
                    ' cbE shorter than four characters throws and is caught below.
                    Mon_YearEnd = cbE.Substring(cbE.Length - 4)
                Catch ex As Exception

                End Try


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try
                    ' Alerts are off, so Excel deletes the scratch sheet without asking. A failed
                    ' delete is tried once more, and if that also fails, the outer catch ends the
                    ' progress bar.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sTempSheet).delete()
                Catch ex As Exception
                    '(7/3/2019) start
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sTempSheet).delete()
                    '(7/3/2019) end
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch exa As Exception
                ' Any failure in the sheet processing ends the progress bar and turns alerts back
                ' on; execution then reaches the EndProgressBar call below as well.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()


        Catch ex As Exception
            EndProgressBar()
        Finally
            ' Restores screen updating on success, early exit and error alike, since it is
            ' switched off on entry.
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try


    End Sub


End Class
