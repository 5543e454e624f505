' Reads the company's current financial-year begin date from an ODBC data source into the form's
' StartDate1 field and Ext_StrDate control. GettingActiveFinYearStart opens an ADODB connection on
' a DSN chosen by process bitness, queries 57 company fields from StatCompanyOperations, and loads
' the recordset into a newly added temporary worksheet through an Excel QueryTable. It then
' relabels and formats that sheet and transposes it so each field becomes a row with its value in
' column B. Row 46 is read as the year-begin date and the sheet is deleted again. Each failure
' path ends the progress bar and exits early.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports System.IO.Path

Partial Public Class Frm_SalesRegisters_Columnar
    Inherits System.Windows.Forms.Form

    Private Sub GettingActiveFinYearStart()
        ' Alerts and screen updating are switched off for the whole run. The failure paths below
        ' turn screen updating back on before exiting, and the success path re-enables alerts
        ' after the sheet delete.
        Globals.ThisAddIn.Application.DisplayAlerts = False : Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim fld As String = Nothing, TDL As String = Nothing
            ' The order of this column list fixes the sheet layout: the QueryTable writes the
            ' columns in this order, the header block below overwrites columns 1 to 57 by
            ' position, and after the transpose field k lands in row k. Adding, removing or
            ' reordering a field shifts every hard-coded cell address below, including B46.
            fld = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            ' Table name the SELECT below reads from.
            TDL = "StatCompanyOperations"
            Dim Table As QueryTable
            Dim cn As Object = Nothing, Rs As Object = Nothing, i As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the bitness of the ODBC driver the host process can load.
                If IntPtr.Size = 4 Then '32bit
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection leaves nothing to clean up, so the method just ends the
                ' progress bar, restores screen updating and returns.
                EndProgressBar() : Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' i is set here but is only used later as the row counter of the delete loop, which
            ' assigns it again.
            i = 1
            'Setting Start Year Begin Date
            Try
                Rs = CreateObject("ADODB.Recordset")
                ' ADO cursor location 3 is adUseClient, so the records are fetched into a
                ' client-side cursor that the QueryTable can read after the connection work.
                Rs.CursorLocation = 3

                ' Open arguments 1 and 3 are the ADO constants adOpenKeyset and adLockOptimistic.
                ' The SQL is built only from the two constant strings above.
                Rs.Open("Select " & fld & " from  " & TDL & " ", cn, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try


            Catch ex As Exception
                ' A failed query closes and drops the connection, ignoring any error from Close,
                ' before leaving the method.
                Try : cn.Close() : Catch ex1 As Exception : End Try : cn = Nothing
                HttpReplace()
                EndProgressBar() : Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' Sheets.Add makes the new sheet active, and every ActiveSheet reference below relies
            ' on it staying active.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim tempSheetName As String = "StartYear"
            ' If a sheet named StartYear already exists, the rename throws and a millisecond
            ' suffix is used instead, for example StartYear_347. tempSheetName records whichever
            ' name succeeded, so every later delete targets this sheet and not a pre-existing one.
            Try : Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear" : Catch ex As Exception : tempSheetName = "StartYear_" & Now.Millisecond : Globals.ThisAddIn.Application.ActiveSheet.Name = tempSheetName : End Try
            Try
                Delimiters()

            Catch ex As Exception

            End Try
            Try
                ' Worksheets(ActiveSheet.index) resolves to the sheet just added. The recordset is
                ' bound as the QueryTable source with its output anchored at A1.
                Table = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                ' Refresh writes a header row of field names at row 1 and one row per record
                ' beneath it.
                Table.Refresh()
            Catch ex As Exception
                Try : cn.Close() : Catch ex1 As Exception : End Try : cn = Nothing
                ' If loading fails, the half-built temporary sheet is removed so no stray sheet
                ' remains in the workbook.
                Try : Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tempSheetName).delete : Catch ex1 As Exception : End Try
                EndProgressBar() : Globals.ThisAddIn.Application.DisplayAlerts = True : Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' The data is already on the sheet after Refresh, so the connection is no longer
            ' needed for the rest of the method.
            cn.Close() : cn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' The selection runs from A1 to the last contiguous filled cell in row 1, so the
                ' replace below touches only the header row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                ' Removes every "$" from the headers. The unaliased fields such as $Name or
                ' $Address otherwise come back with the prefix in their column names.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                ReplaceFormat:=False)


                ' Headers are overwritten by position, column n taking the label of the n-th field
                ' in fld. This labelling stays correct only while both lists keep the same order
                ' and count of 57.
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

                'Sheet tab color
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                'Active Sheet Column Auto fit for Entire Sheet
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                'Setting Alignment in top
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                'Setting Alignment in Left
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                'Headings Bold
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Dim lastUsedRow As Integer
                ' Used-range row count is the header row plus the records, so one record gives 2
                ' and the paste target becomes row 3, just below the data.
                lastUsedRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                'Copy to Last row of " A " Column
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Extending down from A1 depends on column A, Starting From, being filled in every
                ' data row. A blank cell there cuts the copied block short.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lastUsedRow).Select()
                ' Transpose turns the header row into column A and each record into a following
                ' column. With one record, the 2 by 57 block becomes 57 by 2 at A3:B59.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' The original rows are deleted from the bottom up, so each deletion leaves the
                ' indexes of the rows still to be deleted unchanged. With lastUsedRow 3, rows 2
                ' then 1 are removed, which moves the transposed block up to A1:B57 and puts field
                ' k in row k.
                For i = lastUsedRow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next

                'Finally keep the b1 column in movie formatted
                Try

                    ' Right-aligns the value cells in rows 1 to 3, the three date fields. Each
                    ' block below extends right from column B to the last filled cell, so any
                    ' further record columns are aligned too.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    ' Row 9 holds the PIN value.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    ' Rows 24, 26 and 28 hold the division, range and commissionerate codes.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    ' Rows 33 to 44 cover mobile numbers through user account ids, and rows 46 to
                    ' 53 the year and quarter begin and end dates.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Catch ex1 As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Splitting after column 1 and freezing keeps the field labels in column A visible
                ' while scrolling across value columns.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True


                ' Autofit runs again because the transpose changed which content sits in each
                ' column since the earlier autofit.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                'auto Fliter
                Try : HormoniseColName() : HormoniseWorksheetName() : Catch ex As Exception : End Try
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception
                End Try
                Try
                    ' B46 is the This Year Begin Date field (46th in fld) after the transpose. The
                    ' cell is shown in the same format that the date is read in below.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                Catch ex As Exception
                End Try
                Try
                    ' CDate parses the cell's value, and Format turns it into text such as
                    ' "Apr-01-2024". A blank or non-date cell makes CDate throw, which skips the
                    ' rest of this block.
                    Dim clText As String = Format(CDate(Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Value), "MMM-dd-yyyy")

                    ' StartDate1 keeps the MMM-dd-yyyy text, and the form control below is set
                    ' from it.
                    StartDate1 = clText
                    Try
                        clText = Format(CDate(clText), "dd-MM-yyyy")
                    Catch ex As Exception
                    End Try
                    ' The form field is set from the cell value text, not from the reformatted
                    ' clText. If the cell holds no parsable date, CDate throws and the date
                    ' field keeps its previous value.
                    Ext_StrDate.Value = CDate(StartDate1)

                Catch ex As Exception

                End Try
                ' Alerts are switched off again before the delete so Excel does not ask for
                ' confirmation. The sheet only staged the query result, and after deleting it the
                ' date lives on in StartDate1 and Ext_StrDate.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tempSheetName).delete
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' Any failure while reshaping the sheet also removes the temporary sheet and
                ' restores alerts before leaving, so the date fields are left unchanged.
                EndProgressBar()
                Try : Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tempSheetName).delete : Catch ex1 As Exception : End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
        Catch ex As Exception

            ' The outermost handler only ends the progress bar. Errors raised here are otherwise
            ' swallowed.
            EndProgressBar()

        End Try

    End Sub


End Class
