' Loads ledger names from an ODBC data source into this form's ledger combo box, checked ledger
' list and autocomplete source, and lets a pick in the combo tick the matching checked-list entry.
' The loader opens an ADODB connection and runs a query filtered either by the chosen primary
' group or by non-zero balances and flows. The recordset is poured into a temporary Excel
' worksheet through a QueryTable, and the name column is read back through the clipboard. The
' temporary sheet is then deleted, and screen updating and alerts are restored before returning.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Specific_Expense_Ledgers
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Every list is cleared first, so repeated loads do not pile up entries; the placeholder then
    ''' takes index 0 of Cbo_LedgerName only, so combo indices run one ahead of Chk_SelectLedger
    ''' indices.
    ''' </summary>
    Private Sub LoadExp_Ledger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()

        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()
        Cbo_LoadGroup.Items.Clear()
        lst.Clear()
        MySource.Clear()
        Cbo_LedgerName.Items.Add("--Please Select Parent Name--")
        Try
            Dim FetchQuery As String = Nothing
            Dim whereCondition As String = Nothing
            Dim TableName As String = Nothing
            FetchQuery = "$Name as [Name]"

            TableName = "LedgerUnderExpensesGroup"

            Dim objRecordSet As Object = Nothing
            Dim objConnection As Object = Nothing
            Dim qt As Excel.QueryTable
            Dim counter As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the bitness of the running host.
                If IntPtr.Size = 4 Then
                    objConnection = CreateObject("ADODB.Connection")
                    objConnection.Open("DSN=TallyODBC_9000;") ' set the connection string
                ElseIf IntPtr.Size = 8 Then
                    objConnection = CreateObject("ADODB.Connection")
                    objConnection.Open("DSN=TallyODBC64_9000;") ' set the connection string
                End If
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            counter = 1
            Try
                objRecordSet = CreateObject("ADODB.Recordset")
                ' 3 is the ADO client-side cursor; the Open calls below pass 1 and 3, a keyset
                ' cursor with optimistic locking.
                objRecordSet.CursorLocation = 3


                If Chk_PrimaryGroup.Checked = True Then
                    Dim PrimaryGroupList As String
                    PrimaryGroupList = Nothing

                    PrimaryGroupList = Cb_PrimaryGroupList.SelectedItem.ToString
                    ' Both "All" and an unchecked Chk_PrimaryGroup fall back to the same filter:
                    ' ledgers with any non-zero opening balance, current balance or cash flow.
                    If PrimaryGroupList = "All" Then
                        objRecordSet.Open("Select " & FetchQuery & " From  " & TableName & " Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0", objConnection, 1, 3)
                    Else
                        ' Quotes are doubled so a name such as Owner's Funds is sent as 'Owner''s
                        ' Funds' and does not end the literal early.
                        objRecordSet.Open("Select " & FetchQuery & " From  " & TableName & " Where $_PrimaryGroup = '" & PrimaryGroupList.Replace("'", "''") & "'", objConnection, 1, 3)
                    End If
                Else
                    objRecordSet.Open("Select " & FetchQuery & " From  " & TableName & " Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0", objConnection, 1, 3)
                End If

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                objConnection.Close()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Dim tmpSheet As Excel.Worksheet = Nothing
            With Globals.ThisAddIn.Application
                .DisplayAlerts = False
                .ScreenUpdating = False
                ' Sheets.Add makes the new sheet active, so the ActiveSheet references below all
                ' point at this temporary sheet.
                tmpSheet = CType(.ActiveWorkbook.Sheets.Add(), Excel.Worksheet)
            End With

            Try
                ' The sheet is named "Groups"; it is later deleted through the reference kept
                ' when it was added.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
            Catch ex As Exception

            End Try

            ' The QueryTable writes the recordset with its header row at A1; Refresh pulls the
            ' rows in, after which the recordset and connection are no longer needed and are
            ' closed.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet

            qt.Refresh()
            objRecordSet.Close()
            objRecordSet = Nothing
            objConnection.Close()

            Try
                With Globals.ThisAddIn.Application
                    .DisplayAlerts = False
                    .Cells(1, 1).select()
                    ' Strips "$" from every header cell in the contiguous first row, e.g. "$Name"
                    ' becomes "Name"; A1 is then set explicitly anyway.
                    .ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    .Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart _
                , SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False _
                , ReplaceFormat:=False)

                    FetchQuery = "$Name as [Name]"
                    .Cells(1, 1).value = "Name"
                    .ActiveSheet.Range("A2").Select()
                    ' Selects from A2 down to the last contiguous name, skipping the header row.
                    .ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                    .Selection.Copy()
                    ' Clipboard text has one cell per line, each ending in a newline. Quotes are
                    ' removed, and Trim drops the final newline so no empty item is produced:
                    ' "Cash\r\nRent\r\n" becomes "Cash\r\nRent", which splits into Cash and Rent.
                    Dim line As String = Clipboard.GetText
                    Try

                        line = line.Replace("""", "").Trim()

                        HttpReplace()
                    Catch exp As Exception

                    End Try

                    Try
                        ' In VB a string compared with Nothing by = is equal when empty, so empty
                        ' clipboard text adds nothing.
                        If line = Nothing Then
                        Else
                            Dim arr() As String = line.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                            For Each Str As String In arr
                                Chk_SelectLedger.Items.Add(Str)
                                Cbo_LedgerName.Items.Add(Str)
                                lst.Add(Str)
                            Next

                            Try
                                MySource.AddRange(lst.ToArray)
                                Cbo_LedgerName.AutoCompleteCustomSource = MySource
                                Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                            Catch ex As Exception

                            End Try

                        End If
                        ' Selecting the placeholder raises SelectedIndexChanged; its text only
                        ' ticks a checked-list entry that happens to carry the same text.
                        Cbo_LedgerName.SelectedIndex = 0
                    Catch ex As Exception

                    End Try

                    .DisplayAlerts = False
                    ' Deleting through SelectedSheets removes the temporary sheet; with
                    ' DisplayAlerts off Excel asks for no confirmation.
                    tmpSheet.Select()
                    .ActiveWindow.SelectedSheets.Delete()
                    EndProgressBar()
                End With
            Catch ex As Exception
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Falls back to the reference kept from Sheets.Add, since the sheet may not be
                    ' selected when the failure happened.
                    If tmpSheet IsNot Nothing Then tmpSheet.Delete()
                Catch exDel As Exception

                End Try
                EndProgressBar()
                MessageBox.Show("The ledger list could not be loaded completely. " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()

        Catch ex As Exception
            EndProgressBar()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Ticks and highlights every checked-list entry whose text equals the combo's selection. After
    ''' Items.Clear the index drops to -1, SelectedItem is Nothing and ToString throws, which the
    ''' empty Catch absorbs.
    ''' </summary>
    Private Sub Cbo_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName.SelectedIndexChanged
        Try
            Dim SelLedger As String
            SelLedger = Cbo_LedgerName.SelectedItem.ToString
            For ctr As Integer = 0 To Chk_SelectLedger.Items.Count - 1
                If SelLedger = Chk_SelectLedger.Items(ctr).ToString Then
                    Chk_SelectLedger.SetItemCheckState(ctr, CheckState.Checked)
                    Chk_SelectLedger.SetSelected(ctr, True)
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub
End Class
