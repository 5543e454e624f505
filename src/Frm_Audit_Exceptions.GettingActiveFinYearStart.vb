' Reads company settings and period dates from an ODBC data source through ADO, lays them out on a
' temporary worksheet, and uses the current year's begin date to fill the form's year fields.
' GettingActiveFinYearStart runs one SELECT against StatCompanyOperations and loads the recordset
' into a QueryTable at A1. It relabels the 57 columns, then transposes the block so labels sit in
' column A and values in column B. It formats the This Year Begin Date cell, copies it and reads
' it back from the clipboard to set StartDate1, StartingDate, Mon_Year and two text boxes, then
' deletes the sheet. DeleteTempSheet handles cleanup on failure paths, and the Finally block
' restores Excel's alert and screen-updating flags on every exit.
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every way out of this method, including the early Returns, passes through the Finally block,
    ''' so Excel always gets DisplayAlerts and ScreenUpdating turned back on.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Alerts are suppressed so that adding, renaming and deleting the staging sheet raises no
        ' confirmation dialogs. Screen updating is off so the user does not see the sheet flicker
        ' in and out.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Both are declared outside the Try so that the outer Catch can close the connection and
        ' remove the sheet no matter which step failed.
        Dim con As Object = Nothing
        Dim tempSheet As Object = Nothing
        Try
            Dim strSQL, Selection As String
            Dim qt As Excel.QueryTable

            Dim rs As Object
            ' The select list has 57 entries, and their order fixes the column numbers used below:
            ' entry k becomes column k of the query result and, after the transpose, row k.
            ' Adding, removing or reordering a field here means updating the header labels, the
            ' right-aligned ranges and the B46 lookup as well.
            strSQL = "$StartingFrom as [Starting From]," _
                                & "$BooksFrom as [Books From]," _
                                & "$VatApplDate as [Vat Applicable Date]," _
                                    & "$Name," _
                                     & "$BasicCompanyFormalName as [Company Name]," _
                                      & "$Address," _
                                       & "$EMail," _
                                       & "$StateName," _
                                        & "$PINCode as [PIN]," _
                                         & "$PhoneNumber as [Phone Number]," _
                                          & "$CountryName as [Country]," _
                                           & "$VATPymtPeriod as [Vat Payment Period]," _
                                            & "$CSTPymtPeriod as [CST Payment Period]," _
                                            & "$STPymtPeriod as [ST Payment Period]," _
                                             & "$TDSPymtPeriod as [TDS Payment Period]," _
                                              & "$TCSPymtPeriod as [TCS Payment Period]," _
                                              & "$PFPymtPeriod as [PF Payment Period]," _
                                               & "$PTPymtPeriod as [PT Payment Period]," _
                                               & "$ESIPymtPeriod as [ESI Payment Period]," _
                                                & "$STRegNumber as [Service Tax Reg No]," _
                                                & "$STAssesseeCode as [Service Tax Assessee Code]," _
                                                 & "$STOrgType as [Service Tax Entity Type]," _
                                                  & "$STMajorService as [Service Tax Major Service]," _
                                                   & "$STDivisionCode as [Service Tax Division Code]," _
                                                    & "$STDivisionName as [Service Tax Division Name]," _
                                                     & "$STRangeCode as [Service Tax Range Code]," _
                                                      & "$STRangeName as [Service Tax Range Name]," _
                                                       & "$STCommrtCode as [Service Tax Commrt Code]," _
                                                       & "$STCommrtName as [Service Tax Commrt Name]," _
                                                       & "$STPremisesCodeNo as [Service Tax Premises Code No]," _
                                                & "$VATDealerType as [VAT Dealer Type]," _
                                                & "$ConnectName as [Connect Name]," _
                                                & "$MobileNumbers as [Mobile Numbers]," _
                                                & "$CompanyNumber as [Company Number in Tally]," _
                                                & "$StatutoryVersion as [Statutory Version of Tally]," _
                                                & "$VATPymtDueDate as [VAT Payment Due Date]," _
                                                & "$CSTPymtDueDate as [CST Payment Due Date]," _
                                                & "$STPymtDueDate as [ST Payment Due Date]," _
                                                & "$TDSPymtDueDate as [TDS Payment Due Date]," _
                                                & "$TCSPymtDueDate as [TCS Payment Due Date]," _
                                                & "$PFPymtDueDate as [PF Payment Due Date]," _
                                                 & "$PTPymtDueDate as [PT Payment Due Date]," _
                                                 & "$ESIPymtDueDate as [ESI Payment Due Date]," _
                                                  & "$UserAccountIds as [User Account Ids]," _
                                               & "$_DBName as [Database Name]," _
                                             & "$_ThisYearBeg as [This Year Begin Date]," _
                                             & "$_ThisYearEnd as [This Year End Date]," _
                                             & "$_PrevYearBeg as [Previous Year Begin Date]," _
                                             & "$_PrevYearEnd as [Previous Year End Date]," _
                                             & "$_ThisQuarterBeg as [This Quarter Begin Date]," _
                                             & "$_ThisQuarterEnd as [This Quarter End Date]," _
                                             & "$_PrevQuarterBeg as [Previous Quarter Begin Date]," _
                                             & "$_PrevQuarterEnd as [Previous Quarter End Date]," _
                                             & "$_Name," _
                                             & "$_Address1," _
                                             & "$_Address2," _
                                             & "$_Address3"


            Selection = "StatCompanyOperations"

            Try
                ' The data source name is chosen by process bitness: IntPtr.Size is 4 in a 32-bit
                ' process and 8 in a 64-bit one, and each needs a DSN registered for the matching
                ' driver.
                If IntPtr.Size = 4 Then
                    con = CreateObject("ADODB.Connection")
                    con.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    con = CreateObject("ADODB.Connection")
                    con.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' j is reused later as the counter of the row-deletion loop.
            Dim j As Integer = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                rs.CursorLocation = 3 'Use client batch cursor  
                ' The two numeric arguments after the connection are the ADO cursor type and lock
                ' type. The statement is built as "Select " + field list + " from
                ' StatCompanyOperations".
                rs.Open("Select " + strSQL + " from  " + Selection + " ", con, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                If con IsNot Nothing Then con.Close()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                HttpReplace()
                EndProgressBar()
                Return
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add inserts the new sheet and makes it active, and every later ActiveSheet
            ' reference depends on that. If the user or other code switches sheets during this
            ' method, the later steps act on the wrong sheet.
            tempSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim sheetName As String = "StartYear"
            ' Renaming throws if a sheet named StartYear already exists. The fallback appends the
            ' current millisecond (0 to 999); if that name is also taken, the exception goes to
            ' the outer Catch, which deletes the new sheet.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetName
            Catch ex As Exception
                sheetName = "StartYear" & "_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetName
            End Try


            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' The QueryTable is attached to the active sheet, found through its index, and pulls
            ' rows from the already-open recordset into the sheet starting at A1, with a header
            ' row of field names.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet()
            ' Refresh copies the recordset's rows into the cells. Only after this does closing the
            ' connection leave the sheet data intact.
            qt.Refresh()

            con.Close()
            con = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' Selects the header row from A1 to its last filled column and strips "$" from any
                ' field names that still carry it. The fixed labels written next then overwrite
                ' columns 1 to 57 in select-list order.
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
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
                ' Column widths are fitted once here for the wide layout and again after the
                ' transpose, because the label column changes then.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' dynamicCount is the first empty row below the query output, found on the
                ' assumption that the used range starts at row 1. For a single result row the used
                ' range has 2 rows, so dynamicCount is 3.
                Dim dynamicCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                ' Selects the whole block from A1 down and across, copies it and pastes it
                ' transposed at column A of row dynamicCount. With the 2-row example, the 2x57
                ' block becomes 57 rows by 2 columns at A3:B59, with labels in A and values in B.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & CStr(dynamicCount) & "").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Deletes every row above the pasted block, from the bottom up. In the example,
                ' rows 2 and 1 are removed, the block moves to A1:B57, and select-list entry k
                ' lands in row k, so B46 holds This Year Begin Date.
                For j = dynamicCount - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(j, 1).Entirerow.delete
                Next

                ' Right-aligns the value cells of specific rows from column B to the right. These
                ' are rows 1 to 3 (the first three dates), 9 (PIN), 24, 26 and 28 (service tax
                ' code rows), 33 to 44 and 46 to 53. The row numbers follow the select-list order
                ' above, and any alignment failure is ignored.
                Try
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
                ' Splitting after column 1 with no row split and then freezing keeps the label
                ' column visible while scrolling right through the values.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Dim Win As Excel.Window = Globals.ThisAddIn.Application.ActiveWindow
                Win.SplitColumn = 1
                Win.SplitRow = 0
                Win = Nothing
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try

                    ' B46 is the This Year Begin Date value after the transpose. The format fixes
                    ' the text Excel displays for it, and that text is what the copy places on the
                    ' clipboard, not the underlying serial number.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy" ' m is for month 
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try
                ' Reads the clipboard text, which is the cell's displayed text, instead of the
                ' cell value. Any failure in this block leaves StartDate1 possibly set but the
                ' text boxes unchanged, and the method carries on.
                Try
                    Dim PastedText As String

                    PastedText = System.Windows.Forms.Clipboard.GetText()
                    ' StartDate1 receives the raw clipboard text before any parsing.
                    StartDate1 = PastedText

                    Try
                        ' If the text does not parse as a date, PastedText keeps the clipboard
                        ' text with surrounding whitespace removed and StartingDate is not assigned.
                        PastedText = Format(CDate(PastedText), "dd-MM-yyyy")
                        StartingDate = PastedText
                    Catch ex As Exception
                        PastedText = PastedText.Trim()
                    End Try

                    ' The last four characters are the year: a "dd-MM-yyyy" string has 10
                    ' characters, so Substring(6) returns the "yyyy" part. If parsing failed and
                    ' the trimmed text is shorter than 4 characters, Substring throws and the
                    ' outer Catch of this block skips both text boxes.
                    Mon_Year = PastedText.Substring(PastedText.Length() - 4)
                    Txt_YearBegin.Text = Mon_Year
                    Txt_StartingPeriod1.Text = PastedText
                Catch ex As Exception

                End Try

                ' The staging sheet is removed by name once its values have been read.
                ' DisplayAlerts is set False again first because the earlier steps turned it off
                ' only through the outer settings, and a sheet delete would otherwise ask for
                ' confirmation.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheetName).delete()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                DeleteTempSheet(tempSheet)
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            EndProgressBar()

        Catch ex As Exception
            ' The connection is closed only if it exists and its ADO state is not 0 (closed). It
            ' may already have been closed and set to Nothing after the refresh.
            If con IsNot Nothing AndAlso con.State <> 0 Then con.Close()
            DeleteTempSheet(tempSheet)
            EndProgressBar()
        Finally
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

    ''' <summary>
    ''' Deletes a staging sheet with the confirmation dialog suppressed. It does nothing when no
    ''' sheet was created, and it ignores a failed delete, such as when the sheet was already
    ''' removed by name. It sets DisplayAlerts back to True afterwards whatever the caller had
    ''' before.
    ''' </summary>
    Private Sub DeleteTempSheet(ByVal tempSheet As Object)
        If tempSheet Is Nothing Then Return
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            tempSheet.Delete()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
