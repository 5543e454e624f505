' Lets the user pick ledgers whose parent is one of the chosen groups, by querying the Tally ODBC
' source and filling the ledger checklist. Clicking the parent option records the primary-group
' choice in shared settings, opens a modal parent-selection dialog, and then, unless that dialog
' set Close_LoadingBox to "Close", runs LoadValidLedgerGroup against the parents in
' DB_PriGrp_List. That routine builds an ADO query, lands its rows on a temporary worksheet
' through an Excel QueryTable, reads the name column back through the clipboard, and deletes the
' sheet. Excel screen updating and alerts are switched off for the load and restored in the outer
' Finally.
Partial Public Class Frm_SpecificLedgers
    Inherits System.Windows.Forms.Form

    Private Sub Frm_SpecificLedgers_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        QuickTip = "Specific Ledgers"
        ' DB_PriGrp_Status is reset to the string "False" each time the form loads; it is shared
        ' state held as text, not a Boolean.
        DB_PriGrp_Status = "False"

    End Sub

    ''' <summary>
    ''' Wired to Click rather than CheckedChanged, so it runs on each click of the option, and the
    ''' Checked test limits the work to the case where the option ends up selected.
    ''' </summary>
    Private Sub Rb_Parent_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Parent.Click
        If Rb_Parent.Checked Then
            Grp_Grouped.Visible = True
            ' The lists are emptied before the dialog opens, so a cancelled selection leaves no
            ' ledgers from an earlier load.
            Cbo_LoadGroup.Items.Clear()
            Chk_Grpledger.Items.Clear()
            lst.Clear()

            DB_Ledgers_Status = "All"
            ' The primary group name reaches the dialog only when the checkbox is ticked and an
            ' item is selected; otherwise it is cleared to Nothing.
            If Chk_PrimaryGroup.Checked AndAlso Cb_PrimaryGroupList.SelectedItem IsNot Nothing Then

                DB_PriGrp_Name = Cb_PrimaryGroupList.SelectedItem.ToString

            Else

                DB_PriGrp_Name = Nothing
            End If

            Dim Select_LedgerbasedonParent As New Frm_SelectLedgerBasedOnParent
            Select_LedgerbasedonParent.ShowDialog()
            Select_LedgerbasedonParent.Dispose()


            ' The dialog signals cancellation by leaving Close_LoadingBox as "Close", and in that
            ' case no query is run.
            If Close_LoadingBox = "Close" Then
            Else
                LoadValidLedgerGroup()
            End If

            Grp_Equal.Visible = False
            Grp_Containing.Visible = False
            EndProgressBar()

        End If
    End Sub
    Private Sub LoadValidLedgerGroup()


        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False


        Cbo_LedgerName.Items.Clear()
        Chk_Grpledger.Items.Clear()
        Cbo_LoadGroup.Items.Clear()
        lst.Clear()


        MySource.Clear()

        Dim Filter As String = Nothing
        ' Each parent becomes one OR term, with single quotes doubled for the SQL literal; parents
        ' A and B' give "$Parent = 'A' Or  $Parent = 'B''' Or  ".
        For l As Integer = 0 To DB_PriGrp_List.Count - 1 Step 1
            Dim ParentList = DB_PriGrp_List(l).ToString.Replace("'", "''")


            Filter = Filter & "$Parent = '" & ParentList & "'" & " Or  "

        Next


        Dim cn
        Try
            Dim Fields As String = Nothing
            Dim Table As String = Nothing

            Fields = "$Name as [Name]"
            Table = "ListofAllLedgers"


            ' Strips the trailing " Or  " in four steps: spaces, then the r, then the O, then the
            ' space before it, so the example ends at 'B'''. An empty DB_PriGrp_List leaves Filter
            ' as Nothing, so TrimEnd throws and the outer Catch ends the method.
            Filter = Filter.TrimEnd
            Filter = Filter.TrimEnd("r")
            Filter = Filter.TrimEnd("O")
            Filter = Filter.TrimEnd

            Dim rs

            Dim QT As Microsoft.Office.Interop.Excel.QueryTable

            Try
                ' The DSN is chosen by process bitness: a 4-byte pointer selects the 32-bit Tally
                ' DSN, an 8-byte pointer the 64-bit one.
                If (IntPtr.Size = 4) Then 'check the process bit
                    cn = CreateObject("ADODB.Connection")

                    cn.Open("DSN=TallyODBC_9000;")


                ElseIf (IntPtr.Size = 8) Then
                    cn = CreateObject("ADODB.Connection")


                    cn.Open("DSN=TallyODBC64_9000;")

                End If

            Catch ex As Exception

                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Exit Sub from inside the outer Try still runs its Finally, which restores screen
                ' updating and alerts.
                Exit Sub


            End Try



            rs = CreateObject("ADODB.Recordset")
            ' Uses ADO's client-side cursor (3); the recordset is opened keyset (1) with
            ' optimistic locking (3).
            rs.CursorLocation = 3

            Try
                rs.Open("Select " & Fields & " From  " & Table & " Where " & Filter & "", cn, 1, 3)


            Catch ex As Exception

                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub


            End Try


            Try
                HttpReplace()

            Catch ex As Exception

            End Try

            Try
                HttpReplace()

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            ' The rows land on a temporary sheet that is deleted once the names have been read.
            Dim TempSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            ' Renaming fails if a "Groups" sheet already exists; the error is ignored and the
            ' sheet keeps its default name.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"

            Catch ex As Exception

            End Try

            QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New System.Data.DataSet
            ' Refresh is what pulls the recordset rows onto the sheet, so the connection is closed
            ' only after it.
            QT.Refresh()

            cn.Close()

            cn = Nothing

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                ' Removes the "$" from the header cells in row 1, and A1 is then set to "Name"
                ' explicitly.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Fields = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"


                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()

                ' The column from A2 down to the last filled cell is copied so its text can be
                ' read back from the clipboard, one name per line.
                Globals.ThisAddIn.Application.Selection.Copy

                Dim c_byte = Clipboard.GetText
                Try
                    c_byte = c_byte.Replace(Chr(34), "").Trim
                    HttpReplace()


                Catch ex As Exception

                End Try

                Try
                    If c_byte = Nothing Then
                    Else

                        ' Blank lines, such as one after the final line break, fail the Nothing
                        ' test and are skipped, and names already in the checklist are skipped
                        ' too, so each appears once.
                        Dim companyQuery() As String = c_byte.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                        For Each saveQuery As String In companyQuery

                            If Chk_Grpledger.Items.Contains(saveQuery) Then
                            Else

                                If saveQuery = Nothing Then

                                Else
                                    Chk_Grpledger.Items.Add((saveQuery))
                                    lst.Add(saveQuery)

                                End If

                            End If
                        Next
                        Try
                            ' MySource receives the same deduplicated names as the checklist, in
                            ' the same order.
                            MySource.AddRange(lst.ToArray())
                        Catch ex As Exception

                        End Try

                    End If

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' With alerts off, deleting the selected sheet raises no confirmation prompt.
                TempSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()


                EndProgressBar()
            Catch ex As Exception

                EndProgressBar()
                ' On failure the temporary sheet is deleted directly and the Excel settings are
                ' restored before the message is shown.
                TempSheet.Delete()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try


            EndProgressBar()

        Catch ex As Exception

            EndProgressBar()

        Finally
            ' On success cn was already set to Nothing, so this only closes a connection left open
            ' by an earlier failure; State 1 is ADO's open state.
            If cn IsNot Nothing AndAlso cn.State = 1 Then cn.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

        EndProgressBar()

    End Sub

End Class
