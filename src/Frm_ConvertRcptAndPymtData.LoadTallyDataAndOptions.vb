' Handles the options form's cancel, help, row deletion and option toggles, and can fill the
' company list from a local ODBC source on port 9000. Checking the load box calls
' CheckIfTallyOpen, then GetCompanyNames, then Load_VoucherTypes; unchecking it brings back the
' free-text company box and the default voucher names. Each voucher-type box gets either a fixed
' name or the column list from gCFOrderFields, depending on which voucher-type radio button is
' set. Cancel deletes the copied worksheet, reselects the original sheet and turns alerts and
' screen updating back on before closing.
Imports System.Data.Odbc

Partial Public Class Frm_ConvertRcptAndPymtData
    Inherits System.Windows.Forms.Form

#Disable Warning IDE1006 ' Naming Styles
#Enable Warning IDE1006 ' Naming Styles

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Try
            'go back to previous window
            Try
                ' Each cleanup step has its own Try, so a missing copy sheet does not stop the
                ' original sheet being reselected or the application settings being restored.
                Globals.ThisAddIn.Application.Worksheets(copySheetName).Delete()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Worksheets(ActivesheetSheetName).Select()
            Catch ex As Exception

            End Try
            ' Turns alerts and screen updating back on so the host application behaves normally
            ' after the form closes.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Me.Close()

        Catch ex As Exception
            ' Even when cleanup fails, the form still closes.
            Me.Close()
        End Try
    End Sub

    Private Sub Btn_DeleteUnwantedRows_Click(sender As Object, e As EventArgs) Handles btn_DeleteUnwantedRows.Click
        Try
            ' Only rows selected in the sales grid are removed, and any exception is ignored.
            For Each row As DataGridViewRow In dgv_SalesData.SelectedRows
                dgv_SalesData.Rows.Remove(row)
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_LoadTallyData_CheckedChanged(sender As Object, e As EventArgs) Handles chk_LoadTallyData.CheckedChanged
        If chk_LoadTallyData.Checked = True Then
            Try
                ' CheckIfTallyOpen sets TallyNtOpen, and "Yes" means the source is not available.
                ' Unchecking the box runs this handler again through the Else branch, which
                ' restores the text-box defaults.
                CheckIfTallyOpen()
                If TallyNtOpen = "Yes" Then
                    chk_LoadTallyData.Checked = False
                Else
                    GetCompanyNames()
                    cb_CompanyName.Visible = True
                    txt_CompanyName.Visible = False
                End If
            Catch ex As Exception
                ' GetCompanyNames rethrows after showing its message, so the visibility swap is
                ' skipped and the text box stays visible. Only screen updating is restored here.
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
            Try
                ' The fixed voucher-name mode is set whether or not the company list loaded.
                Rb_VchTypeColumn.Checked = False
                Rb_VchType.Checked = True
                Load_VoucherTypes()

            Catch ex As Exception

            End Try
            ' The first company is selected only when the list is not empty.
            If cb_CompanyName.Items.Count > 0 Then
                cb_CompanyName.SelectedIndex = 0
            End If
        Else
            txt_CompanyName.Visible = True
            cb_CompanyName.Visible = False
            ' Unchecked, both voucher lists are emptied and the default texts and sample company
            ' name are put back.
            Cbo_VchType4Rct.Items.Clear()
            Cbo_VchType4Pymt.Items.Clear()
            Cbo_VchType4Rct.Text = "Receipt"
            Cbo_VchType4Pymt.Text = "Payment"
            txt_CompanyName.Text = "ABC Enterprises"
        End If
    End Sub

    Protected Sub GetCompanyNames()
        Dim myList As New List(Of String)
        Dim src As AutoCompleteStringCollection = New AutoCompleteStringCollection()
        Dim odbcConTally As OdbcConnection = Nothing
        Try
            cb_CompanyName.DropDownStyle = ComboBoxStyle.DropDown
            cb_CompanyName.Items.Clear()
            ' IntPtr.Size gives the process bitness: 4 bytes selects the 32-bit DSN and 8 selects
            ' the 64-bit DSN. Any other size leaves the connection Nothing, so Open throws and the
            ' Catch handles it.
            If IntPtr.Size = 4 Then
                ' 32-bit
                odbcConTally = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            ElseIf IntPtr.Size = 8 Then
                ' 64-bit
                odbcConTally = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If
            Dim myList1 As New List(Of String)
            Dim ssql As String = "Select $Name From Company"
            Dim otallyComm As New OdbcCommand(ssql)
            odbcConTally.Open()
            otallyComm.Connection = odbcConTally
            Dim odbcReader As OdbcDataReader = otallyComm.ExecuteReader
            ' Only the first column of each row, the company name, is collected.
            Do While odbcReader.Read()
                myList1.Add(odbcReader.Item(0).ToString())
            Loop
            Dim newList As New List(Of String)
            ' Distinct drops repeated names and keeps the order they were first seen, for example
            ' A, B, A becomes A, B.
            newList.AddRange(myList1.Distinct)
            For r As Integer = 0 To newList.Count - 1
                cb_CompanyName.Items.Add(newList(r).ToString())
                myList.Add(newList(r).ToString())
            Next
            ' The same names also feed the combo box's suggest-and-append autocomplete.
            src.AddRange(myList.ToArray)
            cb_CompanyName.AutoCompleteCustomSource = src
            cb_CompanyName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CompanyName.AutoCompleteSource = AutoCompleteSource.CustomSource
            odbcConTally.Close()
        Catch ex As Exception
            ' Reported, and passed on so the caller keeps the company name text box.
            MessageBox.Show(ex.Message)
            Throw
        Finally
            ' Finally closes the connection after an error too. Closing an already closed
            ' OdbcConnection does not throw.
            If odbcConTally IsNot Nothing Then odbcConTally.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Single credit shows one amount picker, labelled "Amt :".
    ''' </summary>
    Private Sub Rb_SingleCredit_CheckedChanged(sender As Object, e As EventArgs) Handles rb_SingleCredit.CheckedChanged
        If rb_SingleCredit.Checked = True Then
            lbl_Amt1.Visible = True
            lbl_Amt1.Text = "Amt :"
            cb_Amt1.Visible = True
            lbl_amt2.Visible = False
            cb_Amt2.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Multiple credit shows separate receipt and payment amount pickers.
    ''' </summary>
    Private Sub Rb_MultipleCredit_CheckedChanged(sender As Object, e As EventArgs) Handles rb_MultipleCredit.CheckedChanged
        If rb_MultipleCredit.Checked = True Then
            lbl_Amt1.Visible = True
            lbl_Amt1.Text = "Rct Amt :"
            cb_Amt1.Visible = True
            cb_Amt2.Visible = True
            lbl_amt2.Visible = True
            lbl_amt2.Text = "Pmt Amt :"
        End If
    End Sub

    Private Sub Rb_Activesheet_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Activesheet.CheckedChanged
        If rb_Activesheet.Checked = True Then
            grp_BrowseData.Visible = False
            TabControl1.Enabled = True
            btn_DeleteUnwantedRows.Visible = False
            ' Working on the active sheet hides the browse group and reloads the column details.
            Loadcolumndetails()
        End If
    End Sub

    Private Sub Chk_Receipts_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Receipts.CheckedChanged
        If chk_Receipts.Checked = True Then
            If Rb_VchType.Checked = True Then
                Cbo_VchType4Rct.Text = "Receipt"
            Else
                If Rb_VchTypeColumn.Checked = True Then
                    ' In column mode the list starts with a placeholder at index 0, so index 0
                    ' means no column is chosen yet. A "#" in a field name is shown as ".".
                    Cbo_VchType4Rct.Items.Clear()
                    Cbo_VchType4Rct.Items.Add("----Select the column----")
                    For i As Integer = 0 To gCFOrderFields.Count - 1
                        Cbo_VchType4Rct.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
                    Next
                    Cbo_VchType4Rct.SelectedIndex = 0
                End If
            End If
        End If
    End Sub
    Private Sub Chk_Payments_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Payments.CheckedChanged
        If chk_Payments.Checked = True Then
            If Rb_VchType.Checked = True Then
                Cbo_VchType4Pymt.Text = "Payment"
            Else
                ' This mirrors the receipts handler, but for the payment voucher box.
                If Rb_VchTypeColumn.Checked = True Then
                    Cbo_VchType4Pymt.Items.Clear()
                    Cbo_VchType4Pymt.Items.Add("----Select the column----")
                    For i As Integer = 0 To gCFOrderFields.Count - 1
                        Cbo_VchType4Pymt.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
                    Next
                    Cbo_VchType4Pymt.SelectedIndex = 0
                End If
            End If
        End If
    End Sub
    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles btn_Help.Click
        Try
            ' The help topic opens from TCAAT_gReHelpFile, and any failure to show it is ignored.
            System.Windows.Forms.Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "ReceiptOrPayment.html")
        Catch ex As Exception

        End Try
    End Sub
End Class
