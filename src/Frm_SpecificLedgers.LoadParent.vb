' Fills the parent-group combo box and the group checklist from the Groups table of an ODBC data
' source. The rows go into a temporary worksheet through an Excel query table, and the names are
' read back as clipboard text. LoadParent turns off screen updating and alerts and shows a
' progress bar while it works. Picking a parent then checks the matching checklist entry by text.
' Selecting the ledger option swaps the visible group boxes and reloads ledger names.
Imports Microsoft.Office.Interop.Excel

'Frm_SpecificLedgers
Partial Public Class Frm_SpecificLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears all four lists before loading, so repeated calls do not append duplicates.
    ''' </summary>
    Private Sub LoadParent()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        Cbo_LedgerName.Items.Clear()
        Chk_Grpledger.Items.Clear()
        Cbo_LoadGroup.Items.Clear()
        lst.Clear()
        MySource.Clear()
        ' The placeholder sits at index 0 of the combo box only, so its indices are one higher
        ' than the checklist's; items are matched by text instead.
        Cbo_LoadGroup.Items.Add("--Please Select Parent Name--")

        Try
            Dim ColumnList As String = Nothing, SetCriteria As String = Nothing, TableNm As String = Nothing
            ColumnList = "$Name as [Name]"
            TableNm = "Groups"
            Dim TallyObj As Object = Nothing
            Dim rs As Object = Nothing
            Try
                ' The DSN must match the process bitness: 4-byte pointers pick the 32-bit DSN and
                ' 8-byte pointers pick the 64-bit one. Any other size leaves TallyObj Nothing, so
                ' rs.Open fails and shows the message below.
                If IntPtr.Size = 4 Then
                    TallyObj = CreateObject("ADODB.Connection")
                    TallyObj.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    TallyObj = CreateObject("ADODB.Connection")
                    TallyObj.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Dim ctr As Integer
            ctr = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is the ADO client-side cursor; the Open arguments 1 and 3 are a keyset cursor
                ' with optimistic locking.
                rs.CursorLocation = 3
                rs.Open("Select " & ColumnList & " From  " & TableNm & "", TallyObj, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                If TallyObj IsNot Nothing Then TallyObj.Close()
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            Dim objQueryTable As QueryTable
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' Adding a sheet makes it active. The rename to "Groups" is skipped silently if it
            ' fails, for example when that name is already taken.
            Dim StagingSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
            Catch rag As Exception
            End Try
            Try
                ' Refresh writes a header row at A1 with the names below it, on whichever sheet is
                ' active, which is the new staging sheet.
                objQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                objQueryTable.Refresh()
            Catch
                ' The connection is closed before rethrowing to the outermost handler, which only
                ' ends the progress bar.
                TallyObj.Close()
                Throw
            End Try

            TallyObj.Close()
            TallyObj = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                ' Removes "$" from the header cells, from A1 to the last contiguous cell on the
                ' right. A1 is then overwritten with "Name".
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ColumnList = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Selects from A2 down to the last contiguous non-empty cell. Copying that range
                ' puts one name per line on the clipboard.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()

                Dim s As String = Clipboard.GetText()
                Try
                    ' Trimming drops the trailing newline of the copied text. For example,
                    ' "Capital" and "Loans" give two lines, not three.
                    s = s.Replace("""", "").Trim
                    HttpReplace()
                Catch ex As Exception
                End Try

                Try
                    ' In VB an empty string equals Nothing, so empty clipboard text adds no items.
                    If s = Nothing Then
                    Else

                        ' Each line is added to all three lists in the same order, which keeps the
                        ' text lookup in the selection handler consistent.
                        For Each line As String In s.Split({Environment.NewLine}, StringSplitOptions.None)

                            Chk_Grpledger.Items.Add(line)
                            Cbo_LoadGroup.Items.Add(line)
                            lst.Add(line)
                        Next
                        Try
                            MySource.AddRange(lst.ToArray)
                            Cbo_LoadGroup.AutoCompleteCustomSource = MySource
                            Cbo_LoadGroup.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                            Cbo_LoadGroup.AutoCompleteSource = AutoCompleteSource.CustomSource
                        Catch rag As Exception
                        End Try
                    End If
                    ' Selecting the placeholder raises SelectedIndexChanged; no checklist item has
                    ' that text, so nothing gets checked.
                    Cbo_LoadGroup.SelectedIndex = 0
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The staging sheet is reselected before deletion. Alerts are off, so Excel shows
                ' no delete confirmation.
                StagingSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                StagingSheet.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Unable to load the group list. " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Checks and selects every checklist item whose text equals the chosen parent. Items checked
    ''' earlier stay checked.
    ''' </summary>
    Private Sub Cbo_LoadGroup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LoadGroup.SelectedIndexChanged
        Try
            ' A Nothing SelectedItem throws here, and the empty Catch swallows it.
            Dim str As String = CStr(Cbo_LoadGroup.SelectedItem.ToString)

            For i As Integer = 0 To Chk_Grpledger.Items.Count - 1
                If str = Chk_Grpledger.Items(i).ToString Then
                    Chk_Grpledger.SetItemCheckState(i, CheckState.Checked)
                    Chk_Grpledger.SetSelected(i, True)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub


    Private Sub Rb_Ledger_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledger.CheckedChanged
        ' Only the transition to checked is handled; unchecking the ledger option leaves the form
        ' unchanged.
        If (Rb_Ledger.Checked = True) Then
            Grp_Equal.Visible = True
            Cbo_LedgerName.Items.Clear()
            Chk_SelectLedger.Items.Clear()
            Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
            LoadValidLedger()
            Grp_Grouped.Visible = False
            Grp_Containing.Visible = False
        End If
    End Sub

End Class
