' Reads company settings from an ODBC data source and sets the form's financial year end date from
' them. The query result goes into a temporary worksheet, which is then transposed and formatted
' into a label/value layout. The "This Year End Date" value is read back through the clipboard and
' the temporary sheet is deleted. Excel alerts and screen updating stay off for the whole run and
' are turned back on at each exit. Every step after the query works on the active sheet, so the
' sheet added for the query has to stay active until it is deleted.
Imports System
Imports System.Data
Imports System.Data.Odbc
Imports System.Windows.Forms
Imports System.Globalization.CultureInfo
Imports Microsoft.VisualBasic
Imports System.Data.DataTableExtensions
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports System.Runtime.InteropServices
Imports System.Math
Partial Public Class Frm_MonthlySummaries
    Inherits System.Windows.Forms.Form

#Region "Getting Active Financial Year End"
    ''' <summary>
    ''' Fills the form field EndDate1 and the controls Dtp_EndDate and Txt_EndingPeriod. It needs an
    ''' active workbook in the host Excel application. Failures either show a message box or are
    ''' swallowed, and nothing is returned to the caller.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        Dim Fld As String
        Dim Source As String
        Dim objConn As Object
        Dim MasterRs As Object
        Dim qty As QueryTable
        Dim TempSheet As Object = Nothing

        ' Alerts are suppressed so that sheet renames and the final sheet delete do not stop for
        ' confirmation prompts.
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Holds 57 comma-separated fields, and the header labels written later are assigned by
            ' position to match this order. Adding, removing or reordering a field means updating
            ' those labels and the fixed row addresses B1:B53 and B47.
            Fld = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            Source = "StatCompanyOperations"

            'Create an ADO connection
            objConn = Nothing
            MasterRs = Nothing
            Try
                ' A 4-byte pointer means a 32-bit process and an 8-byte pointer means a 64-bit
                ' one. Each uses its own DSN because the ODBC driver's bitness must match the
                ' process.
                If System.IntPtr.Size = 4 Then
                    objConn = CreateObject("ADODB.Connection")
                    objConn.Open("DSN=TallyODBC_9000;")
                ElseIf System.IntPtr.Size = 8 Then
                    objConn = CreateObject("ADODB.Connection")
                    objConn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the connection fails, a message is shown and the method returns with the form
                ' still open.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                System.Windows.Forms.MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            ' HttpReplace is called at several points with every error ignored, so a failure there
            ' never stops the import.
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            Dim findcolumn As Integer
            findcolumn = 1

            ' Create our recordset and assign the ODBC query
            Try
                MasterRs = CreateObject("ADODB.Recordset")
                ' 3 is the ADO adUseClient cursor location, so the whole result set is fetched to
                ' the client before Excel reads it.
                MasterRs.CursorLocation = 3
                ' The SQL is built by plain concatenation of the field list and source name. 1 and
                ' 3 are ADO's adOpenKeyset and adLockOptimistic.
                MasterRs.Open("Select " & Fld & " from  " & Source & " ", objConn, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Unlike a failed connection, a failed query also closes the form after the
                ' message.
                If objConn IsNot Nothing Then objConn.Close()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                HttpReplace()
                EndProgressBar()

                System.Windows.Forms.MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End Try

            ' The progress bar starts only after the query succeeds. Each later exit path calls
            ' EndProgressBar.
            STartProgressBar()
            '-----Creating Blank Worksheet
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' Sheets.Add makes the new sheet active, and everything below addresses it as
            ' ActiveSheet.
            TempSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Dim TempSheetName As String = "EndYear"
            ' Renaming throws if a sheet called "EndYear" already exists. The fallback appends the
            ' current millisecond (0–999), for example "EndYear_437". If that name is also taken,
            ' the second rename throws into the outer handler, which deletes TempSheet.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = TempSheetName
            Catch ex As Exception
                TempSheetName = "EndYear" & "_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = TempSheetName
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' The active sheet is reached through its own index. The QueryTable is bound to the
            ' open recordset with its output anchored at A1.
            qty = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=MasterRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet()
            ' Refresh writes the field names into row 1 and one row per record below it. Because
            ' of this, the connection can be closed right after.
            qty.Refresh()


            objConn.Close()
            objConn = Nothing

            'Formatting Of Worksheet
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selects from A1 rightward to the last contiguous header cell, so a blank header
                ' would cut the selection short.
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                End With
                With Globals.ThisAddIn.Application.Selection
                    ' Removes the "$" prefix that unaliased fields such as $Name carry into their
                    ' column headers.
                    .Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                End With
                ' The fixed labels that follow overwrite every header by column position, 1
                ' through 57.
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
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True


                Dim Rowcount As Integer
                ' Row just past the data block. With one header row and one record, the used range
                ' has 2 rows, so Rowcount is 3.
                Rowcount = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                With Globals.ThisAddIn.Application.ActiveSheet
                    ' End(xlDown) stops at the first empty cell in column A, and End(xlToRight)
                    ' then widens the selection to the full header width. This selects the header
                    ' plus the contiguous records.
                    .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                End With
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                End With
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & Rowcount & "").Select()
                ' Transposing turns the 57 header columns into 57 rows. Field labels end up in
                ' column A and each record in its own column from B onward.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Deletes the original block from the bottom up, from row Rowcount-1 to row 1, so
                ' the transposed copy shifts up to start at row 1. With Rowcount 3, rows 2 and
                ' then 1 are deleted, leaving labels in A1:A57 and values in B1:B57.
                For I As Integer = Rowcount - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(I, 1).Entirerow.delete()
                Next

                'Data Setting in Right Alignment then
                'Text Setting in Left Alignment
                Try
                    ' The rows listed here hold dates, codes and numbers, namely rows 1–3, 9, 24,
                    ' 26, 28, 33–44 and 46–53. Each selection is widened to the right to cover
                    ' every record column. Any failure only skips the remaining alignment.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    End With
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Freezes column A so the field labels stay visible while scrolling across record
                ' columns.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Failures in either call are ignored, and HormoniseWorksheetName runs only if
                    ' HormoniseColName succeeds.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                'Assigning Datas to Financial Collection Variables
                Try
                    ' After the transpose, row 47 is "This Year End Date" and column B is the
                    ' first record. Formatting it as MMM-dd-yyyy fixes the text that the copy puts
                    ' on the clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()

                Catch ex As Exception
                End Try

                Try

                    Dim TestData As String
                    ' Reads the copied cell as displayed text. If the copy above failed, this
                    ' returns whatever the clipboard already held.
                    TestData = System.Windows.Forms.Clipboard.GetText()

                    ' EndDate1 keeps the unconverted clipboard text, while TestData is replaced by
                    ' the reformatted value only if CDate can parse it.
                    EndDate1 = TestData
                    Try
                        ' CDate parses using the current culture, and the value is rewritten in
                        ' day-month-year order for the text box. On a parse failure TestData keeps
                        ' the raw text.
                        TestData = Format(CDate(TestData), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    ' If the raw text does not convert, the exception skips the next line too, so
                    ' neither the date picker nor the text box changes.
                    Dtp_EndDate.Value = CDate(EndDate1)
                    Txt_EndingPeriod.Text = TestData
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                'Deleting EndYear Sheets
                Try
                    ' The sheet is deleted by the name it actually received, which may be the
                    ' millisecond-suffixed one. Alerts are off, so no confirmation dialog appears.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TempSheetName).delete()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' If a formatting step throws, this handler only ends the progress bar and
                ' restores alerts. The temporary sheet is left in place, and the code falls
                ' through to the lines below.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
            Try
                ' Each cleanup step runs in its own Try, so a failure closing the connection does
                ' not stop the sheet delete or the restore of Excel settings.
                If objConn IsNot Nothing Then objConn.Close()
            Catch
            End Try
            Try
                If TempSheet IsNot Nothing Then TempSheet.Delete()
            Catch
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
            System.Windows.Forms.MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

#End Region

End Class
