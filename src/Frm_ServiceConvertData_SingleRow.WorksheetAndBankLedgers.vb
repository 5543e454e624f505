' Lets the user bring a bank statement sheet into the active workbook and choose how ledger names
' are entered, either as free text or from lists read over ODBC. The file-dialog handler copies
' the chosen file's active sheet into the workbook that was active beforehand and lists that
' workbook's sheets. Picking a sheet in the list activates it. The load-data checkbox switches
' modes: checked runs GetBankLedgers and LoadLedgers to fill the combo boxes and add a drop-down
' grid column, and unchecked calls LedgerColforExcel to put back a text column under the same
' name.
Imports System.Data.Odbc
Imports System.IO

Partial Public Class Frm_ServiceConvertData_SingleRow
    Inherits System.Windows.Forms.Form

    Private Sub OpenFileDialog1_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        ' Holds the name of the workbook that was active before the file is opened, so the copied
        ' sheet has somewhere to go.
        Dim BankDataBook As String
        Try

            BankDataBook = Nothing
            Try
                ' If no workbook is active this fails silently and BankDataBook stays Nothing, so
                ' the Copy below throws and the outer Catch closes the opened file and shows the
                ' error.
                BankDataBook = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            Catch ex As Exception

            End Try
            txt_BrowsePath.Text = OpenFileDialog1.FileName
            ' Form-level fields keep the chosen file's extension, folder and full path for other
            ' code in the class.
            Extension = Path.GetExtension(txt_BrowsePath.Text)
            dirName = Path.GetDirectoryName(txt_BrowsePath.Text)
            NewFileName = txt_BrowsePath.Text
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.Workbooks.Open(txt_BrowsePath.Text)
            Globals.ThisAddIn.Application.Workbooks(Path.GetFileName(txt_BrowsePath.Text)).Activate()
            Dim strActiveSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' Copies the source sheet in front of the first sheet of the original workbook, so the
            ' source file can be closed straight after without losing the data.
            Globals.ThisAddIn.Application.ActiveSheet.Copy(Before:=Globals.ThisAddIn.Application.Workbooks(BankDataBook).Sheets.Item(1))
            Globals.ThisAddIn.Application.Workbooks(Path.GetFileName(txt_BrowsePath.Text)).Close()
            Globals.ThisAddIn.Application.Workbooks(BankDataBook).Activate()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(strActiveSheetName).Select()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(strActiveSheetName).Activate()

            Try
                cb_worksheets.Items.Clear()
                For Each ws As Object In Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets
                    cb_worksheets.Items.Add(ws.Name)
                Next
                ' Setting index 0 raises SelectedIndexChanged, which activates that sheet. The
                ' copied sheet was placed before sheet 1, so it is normally the first entry.
                cb_worksheets.SelectedIndex = 0
            Catch ex As Exception
            End Try


            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Me.Activate()
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Screen updating must be turned back on here too, otherwise Excel stays frozen after
            ' a failed import.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Try
                Globals.ThisAddIn.Application.Workbooks(Path.GetFileName(txt_BrowsePath.Text)).Close()
            Catch ex2 As Exception
            End Try
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub cb_worksheets_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_worksheets.SelectedIndexChanged
        Try
            ' Any failure, such as a stale sheet name, is swallowed so that changing the selection
            ' never shows an error.
            If cb_worksheets.SelectedItem <> "" Then
                Globals.ThisAddIn.Application.Worksheets(cb_worksheets.SelectedItem.ToString).Activate()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub chk_LoadTallyData_CheckedChanged(sender As Object, e As EventArgs) Handles chk_LoadTallyData.CheckedChanged
        If chk_LoadTallyData.Checked = True Then
            Try
                CheckIfTallyOpen()
                ' TallyNtOpen is set by CheckIfTallyOpen. Unchecking the box raises this handler
                ' again through the Else branch, which restores text-box mode and the text ledger
                ' column.
                If TallyNtOpen = "Yes" Then
                    chk_LoadTallyData.Checked = False
                Else
                    cb_BankName.Visible = True
                    txt_BankName.Visible = False
                    GetBankLedgers()
                    LoadLedgers()

                    If chk_AddCorrLedger.Checked = True Then
                        txt_CorrLedger.Visible = False
                        cb_Ledgers.Visible = True
                    End If
                End If
            Catch ex As Exception
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try

        Else
            ' Resets the style that GetBankLedgers changed to DropDown, so the combo is
            ' select-only again.
            cb_BankName.DropDownStyle = ComboBoxStyle.DropDownList
            txt_BankName.Visible = True
            cb_BankName.Visible = False
            If chk_AddCorrLedger.Checked = True Then
                txt_CorrLedger.Visible = True
                cb_Ledgers.Visible = False
            End If
            LedgerColforExcel()
        End If
    End Sub
    Protected Sub GetBankLedgers()
        Dim Cnn As OdbcConnection = Nothing
        Try
            Try
                cb_BankName.DropDownStyle = ComboBoxStyle.DropDown
            Catch ex As Exception

            End Try


            Dim GroupCommand As String
            Dim GroupCommandCmd As OdbcCommand
            Dim GroupCommandReader As OdbcDataReader
            Dim groupList As New List(Of String)
            ' The process bitness picks the ODBC DSN: 32-bit processes use the plain DSN and
            ' 64-bit processes use the 64 DSN. For any other pointer size Cnn stays Nothing, and
            ' the outer Catch handles the failure that follows.
            If IntPtr.Size = 4 Then
                Cnn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            ElseIf IntPtr.Size = 8 Then
                Cnn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If
            ' The first query finds the groups whose primary group is a bank, cash or overdraft
            ' type. Their names become the parents for the ledger query.
            GroupCommand = "Select $Name From Groups where $_PrimaryGroup = 'Bank Accounts' or $_PrimaryGroup = 'Cash-in-Hand' or $_PrimaryGroup = 'Bank OD A/c'"
            GroupCommandCmd = New OdbcCommand(GroupCommand)
            Cnn.Open()
            GroupCommandCmd.Connection = Cnn
            GroupCommandReader = GroupCommandCmd.ExecuteReader()
            While GroupCommandReader.Read()
                groupList.Add(GroupCommandReader.Item(0).ToString)
            End While
            Cnn.Close()


            Dim dupeRemovedGroup As New List(Of String)
            dupeRemovedGroup.AddRange(groupList.Distinct)
            Dim rLedgerName As String
            rLedgerName = Nothing
            Dim jj As Integer
            For jj = 0 To dupeRemovedGroup.Count - 1
                ' Builds an OR chain with quotes doubled inside each name. For the groups "Bank
                ' Accounts" and "O'Neil" this gives " or $Parent = 'Bank Accounts' or $Parent =
                ' 'O''Neil'".
                rLedgerName = rLedgerName + " or " + "$Parent = " + "'" + dupeRemovedGroup(jj).ToString.Replace("'", "''") + "'"
            Next
            ' Removes the leading four-character " or ". If no groups were found, rLedgerName is
            ' still Nothing, so this throws and the Catch closes the connection, leaving the combo
            ' unfilled.
            rLedgerName = rLedgerName.Substring(4)


            Dim ledList As New List(Of String)
            Dim LedCommand As String = "Select $Name From Ledger where " + rLedgerName
            Dim LedCommandCmd As OdbcCommand = New OdbcCommand(LedCommand)
            Dim LedCommandReader As OdbcDataReader
            ' The same connection is reopened for the second query after it was closed at the end
            ' of the first.
            Cnn.Open()
            LedCommandCmd.Connection = Cnn
            LedCommandReader = LedCommandCmd.ExecuteReader()
            While LedCommandReader.Read()
                ledList.Add(LedCommandReader.Item(0).ToString)
            End While

            Dim dupeRemovedList As New List(Of String)
            dupeRemovedList.AddRange(ledList.Distinct)
            ' Each distinct ledger is added both to the combo's items and to lst, and lst then
            ' feeds the auto-complete source.
            For i As Integer = 0 To dupeRemovedList.Count() - 1
                cb_BankName.Items.Add(dupeRemovedList(i).ToString)
                lst.Add(dupeRemovedList(i).ToString)
            Next
            ' An auto-complete setup failure is ignored, so the combo still works as a plain
            ' drop-down list.
            Try
                MySource.AddRange((lst.ToArray))
                cb_BankName.AutoCompleteCustomSource = MySource
                cb_BankName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                cb_BankName.AutoCompleteSource = AutoCompleteSource.CustomSource
            Catch ex As Exception

            End Try


            Cnn.Close()
        Catch ex As Exception
            If Cnn IsNot Nothing Then Cnn.Close()
        End Try
    End Sub
    Protected Sub LoadLedgers()
        '-------Add Ledger Name to Grid----------
        Try
            ' Removes any Led_Name column left by an earlier mode, so the Insert below never adds
            ' a duplicate name. If the column is absent, the error is ignored.
            dgv_BankStatementTemplateStructure.Columns.Remove("Led_Name")
        Catch ex As Exception
        End Try

        Dim Cnn As OdbcConnection = Nothing
        Dim GroupCommand As String
        Dim GroupCommandCmd As OdbcCommand
        Dim GroupCommandReader As OdbcDataReader
        Dim groupList As New List(Of String)
        If IntPtr.Size = 4 Then
            Cnn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf IntPtr.Size = 8 Then
            Cnn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        GroupCommand = "Select $Name from Ledger order by $Name"
        GroupCommandCmd = New OdbcCommand(GroupCommand)
        ' The connection is opened outside the Try, so a connection failure reaches the caller's
        ' Catch, which restores screen updating.
        Cnn.Open()
        Try
            GroupCommandCmd.Connection = Cnn
            GroupCommandReader = GroupCommandCmd.ExecuteReader()
            While GroupCommandReader.Read()
                groupList.Add(GroupCommandReader.Item(0).ToString)
            End While
        Finally
            Cnn.Close()
        End Try
        Dim LedName As New DataGridViewComboBoxColumn
        With LedName
            .HeaderText = "LedgerName"
            .Name = "Led_Name"
        End With
        Dim dupeRemovedGroup As New List(Of String)

        ' Distinct removes repeated ledger names, so each name appears once in both cb_Ledgers and
        ' the grid column's choices.
        dupeRemovedGroup.AddRange(groupList.Distinct)

        Dim jj As Integer
        For jj = 0 To dupeRemovedGroup.Count - 1
            cb_Ledgers.Items.Add(dupeRemovedGroup(jj))
            ' AddRange receives a single string here, so each loop pass adds one item.
            LedName.Items.AddRange(dupeRemovedGroup(jj))
        Next

        ' Puts the column at collection index 2. It ends up at display position 1 and hidden, and
        ' the same steps are repeated in LedgerColforExcel so both modes give the same layout.
        dgv_BankStatementTemplateStructure.Columns.Insert(2, LedName)
        dgv_BankStatementTemplateStructure.Columns("Led_Name").DisplayIndex = 0
        dgv_BankStatementTemplateStructure.Columns("Led_Name").Width = 200
        dgv_BankStatementTemplateStructure.Columns("Led_Name").DisplayIndex = 1
        dgv_BankStatementTemplateStructure.Columns("Led_Name").Visible = False
    End Sub

    Protected Sub LedgerColforExcel()
        Try
            ' Removes the combo-box column that LoadLedgers may have added, so a text column with
            ' the same name can take its place.
            dgv_BankStatementTemplateStructure.Columns.Remove("Led_Name")
        Catch ex As Exception
        End Try
        Dim LedName As New DataGridViewTextBoxColumn
        With LedName
            .HeaderText = "LedgerName"
            .Name = "Led_Name"
        End With

        ' Keeps the same name, position, width and hidden state as the combo version, so code that
        ' looks the column up by "Led_Name" works in either mode.
        dgv_BankStatementTemplateStructure.Columns.Insert(2, LedName)
        dgv_BankStatementTemplateStructure.Columns("Led_Name").DisplayIndex = 0
        dgv_BankStatementTemplateStructure.Columns("Led_Name").Width = 200
        dgv_BankStatementTemplateStructure.Columns("Led_Name").DisplayIndex = 1
        dgv_BankStatementTemplateStructure.Columns("Led_Name").Visible = False
    End Sub

End Class
