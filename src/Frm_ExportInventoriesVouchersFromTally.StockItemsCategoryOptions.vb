' Lists Tally stock items for the inventory export form's category filter and lets the user pick
' them. Load_StockItem_UnderCategory turns the shared category list into an ODBC filter and
' queries Tally's StockItem table. It fills the checked list, the combo box and the autocomplete
' source from the same rows. Picking a name in the combo checks the matching entry in the checked
' list. The group option shows its own panel and runs a modal dialog before loading stock items by
' group.
Imports System.Data.Odbc
Imports System.Management
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.Net.Mail
Imports System.ComponentModel
Imports System.Xml.XPath
Imports Mixpanel
Imports WINCER_PF

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    Private Sub Load_StockItem_UnderCategory()
        Dim Cat_Filter As String = Nothing
        Try
            For i As Integer = 0 To GlobalVariable1.InventoryTrans_Category_List.Count - 1
                Dim Category As String = Nothing
                Category = GlobalVariable1.InventoryTrans_Category_List.Item(i).ToString
                ' Single quotes are doubled so a name such as Men's becomes 'Men''s' inside the
                ' filter. Each term ends with " Or ", so two categories A and B give "$Category =
                ' 'A' Or $Category = 'B' Or ".
                Cat_Filter = Cat_Filter + "$Category = '" + Category.Replace("'", "''") + "'" + " Or "
            Next
            ' These four trims strip the final " Or " in order: space, "r", "O", space. With the
            ' example above this leaves "... Or $Category = 'B'". An empty category list leaves
            ' Cat_Filter as Nothing, so TrimEnd throws and the handler below swallows it.
            Cat_Filter = Cat_Filter.TrimEnd(" "c)
            Cat_Filter = Cat_Filter.TrimEnd("r"c)
            Cat_Filter = Cat_Filter.TrimEnd("O"c)
            Cat_Filter = Cat_Filter.TrimEnd(" "c)
        Catch ex As Exception

        End Try
        Try
            Dim objODBCtallyConnection As New OdbcConnection
            Dim objDatasetTallyStockGroup = New System.Data.DataTable
            Try
                ' The DSN follows the process bitness: a 4-byte pointer is a 32-bit process and an
                ' 8-byte pointer is a 64-bit one.
                If IntPtr.Size = 4 Then
                    objODBCtallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    objODBCtallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Dim strQuery As String = "Select $Name from StockItem Where " + Cat_Filter & ""
            objODBCtallyConnection.Open()
            Try
                Dim odbQuery As OdbcDataAdapter = New OdbcDataAdapter(strQuery, objODBCtallyConnection)
                odbQuery.Fill(objDatasetTallyStockGroup)
            Finally
                objODBCtallyConnection.Close()
            End Try
            Chlb_Inv_Category_New.Items.Clear()
            Cbo_Inv_Category_New.Items.Clear()
            ' The placeholder sits at index 0 in both the combo and Inv_lst_Category but is never
            ' added to the checked list.
            Cbo_Inv_Category_New.Items.Add("--Please select stock item(s)--")
            ' Inv_lst_Category and Inv_MySource_Category start afresh on each call, so a reload
            ' holds each name once.
            Inv_lst_Category.Clear()
            Inv_MySource_Category = New AutoCompleteStringCollection()
            Inv_lst_Category.Add("--Please select stock item(s)--")
            For Each dr As DataRow In objDatasetTallyStockGroup.Rows
                Chlb_Inv_Category_New.Items.Add(dr(0))
                Cbo_Inv_Category_New.Items.Add(dr(0))
                Inv_lst_Category.Add(dr(0))
            Next
            Try
                Inv_MySource_Category.AddRange(Inv_lst_Category.ToArray())
                Cbo_Inv_Category_New.AutoCompleteCustomSource = Inv_MySource_Category
                Cbo_Inv_Category_New.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_Inv_Category_New.AutoCompleteSource = AutoCompleteSource.CustomSource
                ' Selecting index 0 raises SelectedIndexChanged. The placeholder matches no
                ' checked-list entry, so nothing gets checked.
                Cbo_Inv_Category_New.SelectedIndex = 0
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Cbo_Inv_Category_New_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_Inv_Category_New.SelectedIndexChanged
        Try
            ' If nothing is selected, ToString on Nothing throws and the handler exits without
            ' changes.
            Dim oItemVoucher As String = Cbo_Inv_Category_New.SelectedItem.ToString
            For mHLb2 As Integer = 0 To Chlb_Inv_Category_New.Items.Count - 1
                ' Every entry whose text matches is checked and selected, so duplicate names are
                ' all marked.
                If (oItemVoucher = Chlb_Inv_Category_New.Items(mHLb2).ToString()) Then
                    Chlb_Inv_Category_New.SetItemCheckState(mHLb2, CheckState.Checked)
                    Chlb_Inv_Category_New.SetSelected(mHLb2, True)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Cbo_Inv_Category_New_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_Inv_Category_New.KeyDown
        Cbo_Inv_Category_New.DroppedDown = False
    End Sub

    Private Sub Chk_Inv_CategorySelectAll_New_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Inv_CategorySelectAll_New.CheckedChanged
        If Chk_Inv_CategorySelectAll_New.Checked Then
            GlobalVariable1.SelectAll(Chlb_Inv_Category_New)
        Else
            GlobalVariable1.UnSelectAll(Chlb_Inv_Category_New)
        End If
    End Sub

    Private Sub Rb_Inv_Group_New_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Inv_Group_New.CheckedChanged
        If (Rb_Inv_Group_New.Checked = True) Then
            Grp_inv_Category_New.Visible = False
            Grp_Inv_Group_New.Visible = True
            Grp_Inv_Parent_New.Visible = False
            Grp_Inv_Contains_New.Visible = False
            Grp_Inv_StockItem_New.Visible = False
            Using frm As New Frm_InventoryTransaction_Group
                frm.ShowDialog()
            End Using
            ' The dialog sets this shared flag to "Close" to skip loading stock items for the
            ' group.
            If GlobalVariable1.Close_LoadingBox = "Close" Then
            Else
                Load_StockItem_UnderGroup()
            End If
            Try
                ' Alerts are turned off so Excel deletes the sheet without a confirmation prompt.
                ' They are turned back on outside the Try, so they are restored even if the delete
                ' fails.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Sheets(ActSheetName).Delete()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()
        End If
    End Sub
End Class
