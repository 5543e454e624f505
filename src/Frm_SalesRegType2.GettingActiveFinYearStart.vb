' Reads company settings from the ODBC data source through ADO and lands them on a temporary
' worksheet via a QueryTable. It then relabels, transposes and formats the data, and pulls the
' "This Year Begin Date" value back through the clipboard into Dtp_StartDate_Ext. The form-level
' fields StartDate1 and cDs are written here. The order is fixed: open the connection, open the
' recordset, add the sheet, refresh the QueryTable, close ADO, rewrite the headers, transpose,
' read cell B46, and delete the sheet. Every exit passes through the outer Finally, which turns
' Excel alerts and screen updating back on.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports WINCER_GRD
Imports System.Data
Imports Microsoft.Office.Core

Partial Public Class Frm_SalesRegType2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills Dtp_StartDate_Ext from the data source's current-year begin date, using a throwaway
    ''' sheet as a staging area. Nearly every failure is swallowed, so the picker simply keeps its
    ''' old value when any step fails.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' Alerts and redraw stay off for the whole run so the sheet renames, deletes and
        ' selections neither prompt nor flicker. The Finally block restores both flags on every
        ' path, including the early Exit Sub returns.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim tQrySel As String        'For Creating Query
        Dim tQryFrom As String
        Dim qt As Microsoft.Office.Interop.Excel.QueryTable
        Dim oConn As Object = Nothing
        Try
            Dim oRs As Object = Nothing
            Dim i As Integer
            ' The order of this column list fixes every later position: header labels 1 to 57, the
            ' transposed row numbers used for right alignment, and B46 for the year begin date.
            ' Adding, removing or reordering a column here means updating all of those together.
            tQrySel = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            tQryFrom = "StatCompanyOperations"
            'Opening the connection here
            Try
                ' A 4-byte IntPtr means a 32-bit process and an 8-byte one means 64-bit; each
                ' picks the DSN name that matches the process bitness.
                If IntPtr.Size = 4 Then
                    oConn = CreateObject("ADODB.Connection")
                    oConn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    oConn = CreateObject("ADODB.Connection")
                    oConn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A connection failure ends the routine quietly; the outer Finally still restores
                ' ScreenUpdating and DisplayAlerts on this exit.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Any exception from HttpReplace is discarded here and at the later calls, so it
                ' never stops the import.
                HttpReplace()
            Catch ex As Exception
            End Try
            'Create query and bring the result in recordset
            i = 1
            Try
                oRs = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is ADO's client-side cursor, and the Open arguments 1 and 3 are
                ' ADO's keyset cursor and optimistic locking. The client cursor lets the
                ' QueryTable read the full result set after the query runs.
                oRs.CursorLocation = 3
                oRs.Open("Select " & tQrySel & " from  " & tQryFrom & " ", oConn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' When the query fails, the connection is closed and the routine exits before any
                ' worksheet has been added.
                HttpReplace()
                EndProgressBar()
                oConn.Close()
                oConn = Nothing
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            'Add the new sheet to fill the data
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            ' If a sheet named StartYear already exists, the rename throws, and the fallback
            ' appends the current millisecond (0 to 999) to make the name distinct. tSheetName
            ' keeps whichever name succeeded, so the later deletes remove the right sheet.
            Dim tSheetName As String = "StartYear"
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = tSheetName
            Catch ex As Exception
                tSheetName = "StartYear" & "_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = tSheetName
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' The QueryTable takes the open recordset as its source and writes header names plus
            ' data rows starting at A1 of the new active sheet. Worksheets(ActiveSheet.index)
            ' refers to that same active sheet.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' This resets the form's shared cDs field to an empty DataSet.
            cDs = New DataSet
            qt.Refresh()
            ' Refresh has already copied the data into cells, so the recordset and the connection
            ' can be released here.
            oRs.Close()
            oConn.Close()
            oConn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Selects the header row from A1 to its last contiguous cell and strips "$" from
                ' the field names. Aliased columns have no "$", but unaliased ones such as $Name
                ' do.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' The labels are written by position, one per selected column, 1 through 57. They
                ' overwrite whatever header the query produced, so they must stay in step with the
                ' order of tQrySel.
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

                ' Formatting is applied before the transpose, so the xlPasteAll paste below
                ' carries the bold header row and the alignments into the transposed block.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' i points to the first empty row under the data. With one company record, the
                ' used range is 2 rows (header plus values), so i = 3.
                i = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Selects the contiguous block from A1 down and then right, which is the whole
                ' header and data area. Its extent relies on column A having no blank cell.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & i & "").Select()
                ' Transposing turns the 57 columns into 57 rows. Column A holds the labels and
                ' column B holds the values; for example, header column 46 becomes row 46.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' The loop deletes the original rows from the bottom up. With i = 3, it deletes
                ' row 2 and then row 1. Afterward, the transposed block shifts from A3 up to A1,
                ' so label n sits in row n.
                For i = (i - 1) To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next
                Try
                    ' These rows hold dates, PIN, codes, numbers and period dates after the
                    ' transpose: rows 1-3 are the three starting dates, row 9 is PIN, and rows
                    ' 46-53 are the year and quarter bounds. Right-aligning them overrides the
                    ' left alignment set earlier. A failure here is ignored and only skips the
                    ' alignment.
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
                ' Splitting at column 1 and freezing keeps the label column A in view while
                ' scrolling across the values.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' Any failure in these renaming helpers is swallowed, so the date extraction
                    ' below still runs.
                    HormoniseColName()    'Hormonise Column
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' After the transpose, B46 holds the "This Year Begin Date" value. It gets an
                    ' explicit month-day-year display format before being copied, so the clipboard
                    ' receives that formatted text rather than a locale-dependent display.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try
                Try
                    ' StartDate1 receives the raw clipboard text. The reformatted tempDate is
                    ' computed in its own Try block and has no effect on StartDate1.
                    Dim tempDate As String = Clipboard.GetText()
                    StartDate1 = tempDate
                    Try

                        tempDate = Format(CDate(tempDate), "dd-MM-yyyy")

                    Catch ex As Exception

                    End Try
                    ' CDate must parse the clipboard text. If it cannot, or the clipboard holds no
                    ' text, the exception is swallowed and the picker keeps its previous value.
                    Me.Dtp_StartDate_Ext.Value = CDate(StartDate1)
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Alerts are turned off again so that deleting the staging sheet does not raise
                ' Excel's confirmation prompt. The sheet is removed only after its value has been
                ' read.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tSheetName).delete
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' If the relabel, transpose or format stage fails, the staging sheet is still
                ' removed. Its deletion is attempted quietly so a missing sheet cannot raise a
                ' second error.
                EndProgressBar()
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tSheetName).delete
                Catch
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()

        Catch ex As Exception
            EndProgressBar()
            ' Outer failures can happen while the connection is still open, so it is closed here.
            ' Any error from Close is ignored, and the reference is released.
            If oConn IsNot Nothing Then
                Try
                    oConn.Close()
                Catch
                End Try
                oConn = Nothing
            End If
        Finally
            ' Runs on every exit, normal or early, so Excel is never left with alerts or redraw
            ' switched off.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub
End Class
