' Loads one row of company settings from the Tally ODBC catalog into a new Excel sheet and takes
' the current financial year's end date from it. An ADODB connection and recordset feed a
' QueryTable on a freshly added sheet. The sheet's headers are renamed by position, and the block
' is transposed so that each field becomes a row with its label in column A. Cell B47 then travels
' through the clipboard into EndDate1 and Dtp_EndDate. The sheet is deleted at the end, and the
' Excel alert and screen-update flags switched off at entry are restored in the Finally block on
' every exit path.
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.SqlClient
Imports System.Math
Imports System.Management
Imports System.Runtime.InteropServices
Imports iTextSharp.text.pdf
Imports PRISAREX_PF
Imports Newtonsoft.Json
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_SalesRegisters_AllOrders
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills EndDate1 and Dtp_EndDate from the company's "This Year End Date". On any failure the
    ''' routine returns quietly and leaves the date picker unchanged, except when the recordset
    ''' cannot be opened: that case shows a message and closes the form.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Alerts stay off so that the later sheet deletion does not ask the user for confirmation,
        ' and screen updating stays off so that the sheet building is not redrawn step by step;
        ' the Finally block turns both back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Both COM objects are late-bound Objects declared outside the Try, so the Finally block
        ' can still see and close whichever of them was created.
        Dim oDSN As Object = Nothing
        Dim rs As Object = Nothing

        Try
            Dim myFields, catalogName As String

            ' The order of these 57 fields is load-bearing: headers are overwritten by column
            ' position below, and after the transpose field N sits in row N, so $_ThisYearEnd, the
            ' 47th field, ends up in B47. Adding, removing or reordering a field shifts every
            ' hard-coded row and column reference further down.
            myFields = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            catalogName = "StatCompanyOperations"

            Try
                ' The DSN name is chosen by process bitness because ODBC data sources are
                ' registered separately for 32-bit and 64-bit processes; IntPtr.Size is 4 in a
                ' 32-bit process and 8 in a 64-bit one.
                If IntPtr.Size = 4 Then
                    oDSN = CreateObject("ADODB.Connection")

                    oDSN.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    oDSN = CreateObject("ADODB.Connection")
                    oDSN.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A connection failure exits without a message; because the Exit Sub is inside the
                ' outer Try, the Finally block still runs and restores the application flags.
                EndProgressBar()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Any error from HttpReplace is swallowed here and at each later call, so it can
                ' never abort the import.
                Call HttpReplace()
            Catch ex As Exception
            End Try


            Dim kk As Integer = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' A CursorLocation of 3 is ADO's client-side cursor, and the Open arguments 1 and
                ' 3 are a keyset cursor with optimistic locking.
                rs.CursorLocation = 3
                rs.Open("Select " + myFields + " from  " + catalogName & " ", oDSN, 1, 3)
                Try
                    Call HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Reaching this block means the catalog query failed, which the message treats as
                ' Tally not running or no company selected. The form closes, and Finally then
                ' tries to close the recordset, swallowing the error raised by an unopened
                ' recordset.
                Call HttpReplace()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()

                Exit Sub
            End Try

            ' The progress bar starts only once data is known to be available, so the early exits
            ' above never leave it running.
            STartProgressBar()
            Try
                Call HttpReplace()
            Catch ex As Exception
            End Try

            ' Sheets.Add makes the new sheet active, and the ActiveSheet references from here on
            ' rely on that. If the name "EndYear" is already taken, the rename throws and a
            ' millisecond suffix is tried instead.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"

            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear" + "_" + Now.Millisecond.ToString
            End Try
            ' A reference to the sheet is kept so it can still be deleted at the end, even if
            ' deleting it by name fails.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' The QueryTable is bound directly to the open recordset with its top-left corner at
            ' A1, so the field names form row 1 and the data rows follow.
            Dim NewDs As QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            Cds = New DataSet

            ' Refresh copies the recordset into the cells, after which the connection is no longer
            ' needed; setting it to Nothing stops the Finally block from closing it a second time.
            NewDs.Refresh()
            oDSN.Close()

            oDSN = Nothing
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' Row 1 is selected from A1 across to the last contiguous header, and any "$" left
                ' from the Tally field names is removed before the headers are overwritten.
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' These labels are assigned by column number and assume the field order of
                ' myFields, so column 47 is "This Year End Date".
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
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' The first empty row below the data becomes the paste target. For example, a
                ' header plus one company row uses 2 rows, so LastRowCount is 3; this assumes the
                ' used range begins at row 1.
                Dim LastRowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The contiguous block starting at A1 is selected down and then right, copied, and
                ' pasted with Transpose below the original. The 57 columns by 2 rows become 2
                ' columns by 57 rows, with labels in column A and values in column B.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LastRowCount).Select
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' The original rows are deleted from the bottom up so earlier row numbers do not
                ' shift mid-loop. With LastRowCount 3, rows 2 and then 1 are removed, and the
                ' transposed block moves up to start at row 1.
                For i As Integer = LastRowCount - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next

                Try
                    ' Values in the rows for dates, PIN, codes, phone and account fields are
                    ' right-aligned: rows 1–3, 9, 24, 26, 28, 33–44 and 46–53. A failure here only
                    ' skips the alignment.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' Splitting after column 1 and freezing keeps the field labels in column A visible
                ' when scrolling right.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Errors from these two calls are ignored, so they cannot stop the date
                    ' extraction that follows.
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' B47 is given a fixed month-name date format before copying, so the clipboard
                    ' text is a date string rather than a serial number. This replaces whatever
                    ' the user had on the clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception
                End Try

                Try
                    ' EndDate1 keeps the raw clipboard text. CDate parses it with the current
                    ' culture, and if the text is not a date, Dtp_EndDate keeps its previous
                    ' value.
                    Dim cb As String = Clipboard.GetText
                    EndDate1 = cb
                    Try
                        cb = Format(CDate(cb), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    Dtp_EndDate.Value = CDate(EndDate1)
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                ' The sheet's only purpose was to produce the date, so it is deleted silently.
                ' Deleting by name is tried first, with the kept reference as the fallback.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' If any formatting step fails, the half-built sheet is still removed and alerts
                ' are turned back on, so no stray sheet stays in the workbook.
                EndProgressBar()
                Try
                    objTempSheet.Delete()
                Catch ex1 As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        Finally
            ' The recordset and connection are closed separately, each with its errors swallowed,
            ' because either may already be closed, set to Nothing, or never opened on the earlier
            ' exit paths.
            Try
                If rs IsNot Nothing Then rs.Close()
            Catch ex As Exception
            End Try
            Try
                If oDSN IsNot Nothing Then oDSN.Close()
            Catch ex As Exception
            End Try
            ' These flags are restored here as well as inside the inner blocks, because the early
            ' Exit Sub paths skip those restorations but never skip Finally.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub
End Class
