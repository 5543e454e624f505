' Fetches company settings and period dates through ADO over ODBC, loads them into a temporary
' Excel sheet, and uses the This Year Begin Date to set StartDate1 and the Ext_StrDate control. A
' single method does all of this in order: it opens a connection whose DSN depends on process
' bitness, selects 57 fields from StatCompanyOperations, and fills the new sheet through a
' QueryTable. It then relabels the columns, transposes the block so each field becomes a row,
' formats it, reads cell B46 and deletes the sheet. Most steps sit in their own Try blocks that
' swallow errors, so a formatting failure does not stop the date from being read. The order of the
' selected fields, the header labels and the fixed row numbers used after the transpose must stay
' in step.
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_PurchaseRegisters_Columnar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Results leave only through StartDate1 and Ext_StrDate. If the connection or the query fails,
    ''' the progress bar is ended and the sub returns with both left unchanged.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Alerts stay off so the sheet rename and the final sheet delete do not raise prompts.
        ' Screen updating stays off while the sheet is built and reshaped.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False


        Dim Conn As Object = Nothing
        Dim rs As Object = Nothing
        Try
            Dim strqrytotable As String = Nothing
            Dim SqlString As String = Nothing
            ' Fields without an alias keep their "$" names. The order of this list is the column
            ' order after Refresh and the row order after the transpose, so the labels below and
            ' the rows B1 to B53 depend on it.
            strqrytotable = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            SqlString = ("StatCompanyOperations")
            'Import Data into Excel File

            Dim oQT As Microsoft.Office.Interop.Excel.QueryTable

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The matching DSN is
                ' chosen because ODBC data sources are registered per bitness. Any other size
                ' leaves Conn as Nothing, and the later Open then fails into the outer Catch.
                If IntPtr.Size = 4 Then
                    Conn = CreateObject("ADODB.Connection")
                    Conn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    Conn = CreateObject("ADODB.Connection")
                    Conn.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception

                ' When the connection fails, only ScreenUpdating is restored here before the early
                ' return.
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try

            Dim intCount As Integer = 1

            Try

                rs = CreateObject("ADODB.Recordset")

                ' A CursorLocation of 3 is adUseClient. The 1 and 3 passed to Open are
                ' adOpenKeyset and adLockOptimistic, so the whole result is held client side
                ' before Excel reads it.
                rs.CursorLocation = 3

                rs.Open("Select " & strqrytotable & " from  " & SqlString & " ", _
                 Conn, 1, 3)
                Try
                    Call HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception

                ' This path closes the connection itself because Conn is already open, unlike the
                ' earlier connection failure path.
                Call HttpReplace()

                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                CloseAdo(Conn)
                Exit Sub
            End Try
            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add makes the new sheet active. Everything below addresses it through
            ' ActiveSheet, so nothing may change the active sheet before the delete at the end.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' Renaming fails if a sheet named StartYear already exists. The fallback adds the
                ' current millisecond, for example StartYear_437, which makes a clash less likely
                ' but does not rule it out.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond
            End Try
            ' The reference is kept so the sheet can still be deleted at the end, whatever name it
            ' ended up with.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                Call Delimiters()
            Catch ex As Exception

            End Try
            With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables
                ' The QueryTable takes the open ADO recordset directly as its connection and
                ' writes a header row of field names at A1, followed by one row per record.
                oQT = .Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet()


                ' Refresh is what actually copies the data into the cells. After that the
                ' recordset and connection are no longer needed, so both are closed right away.
                oQT.Refresh()
                CloseAdo(rs)

                Conn.Close()
                ' Conn is set to Nothing so the outer Catch does not work with a connection that
                ' is already closed.
                Conn = Nothing

            End With

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select()

                ' Starting from A1, this selection reaches right to the last contiguous header
                ' cell, which covers only the returned header row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                ' Removes "$" characters from the selected header cells. The lines below then
                ' overwrite headers 1 to 57 by position anyway.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Labels are matched by column index, not by field name. Column k takes the label
                ' for the k-th field in the select list, and both lists hold 57 entries.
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

                With Globals.ThisAddIn.Application.ActiveSheet
                    .Tab.ColorIndex = 33
                    .columns.autofit()
                    .UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop

                    .UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                    .Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                    .cells(1, 1).EntireRow.font.bold = True

                    ' iLastRow is the first free row below the data. With a header and one record,
                    ' UsedRange has 2 rows, so iLastRow is 3 and the transposed block is pasted
                    ' starting at A3.
                    Dim iLastRow As Integer = .usedrange.rows.count + 1

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' The selection runs down column A and then right along the first row,
                    ' covering the header plus all records, provided the cells are contiguous.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & iLastRow & "").Select()
                    ' Pasting with Transpose:=True turns each field into a row. Column A gets the
                    ' label and columns B onward get the values, one column per record.
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                    ' Rows are deleted from the bottom up so the indexes of rows not yet deleted
                    ' stay valid. With iLastRow equal to 3, rows 2 and 1 are removed and the
                    ' transposed block moves up to start at row 1.
                    For i As Integer = iLastRow - 1 To 1 Step -1
                        .Cells(i, 1).Entirerow.delete()
                    Next
                    Try
                        ' These row numbers follow the field order. Rows 1 to 3 are the first
                        ' three date fields, row 9 is PIN, rows 24, 26 and 28 are codes, rows 33
                        ' to 44 run from Mobile Numbers to User Account Ids, and rows 46 to 53 are
                        ' the year and quarter dates. Each row's values are right aligned from
                        ' column B across to its last filled cell.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Catch
                    End Try


                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    With Globals.ThisAddIn.Application.ActiveWindow
                        ' The split sits after column A, and freezing it keeps the field labels
                        ' visible while scrolling across record columns.
                        .SplitColumn = 1
                        .SplitRow = 0
                    End With
                    Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                    ' Autofit runs again because the column contents changed completely after the
                    ' transpose.
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Try
                        Call HormoniseColName()
                        Call HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try
                    Try

                        'To Drag Filter
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' AutoFilter is applied to the block around A1, with the labels in row 1
                        ' acting as the filter header.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception

                    End Try

                    Try
                        ' After the transpose, row 46 holds the 46th selected field, This Year
                        ' Begin Date, with its value in column B. It is shown in the same date
                        ' layout that it is read in below.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Catch ex As Exception

                    End Try

                    Try
                        ' The date text is read from the cell itself, in the same format.
                        Dim fmtDate As String = Format(CDate(Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Value), "MMM-dd-yyyy")

                        ' StartDate1 holds the text in MMM-dd-yyyy form, and the control is set by
                        ' converting that text back to a date.
                        StartDate1 = fmtDate

                        Try

                            fmtDate = Format(CDate(fmtDate), "dd-MM-yyyy")

                        Catch ex As Exception

                        End Try
                        ' Only the first record's value in column B is used. Values from any
                        ' further records in columns C onward are ignored.
                        Ext_StrDate.Value = CDate(StartDate1)


                    Catch ex As Exception

                    End Try
                    ' Selecting A1 puts the active cell back at the top-left before the sheet is
                    ' removed.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                End With

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try
                    ' The sheet is deleted by the name it actually received. If that lookup fails,
                    ' the reference saved earlier is used instead, and with alerts off Excel does
                    ' not ask for confirmation.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
                Catch ex As Exception
                    objTempSheet.delete()
                End Try

                ' Alerts are turned back on only after the temporary sheet is gone, so the delete
                ' never prompts.
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception

                Call EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' The outer handler catches failures that fall outside the inner blocks. It closes
            ' whichever of the recordset and connection are still held and ends the progress bar.
            CloseAdo(rs)
            CloseAdo(Conn)
            Call EndProgressBar()
        End Try

    End Sub

End Class
