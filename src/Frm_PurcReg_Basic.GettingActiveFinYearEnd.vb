' Reads the company's statutory settings and financial-year dates from an ODBC data source into a
' temporary Excel worksheet, and uses one of those values to set this form's voucher end-date
' picker. GettingActiveFinYearEnd opens an ADO connection and runs one SELECT through a recordset.
' An Excel QueryTable then writes the result at A1 of a new sheet. The method renames the
' headings, transposes the block so each field sits on its own row, and passes This Year End Date
' to the picker through the clipboard. It then deletes the sheet, and the outer Finally restores
' Excel's alert and screen-updating flags, which were switched off at the start.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Imports System.Net.Mail
Imports System.Security.Cryptography

Imports Microsoft.Win32

Partial Public Class Frm_PurcReg_Basic
    Inherits System.Windows.Forms.Form

#Region "Month's Dataset"

    ''' <summary>
    ''' Works on whichever workbook is active in the add-in's Excel instance. On success it leaves
    ''' no sheet behind, and its only visible effect is the value of Dtp_EndDate_Vch. Because it
    ''' drives Excel through Select and Selection, each step depends on the previous step having
    ''' left the right range selected.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()

        ' Alerts are off so that pasting and deleting the sheet raise no prompts, and screen
        ' updating is off to hide the many Select steps. The outer Finally turns both back on, and
        ' it also runs on the Exit Sub paths.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try

            Dim Temp As String = Nothing
            Dim temp1 As String = Nothing

            ' Each $-prefixed field is aliased to a readable name, 57 fields in all. Their order
            ' fixes the column positions used by the heading block below and, after transposing,
            ' the row numbers B1 to B53. Field 47, $_ThisYearEnd, is the one read back into the
            ' date picker.
            Temp = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name]," & _
           "$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period]," & _
           "$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period]," & _
           "$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No]," & _
           "$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service]," & _
           "$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code]," & _
           "$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name]," & _
           "$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name]," & _
           "$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally]," & _
           "$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date]," & _
           "$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date]," & _
           "$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name]," & _
           "$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date]," & _
           "$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date]," & _
           "$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            ' Table the SELECT reads from. The transpose step turns each data row into one value
            ' column, so one company row gives column B only, and more rows would add C, D and so
            ' on.
            Temp1 = "StatCompanyOperations"

            Dim qt As Microsoft.Office.Interop.Excel.QueryTable
            Dim Conn As Object = Nothing
            Dim rs As Object = Nothing
            Dim rr As Integer

            Try

                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching
                ' the host's bitness is the one opened.
                If IntPtr.Size = 4 Then
                    Conn = CreateObject("ADODB.Connection")
                    Conn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    Conn = CreateObject("ADODB.Connection")
                    Conn.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception
                ' If neither DSN can be opened, the method ends silently with no message and no
                ' sheet added; the Finally at the end turns alerts and screen updating back on.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True

                Exit Sub
            End Try


            Try
                ' Each call to a GlobalVariable1 helper in this method is wrapped so that any
                ' exception it raises is ignored and the import continues.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            rr = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is ADO's client-side cursor, and the 1 and 3 passed to Open are
                ' the keyset cursor type and optimistic locking. The recordset stays open because
                ' the QueryTable reads from it during Refresh.
                rs.CursorLocation = 3
                rs.Open("Select " + Temp + " from  " + Temp1 + " ", Conn, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Any failure to run the query is reported as the data source not being open.
                ' Unlike the silent exit on a connection failure, this path closes both the
                ' connection and the form itself.
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Conn.close()
                Me.Close()
                Exit Sub
            End Try
            ' The progress bar starts only after the query has succeeded, and each later exit path
            ' calls EndProgressBar.
            GlobalVariable1.STartProgressBar()

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet the active one, and every later Cells, Range and
            ' Selection call reaches it through ActiveSheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add                      ' Adding a New Sheet
            Try
                ' Renaming fails if a sheet named EndYear already exists. The fallback appends the
                ' current millisecond, 0 to 999, giving a name such as EndYear_417.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear_" & Now.Millisecond()
            End Try
            ' Kept so that this same sheet can be deleted at the end without relying on its name
            ' or on it still being active.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            ' The QueryTable takes the open recordset as its connection and writes at A1 of the
            ' new sheet: headings in row 1 and data from row 2.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' cDs is replaced with an empty DataSet, and nothing in this method fills it.
            GlobalVariable1.cDs = New DataSet
            Try
                qt.Refresh()
            Finally
                ' Once Refresh has put the data in the sheet, or failed, the recordset and the
                ' connection are no longer needed.
                rs.Close()
                Conn.close()
                'Null Conn object.
                Conn = Nothing
            End Try


            Dim i As Integer
            Dim rowend As Integer

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' The selection runs from A1 rightwards to the last filled heading, and every $ in
                ' those cells is removed.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                    SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Headings 1 to 57 are written by position, so they match the data only while the
                ' SELECT list keeps the same order. After the transpose, heading n ends up in cell
                ' A n.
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

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' UsedRange rows plus one gives the first free row below the data. With a single
                ' company row the used range is rows 1 and 2, so rowend is 3.
                rowend = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                ' From A1 the selection extends down to the last filled row and then right to the
                ' last filled column, so headings and data are copied as one block.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select

                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rowend & "").Select
                ' Pasting with Transpose at A3 (in the example) turns the 57 columns into 57 rows:
                ' headings land in A3:A59 and values in B3:B59. Because the target starts below
                ' the source, the two ranges do not overlap.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks _
                    :=False, Transpose:=True)

                ' Rows are deleted bottom first, from rowend-1 up to 1, so a deletion never shifts
                ' a row still waiting to be deleted. In the example rows 2 and then 1 go, and the
                ' transposed block moves up so that field n sits in row n, with its heading in A
                ' and its value in B.
                For i = rowend - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next i
                ' Right-aligns value cells by row number: 1 to 3 for the starting, books and VAT
                ' dates, 9 for PIN, 24, 26 and 28 for the division, range and Commrt codes, 33 to
                ' 44 for mobile numbers through user account ids, and 46 to 53 for the year and
                ' quarter dates. Each range is extended rightwards so that any further value
                ' columns are included, and a failure here only skips the alignment.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight


                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight


                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight


                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                Dim vw1 As Microsoft.Office.Interop.Excel.Window

                vw1 = Globals.ThisAddIn.Application.ActiveWindow
                ' SplitColumn 1 with SplitRow 0 places the split after column A, so freezing keeps
                ' the heading column visible while scrolling across value columns.
                vw1.SplitColumn = 1
                vw1.SplitRow = 0

                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try
                    ' These two helpers run after the layout is final, and any error from them is
                    ' ignored.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' After the transpose, B47 holds This Year End Date. Formatting it as
                    ' MMM-dd-yyyy and copying it puts its displayed text on the Windows clipboard,
                    ' which is how the value reaches the form. This replaces whatever the user had
                    ' copied.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.copy
                Catch ex As Exception

                End Try

                Try

                    ' GetText returns the copied cell as text in the MMM-dd-yyyy pattern. If the
                    ' copy failed, it returns whatever text the clipboard already held.
                    Dim EndDate As String = System.Windows.Forms.Clipboard.GetText   'pick the value from Clipboard

                    EndDate1 = EndDate

                    Try
                        EndDate = Format(CDate(EndDate), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' Assigning text to the picker's Value relies on VB's late string-to-date
                    ' conversion. If the text cannot be converted, the exception is swallowed and
                    ' the picker keeps its previous value.
                    Dtp_EndDate_Vch.Value = EndDate1

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' The sheet added at the start exists only to shape the data and read B47, so it
                ' is removed here. It is deleted by name with alerts still off, so Excel asks for
                ' no confirmation. If the lookup by name fails, the saved sheet object is deleted
                ' directly.
                Try

                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True


            Catch ex As Exception
                ' A failure anywhere in the reshaping skips the remaining steps, including the
                ' picker update and the sheet deletion, so the EndYear sheet can remain in the
                ' workbook.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' Reached after the inner block whether or not its Catch ran, so EndProgressBar may be
            ' called a second time here.
            GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            ' Failures outside the reshaping block end up here, for example while adding the sheet
            ' or during Refresh. By then the rename may already have happened, and Refresh's own
            ' Finally has already closed the recordset and the connection.
            GlobalVariable1.EndProgressBar()
        Finally
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub


#End Region

End Class
