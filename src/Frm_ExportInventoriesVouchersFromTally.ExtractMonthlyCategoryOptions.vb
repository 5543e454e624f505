' Loads stock item names from Tally over ODBC for the categories in InventoryTrans_Category_List
' and fills a combo box, a checked list and an autocomplete source from them. Choosing a combo
' entry checks the matching checked-list entry, and the select-all box passes the whole list to
' GlobalVariable1. Choosing the group option shows only the group panel, opens a group dialog,
' loads items by group unless Close_LoadingBox is "Close", then deletes the Excel sheet named by
' ActSheetName.
Imports System.Net.Mail
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports System.Security.Cryptography
Imports System.Runtime
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Categories A and B give "$Category = 'A' Or $Category = 'B' Or ", and the four trims strip
    ''' the trailing " Or " to leave "...= 'B'". With an empty list MyStr stays Nothing, and the
    ''' error from trimming it is swallowed.
    ''' </summary>
    Private Sub Load_StockItem_UnderCategory_EM()
        Dim MyStr As String = Nothing
        Try
            For I = 0 To InventoryTrans_Category_List.Count - 1
                Dim Mystr2 As String = Nothing
                Mystr2 = InventoryTrans_Category_List.Item(I).ToString
                ' Doubling quotes keeps a name like O'Neil inside the literal as O''Neil.
                MyStr = MyStr & "$Category = '" & Mystr2.Replace("'", "''") & "' Or "
            Next
            MyStr = MyStr.TrimEnd(" ")
            MyStr = MyStr.TrimEnd("r")
            MyStr = MyStr.TrimEnd("O")
            MyStr = MyStr.TrimEnd(" ")
        Catch ex As Exception
        End Try
        Try
            Dim cn1 As OdbcConnection = New OdbcConnection()
            Dim table1 As DataTable = New DataTable()

            Try
                ' IntPtr.Size gives the pointer size of the running process, so the DSN follows
                ' the process bitness.
                If IntPtr.Size = 4 Then 'For 32Bit operating system
                    cn1 = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then 'For 64Bit operating system
                    cn1 = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim strselect1 As String
            strselect1 = "Select $Name from StockItem Where " & MyStr & ""
            ' Open sits outside the inner Try, so a failed connection goes to the outer Catch and
            ' its message box. Finally closes the connection even when Fill fails.
            cn1.Open()
            Try
                Dim adp_svno As OdbcDataAdapter = New OdbcDataAdapter(strselect1, cn1)
                adp_svno.Fill(table1)
            Finally
                cn1.Close()
            End Try
            Chlb_EM_Category.Items.Clear()
            Cbo_EM_Category.Items.Clear()
            ' The placeholder goes into the combo and the autocomplete list but not the checked
            ' list. This leaves the two lists offset by one, which is why selection matches by
            ' text.
            Cbo_EM_Category.Items.Add("--Please select stock item(s)--")
            Inv_lst_Category.Clear()
            Inv_MySource_Category = New AutoCompleteStringCollection()
            Inv_lst_Category.Add("--Please select stock item(s)--")
            For Each row As DataRow In table1.Rows
                Chlb_EM_Category.Items.Add(row(0))
                Cbo_EM_Category.Items.Add(row(0))
                Inv_lst_Category.Add(row(0))
            Next
            Try
                Inv_MySource_Category.AddRange(Inv_lst_Category.ToArray)
                Cbo_EM_Category.AutoCompleteCustomSource = Inv_MySource_Category
                Cbo_EM_Category.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_EM_Category.AutoCompleteSource = AutoCompleteSource.CustomSource
                ' This raises SelectedIndexChanged with the placeholder, which matches no
                ' checked-list item, so nothing is checked.
                Cbo_EM_Category.SelectedIndex = 0
            Catch ex As Exception
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub Cbo_EM_Category_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_EM_Category.SelectedIndexChanged
        Try
            ' If the combo has no selected item, ToString throws and the empty Catch ignores it.
            Dim SelectTxt As String = Cbo_EM_Category.SelectedItem.ToString()
            For I = 0 To Chlb_EM_Category.Items.Count - 1
                If SelectTxt = Chlb_EM_Category.Items.Item(I).ToString() Then
                    Chlb_EM_Category.SetItemCheckState(I, CheckState.Checked)
                    Chlb_EM_Category.SetSelected(I, True)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Cbo_EM_Category_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_EM_Category.KeyDown
        ' The drop-down list closes on each key press, leaving typed text to the autocomplete
        ' suggestions.
        Cbo_EM_Category.DroppedDown = False
    End Sub
    Private Sub Chk_Em_CategorySelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_EM_CategorySelectAll.CheckedChanged
        If Chk_EM_CategorySelectAll.Checked = True Then
            GlobalVariable1.SelectAll(Chlb_EM_Category)
        Else
            GlobalVariable1.UnSelectAll(Chlb_EM_Category)
        End If

    End Sub
    Private Sub Rb_em_Group_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_EM_Group.CheckedChanged
        If Rb_EM_Group.Checked = True Then
            Grp_EM_Category.Visible = False
            Grp_EM_Group.Visible = True
            Grp_EM_Parent.Visible = False
            Grp_EM_Containing.Visible = False
            Grp_EM_StockItem.Visible = False

            ''''''''' Load Group ---------------------------------------------
            Using obj As New Frm_InventoryTransaction_Group
                obj.ShowDialog()
            End Using
            ' Close_LoadingBox is read only after the modal dialog returns, and "Close" skips the
            ' load.
            If Close_LoadingBox = "Close" Then
            Else
                Load_StockItem_UnderGroup_EM()
            End If
            Try
                ' Alerts are off so Excel deletes the sheet without prompting. They are turned
                ' back on after the Try, so they come back even if the delete fails.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Sheets(ActSheetName).Delete()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()
        End If
    End Sub
End Class
