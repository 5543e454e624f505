' Builds a pick list of stock item parents: it reads the parent of every stock item over ODBC and
' shows each distinct value in a checked list box and in a combo box with autocomplete. The
' parents can be ticked directly, through select-all, or by choosing one in the combo box. OK
' copies the ticked parents into InventoryTrans_Parent_List. Cancel leaves that list alone and
' sets Close_LoadingBox to "Close", while OK clears it after closing.
Imports System.Data.Odbc
Imports System.Windows.Forms.AxHost
Imports T_CAAT.GlobalVariable
Public Class Frm_InventoryTransaction_Parent
    Dim lst As List(Of String) = New List(Of String)()
    Dim MySource As AutoCompleteStringCollection = New AutoCompleteStringCollection()
    Private Sub Frm_InventoryTransaction_Parent_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Load_All_Parent()
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Close_LoadingBox = "Close"
        Me.Close()
    End Sub

    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        Try
            ' Replacing rather than appending means repeated OK clicks never double up entries.
            InventoryTrans_Parent_List.Clear()
            For i = 0 To Chk_SelectParent.CheckedItems.Count - 1
                InventoryTrans_Parent_List.Add(Chk_SelectParent.CheckedItems(i).ToString())
            Next
            Me.Close()
        Catch ex As Exception
            ' The form closes on failure too, and InventoryTrans_Parent_List keeps whatever names
            ' were added before the exception.
            Me.Close()
        End Try
        Close_LoadingBox = ""

    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            SelectAll(Chk_SelectParent)
        Else
            If Chk_SelectAll.Checked = False Then
                UnSelectAll(Chk_SelectParent)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clears the suggestion buffers first. If the query fails, the outer Try reports the error
    ''' and the lists stay as they were, which is empty on first load.
    ''' </summary>
    Private Sub Load_All_Parent()
        lst.Clear()
        MySource.Clear()
        Try
            Dim con As New OdbcConnection
            Dim tb As New DataTable
            Try
                ' The DSN name follows the process bitness, with 4-byte pointers meaning 32-bit
                ' and 8-byte pointers meaning 64-bit.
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
            ' Each stock item row gives its own parent, so items sharing a parent return the same
            ' name many times.
            str = "Select $Parent From StockItem"
            Try
                con.Open()
                Dim da As OdbcDataAdapter = New OdbcDataAdapter(str, con)
                da.Fill(tb)
            Finally
                ' The connection is closed and disposed whether or not the fill succeeds, and a
                ' failure still reaches the outer Catch.
                con.Close()
                con.Dispose()
            End Try
            Chk_SelectParent.Items.Clear()
            For Each dr As DataRow In tb.Rows
                ' Duplicate names are skipped, so three items under one parent give one entry; all
                ' three lists stay in step with the same names in the same order.
                If Chk_SelectParent.Items.Contains(dr.Item(0)) Then
                Else
                    Chk_SelectParent.Items.Add(dr.Item(0))
                    Cbo_ParentName.Items.Add(dr.Item(0))
                    lst.Add(dr.Item(0))
                End If
            Next
            Try
                MySource.AddRange(lst.ToArray())
                Cbo_ParentName.AutoCompleteCustomSource = MySource
                Cbo_ParentName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_ParentName.AutoCompleteSource = AutoCompleteSource.CustomSource
            Catch ex As Exception
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub Cbo_ParentName_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_ParentName.KeyDown
        ' Pressing any key hides the drop-down so the autocomplete suggestions can show instead.
        Cbo_ParentName.DroppedDown = False
    End Sub

    Private Sub Cbo_ParentName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_ParentName.SelectedIndexChanged
        Try
            ' A selection change with no selected item throws here and is silently ignored.
            Dim ParentName = Cbo_ParentName.SelectedItem.ToString()
            For i = 0 To Chk_SelectParent.Items.Count - 1
                If ParentName = Chk_SelectParent.Items(i).ToString() Then
                    ' Matching entries are ticked and selected but never unticked, so each chosen
                    ' parent adds to the existing ticks.
                    Chk_SelectParent.SetItemCheckState(i, CheckState.Checked)
                    Chk_SelectParent.SetSelected(i, True)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
End Class
