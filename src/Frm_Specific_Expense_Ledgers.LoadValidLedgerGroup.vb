' Lists the ledgers of the selected parent groups so the user can pick among them on this form.
' The Parent radio button opens a selection dialog, then LoadValidLedgerGroup builds a query from
' the shared DB_PriGrp_List and runs it over an ODBC connection. The rows are written to a
' temporary worksheet in the active workbook, copied out through the clipboard, and then the sheet
' is deleted. The names end up de-duplicated in Chk_Grpledger, Cbo_LoadGroup, lst and the combo
' box's autocomplete source MySource. GlobalVariable1 holds the state shared with the dialog, such
' as the group list, the primary group name and the close flag.
Imports Microsoft.Office.Interop


Partial Public Class Frm_Specific_Expense_Ledgers
    Inherits System.Windows.Forms.Form

    Private Sub Frm_Specific_Expense_Ledgers_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Starts every opening of the form with the primary-group status reset and the quick tip
        ' set for this screen.
        GlobalVariable1.DB_PriGrp_Status = "False"
        GlobalVariable1.QuickTip = "Specific Expense Ledgers"
    End Sub

    ''' <summary>
    ''' Runs on Click, not on CheckedChanged, so it fires each time the button is pressed, even when
    ''' it is already checked.
    ''' </summary>
    Private Sub Rb_Parent_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Parent.Click
        If Rb_Parent.Checked = True Then
            Grp_Grouped.Visible = True
            ' The earlier results are cleared before the dialog opens, so a cancelled selection
            ' leaves the lists empty.
            Cbo_LoadGroup.Items.Clear()
            Chk_Grpledger.Items.Clear()
            lst.Clear()

            GlobalVariable1.DB_Ledgers_Status = "Expense"

            ' The primary group from the drop-down is used only while its check box is ticked and
            ' a group is selected; otherwise the shared name is reset to Nothing.
            If Chk_PrimaryGroup.Checked = True AndAlso Cb_PrimaryGroupList.SelectedItem IsNot Nothing Then
                GlobalVariable1.DB_PriGrp_Name = Cb_PrimaryGroupList.SelectedItem.ToString
            Else
                GlobalVariable1.DB_PriGrp_Name = Nothing
            End If
            Dim frm As New Frm_SelectLedgerBasedOnParent
            frm.ShowDialog()
            frm.Dispose()
            ' When the dialog leaves Close_LoadingBox set to "Close", loading is skipped; in both
            ' cases the Equal and Containing groups are hidden.
            If GlobalVariable1.Close_LoadingBox = "Close" Then
            Else
                LoadValidLedgerGroup()
            End If
            Grp_Equal.Visible = False
            Grp_Containing.Visible = False

            GlobalVariable1.EndProgressBar()
        End If

    End Sub
    ''' <summary>
    ''' Queries the ledgers whose parent is any group in DB_PriGrp_List and fills the form's lists
    ''' with their names. Excel screen updating and alerts are switched off while it runs and are
    ''' switched back on in the Finally block.
    ''' </summary>
    Private Sub LoadValidLedgerGroup()
        GlobalVariable1.STartProgressBar()

        With Globals.ThisAddIn.Application
            .ScreenUpdating = False
            .DisplayAlerts = False
        End With

        Cbo_LedgerName.Items.Clear()
        Chk_Grpledger.Items.Clear()

        Cbo_LoadGroup.Items.Clear()
        lst.Clear()
        MySource.Clear()

        Dim lstr As String = Nothing
        ' Builds one OR clause, with each name's single quotes doubled for SQL. For example,
        ' groups A and B'C give "$Parent = 'A' Or $Parent = 'B''C' Or ".
        For i As Integer = 0 To GlobalVariable1.DB_PriGrp_List.Count - 1
            Dim TmpStrLst As String = Nothing
            TmpStrLst = GlobalVariable1.DB_PriGrp_List.Item(i).ToString

            lstr &= "$Parent = '" & TmpStrLst.Replace("'", "''") & "' Or "
        Next
        Dim odbcConn, rs As Object
        Try

            Dim fields, table As String
            fields = "$Name as [Name]"
            table = "ListofAllLedgers"
            ' Together these four trims remove the trailing " Or ". With an empty group list lstr
            ' stays Nothing, the call throws, and the outer Catch ends the progress bar.
            lstr = lstr.TrimEnd(" ")
            lstr = lstr.TrimEnd("r")
            lstr = lstr.TrimEnd("O")
            lstr = lstr.TrimEnd(" ")

            Dim qt As Excel.QueryTable
            Try
                ' A 4-byte IntPtr means a 32-bit process and an 8-byte one a 64-bit process, and
                ' each picks its own DSN.
                If IntPtr.Size = 4 Then
                    odbcConn = CreateObject("ADODB.Connection")
                    odbcConn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    odbcConn = CreateObject("ADODB.Connection")
                    odbcConn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try

            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient. In the Open call, 1 is adOpenKeyset and 3 is adLockOptimistic.
                rs.CursorLocation = 3
                rs.Open("Select " & fields & " From  " & table & " Where " & lstr & "", odbcConn, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.DisplayAlerts = False
            With Globals.ThisAddIn.Application
                .ScreenUpdating = False
            End With
            ' Sheets.Add makes the new sheet active, which is why ActiveSheet.index in the
            ' QueryTable call refers to it.
            Dim GrpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' Renaming fails if the workbook already has a "Groups" sheet, and the sheet then
                ' keeps its default name.
                Globals.ThisAddIn.Application.ActiveSheet.name = "Groups"
            Catch ex As Exception
            End Try
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            GlobalVariable1.cDs = New DataSet
            ' Refresh writes the recordset to A1 of the temporary sheet. The connection is then
            ' set to Nothing, so Finally does not close it again.
            qt.Refresh()
            odbcConn.Close()
            odbcConn = Nothing
            Try
                With Globals.ThisAddIn.Application
                    .DisplayAlerts = False
                End With

                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Strips "$" from the header row, which is then overwritten with "Name" anyway.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                                       SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                       ReplaceFormat:=False)
                fields = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                ' The copied column A2 downward comes back as text with one name per line. The
                ' quotes and the surrounding whitespace, including the final newline, are removed
                ' before splitting.
                Dim PASTE As String = Clipboard.GetText
                Try
                    PASTE = PASTE.Replace(Chr(34), "").Trim
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
                Try
                    If PASTE = Nothing Then
                    Else
                        Dim inpval() As String
                        inpval = PASTE.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                        Dim str As String
                        For Each str In inpval
                            ' Each name is added to each of the three collections only once, even
                            ' if the query returns duplicates.
                            If Chk_Grpledger.Items.Contains(If(str Is Nothing, "", str)) Then
                            Else
                                Chk_Grpledger.Items.Add(str)
                            End If
                            If Cbo_LoadGroup.Items.Contains(If(str Is Nothing, "", str)) Then

                            Else
                                Cbo_LoadGroup.Items.Add(str)
                            End If


                            If lst.Contains(str) Then

                            Else
                                lst.Add(str)
                            End If
                        Next
                        Try

                            ' MySource was cleared at the start, so the autocomplete list holds
                            ' only this load's names.
                            MySource.AddRange(lst.ToArray)

                            Cbo_LoadGroup.AutoCompleteCustomSource = MySource
                            Cbo_LoadGroup.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                            Cbo_LoadGroup.AutoCompleteSource = AutoCompleteSource.CustomSource

                        Catch ex As Exception
                        End Try
                    End If

                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The sheet added above is deleted through its reference.
                GrpSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()

                GlobalVariable1.EndProgressBar()
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        Finally
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' State 0 is adStateClosed, so only open objects are closed.
            If rs IsNot Nothing AndAlso rs.State <> 0 Then rs.Close()
            If odbcConn IsNot Nothing AndAlso odbcConn.State <> 0 Then odbcConn.Close()
        End Try
        GlobalVariable1.EndProgressBar()
    End Sub


End Class
