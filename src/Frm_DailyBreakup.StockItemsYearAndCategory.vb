' Event handlers on the form's inventory filter panel show or hide the custom-year group and the
' category and group filter panels. Picking the category option opens a modal category dialog,
' then loads stock items from Tally over ODBC into a checked list box and a searchable combo box.
' Choosing an item in the combo box ticks the same entry in the checked list. The group option
' runs the same pattern through its own loader and then deletes the sheet named by ActSheetName.
Imports Microsoft.Office.Interop

Partial Public Class Frm_DailyBreakup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the checked radio button acts, so the hide runs once per switch and not again when the
    ''' button is cleared.
    ''' </summary>
    Private Sub Rb_Inv_ActiveFinYr_New_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_Inv_ActiveFinYr_New.CheckedChanged
        If Rb_Inv_ActiveFinYr_New.Checked = True Then
            Grp_CustomYr_New.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' The active financial-year start and end routines run before the custom-year group appears.
    ''' </summary>
    Private Sub Rb_Inv_CustomYr_New_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_Inv_CustomYr_New.CheckedChanged
        If Rb_Inv_CustomYr_New.Checked = True Then
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            Grp_CustomYr_New.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Only the category panel stays visible, so the five filter panels act as one exclusive
    ''' choice.
    ''' </summary>
    Private Sub Rb_Inv_Category_New_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_Inv_Category_New.CheckedChanged
        If Rb_Inv_Category_New.Checked = True Then
            Grp_inv_Category_New.Visible = True
            Grp_Inv_Group_New.Visible = False
            Grp_Inv_Parent_New.Visible = False
            Grp_Inv_Contains_New.Visible = False
            Grp_Inv_StockItem_New.Visible = False
            Dim Frm As New Frm_InventoryTransaction_Category
            Frm.ShowDialog()
            Frm.Dispose()
            ' When Close_LoadingBox holds "Close" after the dialog, loading is skipped, but
            ' EndProgressBar still runs.
            If Close_LoadingBox = "Close" Then
            Else
                Load_StockItem_UnderCategory()
            End If
            EndProgressBar()
        End If
    End Sub
    ''' <summary>
    ''' Builds an OR filter from InventoryTrans_Category_List, queries Tally's StockItem table for
    ''' matching names and fills the checked list, the combo box and its autocomplete source.
    ''' </summary>
    Private Sub Load_StockItem_UnderCategory()
        Dim Filter_Condition As String = Nothing
        Try
            For i As Integer = 0 To InventoryTrans_Category_List.Count - 1
                Dim Inventory_Category_Item As String = Nothing
                Inventory_Category_Item = InventoryTrans_Category_List.Item(i).ToString
                ' Single quotes are doubled so a category such as Men's becomes 'Men''s' inside
                ' the query literal.
                Filter_Condition = Filter_Condition & "$Category = '" & Inventory_Category_Item.Replace("'", "''") & "' Or "
            Next
            ' The four trims strip the trailing " Or ": for categories A and B the text "$Category
            ' = 'A' Or $Category = 'B' Or " loses the space, "r", "O" and space in turn, ending at
            ' the closing quote.
            Filter_Condition = Filter_Condition.TrimEnd(" "c)
            Filter_Condition = Filter_Condition.TrimEnd("r"c)
            Filter_Condition = Filter_Condition.TrimEnd("O"c)
            Filter_Condition = Filter_Condition.TrimEnd(" "c)
        Catch ex As Exception

        End Try
        Try
            Dim Odbc_Connection1 As New Odbc.OdbcConnection
            Dim TallyODBCDataset As New DataTable
            Try
                ' A 4-byte pointer means a 32-bit process and an 8-byte pointer a 64-bit one, and
                ' each uses its own DSN on port 9000.
                If IntPtr.Size = 4 Then
                    Odbc_Connection1 = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Odbc_Connection1 = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Dim dstrQuery As String = "Select $Name from StockItem Where " & Filter_Condition & ""
            Try
                ' The Finally closes the connection even when Fill throws, and the outer Catch
                ' then shows the error message.
                Odbc_Connection1.Open()       'To open ODBC Connection
                Dim TallyODBCCmd As New Odbc.OdbcDataAdapter(dstrQuery, Odbc_Connection1)
                TallyODBCCmd.Fill(TallyODBCDataset)          'To Fill into dataset first
            Finally
                Odbc_Connection1.Close()    'Close the connection
            End Try
            'Code for searchable ComboBox
            Chlb_Inv_Category_New.Items.Clear()
            Cbo_Inv_Category_New.Items.Clear()
            ' Index 0 of the combo box and of Inv_lst_Category is a prompt entry, so the stock
            ' names begin at index 1 there but at index 0 in the checked list.
            Cbo_Inv_Category_New.Items.Add("--Please select stock item(s)--")
            Inv_lst_Category.Clear()
            Inv_lst_Category.Add("--Please select stock item(s)--")
            For Each R As DataRow In TallyODBCDataset.Rows
                Chlb_Inv_Category_New.Items.Add(R(0))
                Cbo_Inv_Category_New.Items.Add(R(0))
                Inv_lst_Category.Add(CStr(R(0)))
            Next
            Try
                Inv_MySource_Category.Clear()
                Inv_MySource_Category.AddRange(Inv_lst_Category.ToArray)
                Cbo_Inv_Category_New.AutoCompleteCustomSource = Inv_MySource_Category
                Cbo_Inv_Category_New.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_Inv_Category_New.AutoCompleteSource = AutoCompleteSource.CustomSource
                ' Selecting index 0 shows the prompt, and it also raises SelectedIndexChanged.
                Cbo_Inv_Category_New.SelectedIndex = 0
            Catch ex As Exception

            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Ticks and highlights every checked-list entry whose text equals the chosen combo item. Any
    ''' error, such as having no selection, is swallowed.
    ''' </summary>
    Private Sub Cbo_Inv_Category_New_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cbo_Inv_Category_New.SelectedIndexChanged
        Try
            Dim Inv_GetItem As String = Cbo_Inv_Category_New.SelectedItem.ToString
            For i As Integer = 0 To Chlb_Inv_Category_New.Items.Count - 1
                If Inv_GetItem = Chlb_Inv_Category_New.Items.Item(i).ToString Then
                    Chlb_Inv_Category_New.SetItemCheckState(i, CheckState.Checked)
                    Chlb_Inv_Category_New.SetSelected(i, True)
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Any key collapses the drop-down, so typed text is completed from the autocomplete source.
    ''' </summary>
    Private Sub Cbo_Inv_Category_New_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Cbo_Inv_Category_New.KeyDown
        Cbo_Inv_Category_New.DroppedDown = False
    End Sub
    ''' <summary>
    ''' The Select All box ticks or clears every entry in the category checked list.
    ''' </summary>
    Private Sub Chk_Inv_CategorySelectAll_New_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_Inv_CategorySelectAll_New.CheckedChanged
        If Chk_Inv_CategorySelectAll_New.Checked = True Then
            SelectAll(Chlb_Inv_Category_New)
        Else
            UnSelectAll(Chlb_Inv_Category_New)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the category handler but shows the group panel and calls the group loader.
    ''' </summary>
    Private Sub Rb_Inv_Group_New_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_Inv_Group_New.CheckedChanged
        If Rb_Inv_Group_New.Checked = True Then
            Grp_inv_Category_New.Visible = False
            Grp_Inv_Group_New.Visible = True
            Grp_Inv_Parent_New.Visible = False
            Grp_Inv_Contains_New.Visible = False
            Grp_Inv_StockItem_New.Visible = False
            Dim Frm As New Frm_InventoryTransaction_Group
            Frm.ShowDialog()
            Frm.Dispose()
            If Close_LoadingBox = "Close" Then
            Else
                Load_StockItem_UnderGroup()
            End If
            Try
                ' With DisplayAlerts off, Excel deletes the sheet without a confirmation prompt,
                ' and any failure is ignored.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Sheets(ActSheetName).Delete()
            Catch ex As Exception
            End Try
            EndProgressBar()
        End If
    End Sub

End Class
