' Fills the Chk_Containing checked list with ledger names whose name contains the text typed in
' Txt_Containing, read through an ODBC data source from either the ListofAllLedgers or the
' LedgerUnderExpensesGroup table depending on Rb_All_Ledgers. An ADODB recordset is written onto a
' temporary worksheet by an Excel QueryTable. The name column is copied to the clipboard, and that
' text is split into lines and added to the list without duplicates. The temporary sheet is then
' deleted. Screen updating and alerts are switched off first and switched back on before the
' method returns.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing.Printing

Partial Public Class Frm_IncomeExpenditure
    Inherits System.Windows.Forms.Form

    Private Sub LoadContainsLedger()

        ' Turned off so that adding, selecting and deleting the temporary sheet below neither
        ' redraws the window nor raises Excel's delete confirmation.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Blank or whitespace-only input stops here with a prompt, and the list keeps its earlier
        ' items because Clear only runs in the Else branch.
        If Trim(Txt_Containing.Text) = "" Then
            EndProgressBar()
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Else

            STartProgressBar()
            ' Cleared before querying so the list holds only the matches of this search.
            Chk_Containing.Items.Clear()

            ' The two branches run the same steps and differ only in the source table: all
            ' ledgers, or ledgers under the expenses group.
            If Rb_All_Ledgers.Checked = True Then
                Dim cn As Object = Nothing
                Try

                    Dim Query, Field, SheetName As String
                    Dim QueryTable As Excel.QueryTable
                    Query = Nothing
                    Field = Nothing
                    SheetName = Nothing

                    Field = "$Name as [Name]"
                    SheetName = "ListofAllLedgers"

                    ' ContainsLedger is a class-level field, so the trimmed search text stays
                    ' available to other members after this call.
                    ContainsLedger = Trim(Txt_Containing.Text)

                    Dim rs As Object = Nothing

                    Try
                        ' The DSN is picked by process bitness: a 4-byte pointer means a 32-bit
                        ' process and uses the 32-bit DSN, and an 8-byte pointer uses the 64-bit
                        ' DSN.
                        If IntPtr.Size = 4 Then
                            cn = CreateObject("ADODB.Connection")
                            cn.Open("DSN=TallyODBC_9000;") ' Open the Connection.
                        ElseIf IntPtr.Size = 8 Then
                            cn = CreateObject("ADODB.Connection")
                            cn.Open("DSN=TallyODBC64_9000;") ' Open the Connection.
                        End If
                    Catch ex As Exception
                        EndProgressBar()
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Exit Sub
                    End Try

                    Dim fld As Integer = 1
                    Try
                        rs = CreateObject("ADODB.Recordset") ' Create Recordset.
                        ' A client-side cursor is used, and the Open arguments 1 and 3 are ADO's
                        ' keyset cursor and optimistic lock type.
                        rs.CursorLocation = 3 'adUseClient
                        ' Single quotes are doubled so the text stays one SQL literal, for example
                        ' ab'c becomes 'ab''c'; the Contains condition keeps names that include
                        ' the text anywhere.
                        rs.Open("Select " & Field & " from " & SheetName & " where $Name Contains '" & Replace(ContainsLedger, "'", "''") & "'", cn, 1, 3)
                        Try
                            ' HttpReplace is called here and again after the query block, and any
                            ' exception from it is ignored in both places.
                            HttpReplace()
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                        cn.Close()
                        EndProgressBar()
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Exit Sub
                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                    ' Sheets.Add creates a sheet and makes it active, so every later ActiveSheet
                    ' reference means this sheet, and TmpSheet keeps it for deletion.
                    Dim TmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                    ' Renaming fails if a sheet called ContainsLedger already exists; the error is
                    ' ignored and the sheet keeps Excel's default name.
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "ContainsLedger"
                    Catch ex As Exception
                    End Try
                    ' The QueryTable is bound to the recordset and writes a header row, then one
                    ' row per matching ledger, starting at A1 of the new sheet.
                    QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                    ' cDs is a class-level field that is only reset here; this method puts nothing
                    ' into it.
                    cDs = New DataSet()

                    ' Refresh writes the rows onto the sheet, and the connection is closed only
                    ' after this step.
                    QueryTable.Refresh()

                    cn.Close()
                    cn = Nothing

                    Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.Cells(1, 1).select

                        ' The header row is selected from A1 to its last filled cell to the right,
                        ' and every '$' in it is removed; A1 is then set to Name directly.
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
                    :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                        Field = "$Name as [Name]"

                        Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"

                        ' From A2 down to the last filled cell. If only A2 is filled, or nothing
                        ' is, End(xlDown) runs on to the sheet's last row, so the copied text ends
                        ' in blank lines that the Trim and the empty-line check below discard.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                        Globals.ThisAddIn.Application.Selection.Copy()

                        ' The copied range arrives as text with one cell per line, separated by
                        ' CRLF.
                        Dim spnm As String = Clipboard.GetText()
                        Try
                            ' All double quote characters are removed and surrounding whitespace
                            ' is trimmed, so trailing blank lines from the copy do not reach the
                            ' split.
                            spnm = spnm.Replace("""", "").Trim
                        Catch ex As Exception

                        End Try
                        ' Splitting keeps empty entries; for example the text A, B, A on three
                        ' lines gives three entries, and only A and B are added.
                        Dim stocklist As String() = spnm.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                        Try
                            ' In Visual Basic an empty string compares equal to Nothing, so a copy
                            ' that trims to nothing shows the not-found message.
                            If spnm = Nothing Then
                                EndProgressBar()
                                MessageBox.Show("Ledgername not found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                For Each stk As String In stocklist
                                    ' Entries already in the list and empty lines are skipped, so
                                    ' each name appears once.
                                    If Chk_Containing.Items.Contains(stk) Then
                                    ElseIf stk = Nothing Then
                                    Else
                                        Chk_Containing.Items.Add(stk)
                                    End If
                                Next
                            End If
                        Catch ex As Exception

                        End Try

                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        ' Selecting the temporary sheet and deleting the selected sheets removes
                        ' it without a prompt, because alerts are off.
                        TmpSheet.Select
                        Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()

                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                    End Try
                    EndProgressBar()
                Catch ex As Exception
                    EndProgressBar()
                    If cn IsNot Nothing AndAlso cn.State <> 0 Then cn.Close()
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            Else

                Dim cn As Object = Nothing
                Try

                    Dim Query, Field, SheetName As String
                    Dim QueryTable As Excel.QueryTable
                    Query = Nothing
                    Field = Nothing
                    SheetName = Nothing
                    Field = "$Name as [Name]"
                    ' Same steps as the all-ledgers branch, with the query limited to the ledgers
                    ' in the expenses-group table.
                    SheetName = "LedgerUnderExpensesGroup"
                    ContainsLedger = Trim(Txt_Containing.Text)

                    Dim rs As Object = Nothing

                    ' The DSN is chosen by pointer size as above, and a failure exits before any
                    ' sheet is added.
                    Try
                        If IntPtr.Size = 4 Then
                            cn = CreateObject("ADODB.Connection")
                            cn.Open("DSN=TallyODBC_9000;") ' Open the Connection.
                        ElseIf IntPtr.Size = 8 Then
                            cn = CreateObject("ADODB.Connection")
                            cn.Open("DSN=TallyODBC64_9000;") ' Open the Connection.
                        End If
                    Catch ex As Exception
                        EndProgressBar()
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Exit Sub
                    End Try

                    Dim fld As Integer = 1
                    Try
                        rs = CreateObject("ADODB.Recordset") ' Create Recordset.
                        rs.CursorLocation = 3 'adUseClient
                        ' The search text is quoted with single quotes doubled, as in the other
                        ' branch.
                        rs.Open("Select " & Field & " from  " & SheetName & " where $Name Contains '" & Replace(ContainsLedger, "'", "''") & "'", cn, 1, 3)
                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception
                        cn.Close()
                        EndProgressBar()
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Exit Sub
                    End Try

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                    ' The new sheet becomes active and is kept in TmpSheet so it can be deleted
                    ' after the names are read.
                    Dim TmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "ContainsLedger"
                    Catch ex As Exception

                    End Try

                    QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                    cDs = New DataSet()

                    QueryTable.Refresh()

                    cn.Close()
                    cn = Nothing

                    Try

                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.Cells(1, 1).select

                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
                    :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                        Field = "$Name as [Name]"
                        Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                        Globals.ThisAddIn.Application.Selection.Copy()

                        ' The names are read back from the clipboard, quotes are stripped, and the
                        ' text is split and added to the list exactly as in the first branch.
                        Dim spnm As String = Clipboard.GetText()
                        Try
                            spnm = spnm.Replace("""", "").Trim
                        Catch ex As Exception

                        End Try
                        Dim stocklist As String() = spnm.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                        Try
                            If spnm = Nothing Then
                                EndProgressBar()
                                MessageBox.Show("Ledgername not found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                For Each stk As String In stocklist
                                    If Chk_Containing.Items.Contains(stk) Then
                                    ElseIf stk = Nothing Then
                                    ElseIf stk = Nothing Then
                                    Else
                                        Chk_Containing.Items.Add(stk)
                                    End If
                                Next

                            End If
                        Catch ex As Exception

                        End Try

                        Globals.ThisAddIn.Application.DisplayAlerts = False

                        ' The temporary sheet is removed without a prompt, because alerts are
                        ' still off.
                        TmpSheet.Select
                        Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()

                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                    End Try
                    EndProgressBar()
                Catch ex As Exception
                    EndProgressBar()
                    If cn IsNot Nothing AndAlso cn.State <> 0 Then cn.Close()
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            End If
        End If

        ' Reached after the blank-input prompt, after either branch and after the outer error
        ' handlers. Only the connection and query failures leave earlier, and they restore both
        ' settings before Exit Sub.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

End Class
