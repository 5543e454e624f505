' Loads the distinct stock group names from an ODBC data source into a checked list box and a
' combo box with autocomplete, once, when the form loads. The user can tick groups directly, tick
' all through the select-all box, or pick a name in the combo box, which ticks its entry. On OK,
' the ticked names replace the contents of InventoryTrans_Group_List. Cancel leaves that list
' alone and sets Close_LoadingBox to "Close", while OK clears it, so the two exits can be told
' apart.
Imports System.Data.Odbc
Imports System.Windows.Forms.AxHost
Imports T_CAAT.GlobalVariable
Public Class Frm_InventoryTransaction_Group
    Dim lst As List(Of String) = New List(Of String)()
    Dim MySource As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Private Sub Frm_InventoryTransaction_Group_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Load_All_Group()
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Close_LoadingBox = "Close"
        Me.Close()
    End Sub

    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        Try
            ' Clearing first means the list holds exactly the current ticks, not those of an
            ' earlier OK as well.
            InventoryTrans_Group_List.Clear()
            For i = 0 To Chk_SelectGroup.CheckedItems.Count - 1
                InventoryTrans_Group_List.Add(Chk_SelectGroup.CheckedItems(i).ToString())
            Next
            Me.Close()
        Catch ex As Exception
            ' The form closes even if copying fails, and the list then keeps only the names added
            ' before the failure.
            Me.Close()
        End Try
        ' This runs after Me.Close returns, so on the OK path Close_LoadingBox ends up cleared
        ' rather than set to "Close".
        Close_LoadingBox = ""
    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked Then
            SelectAll(Chk_SelectGroup)
        Else
            If Chk_SelectAll.Checked = False Then
                UnSelectAll(Chk_SelectGroup)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clears the suggestion buffers first. If the query fails, the outer Try reports the error
    ''' and the lists stay as they were, which is empty on first load.
    ''' </summary>
    Private Sub Load_All_Group()
        lst.Clear()
        MySource.Clear()
        Try
            Dim con As New OdbcConnection
            Dim tb As New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so this picks the
                ' DSN registered for the process's bitness.
                If IntPtr.Size = 4 Then
                    ' This is a 32bit process
                    con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    ' This is a 64bit process

                    con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim str, Body As String
            str = "" : Body = ""
            str = "Select $Name from StockGroup"
            Try
                con.Open()
                Dim da As OdbcDataAdapter = New OdbcDataAdapter(str, con)
                da.Fill(tb)
            Finally
                ' Finally closes the connection even when Open or Fill throws, and the outer Catch
                ' then shows the message.
                con.Close()
            End Try
            Chk_SelectGroup.Items.Clear()
            For Each dr As DataRow In tb.Rows
                ' Duplicate names are skipped, so the checked list, combo box and suggestion list
                ' each get one entry per name, in the same query order.
                If Chk_SelectGroup.Items.Contains(dr.Item(0)) Then
                Else
                    Chk_SelectGroup.Items.Add(dr.Item(0))
                    Cbo_GroupName.Items.Add(dr.Item(0))
                    lst.Add(dr.Item(0))
                End If
            Next
            Try
                ' The autocomplete suggestions are the same distinct names that were added to the
                ' combo box.
                MySource.AddRange(lst.ToArray())
                Cbo_GroupName.AutoCompleteCustomSource = MySource
                Cbo_GroupName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_GroupName.AutoCompleteSource = AutoCompleteSource.CustomSource
            Catch ex As Exception
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub Cbo_GroupName_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_GroupName.KeyDown
        ' Any key press collapses the drop-down, leaving the autocomplete suggestions to show
        ' while typing.
        Cbo_GroupName.DroppedDown = False
    End Sub

    Private Sub Cbo_GroupName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_GroupName.SelectedIndexChanged
        Try
            ' If nothing is selected, SelectedItem is Nothing and the ToString call throws, which
            ' the empty Catch ignores.
            Dim GroupName = Cbo_GroupName.SelectedItem.ToString()
            For i = 0 To Chk_SelectGroup.Items.Count - 1
                If GroupName = Chk_SelectGroup.Items(i).ToString() Then
                    ' This only ever ticks entries and never unticks them, so choosing names one
                    ' after another adds each to the ticked set.
                    Chk_SelectGroup.SetItemCheckState(i, CheckState.Checked)
                    Chk_SelectGroup.SetSelected(i, True)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
End Class
