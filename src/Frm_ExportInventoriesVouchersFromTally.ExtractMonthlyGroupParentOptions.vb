' Event handlers for the export form's monthly filter panel, where radio buttons choose a group,
' parent, name-contains or stock-item filter. Each choice shows its own group box and hides the
' other four, and checked list boxes hold the candidate names. The names are read from Tally over
' ODBC with "Select $Name from StockItem" queries, using the 32-bit or 64-bit DSN that matches the
' process. The parent path opens a modal picker and then reads the shared
' InventoryTrans_Parent_List and Close_LoadingBox. Each query method discards exceptions, and a
' list is cleared only after its fill succeeds, so a failed query leaves the list unchanged.
Imports Newtonsoft
Imports Newtonsoft.Json
Imports System.Data.Odbc
Imports System.Data
Imports System.Data.SqlClient
Imports System.Net.Mime.MediaTypeNames
Imports System.ComponentModel.Container
Imports Microsoft.Win32
Imports System.Runtime
Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compares the chosen text with every checked-list entry by plain string equality, then checks
    ''' and selects each match. Earlier checks are kept, so picking names one after another adds to
    ''' the selection. A Nothing SelectedItem throws here, and the exception is discarded.
    ''' </summary>
    Private Sub Cbo_EM_Group_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_EM_Group.SelectedIndexChanged
        Try
            Dim str As String = Cbo_EM_Group.SelectedItem.ToString

            For i = 0 To Chlb_EM_Groups.Items.Count - 1

                If str <> Chlb_EM_Groups.Items(i).ToString Then Continue For

                Chlb_EM_Groups.SetItemCheckState(i, CheckState.Checked)

                Chlb_EM_Groups.SetSelected(i, True)

            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs for every key, including arrows and Enter, so the list closes as soon as the user types
    ''' into the box.
    ''' </summary>
    Private Sub Cbo_EM_Group_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_EM_Group.KeyDown

        Cbo_EM_Group.DroppedDown = False
    End Sub

    Private Sub Chk_EM_GroupSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_EM_GroupSelectAll.CheckedChanged
        If Chk_EM_GroupSelectAll.Checked = True Then
            SelectAll(Chlb_EM_Groups)
        Else
            UnSelectAll(Chlb_EM_Groups)
        End If
    End Sub

    Private Sub Rb_EM_Parent_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_EM_Parent.CheckedChanged
        If Rb_EM_Parent.Checked = True Then
            Grp_EM_Category.Visible = False
            Grp_EM_Group.Visible = False
            Grp_EM_Parent.Visible = True
            Grp_EM_Containing.Visible = False
            Grp_EM_StockItem.Visible = False
            ' The dialog is modal, so the checks below run only after it closes and read whatever
            ' state it left behind.
            Using FORM As New Frm_InventoryTransaction_Parent
                FORM.ShowDialog()
            End Using
            ' The empty Then branch means that only the value "Close" skips the reload.
            ' EndProgressBar still runs on both paths.
            If Close_LoadingBox = "Close" Then
            Else
                Load_StockItem_UnderParent_EM()
            End If
            EndProgressBar()
        End If
    End Sub

    ''' <summary>
    ''' Joins one "$Parent = '...' Or " term per chosen parent, doubling each single quote in a
    ''' name. For example, parents A and B' give "$Parent = 'A' Or $Parent = 'B''' Or ".
    ''' </summary>
    Private Sub Load_StockItem_UnderParent_EM()
        Dim InvTrans_StockLst As String = Nothing
        Try
            For Stock_Iterator As Integer = 0 To InventoryTrans_Parent_List.Count - 1
                Dim StockItem As String = Nothing
                StockItem = InventoryTrans_Parent_List.Item(Stock_Iterator).ToString
                InvTrans_StockLst += "$Parent = '" + StockItem.Replace("'", "''") + "' Or "
            Next
            ' TrimEnd removes characters, not a substring: trailing spaces, then r's, then O's,
            ' then spaces. Each term ends with a closing quote, so the trimming stops there and
            ' leaves "$Parent = 'A' Or $Parent = 'B'''".
            InvTrans_StockLst = InvTrans_StockLst.TrimEnd(" ")
            InvTrans_StockLst = InvTrans_StockLst.TrimEnd("r")
            InvTrans_StockLst = InvTrans_StockLst.TrimEnd("O")
            InvTrans_StockLst = InvTrans_StockLst.TrimEnd(" ")
        Catch ex As Exception

        End Try
        Try
            Dim InvTrans_Odbconn As New Data.Odbc.OdbcConnection
            Dim InvTrans_dt As New DataTable
            Try
                If IntPtr.Size = 4 Then '32-bit
                    InvTrans_Odbconn = New Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then '64-bit
                    InvTrans_Odbconn = New Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            ' Returns the stock items whose parent equals any chosen name.
            Dim Query_INVTRANS As String = "Select $Name from StockItem Where " + InvTrans_StockLst + ""
            InvTrans_Odbconn.Open()
            ' The Finally block closes the connection even when Fill throws. The exception still
            ' goes to the outer Catch, before the list is touched.
            Try
                Dim InvTrans_Odbcda As New Data.Odbc.OdbcDataAdapter(Query_INVTRANS, InvTrans_Odbconn)
                InvTrans_Odbcda.Fill(InvTrans_dt)
            Finally
                InvTrans_Odbconn.Close()
            End Try
            ' The list is rebuilt from the query rows in the order Tally returns them.
            Chlb_EM_Parent.Items.Clear()
            For Each dr As DataRow In InvTrans_dt.Rows
                Chlb_EM_Parent.Items.Add(dr(0))
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_EM_ParentSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_EM_ParentSelectAll.CheckedChanged
        If Chk_EM_ParentSelectAll.Checked = True Then
            SelectAll(Chlb_EM_Parent)
        Else
            UnSelectAll(Chlb_EM_Parent)
        End If
    End Sub

    Private Sub Rb_EM_Contains_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_EM_Contains.CheckedChanged
        If Rb_EM_Contains.Checked = True Then
            Grp_EM_Category.Visible = False
            Grp_EM_Group.Visible = False
            Grp_EM_Parent.Visible = False
            Grp_EM_Containing.Visible = True
            Grp_EM_StockItem.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Fills the containing list with the stock items whose names contain the typed text. Text with
    ''' only spaces becomes '' after Trim.
    ''' </summary>
    Private Sub Btn_EM_Show_Click(sender As Object, e As EventArgs) Handles Btn_EM_Show.Click
        Try
            Dim CustomerCon_Contain_Odbconn As New Data.Odbc.OdbcConnection
            Dim CustomerCon_Contain_dt As New DataTable
            Try
                If IntPtr.Size = 4 Then '32-bit
                    CustomerCon_Contain_Odbconn = New Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then '64-bit
                    CustomerCon_Contain_Odbconn = New Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            ' The entered text is trimmed, its single quotes are doubled, and it is placed between single quotes.
            Dim Query_CUSTOMERCON_CONTAIN As String = "Select $Name from StockItem Where $Name Contains '" + Replace(Trim(Txt_EM_Contains.Text), "'", "''") + "'"
            CustomerCon_Contain_Odbconn.Open()
            Try
                Dim CustomerCon_Contain_Odbcda As New Data.Odbc.OdbcDataAdapter(Query_CUSTOMERCON_CONTAIN, CustomerCon_Contain_Odbconn)
                CustomerCon_Contain_Odbcda.Fill(CustomerCon_Contain_dt)
            Finally
                CustomerCon_Contain_Odbconn.Close()
            End Try
            Chlb_EM_Containing.Items.Clear()
            For Each dr As DataRow In CustomerCon_Contain_dt.Rows
                Chlb_EM_Containing.Items.Add(dr(0))
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_EM_ContainsSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_EM_ContainsSelectAll.CheckedChanged
        If Chk_EM_ContainsSelectAll.Checked = True Then
            SelectAll(Chlb_EM_Containing)
        Else
            UnSelectAll(Chlb_EM_Containing)
        End If
    End Sub

    Private Sub Rb_em_StockItem_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_EM_StockItem.CheckedChanged
        If Rb_EM_StockItem.Checked = True Then
            Grp_EM_Category.Visible = False
            Grp_EM_Group.Visible = False
            Grp_EM_Parent.Visible = False
            Grp_EM_Containing.Visible = False
            Grp_EM_StockItem.Visible = True
            Inv_LoadStockItem_EM()
        End If
    End Sub

    ''' <summary>
    ''' Loads every stock item into three places: the checked list, the combo box, and the combo's
    ''' autocomplete source.
    ''' </summary>
    Private Sub Inv_LoadStockItem_EM()
        Try
            Dim Godown_Odbconn As New Data.Odbc.OdbcConnection
            Dim Godown_dt As New DataTable
            Try
                If IntPtr.Size = 4 Then '32-bit
                    Godown_Odbconn = New Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then '64-bit
                    Godown_Odbconn = New Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim Query_CostCatType As String = "Select $Name from StockItem"
            Godown_Odbconn.Open()
            Try
                Dim Godown_Odbcda As New Data.Odbc.OdbcDataAdapter(Query_CostCatType, Godown_Odbconn)
                Godown_Odbcda.Fill(Godown_dt)
            Finally
                Godown_Odbconn.Close()
            End Try

            Chlb_EM_StockItem.Items.Clear()
            Cbo_EM_StockItem.Items.Clear()
            ' The placeholder sits at combo index 0 but is not in the checked list, so each combo
            ' index is one higher than the matching checked-list index.
            Cbo_EM_StockItem.Items.Add("--Please select stock item(s)--")
            ' Inv_lst and Inv_MySource are class-level collections that are emptied here. Inv_lst
            ' receives the placeholder first, so autocomplete suggests it too.
            Inv_lst.Clear()
            Inv_MySource.Clear()
            Inv_lst.Add("--Please select stock item(s)--")
            For Each dr As DataRow In Godown_dt.Rows
                Chlb_EM_StockItem.Items.Add(dr(0))
                Cbo_EM_StockItem.Items.Add(dr(0))
                ' Inv_lst and Inv_MySource are cleared above, so each reload holds the
                ' list only once.
                Inv_lst.Add(dr(0))
            Next
            Try
                ' The combo box is switched to suggest-and-append completion from the custom
                ' source.
                Inv_MySource.AddRange(Inv_lst.ToArray)
                Cbo_EM_StockItem.AutoCompleteCustomSource = Inv_MySource
                Cbo_EM_StockItem.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_EM_StockItem.AutoCompleteSource = AutoCompleteSource.CustomSource
                ' Setting index 0 raises SelectedIndexChanged with the placeholder text. That text
                ' matches no checked-list entry, so nothing gets checked.
                Cbo_EM_StockItem.SelectedIndex = 0
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same matching as the group combo: every checked-list entry equal to the chosen text is
    ''' checked and selected, and earlier checks stay.
    ''' </summary>
    Private Sub Cbo_EM_StockItem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_EM_StockItem.SelectedIndexChanged
        Try
            Dim str As String = Cbo_EM_StockItem.SelectedItem.ToString

            For i = 0 To Chlb_EM_StockItem.Items.Count - 1

                If str <> Chlb_EM_StockItem.Items(i).ToString Then Continue For

                Chlb_EM_StockItem.SetItemCheckState(i, CheckState.Checked)

                Chlb_EM_StockItem.SetSelected(i, True)

            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Closes the open dropdown on every key press, just like the group combo.
    ''' </summary>
    Private Sub Cbo_EM_StockItem_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_EM_StockItem.KeyDown
        Cbo_EM_StockItem.DroppedDown = False
    End Sub

    Private Sub Chk_EM_StockItemSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_EM_StockItemSelectAll.CheckedChanged
        If Chk_EM_StockItemSelectAll.Checked = True Then
            SelectAll(Chlb_EM_StockItem)
        Else
            UnSelectAll(Chlb_EM_StockItem)
        End If
    End Sub

End Class
