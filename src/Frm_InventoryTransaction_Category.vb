' Lets the user pick stock item categories read from Tally over ODBC. Load queries each
' StockItem's category, skips nulls and duplicates, and fills the checked list, the combo box and
' its autocomplete source. Picking a name in the combo ticks the matching entry. OK copies the
' ticked names into GlobalVariable1.InventoryTrans_Category_List. OK and Cancel also set the
' shared Close_LoadingBox flag differently: empty after OK, "Close" on Cancel.
Imports System.Data.Odbc
Public Class Frm_InventoryTransaction_Category
    ''' <summary>
    ''' These hold the distinct category names for autocomplete and are cleared on each load.
    ''' </summary>
    Dim lst As New List(Of String)
    Dim MySource As New AutoCompleteStringCollection

    Private Sub Frm_InventoryTransaction_Category_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Load_All_Category()
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Close_LoadingBox = "Close"
        Me.Close()
    End Sub

    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        Try
            ' The shared list is replaced, not appended to, in the order the items were ticked.
            GlobalVariable1.InventoryTrans_Category_List.Clear()
            For i As Integer = 0 To Chk_SelectCategory.CheckedItems.Count - 1
                GlobalVariable1.InventoryTrans_Category_List.Add(Chk_SelectCategory.CheckedItems(i).ToString)
            Next
            Me.Close()
        Catch ex As Exception
            Me.Close()
        End Try
        ' This assignment runs after Me.Close() returns, so it still takes effect on OK.
        Close_LoadingBox = ""
    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            GlobalVariable1.SelectAll(Chk_SelectCategory)
        ElseIf Chk_SelectAll.Checked = False Then
            GlobalVariable1.UnSelectAll(Chk_SelectCategory)
        End If
    End Sub

    Private Sub Load_All_Category()
        lst.Clear()
        MySource.Clear()
        Try
            Dim MyConnection As New OdbcConnection  'ODBC Connection
            Dim Dset As New DataTable       'DataSet Container
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each uses its
                ' own DSN.
                If IntPtr.Size = 4 Then
                    MyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}") 'For 32 Bit System
                ElseIf IntPtr.Size = 8 Then
                    MyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Dim Str As String = ""
            Str = "Select $Category From StockItem"
            ' If no connection string was set or the query fails, the outer Try reports the error
            ' and the dialog shows no categories.
            Try
                MyConnection.Open()
                Dim Oda As New OdbcDataAdapter(Str, MyConnection)    'Provides the connection between DataSet and Data Source .
                Oda.Fill(Dset)
            Finally
                ' The connection is closed even if Fill throws; the exception then reaches the
                ' outer Catch.
                MyConnection.Close()
            End Try
            Chk_SelectCategory.Items.Clear()
            For Each r As DataRow In Dset.Rows
                If IsDBNull(r(0)) Then Continue For
                ' Items.Contains removes duplicates, so each name appears once in the list, the
                ' combo and lst.
                If Chk_SelectCategory.Items.Contains(r(0)) = True Then
                Else
                    Chk_SelectCategory.Items.Add(r(0))
                    Cbo_CategoryName.Items.Add(r(0))
                    lst.Add(CStr(r(0)))
                End If
            Next
            Try
                MySource.AddRange(lst.ToArray)
                ' Autocomplete suggests from the same distinct names the combo lists.
                Cbo_CategoryName.AutoCompleteCustomSource = MySource
                Cbo_CategoryName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_CategoryName.AutoCompleteSource = AutoCompleteSource.CustomSource
            Catch ex As Exception
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub Cbo_CategoryName_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_CategoryName.KeyDown
        ' Each key press collapses the combo's drop-down list.
        Cbo_CategoryName.DroppedDown = False
    End Sub

    Private Sub Cbo_CategoryName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_CategoryName.SelectedIndexChanged
        Try
            ' If nothing is selected, ToString throws and the handler does nothing. A match only
            ' ticks an entry; other entries are never unticked.
            Dim _textboxcategory As String = Cbo_CategoryName.SelectedItem.ToString
            For i As Integer = 0 To Chk_SelectCategory.Items.Count - 1
                If _textboxcategory = Chk_SelectCategory.Items(i).ToString Then
                    Chk_SelectCategory.SetItemCheckState(i, CheckState.Checked)
                    Chk_SelectCategory.SetSelected(i, True)
                Else
                    Continue For
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
End Class
