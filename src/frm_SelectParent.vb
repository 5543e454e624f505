' Lists the accounting groups read over ODBC in a form, lets the user check several of them, and
' hands the checked names back through DB_PriGrp_List. On load, LoadGroup runs a query into a
' temporary Excel sheet, reads the names back through the clipboard, and fills both the checked
' list and the combo box. The combo box also feeds autocomplete, and choosing an entry there
' checks the matching list item. OK rebuilds DB_PriGrp_List from the checked items, while Cancel
' leaves it empty.
Imports Newtonsoft.Json
Imports Mixpanel
Imports System.Runtime.CompilerServices

Public Class frm_SelectParent
    ''' <summary>
    ''' Distinct group names in the order they were read, used to build the autocomplete source.
    ''' </summary>
    Dim lst As New List(Of String)
    Dim MySource As New AutoCompleteStringCollection()
    Private Sub frm_SelectParent_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadGroup()
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        ' Clearing the list means the caller sees no selection after a cancel.
        DB_PriGrp_List.Clear()
        Me.Close()
    End Sub

    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        ' Any failure while copying still closes the form, so DB_PriGrp_List may hold only the
        ' items added before the error.
        Try
            DB_PriGrp_List.Clear()
            For i As Integer = 0 To Chk_SelectParent.CheckedItems.Count - 1 Step 1
                DB_PriGrp_List.Add(Chk_SelectParent.CheckedItems(i).ToString)
            Next

            Me.Close()
        Catch ex As Exception
            Me.Close()
        End Try
    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            SelectAll(Chk_SelectParent)
        ElseIf Chk_SelectAll.Checked = False Then
            UnSelectAll(Chk_SelectParent)
        End If
    End Sub
    ''' <summary>
    ''' Excel screen updating and alerts are switched off for the whole load and switched back on
    ''' before every exit, including the early exits when the connection or query fails.
    ''' </summary>
    Private Sub LoadGroup()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        Chk_SelectParent.Items.Clear()
        lst.Clear()
        MySource.Clear()
        Cbo_Parent.Items.Add("--Please Select Parent Name--")

        Try
            Dim ColName As String = Nothing
            Dim WndTitle As String = Nothing
            Dim ClsName_Str As String = Nothing
            ColName = "$Name as [Name]"
            ClsName_Str = "Groups"
            Dim qTable As Microsoft.Office.Interop.Excel.QueryTable
            Dim cnn As Object = Nothing
            Dim rst As Object = Nothing
            Dim UpdateType As New Integer

            Try
                ' The pointer size picks the DSN that matches the process bitness: 4 bytes selects
                ' the 32-bit DSN and 8 bytes selects the 64-bit one.
                If IntPtr.Size = 4 Then
                    ' 32-bit
                    cnn = CreateObject("ADODB.Connection")
                    cnn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    ' 64-bit
                    cnn = CreateObject("ADODB.Connection")
                    cnn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As System.Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            UpdateType = 1
            Try
                rst = CreateObject("ADODB.Recordset")
                ' 3 is ADO's client-side cursor, and the Open arguments 1 and 3 are a keyset
                ' cursor and optimistic locking; the SQL sent is "Select $Name as [Name] From
                ' Groups".
                rst.CursorLocation = 3
                rst.Open("Select " & ColName & " From  " & ClsName_Str & "", cnn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As System.Exception
                End Try
            Catch ex As System.Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As System.Exception
            End Try

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' The added sheet becomes the active sheet, so the ActiveSheet references below all
            ' point at this temporary sheet.
            Dim TmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' A failed rename, for example when a sheet named Groups already exists, is
                ' ignored and the sheet keeps its default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
            Catch ex As System.Exception
            End Try
            ' The query table writes the recordset to the temporary sheet starting at A1, with the
            ' header in row 1 and one name per row below it.
            qTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rst, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet
            qTable.Refresh()

            cnn.Close()
            cnn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection,
                                          Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                ' Strips the "$" that the header row shows from the column expression, and A1 is
                ' then set to "Name" anyway.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ColName = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Selects from A2 down to the last contiguous filled cell, so a blank name row
                ' ends the range early.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection,
                                          Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()

                Globals.ThisAddIn.Application.Selection.Copy()
                ' The copied range arrives as text with one cell per line; quotes are removed, and
                ' Trim drops the trailing newline.
                Dim DtCpy As String = Clipboard.GetText()
                Try
                    DtCpy = DtCpy.Replace(Chr(34), "").Trim
                    HttpReplace()
                Catch ex As System.Exception
                End Try
                Try
                    If DtCpy = Nothing Then

                    Else

                        Dim lines() As String
                        lines = DtCpy.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                        ' For example, "Capital Account\r\nCurrent Assets\r\nCapital Account" adds
                        ' two entries, because repeated names and empty lines are skipped.
                        For Each line As String In lines
                            If Chk_SelectParent.Items.Contains(line) Then

                            ElseIf line = Nothing Then

                            Else

                                Chk_SelectParent.Items.Add(line)
                                Cbo_Parent.Items.Add(line)
                                lst.Add(line)
                            End If
                        Next
                        Try
                            MySource.AddRange(lst.ToArray)
                            Cbo_Parent.AutoCompleteCustomSource = MySource
                            Cbo_Parent.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                            Cbo_Parent.AutoCompleteSource = AutoCompleteSource.CustomSource
                        Catch ex As System.Exception
                        End Try
                    End If
                    ' Index 0 is the placeholder entry added at the start, so the combo opens with
                    ' no real group chosen.
                    Cbo_Parent.SelectedIndex = 0
                Catch ex As System.Exception
                End Try

                ' Alerts stay off so that deleting the temporary sheet does not ask for
                ' confirmation.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                TmpSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                EndProgressBar()
            Catch ex As System.Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch ex As System.Exception
            EndProgressBar()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub Cbo_Parent_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_Parent.KeyDown
        ' Closes the drop-down list on each key press, leaving the SuggestAppend autocomplete to
        ' offer matches while typing.
        Cbo_Parent.DroppedDown = False
    End Sub

    Private Sub Cbo_Parent_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_Parent.SelectedIndexChanged
        Try
            ' Checks and highlights every list item whose text equals the chosen entry without
            ' clearing other checks, so repeated choices add to the selection.
            Dim GRPName As String = Cbo_Parent.SelectedItem.ToString
            For i As Integer = 0 To Chk_SelectParent.Items.Count - 1
                If GRPName = Chk_SelectParent.Items(i).ToString Then
                    Chk_SelectParent.SetItemCheckState(i, CheckState.Checked)
                    Chk_SelectParent.SetSelected(i, True)
                End If
            Next
        Catch ex As System.Exception

        End Try
    End Sub
End Class
