' Drives the filter panel and OK button of a form that extracts daily break-up transactions for
' chosen stock items. A radio button picks one filter mode and shows only its panel. The parent,
' contains and stock-item modes fill their checked lists by querying StockItem names over ODBC,
' with the data source picked by process bitness. Combo boxes and select-all boxes tick entries in
' those lists. OK validates the dates and the ticks, then puts each ticked name into the shared
' Selected_Item and runs StockItemsWithDailyBreakUps once per name, with host alerts and screen
' updating switched off until the run ends.
Imports System.Data.Odbc
Imports WINCER_PF
Partial Public Class Frm_StockItemWithDailyBreakUps
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compares the combo's text with every list entry and ticks and selects each match; nothing is
    ''' ever unticked, so picks made this way add up. If SelectedItem is Nothing, ToString throws
    ''' and the empty Catch ignores it.
    ''' </summary>
    Private Sub Cbo_Inv_Group_New_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_Inv_Group_New.SelectedIndexChanged
        Try
            Dim i As Integer
            Dim SearchItem As String
            SearchItem = Cbo_Inv_Group_New.SelectedItem.ToString
            For i = 0 To Chlb_Inv_Groups_New.Items.Count - 1
                If SearchItem = Chlb_Inv_Groups_New.Items(i).ToString Then
                    Chlb_Inv_Groups_New.SetItemCheckState(i, CheckState.Checked)
                    Chlb_Inv_Groups_New.SetSelected(i, True)
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Any key press collapses the drop-down list.
    ''' </summary>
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
    ''' Parent mode shows only the parent panel and opens the parent picker modally. When the picker
    ''' returns, Close_LoadingBox equal to "Close" skips the reload; EndProgressBar runs either way.
    ''' </summary>
    Private Sub Rb_Inv_Parent_New_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Inv_Parent_New.CheckedChanged
        If Rb_Inv_Parent_New.Checked = True Then
            Grp_inv_Category_New.Visible = False
            Grp_Inv_Group_New.Visible = False
            Grp_Inv_Parent_New.Visible = True
            Grp_Inv_Contains_New.Visible = False
            Grp_Inv_StockItem_New.Visible = False
            Dim frm As New Frm_InventoryTransaction_Parent
            frm.ShowDialog()
            ' The empty Then branch is deliberate: only a result other than "Close" reloads the
            ' list.
            If Close_LoadingBox = "Close" Then
            Else
                Load_StockItem_UnderParent()
            End If
            EndProgressBar()
        End If
    End Sub
    ''' <summary>
    ''' Builds an OR chain of $Parent equality tests from InventoryTrans_Parent_List and queries
    ''' StockItem names for them. The returned names replace the contents of the parent checked
    ''' list.
    ''' </summary>
    Private Sub Load_StockItem_UnderParent()
        Dim Str_ParentNames As String = Nothing
        Try
            Dim LstVoucher As Integer
            For LstVoucher = 0 To InventoryTrans_Parent_List.Count - 1
                Dim Voucher_Name As String = Nothing
                Voucher_Name = InventoryTrans_Parent_List.Item(LstVoucher).ToString
                ' Apostrophes are doubled so a name keeps its quotes balanced: B's becomes 'B''s'.
                ' Two parents A and B's give "$Parent = 'A' Or $Parent = 'B''s' Or ".
                Str_ParentNames = Str_ParentNames + "$Parent = '" + Voucher_Name.Replace("'", "''") + "' Or "
            Next
            ' These four trims strip the trailing " Or " one character class at a time: "...'B''s'
            ' Or " becomes "...'B''s' Or", then "...' O", then "...' ", then "...'". The closing
            ' quote stops the r and O trims from eating into a name.
            Str_ParentNames = Str_ParentNames.TrimEnd(" ")
            Str_ParentNames = Str_ParentNames.TrimEnd("r")
            Str_ParentNames = Str_ParentNames.TrimEnd("O")
            Str_ParentNames = Str_ParentNames.TrimEnd(" ")
        Catch ex As Exception
        End Try

        Try
            Dim CDB As New OdbcConnection
            Dim DTB As New DataTable
            Try
                ' A 32-bit process uses the 32-bit DSN and a 64-bit process uses the 64-bit one.
                ' Any other size leaves CDB without a connection string, so Open throws and the
                ' outer empty Catch leaves the list as it was.
                If IntPtr.Size = 4 Then
                    CDB = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    CDB = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            ' With no parents the loop never runs and Str_ParentNames stays Nothing. The list is
            ' then emptied and no query is sent.
            If String.IsNullOrEmpty(Str_ParentNames) Then
                Chlb_Inv_Parent_New.Items.Clear()
                Exit Sub
            End If
            Dim SQL As String = "Select $Name from StockItem Where " + Str_ParentNames + ""
            ' Finally closes the connection even when Fill throws. That exception reaches the
            ' outer Catch before the list is cleared, so a failed query keeps the previous
            ' entries.
            CDB.Open()
            Try
                Dim DTA As New OdbcDataAdapter(SQL, CDB)
                DTA.Fill(DTB)
            Finally
                CDB.Close()
            End Try
            Chlb_Inv_Parent_New.Items.Clear()
            For Each R As DataRow In DTB.Rows
                Chlb_Inv_Parent_New.Items.Add(R(0))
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
    ''' Contains mode only switches panels; its list is filled later by the Show button.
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
    ''' Lists stock items whose name contains the trimmed text box value. For example, " ab's "
    ''' becomes "$Name Contains 'ab''s'". The result replaces the contents of the contains checked
    ''' list.
    ''' </summary>
    Private Sub Btn_Inv_Show_New_Click(sender As Object, e As EventArgs) Handles Btn_Inv_Show_New.Click
        Try
            Dim CDB As New OdbcConnection
            Dim DTB As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    CDB = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    CDB = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim SQL As String
            SQL = "Select $Name from StockItem Where $Name Contains '" & Trim(Txt_Inv_Contains_New.Text).Replace("'", "''") & "'"
            ' As in the parent query, a failure here skips the Clear below, so the old results
            ' stay in the list.
            CDB.Open()
            Try
                Dim DTA As New OdbcDataAdapter(SQL, CDB)
                DTA.Fill(DTB)
            Finally
                CDB.Close()
            End Try
            Chlb_Inv_Contains_New.Items.Clear()
            For Each R As DataRow In DTB.Rows
                Chlb_Inv_Contains_New.Items.Add(R(0))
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
    ''' Each time this mode is chosen, every stock item is fetched again.
    ''' </summary>
    Private Sub Rb_Inv_StockItem_New_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Inv_StockItem_New.CheckedChanged
        If Rb_Inv_StockItem_New.Checked = True Then
            Grp_inv_Category_New.Visible = False
            Grp_Inv_Group_New.Visible = False
            Grp_Inv_Parent_New.Visible = False
            Grp_Inv_Contains_New.Visible = False
            Grp_Inv_StockItem_New.Visible = True
            Inv_LoadStockItem()
        End If
    End Sub
    ''' <summary>
    ''' Fills the stock-item checked list, the combo and the combo's autocomplete source from the
    ''' same query. The placeholder sits at index 0 of the combo and of the autocomplete list but
    ''' not in the checked list, so their indexes differ by one. Matching between them is therefore
    ''' done by text.
    ''' </summary>
    Private Sub Inv_LoadStockItem()
        Try
            Dim CDB As New OdbcConnection
            Dim DTB As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    CDB = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    CDB = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim SQL As String
            SQL = "Select $Name from StockItem"
            CDB.Open()
            Try
                Dim DTA As New OdbcDataAdapter(SQL, CDB)
                DTA.Fill(DTB)
            Finally
                CDB.Close()
            End Try
            ' All three targets are cleared before refilling, so choosing the mode again shows no
            ' duplicate names.
            Chlb_inv_StockItem_New.Items.Clear()
            Cbo_Inv_StockItem_New.Items.Clear()
            Cbo_Inv_StockItem_New.Items.Add("--Please select stock item(s)--")
            ' Inv_lst and Inv_MySource are cleared here, so each reload rebuilds the autocomplete
            ' source from one copy of the names.
            Inv_lst.Clear()
            Inv_MySource.Clear()
            Inv_lst.Add("--Please select stock item(s)--")
            For Each R As DataRow In DTB.Rows
                Chlb_inv_StockItem_New.Items.Add(R(0))
                Cbo_Inv_StockItem_New.Items.Add(R(0))
                Inv_lst.Add(CStr(R(0)))
            Next
            Try
                Inv_MySource.AddRange(Inv_lst.ToArray())
                Cbo_Inv_StockItem_New.AutoCompleteCustomSource = Inv_MySource
                Cbo_Inv_StockItem_New.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_Inv_StockItem_New.AutoCompleteSource = AutoCompleteSource.CustomSource
                ' Setting index 0 raises SelectedIndexChanged with the placeholder text. That text
                ' matches no checked-list entry unless a stock item has the same name, so nothing
                ' is ticked.
                Cbo_Inv_StockItem_New.SelectedIndex = 0
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Works like the group combo handler: every checked-list entry whose text equals the chosen
    ''' item is ticked and selected, and earlier ticks stay.
    ''' </summary>
    Private Sub Cbo_Inv_StockItem_New_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_Inv_StockItem_New.SelectedIndexChanged
        Try
            Dim i As Integer
            Dim SearchItem As String
            SearchItem = Cbo_Inv_StockItem_New.SelectedItem.ToString
            For i = 0 To Chlb_inv_StockItem_New.Items.Count - 1
                If SearchItem = Chlb_inv_StockItem_New.Items(i).ToString Then
                    Chlb_inv_StockItem_New.SetItemCheckState(i, CheckState.Checked)
                    Chlb_inv_StockItem_New.SetSelected(i, True)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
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
    ''' <summary>
    ''' Alerts and screen updating are turned off before the Try. Its Finally therefore restores
    ''' them on every path, including validation exits.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Only the date parts are compared, so a start date equal to the end date passes.
            If Dtp_StartDate_Inv_New.Value.Date > Dtp_EndDate_Inv_New.Value.Date Then
                MessageBox.Show("Check the Start and End Period Dates.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' This Exit Sub and the ones below run the Finally but skip Me.Close, so the form
                ' stays open for correction.
                Exit Sub
            End If
            ' Only the list of the active mode must have at least one tick. If no radio button is
            ' checked, validation and extraction are both skipped, and the index sheet step still
            ' runs.
            If Rb_Inv_Category_New.Checked = True Then
                If Chlb_Inv_Category_New.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select atleast one stock item to perform this function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            ElseIf Rb_Inv_Group_New.Checked = True Then
                If Chlb_Inv_Groups_New.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select atleast one stock item to perform this function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            ElseIf Rb_Inv_Parent_New.Checked = True Then
                If Chlb_Inv_Parent_New.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select atleast one stock item to perform this function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            ElseIf Rb_Inv_StockItem_New.Checked = True Then
                If Chlb_inv_StockItem_New.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select atleast one stock item to perform this function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            ElseIf Rb_Inv_Contains_New.Checked = True Then
                If Chlb_Inv_Contains_New.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select atleast one stock item to perform this function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            ' For each ticked entry, Selected_Item is the only value set before the argument-less
            ' call. The progress box is shown before each extraction and ended after it.
            If Rb_Inv_Category_New.Checked = True Then
                For Inv_Stock_List As Integer = 0 To Chlb_Inv_Category_New.CheckedItems.Count - 1
                    Selected_Item = Chlb_Inv_Category_New.CheckedItems.Item(Inv_Stock_List).ToString
                    processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                    StockItemsWithDailyBreakUps()
                    EndProgressBar()
                Next
            ElseIf Rb_Inv_Group_New.Checked = True Then
                For Inv_Stock_List As Integer = 0 To Chlb_Inv_Groups_New.CheckedItems.Count - 1
                    Selected_Item = Chlb_Inv_Groups_New.CheckedItems.Item(Inv_Stock_List).ToString
                    processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                    StockItemsWithDailyBreakUps()
                    EndProgressBar()
                Next
            ElseIf Rb_Inv_Parent_New.Checked = True Then
                For Inv_Stock_List As Integer = 0 To Chlb_Inv_Parent_New.CheckedItems.Count - 1
                    Selected_Item = Chlb_Inv_Parent_New.CheckedItems.Item(Inv_Stock_List).ToString
                    processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                    StockItemsWithDailyBreakUps()
                    EndProgressBar()
                Next
            ElseIf Rb_Inv_StockItem_New.Checked = True Then
                For Inv_Stock_List As Integer = 0 To Chlb_inv_StockItem_New.CheckedItems.Count - 1
                    Selected_Item = Chlb_inv_StockItem_New.CheckedItems.Item(Inv_Stock_List).ToString
                    processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                    StockItemsWithDailyBreakUps()
                    EndProgressBar()
                Next
            ElseIf Rb_Inv_Contains_New.Checked = True Then
                For Inv_Stock_List As Integer = 0 To Chlb_Inv_Contains_New.CheckedItems.Count - 1
                    Selected_Item = Chlb_Inv_Contains_New.CheckedItems.Item(Inv_Stock_List).ToString
                    processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                    StockItemsWithDailyBreakUps()
                    EndProgressBar()
                Next
            End If
            ' The index sheet is built once, after all items, only when its box is ticked. Its
            ' errors are ignored, so the form still closes.
            Try
                If Chk_IndexSheet.Checked = True Then
                    IndexSheet()
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' An extraction error stops the loop, so later items are not processed.
            EndProgressBar()
        Finally
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
        ' The form closes after a full run and after an error. The settings are then restored a
        ' second time, which has no further effect.
        Me.Close()
        EndProgressBar()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
