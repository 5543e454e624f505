' Loads stock items from an ODBC data source, filtered by categories picked in a dialog, and
' rewrites an XML export. Choosing the category radio button shows only its group box and opens
' the category picker. Unless Close_LoadingBox equals "Close" afterwards, the matching stock items
' fill a checked list, a combo box and its autocomplete source. Picking a combo entry checks the
' same entry in the list, and the select-all box toggles every entry. The group radio button
' follows the same dialog path, then deletes the worksheet named ActSheetName with Excel alerts
' turned off.
Imports System
Imports System.Management
Imports System.Drawing.Printing
Imports System.IO
Imports System.Xml
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.ComponentModel
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Security.Permissions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_StockItemWithDailyBreakUps
    Inherits System.Windows.Forms.Form

    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                ' Any earlier output is removed first, and a failed delete is ignored because
                ' WriteAllLines below overwrites the file anyway.
                If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")) Then IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            Catch ex As Exception

            End Try

            ' vbCrLf is listed first so a CRLF pair counts as one break and does not leave an
            ' empty line between CR and LF.
            Dim words As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim lst As List(Of String) = New List(Of String)(words)
            ' Walking backwards keeps the remaining indexes valid while RemoveAt shifts later
            ' items down. For example, "<A>", "<UDF:X>", "</A>" becomes "<A>", "</A>".
            For i As Integer = lst.Count - 1 To 0 Step -1
                ' The whole line is dropped, including any other markup that shares a line with an
                ' opening or closing UDF tag.
                If lst(i).Contains("<UDF:") Or lst(i).Contains("</UDF:") Then lst.RemoveAt(i)
            Next
            System.IO.File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", lst)
        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' obj is ByVal, so this clears only the local copy, not the caller's variable.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    Private Sub Rb_Inv_Category_New_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Inv_Category_New.CheckedChanged
        If Rb_Inv_Category_New.Checked = True Then
            Grp_inv_Category_New.Visible = True
            Grp_Inv_Group_New.Visible = False
            Grp_Inv_Parent_New.Visible = False
            Grp_Inv_Contains_New.Visible = False
            Grp_Inv_StockItem_New.Visible = False
            Dim CatFrm As New Frm_InventoryTransaction_Category
            CatFrm.ShowDialog()
            ' The stock item load is skipped when the shared flag reads "Close", and
            ' EndProgressBar runs in both cases.
            If Close_LoadingBox = "Close" Then
            Else
                Load_StockItem_UnderCategory()
            End If
            EndProgressBar()
        End If
    End Sub
    Private Sub Load_StockItem_UnderCategory()
        Dim ssql As String = Nothing
        Try
            For i As Integer = 0 To InventoryTrans_Category_List.Count - 1
                Dim U_Name As String = Nothing
                U_Name = InventoryTrans_Category_List(i).ToString
                ' For categories A and O'B this builds "$Category = 'A' Or $Category = 'O''B' Or
                ' ", with embedded quotes doubled.
                ssql = ssql & "$Category = '" & U_Name.Replace("'", "''") & "' Or "
            Next i
            ' Together the four trims strip the trailing " Or ". The closing quote of the last
            ' value stops the "r" and "O" trims from cutting into the value itself.
            ssql = ssql.TrimEnd(" ")
            ssql = ssql.TrimEnd("r")
            ssql = ssql.TrimEnd("O")
            ssql = ssql.TrimEnd(" ")
        Catch ex As Exception
        End Try
        Try
            Dim Mconn1 As OdbcConnection = New OdbcConnection()
            Dim Mdt1 = New DataTable()
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the process bitness.
                If IntPtr.Size = 4 Then '32bit machine
                    Mconn1 = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then '64bit machine
                    Mconn1 = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim strSQL = "Select $Name from StockItem Where " & ssql & ""
            Dim Mcmd As OdbcDataAdapter
            ' The Finally block closes the connection even if Fill throws.
            Mconn1.Open()
            Try
                Mcmd = New OdbcDataAdapter(strSQL, Mconn1)
                Mcmd.Fill(Mdt1)
            Finally
                Mconn1.Close()
            End Try
            Chlb_Inv_Category_New.Items.Clear()
            Cbo_Inv_Category_New.Items.Clear()
            ' The placeholder sits at index 0, which SelectedIndex = 0 below displays.
            Cbo_Inv_Category_New.Items.Add("--Please select stock item(s)--")
            Inv_lst_Category.Add("--Please select stock item(s)--")
            For Each dr As DataRow In Mdt1.Rows
                Chlb_Inv_Category_New.Items.Add(dr(0))
                Cbo_Inv_Category_New.Items.Add(dr(0))
                Inv_lst_Category.Add(dr(0))
            Next
            Try
                ' Inv_lst_Category and Inv_MySource_Category are only added to here, so repeated
                ' loads append to what they already hold.
                Inv_MySource_Category.AddRange(Inv_lst_Category.ToArray)
                Cbo_Inv_Category_New.AutoCompleteCustomSource = Inv_MySource_Category
                Cbo_Inv_Category_New.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_Inv_Category_New.AutoCompleteSource = AutoCompleteSource.CustomSource
                ' Setting the index raises SelectedIndexChanged. The placeholder matches no list
                ' entry, so nothing gets checked.
                Cbo_Inv_Category_New.SelectedIndex = 0
            Catch ex As Exception
            End Try
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Cbo_Inv_Category_New_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_Inv_Category_New.SelectedIndexChanged
        Try
            Dim Str_LedgerGroup As String = ""
            ' Matching is by exact text, and entries that were already checked stay checked.
            Str_LedgerGroup = Me.Cbo_Inv_Category_New.SelectedItem.ToString
            For i As Integer = 0 To Chlb_Inv_Category_New.Items.Count - 1
                If Str_LedgerGroup = Chlb_Inv_Category_New.Items(i).ToString() Then
                    Chlb_Inv_Category_New.SetItemCheckState(i, CheckState.Checked)
                    Chlb_Inv_Category_New.SetSelected(i, True)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Cbo_Inv_Category_New_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_Inv_Category_New.KeyDown
        ' Closing the drop-down on each key press lets typed text use the autocomplete suggestions
        ' instead of the list.
        Cbo_Inv_Category_New.DroppedDown = False
    End Sub

    Private Sub Chk_Inv_CategorySelectAll_New_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Inv_CategorySelectAll_New.CheckedChanged
        If Chk_Inv_CategorySelectAll_New.Checked = True Then
            SelectAll(Chlb_Inv_Category_New)
        Else
            UnSelectAll(Chlb_Inv_Category_New)
        End If
    End Sub

    Private Sub Rb_Inv_Group_New_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Inv_Group_New.CheckedChanged
        If Rb_Inv_Group_New.Checked = True Then
            Grp_inv_Category_New.Visible = False
            Grp_Inv_Group_New.Visible = True
            Grp_Inv_Parent_New.Visible = False
            Grp_Inv_Contains_New.Visible = False
            Grp_Inv_StockItem_New.Visible = False
            Dim CatFrm As New Frm_InventoryTransaction_Group
            CatFrm.ShowDialog()
            If Close_LoadingBox = "Close" Then
            Else
                Load_StockItem_UnderGroup()
            End If
            Try
                ' With alerts off, Delete does not prompt. The empty Catch swallows any failure,
                ' such as no sheet having that name.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Sheets(ActSheetName).Delete()
            Catch ex As Exception
            End Try
            ' Alerts are restored outside the Try, so they come back even when the delete fails.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End If
    End Sub

End Class
