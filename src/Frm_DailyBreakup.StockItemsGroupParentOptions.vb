' Handles the inventory filter options of the daily breakup form, which pick stock items by group,
' parent, name substring or the full item list. Radio buttons switch which of five group boxes is
' visible. The parent and stock-item modes fill a checked list at once by querying StockItem names
' over ODBC; the contains mode queries when its Show button is clicked. Each query opens a new
' connection, fills a DataTable and closes the connection in a Finally block before copying the
' first column into a list. Combo selections check the matching list entry, and Select All boxes
' pass their list to the shared SelectAll and UnSelectAll helpers.
Imports System.Data.Odbc

Partial Public Class Frm_DailyBreakup
    Inherits System.Windows.Forms.Form

    Private Sub Cbo_Inv_Group_New_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_Inv_Group_New.SelectedIndexChanged
        Try
            ' If nothing is selected, SelectedItem is Nothing and ToString throws; the empty Catch
            ' then leaves the list unchanged.
            Dim exactString As String = Cbo_Inv_Group_New.SelectedItem.ToString()
            For i = 0 To Chlb_Inv_Groups_New.Items.Count - 1
                ' Matching is by exact string, so every entry equal to the combo text is checked
                ' and selected, not just the first.
                If exactString = Chlb_Inv_Groups_New.Items(i).ToString Then
                    Chlb_Inv_Groups_New.SetItemCheckState(i, CheckState.Checked)
                    Chlb_Inv_Groups_New.SetSelected(i, True)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Cbo_Inv_Group_New_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_Inv_Group_New.KeyDown
        ' Any key press closes the open dropdown, so the list does not stay open while the user
        ' types.
        Cbo_Inv_Group_New.DroppedDown = False
    End Sub

    Private Sub Chk_Inv_GroupSelectAll_New_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Inv_GroupSelectAll_New.CheckedChanged
        If Chk_Inv_GroupSelectAll_New.Checked = True Then
            SelectAll(Chlb_Inv_Groups_New)
        Else
            UnSelectAll(Chlb_Inv_Groups_New)
        End If
    End Sub

    Private Sub Rb_Inv_Parent_New_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Inv_Parent_New.CheckedChanged
        If Rb_Inv_Parent_New.Checked = True Then
            ' Only the parent box is made visible; every radio handler sets all five boxes so that
            ' exactly one is shown.
            Grp_inv_Category_New.Visible = False : Grp_Inv_Group_New.Visible = False : Grp_Inv_Parent_New.Visible = True
            Grp_Inv_Contains_New.Visible = False : Grp_Inv_StockItem_New.Visible = False
            Dim par As New Frm_InventoryTransaction_Parent
            ' The dialog is modal, so Load_StockItem_UnderParent reads InventoryTrans_Parent_List
            ' only after the dialog is closed.
            par.ShowDialog()
            par.Dispose()
            ' Loading is skipped when Close_LoadingBox equals "Close", but EndProgressBar runs in
            ' either case.
            If Close_LoadingBox <> "Close" Then Load_StockItem_UnderParent()
            EndProgressBar()
        End If
    End Sub

    Private Sub Load_StockItem_UnderParent()
        Dim str As String = Nothing
        Try
            ' Builds one OR clause per chosen parent, doubling single quotes. For example, A and
            ' B's give "$Parent = 'A' Or $Parent = 'B''s' Or ".
            For i = 0 To InventoryTrans_Parent_List.Count - 1
                Dim exactString As String = Nothing
                exactString = InventoryTrans_Parent_List.Item(i).ToString()
                str = str & "$Parent = '" & exactString.Replace("'", "''") & "' Or "
            Next
            ' These four trims strip the trailing " Or " one character class at a time, leaving
            ' "$Parent = 'A' Or $Parent = 'B''s'". The order matters, because each TrimEnd only
            ' removes the characters now at the end.
            str = str.TrimEnd(" ")
            str = str.TrimEnd("r")
            str = str.TrimEnd("O")
            str = str.TrimEnd(" ")
        Catch ex As Exception
        End Try
        Try
            Dim conn As New OdbcConnection()
            Dim custDA As OdbcDataAdapter
            Dim custDs As DataTable = New DataTable()
            Try
                ' Pointer size selects the 32-bit or 64-bit DSN, so the DSN matches the bitness of
                ' the running process.
                If IntPtr.Size = 4 Then
                    conn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    conn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            ' str is placed straight after Where, so the query returns only items whose parent is
            ' one of the chosen names.
            Dim strquery As String = "Select $Name from StockItem Where " & str & ""
            conn.Open()
            Try
                custDA = New OdbcDataAdapter(strquery, conn)
                custDA.Fill(custDs)
            Finally
                ' Close runs in Finally, so the connection is released even when Fill throws; the
                ' outer Catch then shows the message.
                conn.Close()
            End Try
            ' The list is cleared only after a successful fetch, so a failed query leaves the
            ' earlier entries in place.
            Chlb_Inv_Parent_New.Items.Clear()
            For Each rw As DataRow In custDs.Rows
                Chlb_Inv_Parent_New.Items.Add(rw(0))
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub Chk_Inv_ParentSelectAll_New_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Inv_ParentSelectAll_New.CheckedChanged
        If Chk_Inv_ParentSelectAll_New.Checked = True Then
            SelectAll(Chlb_Inv_Parent_New)
        Else
            UnSelectAll(Chlb_Inv_Parent_New)
        End If
    End Sub

    Private Sub Rb_Inv_Contains_New_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Inv_Contains_New.CheckedChanged
        If Rb_Inv_Contains_New.Checked = True Then
            Grp_inv_Category_New.Visible = False : Grp_Inv_Group_New.Visible = False : Grp_Inv_Parent_New.Visible = False
            Grp_Inv_Contains_New.Visible = True : Grp_Inv_StockItem_New.Visible = False
        End If
    End Sub

    Private Sub Btn_Inv_Show_New_Click(sender As Object, e As EventArgs) Handles Btn_Inv_Show_New.Click
        Try
            Dim conn As New OdbcConnection()
            Dim custDA As OdbcDataAdapter
            Dim custDs As DataTable = New DataTable()
            Try
                If IntPtr.Size = 4 Then
                    conn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    conn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            ' The typed text is trimmed and its quotes doubled before being placed inside the
            ' Contains literal.
            Dim strquery As String = "Select $Name from StockItem Where $Name Contains '" & Trim(Txt_Inv_Contains_New.Text).Replace("'", "''") & "'"
            conn.Open()
            Try
                custDA = New OdbcDataAdapter(strquery, conn)
                custDA.Fill(custDs)
            Finally
                conn.Close()
            End Try

            ' Each click replaces the list with the current matches instead of adding to them.
            Chlb_Inv_Contains_New.Items.Clear()

            For Each rw As DataRow In custDs.Rows
                Chlb_Inv_Contains_New.Items.Add(rw(0))

            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub Chk_Inv_ContainsSelectAll_New_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Inv_ContainsSelectAll_New.CheckedChanged
        If Chk_Inv_ContainsSelectAll_New.Checked = True Then
            SelectAll(Chlb_Inv_Contains_New)
        Else
            UnSelectAll(Chlb_Inv_Contains_New)
        End If
    End Sub

    Private Sub Rb_Inv_StockItem_New_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Inv_StockItem_New.CheckedChanged
        If Rb_Inv_StockItem_New.Checked = True Then
            Grp_inv_Category_New.Visible = False : Grp_Inv_Group_New.Visible = False : Grp_Inv_Parent_New.Visible = False
            Grp_Inv_Contains_New.Visible = False : Grp_Inv_StockItem_New.Visible = True
            ' Choosing this mode reloads the full item list every time the radio button becomes
            ' checked.
            Inv_LoadStockItem()
        End If
    End Sub
    Private Sub Inv_LoadStockItem()
        Try
            Dim conn As New OdbcConnection()
            Dim custDA As OdbcDataAdapter
            Dim custDs As DataTable = New DataTable()
            Try
                If IntPtr.Size = 4 Then
                    conn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    conn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            ' No Where clause is used, so every stock item name is fetched.
            Dim strquery As String = "Select $Name from StockItem"
            conn.Open()
            Try
                custDA = New OdbcDataAdapter(strquery, conn)
                custDA.Fill(custDs)
            Finally
                conn.Close()
            End Try
            ' The checked list, the combo and Inv_lst are cleared together so the three
            ' collections stay in step.
            Chlb_inv_StockItem_New.Items.Clear() : Cbo_Inv_StockItem_New.Items.Clear() : Inv_lst.Clear()
            ' The placeholder is added to the combo and Inv_lst but not to the checked list, so
            ' the combo has one more entry than the checked list.
            Cbo_Inv_StockItem_New.Items.Add("--Please select stock item(s)--") : Inv_lst.Add("--Please select stock item(s)--")
            For Each rw As DataRow In custDs.Rows
                Chlb_inv_StockItem_New.Items.Add(rw(0)) : Cbo_Inv_StockItem_New.Items.Add(rw(0)) : Inv_lst.Add(rw(0))
            Next
            Try
                Inv_MySource.Clear()
                ' The autocomplete source is rebuilt from Inv_lst, so the placeholder is also
                ' offered as a suggestion.
                Inv_MySource.AddRange(Inv_lst.ToArray)
                Cbo_Inv_StockItem_New.AutoCompleteCustomSource = Inv_MySource
                Cbo_Inv_StockItem_New.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_Inv_StockItem_New.AutoCompleteSource = AutoCompleteSource.CustomSource
                ' Setting index 0 raises SelectedIndexChanged with the placeholder, which matches
                ' no checked-list entry, so nothing gets checked.
                Cbo_Inv_StockItem_New.SelectedIndex = 0
            Catch ex As Exception

            End Try

        Catch ex As Exception
        End Try
    End Sub

    Private Sub Cbo_Inv_StockItem_New_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_Inv_StockItem_New.SelectedIndexChanged
        Try
            ' Same matching rule as the group combo: each checked-list entry that equals the
            ' chosen name is checked and selected.
            Dim exactString As String = Cbo_Inv_StockItem_New.SelectedItem.ToString()
            For i = 0 To Chlb_inv_StockItem_New.Items.Count - 1
                If exactString = Chlb_inv_StockItem_New.Items(i).ToString Then
                    Chlb_inv_StockItem_New.SetItemCheckState(i, CheckState.Checked)
                    Chlb_inv_StockItem_New.SetSelected(i, True)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Cbo_Inv_StockItem_New_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_Inv_StockItem_New.KeyDown
        ' Closes the dropdown on any key, so typed input is completed from the custom source
        ' instead of the open list.
        Cbo_Inv_StockItem_New.DroppedDown = False
    End Sub

    Private Sub Chk_Inv_StockItemSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Inv_StockItemSelectAll_New.CheckedChanged
        ' Unticking the box calls UnSelectAll on the whole list, which also clears entries that
        ' were checked one by one.
        If Chk_Inv_StockItemSelectAll_New.Checked = True Then
            SelectAll(Chlb_inv_StockItem_New)
        Else
            UnSelectAll(Chlb_inv_StockItem_New)
        End If
    End Sub

End Class
