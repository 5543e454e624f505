' Sets up the Services / JV conversion form over the active Excel worksheet. On load it resets
' shared journal lists and flags, hides tabs and controls, deletes wholly empty columns, and then
' scans the header row for names that appear more than once. If the shared date list is empty or a
' duplicate header is found, it shows a message and closes the form. Otherwise loadconfigSettings
' fills the configuration combo from the ServicesConfiguration table in an Access database, and
' default selections are applied. Empty columns are deleted before the header scan, so the scan
' sees the compacted column layout.
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Partial Public Class Frm_ServicesConvertData
    Inherits System.Windows.Forms.Form

    Private Sub Frm_ServicesConvertData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Empties the shared debit/credit ledger-name and amount lists so entries from an earlier
        ' use of the form do not carry over.
        GlobalVariable1.Ary_ServiceJrnl_DebitLedgerName.Clear()
        GlobalVariable1.Ary_ServiceJrnl_CreditLedgerName.Clear()
        GlobalVariable1.Ary_ServiceJrnl_DebitAmount.Clear()
        GlobalVariable1.Ary_ServiceJrnl_CreditAmount.Clear()
        GlobalVariable1.ConnectTally_Status = "No"

        GlobalVariable1.QuickTip = "Services / JV(s)"
        Try
            ProgressBar1.Visible = False
            ' These tabs are taken out of the TabPages collection, not just hidden, so showing
            ' them again requires adding them back.
            TabControl1.TabPages.Remove(TabPage2)
            TabControl1.TabPages.Remove(tab_Statistics)
            TabControl1.TabPages.Remove(TabPage1)
            TabControl1.Enabled = True
            btn_DeleteUnwantedRows.Visible = False
            grp_SelectMultipleDrDetails.Visible = False
            grp_SelectMultipleCrDetails.Visible = False
            btn_FillData.Visible = True
            Try
                ' The abort paths below close this wait window through EndProgressBar before
                ' showing their message.
                WINCER_PF.processThread.Show("Verifying whether Empty Columns are available or not. Please Wait...")
                ' With alerts off, the column Delete calls run without Excel prompts, and with
                ' screen updating off the sheet is not redrawn after each deletion.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Try
                    Dim lngCnt1 As Long
                    Dim lastcol As Long
                    lastcol = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    ' Runs from right to left so a deletion does not shift columns that are still
                    ' to be checked; with five used columns and columns 2 and 4 empty, column 4
                    ' goes first and column 2 keeps its index.
                    For lngCnt1 = lastcol To 1 Step -1
                        With Globals.ThisAddIn.Application.WorksheetFunction
                            ' A CountA of 0 means the column has no non-empty cell anywhere,
                            ' including its header.
                            If .CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(lngCnt1)) = 0 Then
                                If Globals.ThisAddIn.Application.ActiveSheet.cells(1, lngCnt1).value IsNot DBNull.Value Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(lngCnt1).EntireColumn.Delete()
                                End If
                            End If
                        End With
                    Next
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
            ' Both lists are rebuilt from scratch on every load.
            Ary_MandatoryDataVerification.Clear()
            Ary_DuplicateColumnNames.Clear()
            Try
                Dim columnvalue As String = ""
                ' Despite its name, this variable holds the number of used columns, and the loop
                ' below reads header cells across row 1.
                Dim intLast_Row As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                For intCount As Integer = 1 To intLast_Row
                    Try
                        ' Lower-casing makes the duplicate check case-insensitive, so "Date" and
                        ' "date" collide; a blank header whose Value is Nothing throws on ToString
                        ' and its column is skipped.
                        columnvalue = LCase(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, intCount).Value.ToString())
                    Catch ex As Exception
                        Continue For
                    End Try
                    If Ary_MandatoryDataVerification.Contains(columnvalue) = True Then
                        ' Adds a marker entry that is tested below; headers Date, Amount, date
                        ' give the list date, amount, marker and the duplicate list date.
                        Ary_MandatoryDataVerification.Add("InTheSelectedWSHavingDuplicateColunms")
                        Ary_DuplicateColumnNames.Add(columnvalue)
                    Else
                        Ary_MandatoryDataVerification.Add(columnvalue)
                    End If
                Next

                ' An empty shared gCFDate list stops the load before the duplicate check and
                ' before the configuration is read.
                If GlobalVariable1.gCFDate.Count = 0 Then
                    GlobalVariable1.EndProgressBar()
                    System.Windows.Forms.MessageBox.Show("Mandatory Data : ""Date"" field not available. Please refer sample format/templates to identify Mandatory data.", "e2Tally-Dalterel", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Exit Sub
                Else
                    If Ary_MandatoryDataVerification.Contains("InTheSelectedWSHavingDuplicateColunms") = True Then
                        Dim message As String = Nothing
                        Try
                            For i As Integer = 0 To Ary_DuplicateColumnNames.Count - 1 Step 1
                                ' Each name is followed by a comma, and the last one is trimmed
                                ' below, so "date" and "amount" become date,amount.
                                message = message & Ary_DuplicateColumnNames(i).ToString & ","
                            Next
                            message = message.TrimEnd(","c)
                        Catch ex As Exception
                        End Try
                        GlobalVariable1.EndProgressBar()
                        System.Windows.Forms.MessageBox.Show("The following columns are Duplicates : """ & message & """. Please remove/update duplicate column name.", "e2Tally-Dalterel", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Close()
                        Exit Sub
                    End If
                End If

            Catch ex As Exception

            End Try

            ' Reached only when neither check above closed the form, or when the checks themselves
            ' threw.
            loadconfigSettings()

            cb_vchType.Visible = True
            Try
                RB_Date_ColumnName.Checked = True
                RB_VoucherType_Column.Checked = True
            Catch ex As Exception
            End Try

            Try
                grp_BrowseData.Visible = True
                txt_BrowsePath.Visible = False
                btn_BrowsePath.Visible = False
                Label8.Visible = False
                cb_worksheets.Visible = False

                Rb_ServiceJV_General.Visible = True
                Rb_ServiceJV_SingleRow.Visible = True
            Catch ex As Exception
            End Try

            Chk_AdditionalLedgers_Dr.Enabled = True
            Chk_AdditionalLedgers_Cr.Enabled = True
            ' Clears the shared Dr/Cr selections and add-button flags so a new session starts with
            ' none.
            GlobalVariable1.SerJv_dr1.Clear()
            GlobalVariable1.SerJv_Dr2.Clear()
            GlobalVariable1.SerJv_Cr1.Clear()
            GlobalVariable1.SerJv_Cr2.Clear()
            GlobalVariable1.btnAddDr = False
            GlobalVariable1.btnAddCr = False
            Me.BringToFront()

        Catch ex As Exception
        End Try
        ' This runs outside the outer Try, so it runs even when earlier steps failed, and it needs
        ' the combo to hold at least two items.
        cb_SelectJVDate.SelectedIndex = 1
    End Sub
    Protected Sub loadconfigSettings()
        Try
            Dim Cnn As New OleDbConnection
            Try
                ' The database file is found under the shared pfFolderPath folder.
                Cnn = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\E2TDB.mdb;Jet OLEDB:Database Password=;")
                Cnn.Open()

                Dim CmdStr As String = ""
                Try

                    ' Each CompanyName row is appended to the combo without clearing it first, so
                    ' a second call would list the names twice.
                    CmdStr = "Select CompanyName from ServicesConfiguration"
                    Dim cmd As New OleDbCommand(CmdStr)
                    cmd.Connection = Cnn
                    Dim drCMD As OleDbDataReader
                    drCMD = cmd.ExecuteReader()
                    While drCMD.Read
                        cb_selectConfigSettings.Items.Add(drCMD.Item(0))
                    End While
                    Cnn.Close()
                Catch ex As Exception
                    Cnn.Close()
                End Try
                ' Close is reached on both the success path and the error path, and closing an
                ' already closed OleDbConnection does nothing.
                Cnn.Close()
                ' EndPrb runs both after a successful read and after a failure, so the progress
                ' display ends in both cases.
                GlobalVariable1.EndPrb()
            Catch ex As Exception
                Cnn.Close()
                GlobalVariable1.EndPrb()
            End Try
        Catch ex As Exception
        End Try
    End Sub

End Class
