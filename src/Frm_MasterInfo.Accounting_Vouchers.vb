' Pulls voucher type master records from an ODBC data source into a new Excel worksheet through
' late-bound ADO, then reshapes that sheet for reading. Accounting_Vouchers first builds a field
' list, either the fixed default list or the user's selected display fields. It then opens a
' connection whose DSN depends on whether the process is 32-bit or 64-bit, and opens a client-side
' recordset. Rows land on a freshly added sheet through a QueryTable refresh, and a long chain of
' formatting steps follows. Every step after the sheet is added works through ActiveSheet and
' Selection, so the new sheet must stay active and the steps depend on their order.
Imports System.Drawing.Color
Imports Microsoft.Office.Interop
Imports System.Net.Http
Imports Newtonsoft.Json
Imports Microsoft.Win32
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Sub Accounting_Vouchers()
        Try
            Dim CustomFieldList, STR_Tblname As String
            Dim QT As Excel.QueryTable
            Dim i As Integer


            ' Starts as Nothing so the display-field branch can tell whether any field was
            ' appended; if neither option button is checked, the list stays Nothing.
            CustomFieldList = Nothing
            If Rb_Default.Checked = True Then
                ' The default list aliases each source field to a readable column name, giving
                ' fifteen columns, with Alias last as column O; the later header, alignment and
                ' filter steps assume this column order.
                CustomFieldList = "$Name as [Name]," & "$Parent as [Parent]," & "$MailingName as [Mailing Name]," & "$NumberingMethod as [Numbering Method]," & "$PreventDuplicates As [Prevent Duplicates]," & "$LastNumber as [Last Number]," & "$AffectsStock as [Affects Stock]," & "$AsMfgJrnl as [As Mfg Journal]," & "$IsTaxInvoice as [Is Tax Invoice]," & "$UseForExciseTraderInvoice as [UseForExciseTraderInvoice]," & "$UseForExcise as [Use For Excise]," & "$BeginningNumber as [Beginning Number]," & "$_TotalVouchers as [Total Vouchers]," & "$_CancelledVouchers as [Cancelled Vouchers]," & "$$Alias as [Alias]"
            ElseIf Rb_Display_Flds.Checked = True Then
                ' Appends each selected field followed by a comma, so "$Name" and "$Parent" give
                ' "$Name,$Parent,", and the trailing comma is trimmed below; an empty selection
                ' leaves the list as Nothing.
                For j = 0 To TCAAT_DisplayFldList2.Count - 1
                    CustomFieldList = CustomFieldList & TCAAT_DisplayFldList2.Item(j).ToString & ","
                Next
                If CustomFieldList Is Nothing Then
                    MessageBox.Show("Please select at least one field to display.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                CustomFieldList = CustomFieldList.TrimEnd(CType(",", Char))
            End If

            STR_Tblname = "VoucherType"

            WINCER_PF.processThread.Show("Loading Voucher Type Results...Please Wait")

            Dim cnObj As Object = Nothing
            Dim rsObj As Object = Nothing
            'Ths Connection code will wokr on every windows 
            If IntPtr.Size = 4 Then
                Try
                    cnObj = CreateObject("ADODB.Connection") 'Here if Tally is not Opened then error occour SO implement Tally_objs check.
                    cnObj.Open("DSN=TallyODBC_9000;") 'Beofre running select tally.exe
                Catch ex As Exception
                    ' On a failed connection the progress display is closed and screen updating is
                    ' restored before the user is told and the routine exits, so nothing further
                    ' is created.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
            ElseIf IntPtr.Size = 8 Then
                Try
                    cnObj = CreateObject("ADODB.Connection") 'Here if Tally is not Opened then error occour SO implement Tally_objs check.
                    cnObj.Open("DSN=TallyODBC64_9000;") 'Beofre running select tally.exe
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
            End If
            Try
                ' Failures from HttpReplace are ignored here and at the two later calls, so they
                ' never stop the load.
                HttpReplace()
            Catch ex As Exception
            End Try

            i = 1

            Try
                ' A client-side cursor (3) opened with keyset cursor type 1 and optimistic lock
                ' type 3; the SQL is "Select <field list> from  VoucherType ".
                rsObj = CreateObject("ADODB.Recordset")
                rsObj.CursorLocation = 3 'adUseClient
                rsObj.Open("Select " & CustomFieldList & " from  " & STR_Tblname & " ", cnObj, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' The connection is already open at this point, so it is closed before exiting
                ' when the recordset cannot be opened.
                cnObj.Close()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' Records the report name and, below, the actual sheet name in form-level fields that
            ' other routines of this form read.
            GFName = "Voucher Type"
            ' The added sheet becomes the active sheet, and every later step writes to
            ' ActiveSheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try

                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_All_VoucherTypes"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception

                ' Renaming fails when the name is already taken, for example on a second load in
                ' the same workbook, so a suffix from the current millisecond is added, such as
                ' "Mst_All_VoucherTypes_437".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_All_VoucherTypes_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' The QueryTable uses the open ADO recordset as its source and writes field headers
            ' and rows starting at A1.
            QT = Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=rsObj, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))
            cDs = New DataSet
            ' The Finally block closes the recordset and connection whether or not the refresh
            ' succeeds; the refresh has to run before they close.
            Try
                QT.Refresh()
            Finally
                rsObj.Close()
                cnObj.Close()
            End Try
            cnObj = Nothing
            Try
                ' Alerts are turned off so the replace and clear operations below run without
                ' Excel prompts.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Selects from A1 rightward to the last filled cell before a blank, which is the
                ' header row, and strips every "$" from it so that unaliased display fields such
                ' as "$Name" read as "Name".
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                CustomFieldList = "$Name as [Name]," & "$Parent as [Parent]," & "$MailingName as [Mailing Name]," & "$NumberingMethod as [Numbering Method]," & "$PreventDuplicates As [Prevent Duplicates]," & "$LastNumber as [Last Number]," & "$AffectsStock as [Affects Stock]," & "$AsMfgJrnl as [As Mfg Journal]," & "$IsTaxInvoice as [Is Tax Invoice]," & "$UseForExciseTraderInvoice as [UseForExciseTraderInvoice]," & "$UseForExcise as [Use For Excise]," & "$BeginningNumber as [Beginning Number]," & "$_TotalVouchers as [Total Vouchers]," & "$_CancelledVouchers as [Cancelled Vouchers]"
                ' Only the default layout gets these spaced labels; in the display-field layout
                ' the headers stay as the query returned them after the "$" removal.
                If Rb_Default.Checked = True Then
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Mailing Name"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Numbering Method"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Prevent Duplicates"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Last Number"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Affects Stock"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "As Mfg Journal"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Is Tax Invoice"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Use For Excise Trader Invoice"
                    Globals.ThisAddIn.Application.Cells(1, 11).value = "Use For Excise"
                    Globals.ThisAddIn.Application.Cells(1, 12).value = "Beginning Number"
                    Globals.ThisAddIn.Application.Cells(1, 13).value = "Total Vouchers"
                    Globals.ThisAddIn.Application.Cells(1, 14).value = "Cancelled Vouchers"
                    Globals.ThisAddIn.Application.Cells(1, 15).value = "Alias"
                End If

                ' Columns E, G, H, I, J and K each get the same conversion, from row 2 down to the
                ' last filled cell before a blank. In each, "-1" is replaced before "1". In the
                ' reverse order a cell holding -1 would first turn into "-Yes", so the "-1" match
                ' would never hit.
                Globals.ThisAddIn.Application.Cells(2, 5).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Cells(2, 7).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(2, 8).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Cells(2, 9).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Cells(2, 10).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Cells(2, 11).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Colours the sheet tab, left-aligns the used range and autofits columns before
                ' the header row gets its own centring and bold.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop 'Vertical alignment to top
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft 'horizontal alainment to left
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before FreezePanes freezes everything above it, keeping the
                ' header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter '(Added on 23Nov2022 to center headers)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter '(Added on 29Nov2022 to center headers)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True '(Added on 29Nov2022 to bold the header)
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try
                    '11-Jan-2019 Added to alifn the numbers to right
                    Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight


                    Globals.ThisAddIn.Application.ActiveSheet.Range("L2:N2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception

                End Try

                Try
                    ' Resets columns E to M to the General number format after the Yes/No text
                    ' replacement.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:M").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "General"
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' Turns on AutoFilter for the block that contains A1, which is the header row
                    ' and its data.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try

                Try
                    ' Errors from these two calls are swallowed so that formatting continues.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' When the first five cells of row 2 are all empty, the query is treated as
                    ' having returned no rows: the whole sheet is cleared and A1 reads "No Records
                    ' Found".
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

                    End If
                Catch ex As Exception

                End Try

                Try
                    ' Sorting runs after the empty check and before the column E clearing; any
                    ' error it raises is ignored.
                    Sorting_Data()
                Catch ex As Exception

                End Try
                '--Select column E in the worksheet starting from row number 2 buit ll last row of data in worksheet

                Try
                    ' UsedRange.Rows.Count gives the last row here because the data starts at row
                    ' 1; for example, 20 voucher types plus the header give 21, so the ranges
                    ' become E2:E21 and $A$1:$O$21.
                    Dim cr As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & cr & "").Select
                    ' Filters field 4, column D (Numbering Method), for "Automatic". The selected
                    ' column E cells are then cleared, and ShowAllData removes the filter again.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$O$" & cr & "").AutoFilter(Field:=4, Criteria1:="Automatic")
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                ' After a normal run alerts stay turned off and the progress display is left as it
                ' is; only the inner error handler below closes the progress display and turns
                ' alerts back on.
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                EndProgressBar()

                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' Catches failures outside the inner formatting block, including a failed QueryTable
            ' refresh, and reports the exception message to the user.
            EndProgressBar()
            MessageBox.Show("Voucher Type could not be loaded. " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
End Class
