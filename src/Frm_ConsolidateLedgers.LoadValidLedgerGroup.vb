' Lets the user choose ledgers by parent group. Choosing the group option opens a selection
' dialog, then queries the Tally ODBC source for ledgers whose parent matches the chosen groups,
' and fills the check list with their names. The names pass through a temporary Excel worksheet:
' an ADO recordset feeds a QueryTable, the name column is copied to the clipboard, split into
' lines, de-duplicated and added to Chk_Grpledger, lst and MySource. The shared fields
' DB_PriGrp_List, DB_Ledgers_Status, DB_PriGrp_Name and Close_LoadingBox carry state between this
' form and the dialog. The remaining handlers clear Chk_Ledgerwise, empty the list, or switch to
' the single-ledger view.
Imports Microsoft.Office.Interop

Partial Public Class Frm_ConsolidateLedgers
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Despite its name, this handles Click. It acts only when Rb_Group ends up checked, and it
    ''' resets the group lists before loading.
    ''' </summary>
    Private Sub Rb_Group_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Group.Click
        If Rb_Group.Checked = True Then
            Grp_Grouped.Visible = True

            Cbo_LoadGroup.Items.Clear()
            Chk_Grpledger.Items.Clear()

            lst.Clear()

            ' If none of the three options is checked, DB_Ledgers_Status keeps whatever value it
            ' held before.
            If Rb_All_Ledgers.Checked = True Then
                DB_Ledgers_Status = "All"
            ElseIf Rb_Exp_Ledgers.Checked = True Then
                DB_Ledgers_Status = "Expense"
            ElseIf Rb_Revenue.Checked = True Then
                DB_Ledgers_Status = "Revenue"

            End If

            ' When Chk_PrimaryGroup is unchecked, DB_PriGrp_Name is left at its earlier value.
            If Chk_PrimaryGroup.Checked = True Then
                DB_PriGrp_Name = CStr(Cb_PrimaryGroupList.SelectedItem)
            End If
            ' The dialog is modal, so the check below runs only after it closes. If
            ' Close_LoadingBox reads "Close" at that point, loading is skipped.
            Dim f As New Frm_SelectLedgerBasedOnParent
            f.ShowDialog()
            f.Dispose()
            If Close_LoadingBox = "Close" Then

            Else
                LoadValidLedgerGroup()
            End If

            Grp_Equal.Visible = False
            Grp_Containing.Visible = False
            ' This runs even when nothing was loaded.
            EndProgressBar()
        End If
    End Sub

    ''' <summary>
    ''' Builds an OR filter on $Parent from DB_PriGrp_List, reads matching ledger names through
    ''' ODBC, and refills Chk_Grpledger, lst and MySource with them.
    ''' </summary>
    Private Sub LoadValidLedgerGroup()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Cbo_LedgerName.Items.Clear()
        Chk_Grpledger.Items.Clear()
        Cbo_LoadGroup.Items.Clear()
        lst.Clear()
        MySource.Clear()
        Dim A As String = Nothing
        ' Entries containing a period match with Contains; all others match exactly. For example,
        ' ["Cash", "Bank.Accounts"] gives `$Parent = "Cash" Or $Parent Contains "Bank.Accounts" Or
        ' `, and the trailing Or is trimmed below.
        For i As Integer = 0 To DB_PriGrp_List.Count - 1
            Dim word As String = Nothing
            word = DB_PriGrp_List(i).ToString

            If word.Contains(".") Then
                A = A & "$Parent Contains " & Chr(34) & word & Chr(34) & " Or "
            Else
                A = A & "$Parent = " & Chr(34) & word & Chr(34) & " Or "
            End If
        Next
        Try
            Dim Query As String = Nothing
            Dim TableName As String = Nothing
            Query = "$Name as [Name]"
            TableName = "ListofAllLedgers"
            ' Strips the trailing " Or " one character class at a time, e.g. `$Parent = "Cash" Or
            ' ` becomes `$Parent = "Cash"`. If DB_PriGrp_List is empty, A is still Nothing here,
            ' TrimEnd throws, and the outer Catch ends the progress bar and shows the error.
            A = A.TrimEnd(" ")
            A = A.TrimEnd("r")
            A = A.TrimEnd("O")
            A = A.TrimEnd(" ")
            Dim QT As Excel.QueryTable
            Dim cnString As Object = Nothing
            Dim rs As Object = Nothing
            Dim i As Integer

            Try
                ' IntPtr.Size picks the 32-bit or 64-bit DSN to match the process. If opening
                ' fails, the message is shown and the method exits before any sheet is added.
                If IntPtr.Size = 4 Then
                    cnString = CreateObject("ADODB.Connection")
                    cnString.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cnString = CreateObject("ADODB.Connection")
                    cnString.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            i = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' The cursor is client-side (3), and the open call uses ADO keyset cursor type 1
                ' and optimistic lock type 3.
                rs.CursorLocation = 3
                'CursorLocationEnum.adUseClient
                rs.Open("Select " & Query & " From  " & TableName & " Where " & A & "", cnString, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                EndProgressBar()
                ' If the query fails, the open connection is closed before reporting.
                cnString.Close()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Results are staged on a new sheet in the active workbook, which is deleted near the
            ' end.
            Dim TmpSheet As Object
            With Globals.ThisAddIn.Application
                .DisplayAlerts = False
                .ScreenUpdating = False
                TmpSheet = .ActiveWorkbook.Sheets.Add()
            End With
            Try
                ' Renaming to "Groups" can fail, for example when that name already exists. The
                ' failure is ignored and the sheet keeps its default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"

            Catch ex As Exception

            End Try
            ' The QueryTable is bound to the open recordset at A1 of the new sheet. Refresh writes
            ' the rows, after which the recordset and connection can be closed.
            QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            QT.Refresh()
            rs.Close()
            cnString.Close()
            cnString = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Strips "$" from the header row, then A1 is overwritten with "Name".
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                                                                        SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Query = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"

                ' Selects from A2 to the last contiguous cell below it. Copying this puts the
                ' column on the clipboard as newline-separated text.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim clpbrdData As String = Clipboard.GetText
                Try
                    ' Quote characters are removed and the outer whitespace trimmed before
                    ' splitting.
                    clpbrdData = clpbrdData.Replace(Chr(34), "").Trim
                    HttpReplace()
                Catch ex As Exception

                End Try
                Try
                    If clpbrdData = Nothing Then
                        Exit Try
                    End If

                    ' Each name is added once, and duplicates and empty lines are skipped. This
                    ' keeps lst in the same order as Chk_Grpledger. For example, "A", "B", "A"
                    ' yields A, B.
                    For Each prt As String In clpbrdData.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                        If Chk_Grpledger.Items.Contains(prt) Then

                        Else
                            If prt = Nothing Then

                            Else
                                Chk_Grpledger.Items.Add(prt)
                                lst.Add(prt)
                            End If

                        End If


                    Next
                    Try
                        ' MySource receives the same unique names as lst.
                        MySource.AddRange(lst.ToArray())
                    Catch ex As Exception

                    End Try

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' With alerts off, deleting the selected sheet removes the staging sheet without a
                ' confirmation prompt.
                TmpSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()

                EndProgressBar()


            Catch ex As Exception
                ' If this inner block fails, the staging sheet is not deleted.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Unable to load the ledger groups. " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' The Finally also runs on the Exit Sub paths above, so screen updating and alerts are
            ' always restored.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        EndProgressBar()
    End Sub

    ''' <summary>
    ''' With exactly one checked item, Chk_Ledgerwise is cleared; with more than one, it is left
    ''' unchanged.
    ''' </summary>
    Private Sub Chk_Grpledger_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Chk_Grpledger.SelectedIndexChanged
        If Chk_Grpledger.CheckedItems.Count > 1 Then
        ElseIf Chk_Grpledger.CheckedItems.Count = 1 Then
            Chk_Ledgerwise.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' After selecting or unselecting all, Chk_Ledgerwise is cleared unless more than one item
    ''' remains checked.
    ''' </summary>
    Private Sub Chk_GrpSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GrpSelectAll.CheckedChanged
        If Chk_GrpSelectAll.Checked = True Then
            SelectAll(Chk_Grpledger)
            If Chk_Grpledger.CheckedItems.Count > 1 Then
            ElseIf Chk_Grpledger.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            End If

        Else
            UnSelectAll(Chk_Grpledger)
            If Chk_Grpledger.CheckedItems.Count > 1 Then
            ElseIf Chk_Grpledger.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            ElseIf Chk_Grpledger.CheckedItems.Count = 0 Then
                Chk_Ledgerwise.Checked = False
            End If
        End If
    End Sub


    Private Sub Btn_Ext_Par_Clear_Click(sender As Object, e As EventArgs) Handles Btn_Ext_Par_Clear.Click
        Try
            ' Only the check list is emptied; lst and MySource keep their names.
            Chk_Grpledger.Items.Clear()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Handles Click. It switches to the single-ledger view, puts the placeholder entry first, and
    ''' lets LoadValidLedger fill the rest.
    ''' </summary>
    Private Sub Rb_Ledger_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledger.Click
        If Rb_Ledger.Checked = True Then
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
