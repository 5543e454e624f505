' Lets the user pick inventory items for export by one of several criteria: by group, by parent,
' by name fragment, or from the full stock item list. Each radio button shows only its own group
' box. The parent and full-list modes then query the ODBC data source and fill a checked list with
' stock item names. The name-fragment mode waits for the Show button. The parent mode reads
' InventoryTrans_Parent_List and Close_LoadingBox once the parent dialog closes.
Imports System.Data.Odbc
Imports WINCER_TAB
Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks and selects every checked-list entry whose text equals the chosen combo text, so
    ''' duplicates are all matched. If nothing is selected, ToString on Nothing throws and the empty
    ''' Catch leaves the list unchanged.
    ''' </summary>
    Private Sub Cbo_Inv_Group_New_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_Inv_Group_New.SelectedIndexChanged
        Try
            Dim str As String = Cbo_Inv_Group_New.SelectedItem.ToString
            For i As Integer = 0 To Chlb_Inv_Groups_New.Items.Count - 1
                If str = Chlb_Inv_Groups_New.Items(i).ToString Then
                    Chlb_Inv_Groups_New.SetItemCheckState(i, CheckState.Checked)
                    Chlb_Inv_Groups_New.SetSelected(i, True)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Cbo_Inv_Group_New_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_Inv_Group_New.KeyDown
        Cbo_Inv_Group_New.DroppedDown = False
    End Sub

    Private Sub Chk_Inv_GroupSelectAll_New_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Inv_GroupSelectAll_New.CheckedChanged
        If Chk_Inv_GroupSelectAll_New.Checked = True Then
            SelectAll(Chlb_Inv_Groups_New)
        Else
            UnSelectAll(Chlb_Inv_Groups_New)
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged also fires when this radio button is cleared, so the handler only acts on the
    ''' True side. The visibility flags leave only the parent box shown.
    ''' </summary>
    Private Sub Rb_Inv_Parent_New_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Inv_Parent_New.CheckedChanged
        If Rb_Inv_Parent_New.Checked = True Then
            Grp_inv_Category_New.Visible = False
            Grp_Inv_Group_New.Visible = False
            Grp_Inv_Parent_New.Visible = True
            Grp_Inv_Contains_New.Visible = False
            Grp_Inv_StockItem_New.Visible = False
            ' The modal dialog blocks until it is closed, and the Using block disposes it before
            ' Close_LoadingBox and the parent list are read.
            Using obj As New Frm_InventoryTransaction_Parent
                obj.ShowDialog()
            End Using
            ' Loading is skipped when Close_LoadingBox equals "Close". EndProgressBar runs in both
            ' cases.
            If Close_LoadingBox = "Close" Then
            Else
                Load_StockItem_UnderParent()
            End If
            EndProgressBar()
        End If
    End Sub

    ''' <summary>
    ''' Builds one filter matching any chosen parent and queries the stock item names under them. It
    ''' then replaces the parent checked list with the results.
    ''' </summary>
    Private Sub Load_StockItem_UnderParent()
        Dim str As String = Nothing
        Try
            For i As Integer = 0 To InventoryTrans_Parent_List.Count - 1
                Dim txt As String = Nothing
                ' Single quotes are doubled so each name stays inside its quoted literal, e.g.
                ' O'Neil becomes O''Neil.
                txt = InventoryTrans_Parent_List(i).ToString.Replace("'", "''")
                str = str + "$Parent = '" + txt + "' " + "Or "

            Next
            ' The four trims strip the last " Or ". For example, "$Parent = 'A' Or $Parent = 'B'
            ' Or " loses the space, then "r", then "O", then the space, leaving "$Parent = 'A' Or
            ' $Parent = 'B'". The closing quote stops the trims from removing more.
            str = str.TrimEnd(" ")
            str = str.TrimEnd("r")
            str = str.TrimEnd("O")
            str = str.TrimEnd(" ")
        Catch ex As Exception

        End Try
        Try
            Dim cn As New OdbcConnection
            Dim dt As New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each value picks
                ' its matching data source name.
                If IntPtr.Size = 4 Then
                    'Stuff that only works in 32-bit.
                    cn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    'Stuff that only works in 64-bit.
                    cn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Dim stritem As String = "Select $Name from StockItem Where " + str + ""
            ' Open sits outside the inner Try, so an open failure goes to the outer Catch and the
            ' list keeps its old entries. Once the connection is open, Finally closes it even if
            ' Fill fails.
            cn.Open()
            Try
                Dim da As New OdbcDataAdapter(stritem, cn)
                da.Fill(dt)
            Finally
                cn.Close()
            End Try
            ' Each row's first column, the name, becomes one entry.
            Chlb_Inv_Parent_New.Items.Clear()
            For Each dr As DataRow In dt.Rows
                Chlb_Inv_Parent_New.Items.Add(dr.Item(0))
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_Inv_ParentSelectAll_New_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Inv_ParentSelectAll_New.CheckedChanged
        If Chk_Inv_ParentSelectAll_New.Checked = True Then
            SelectAll(Chlb_Inv_Parent_New)
        Else
            UnSelectAll(Chlb_Inv_Parent_New)
        End If
    End Sub

    ''' <summary>
    ''' Only switches the visible box. The contains list keeps its previous results until Show is
    ''' clicked.
    ''' </summary>
    Private Sub Rb_Inv_Contains_New_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Inv_Contains_New.CheckedChanged
        If Rb_Inv_Contains_New.Checked = True Then
            Grp_inv_Category_New.Visible = False
            Grp_Inv_Group_New.Visible = False
            Grp_Inv_Parent_New.Visible = False
            Grp_Inv_Contains_New.Visible = True
            Grp_Inv_StockItem_New.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Queries names containing the trimmed text box value, with quotes doubled, and refills the
    ''' contains list.
    ''' </summary>
    Private Sub Btn_Inv_Show_New_Click(sender As Object, e As EventArgs) Handles Btn_Inv_Show_New.Click
        Try
            Dim cn As New OdbcConnection
            Dim dt As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    'Stuff that only works in 32-bit.
                    cn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    'Stuff that only works in 64-bit.
                    cn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Dim str As String = "Select $Name from StockItem Where $Name Contains '" + Trim(Txt_Inv_Contains_New.Text).Replace("'", "''") + "'"
            cn.Open()
            Try
                Dim da As New OdbcDataAdapter(str, cn)
                da.Fill(dt)
            Finally
                cn.Close()
            End Try
            Chlb_Inv_Contains_New.Items.Clear()
            For Each dr As DataRow In dt.Rows
                Chlb_Inv_Contains_New.Items.Add(dr.Item(0))
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_Inv_ContainsSelectAll_New_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Inv_ContainsSelectAll_New.CheckedChanged
        If Chk_Inv_ContainsSelectAll_New.Checked = True Then
            SelectAll(Chlb_Inv_Contains_New)
        Else
            UnSelectAll(Chlb_Inv_Contains_New)
        End If
    End Sub

    ''' <summary>
    ''' Choosing this mode reloads all stock items each time it is checked.
    ''' </summary>
    Private Sub Rb_Inv_StockItem_New_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Inv_StockItem_New.CheckedChanged
        If Rb_Inv_StockItem_New.Checked = True Then
            '**********************load item
            Grp_inv_Category_New.Visible = False
            Grp_Inv_Group_New.Visible = False
            Grp_Inv_Parent_New.Visible = False
            Grp_Inv_Contains_New.Visible = False
            Grp_Inv_StockItem_New.Visible = True
            Inv_LoadStockItem()
        End If
    End Sub

    ''' <summary>
    ''' Loads every stock item name into the checked list, the combo box and Inv_lst. Inv_lst then
    ''' becomes the combo's autocomplete source.
    ''' </summary>
    Private Sub Inv_LoadStockItem()
        Try
            Dim cn As New OdbcConnection
            Dim dt As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    'Stuff that only works in 32-bit.
                    cn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    'Stuff that only works in 64-bit.
                    cn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Dim str As String = "Select $Name from StockItem"
            cn.Open()
            Try
                Dim da As New OdbcDataAdapter(str, cn)
                da.Fill(dt)
            Finally
                cn.Close()
            End Try
            Chlb_inv_StockItem_New.Items.Clear()
            Cbo_Inv_StockItem_New.Items.Clear()
            ' The placeholder sits at index 0 of both the combo and Inv_lst, so index 0 never
            ' refers to a stock item.
            Cbo_Inv_StockItem_New.Items.Add("--Please select stock item(s)--")
            ' Inv_lst and Inv_MySource must exist before this runs. Both are cleared here, so
            ' each call replaces their entries.
            Inv_lst.Clear()
            Inv_lst.Add("--Please select stock item(s)--")
            For Each dr As DataRow In dt.Rows
                Chlb_inv_StockItem_New.Items.Add(dr.Item(0))
                Cbo_Inv_StockItem_New.Items.Add(dr.Item(0))
                Inv_lst.Add(dr.Item(0))
            Next
            Try
                Inv_MySource.Clear()
                Inv_MySource.AddRange(Inv_lst.ToArray)
                Cbo_Inv_StockItem_New.AutoCompleteCustomSource = Inv_MySource
                Cbo_Inv_StockItem_New.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_Inv_StockItem_New.AutoCompleteSource = AutoCompleteSource.CustomSource
                ' Selecting index 0 raises SelectedIndexChanged with the placeholder. The
                ' placeholder equals no checked-list entry, so nothing gets checked.
                Cbo_Inv_StockItem_New.SelectedIndex = 0
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Works like the group combo: every checked-list entry equal to the chosen name is checked and
    ''' selected.
    ''' </summary>
    Private Sub Cbo_Inv_StockItem_New_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_Inv_StockItem_New.SelectedIndexChanged
        Try
            Dim str As String = Cbo_Inv_StockItem_New.SelectedItem.ToString
            For i As Integer = 0 To Chlb_inv_StockItem_New.Items.Count - 1
                If str = Chlb_inv_StockItem_New.Items(i).ToString Then
                    Chlb_inv_StockItem_New.SetItemCheckState(i, CheckState.Checked)
                    Chlb_inv_StockItem_New.SetSelected(i, True)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Keeps the list closed while the user types, so the SuggestAppend autocomplete drives
    ''' completion.
    ''' </summary>
    Private Sub Cbo_Inv_StockItem_New_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_Inv_StockItem_New.KeyDown
        Cbo_Inv_StockItem_New.DroppedDown = False
    End Sub

    Private Sub Chk_Inv_StockItemSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Inv_StockItemSelectAll_New.CheckedChanged
        If Chk_Inv_StockItemSelectAll_New.Checked = True Then
            SelectAll(Chlb_inv_StockItem_New)
        Else
            UnSelectAll(Chlb_inv_StockItem_New)
        End If
    End Sub

End Class
