' Builds a worksheet in the active Excel workbook that lists every ledger whose primary group is
' one of six income, expense, purchase or sales groups, read over ODBC through late-bound ADO
' objects. The single method picks a column list, either a fixed default set or the user's chosen
' fields, then opens a connection whose DSN depends on process bitness. It runs a filtered SELECT
' into a recordset and hands that recordset to an Excel QueryTable on a freshly added sheet.
' Afterwards it tidies the header row, and in default mode renames headers and formats columns by
' fixed letters. Failures after the progress message appears end by calling EndProgressBar before
' leaving.
Imports System.Threading.Thread
Imports Microsoft.Office.Interop
Imports System.Math
Imports System.Drawing
Imports PRISAREX_PF

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Public Sub Accounting_RevenueLedgers()
        Try
            ' Starting as Nothing lets the display-fields branch tell an empty selection apart
            ' from a built list.
            Dim fields As String = Nothing
            Dim tableName As String = Nothing
            Dim Filter As String = Nothing
            Dim query As Excel.QueryTable
            Dim objConnection, objRecordset As Object
            If Rb_Default.Checked = True Then
                ' Twenty-four columns in a fixed order. The header names written later and the
                ' column letters used for formatting both assume exactly this order, so adding,
                ' removing or reordering a field here means updating those too.
                fields = "$Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group],$OpeningBalance as [Opening Balance], $_ClosingBalance as [Closing Balance],$_OnAccountValue as [On Account Value], $_CashInFlow as [Cash InFlow], $_CashOutFlow as [Cash OutFlow],$_ThisYearBalance as [This Year Balance], $_PrevYearBalance as [Previous Year Balance], $_ThisQuarterBalance as [This Quarter Balance],$_PrevQuarterBalance as [Previous Quarter Balance], $AlteredOn as [Altered On],$AlteredBy,$CreditLimit as [Credit Limit],$CreatedDate,$CreatedOn,$$Alias,$_HSNDescription as [HSNDescription], $_HSNCode as [HSNCode], $_IntegratedTax as [IGST], $_CentralTax as [CGST], $_StateTax as [SGST], $_Cess as [Cess]"
            ElseIf Rb_Display_Flds.Checked = True Then
                ' Appends each chosen field with a trailing comma. For example, "$Name" and
                ' "$Parent" give "$Name,$Parent,", which the TrimEnd below turns into
                ' "$Name,$Parent".
                For i = 0 To TCAAT_DisplayFldList.Count - 1
                    fields = fields + TCAAT_DisplayFldList.Item(i).ToString + ","
                Next
                ' With an empty list the loop body never runs, so fields is still Nothing and the
                ' method stops before any connection is opened.
                If fields Is Nothing Then
                    MessageBox.Show("Please select at least one field to display.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                fields = fields.TrimEnd(",")
            End If
            tableName = "ListofAllLedgers"
            ' The six primary group names are joined with Or and wrapped in parentheses, so the
            ' whole condition forms a single WHERE clause.
            Filter = "($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts')"

            ' From here on, every early exit calls EndProgressBar so this message does not stay on
            ' screen.
            processThread.Show("Loading List of Ledgers Results...Please Wait")
            objConnection = Nothing
            objRecordset = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. ODBC DSNs are
                ' registered separately for each bitness, so the DSN chosen must match the running
                ' process.
                If IntPtr.Size = 4 Then
                    'For 32 bit
                    objConnection = CreateObject("ADODB.Connection")
                    objConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    'For 64 bit
                    objConnection = CreateObject("ADODB.Connection")
                    objConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any failure to create or open the connection is reported as the data source not
                ' being open. ScreenUpdating is turned back on before leaving.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim objCnt As Integer = 1
            Try
                objRecordset = CreateObject("ADODB.Recordset")
                ' Sets a client-side cursor (3). The Open call below passes keyset cursor type 1
                ' and optimistic lock type 3.
                objRecordset.CursorLocation = 3
                ' The statement takes the form "Select <fields> from ListofAllLedgers Where
                ' (<filter>)". Field aliases in the default list become the recordset's column
                ' names.
                objRecordset.Open("Select " & fields & " from  " & tableName & " Where " & Filter & "", objConnection, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' The connection is already open at this point, so it is closed before the early
                ' exit.
                objConnection.Close()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            GFName = "Revenue Ledgers"
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            ' Renaming fails if the workbook already has a sheet with this name. The fallback adds
            ' the current millisecond, for example "Mst_RevenueLedgers_437". If that name also
            ' exists, the exception reaches the outermost handler.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_RevenueLedgers"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_RevenueLedgers" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            Try
                ' The QueryTable is placed at A1 of the sheet just added, with the open recordset
                ' as its source. Refresh then writes the header row and the data rows.
                query = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRecordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                query.Refresh()
            Catch ex As Exception
                ' DisplayAlerts is switched off so the half-built sheet is deleted without a
                ' confirmation prompt.
                objConnection.Close()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
                EndProgressBar()
                MessageBox.Show("Unable to load the list of ledgers from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' The connection is closed only after Refresh, because the QueryTable reads from the
            ' recordset that depends on it.
            objConnection.Close()
            objConnection = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects row 1 from A1 to the last filled cell of the contiguous block to the
                ' right, which is the header row written by the query.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Removes every "$" from the header text, so a header such as "$AlteredBy" becomes
                ' "AlteredBy".
                Globals.ThisAddIn.Application.Selection.Replace("$", "", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' In default mode all 24 headers are overwritten with fixed labels matching their
                ' positions in the default field list, including fields that had no alias.
                If Rb_Default.Checked = True Then
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "On Account Value"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Cash InFlow"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Cash OutFlow"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "This Year Balance"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Previous Year Balance"
                    Globals.ThisAddIn.Application.Cells(1, 11).value = "This Quarter Balance"
                    Globals.ThisAddIn.Application.Cells(1, 12).value = "Previous Quarter Balance"
                    Globals.ThisAddIn.Application.Cells(1, 13).value = "Altered On"
                    Globals.ThisAddIn.Application.Cells(1, 14).value = "Altered By"
                    Globals.ThisAddIn.Application.Cells(1, 15).value = "Credit Limit"
                    Globals.ThisAddIn.Application.Cells(1, 16).value = "Created Date"
                    Globals.ThisAddIn.Application.Cells(1, 17).value = "Created On"
                    Globals.ThisAddIn.Application.Cells(1, 18).value = "Alias"
                    Globals.ThisAddIn.Application.Cells(1, 19).value = "HSNDescription"
                    Globals.ThisAddIn.Application.Cells(1, 20).value = "HSNCode"
                    Globals.ThisAddIn.Application.Cells(1, 21).value = "IGST"
                    Globals.ThisAddIn.Application.Cells(1, 22).value = "CGST"
                    Globals.ThisAddIn.Application.Cells(1, 23).value = "SGST"
                    Globals.ThisAddIn.Application.Cells(1, 24).value = "Cess"
                End If
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes the panes above it, so the
                ' header row stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' A second autofit runs after the header row is bolded, because bold text can need
                ' wider columns.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                If Rb_Default.Checked = True Then
                Try
                    ' These column letters follow the default field order: D–L hold balances and
                    ' cash flows, M Altered On, O Credit Limit, S HSN description, T HSN code and
                    ' U–X the tax amounts. This runs only in default mode,
                    ' where that layout applies.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2:M2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("O2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try

                ' Comma style is applied to the balance and cash-flow columns D to L, which the
                ' default order fills with amounts.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:L").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    ' Column O holds Credit Limit in the default order, so it gets the same number
                    ' style.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("O").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                ' Column S is HSN description text, so it stays left-aligned. T to X hold the HSN
                ' code and the tax figures.
                Globals.ThisAddIn.Application.ActiveSheet.Range("S2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("T2:X2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Try
                    ' Only the tax columns U to X get Comma style. The HSN code in T is
                    ' right-aligned but keeps its own format.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("U:X").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                End If
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter applies to the contiguous block around A1, which is the whole
                    ' result table.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try

                Try
                    ' Runs after the headers and formatting are final, and both calls share one
                    ' handler, so a failure in the first skips the second.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' Only the first five cells of row 2 are checked. When all of them are empty,
                    ' the result is treated as having no rows.
                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value Is Nothing) Then
                        ' Clears the whole grid, header included, so that only the message is left
                        ' in A1.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try

                Try
                    ' Sorting runs after the empty-result check, so it works on either the data or
                    ' the single message cell.
                    Sorting_Data()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' On success DisplayAlerts is left False. Only the handler below sets it back to
                ' True.
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' Exceptions not handled inside, such as a failure in the fallback sheet name, end up
            ' here, where only the progress display is ended.
            EndProgressBar()
        End Try
    End Sub
End Class
