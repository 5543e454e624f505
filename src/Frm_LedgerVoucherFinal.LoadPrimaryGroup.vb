' Fills a primary-group combo box from Tally through ODBC, reacts to the check boxes that show or
' hide it, and trims header-only columns from the active Excel sheet. Checking Chk_PrimaryGroup
' shows the combo and calls LoadPrimaryGroup. That method picks one of three queries by the
' checked scope radio button, then adds distinct, non-empty group names to the combo and its
' autocomplete list. Both check-box handlers write the same shared string flag,
' GlobalVariable1.DB_PriGrp_Status. Excel screen updating and alerts are switched off while the
' load runs and switched back on afterwards.
Imports System.Windows.Forms.DataVisualization.Charting
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deletes every column whose only non-blank cell is in row 1. It walks from the last used
    ''' column down to 1 because each deletion shifts the later columns left; a forward loop would
    ''' skip the column after each deleted one. For example, if column 3 of 5 holds only a header,
    ''' it is deleted and the old columns 4–5 become 3–4, which were already checked. Any exception
    ''' ends the scan silently and leaves the remaining columns as they are.
    ''' </summary>
    Private Sub TL_BlankColumn()
        Try
            Dim Column As Long
            Column = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            For c = Column To 1 Step -1
                ' CountA = 1 means exactly one non-blank cell anywhere in column c.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(c)) = 1 Then
                    ' The lone value must sit in row 1, so a column whose single value is in
                    ' another row is kept.
                    If Not Globals.ThisAddIn.Application.ActiveSheet.cells(1, c).value Is Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(c).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
#Region "Checked Changed"
    Private Sub Chk_PrimaryGroup_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PrimaryGroup.CheckedChanged
        Try
            If Chk_PrimaryGroup.Checked = True Then
                Cb_PrimaryGroupList.Visible = True
                ' The combo is refilled before the radio buttons are cleared, so the load sees the
                ' scope radio buttons as they were when the box was checked.
                Call LoadPrimaryGroup()
                Rb_Group.Checked = False
                Rb_Ledger.Checked = False
                Rb_Containing.Checked = False
                GlobalVariable1.DB_PriGrp_Status = "True"
                ' If both register flags are "True", the purchase block runs second and "Purchase
                ' Accounts" ends up selected. Each preset also checks Rb_Ledger again after it was
                ' cleared above, then selects all ledgers.
                If TCAAT_SalesRegisterLedgers = "True" Then
                    Cb_PrimaryGroupList.SelectedItem = "Sales Accounts"
                    Rb_Ledger.Checked = True
                    GlobalVariable1.SelectAll(Chk_SelectLedger)
                End If
                If TCAAT_PurchaseRegisterLedgers = "True" Then
                    Cb_PrimaryGroupList.SelectedItem = "Purchase Accounts"
                    Rb_Ledger.Checked = True
                    GlobalVariable1.SelectAll(Chk_SelectLedger)
                End If
            ElseIf Chk_PrimaryGroup.Checked = False Then
                ' Unchecking only hides the combo; its items and selection stay in place for the
                ' next time it is shown.
                Cb_PrimaryGroupList.Visible = False
                GlobalVariable1.DB_PriGrp_Status = "False"
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the combo from scratch: it clears the items, lst1 and MySource1, then adds the
    ''' placeholder at index 0 and "All" at index 1. If none of the three scope radio buttons is
    ''' checked, only those two fixed entries remain and no index is selected.
    ''' </summary>
    Private Sub LoadPrimaryGroup()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        Cb_PrimaryGroupList.Items.Clear()
        lst1.Clear()
        MySource1.Clear()
        Cb_PrimaryGroupList.Items.Add("--Please Select Pri.Group--")
        Cb_PrimaryGroupList.Items.Add("All")
        If Rb_All_Ledgers.Checked = True Then
            Try
                Dim tallyOdbcConnection1 As New Odbc.OdbcConnection
                Dim dt_AllLedger As New DataTable
                Try
                    ' IntPtr.Size gives the process bitness. A 4-byte pointer means a 32-bit
                    ' process, which uses TallyODBC_9000; an 8-byte pointer means 64-bit, which
                    ' uses TallyODBC64_9000. If construction fails, the empty connection from the
                    ' line above is kept, Open fails, and the outer Catch shows the message.
                    If IntPtr.Size = 4 Then
                        tallyOdbcConnection1 = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        tallyOdbcConnection1 = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim strLed As String = ""
                ' Returns the primary group of every group with a non-zero opening balance,
                ' balance or cash flow, so the same name can come back many times.
                strLed = "Select $_PrimaryGroup From Groups Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                Try
                    tallyOdbcConnection1.Open()
                    Dim da As New Odbc.OdbcDataAdapter(strLed, tallyOdbcConnection1)
                    da.Fill(dt_AllLedger)
                    tallyOdbcConnection1.Close()
                Finally
                    tallyOdbcConnection1.Dispose()
                End Try
                Dim row As DataRow
                For Each row In dt_AllLedger.Rows
                    ' Removes duplicates against everything already in the combo, including the
                    ' two fixed entries. DBNull and empty values are skipped. For example, the
                    ' rows "Sales Accounts", "Sales Accounts", DBNull add one item.
                    If Cb_PrimaryGroupList.Items.Contains(row.Item(0)) = True Then
                    ElseIf IsDBNull(row.Item(0)) OrElse row.Item(0) = Nothing Then
                    Else
                        Cb_PrimaryGroupList.Items.Add(row.Item(0))
                        ' lst1 tracks only the names loaded from Tally, so the placeholder and
                        ' "All" never appear as autocomplete suggestions.
                        lst1.Add(row.Item(0))
                    End If
                Next
                Try
                    MySource1.AddRange(lst1.ToArray)
                    Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource1
                    Cb_PrimaryGroupList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cb_PrimaryGroupList.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                ' Selects the placeholder after a successful load; the Catch does the same so a
                ' failed load also ends on index 0.
                Cb_PrimaryGroupList.SelectedIndex = 0
            Catch ex As Exception
                Cb_PrimaryGroupList.SelectedIndex = 0
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        ElseIf Rb_Exp_Ledgers.Checked = True Then
            Try
                Dim tallyOdbcConnection1 As New Odbc.OdbcConnection
                Dim dt_AllLedger As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        tallyOdbcConnection1 = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        tallyOdbcConnection1 = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim strLed As String = ""
                ' Same balance filter as the all-ledgers branch, but read from the
                ' LedgerUnderExpensesGroup collection.
                strLed = "Select $_PrimaryGroup From LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                Try
                    tallyOdbcConnection1.Open()
                    Dim da As New Odbc.OdbcDataAdapter(strLed, tallyOdbcConnection1)
                    da.Fill(dt_AllLedger)
                    tallyOdbcConnection1.Close()
                Finally
                    tallyOdbcConnection1.Dispose()
                End Try
                Dim row As DataRow
                For Each row In dt_AllLedger.Rows
                    If Cb_PrimaryGroupList.Items.Contains(row.Item(0)) = True Then
                    ElseIf IsDBNull(row.Item(0)) OrElse row.Item(0) = Nothing Then
                    Else
                        Cb_PrimaryGroupList.Items.Add(row.Item(0))
                        lst1.Add(row.Item(0))
                    End If
                Next
                Try
                    MySource1.AddRange(lst1.ToArray)
                    Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource1
                    Cb_PrimaryGroupList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cb_PrimaryGroupList.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                Cb_PrimaryGroupList.SelectedIndex = 0
            Catch ex As Exception
                Cb_PrimaryGroupList.SelectedIndex = 0
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        ElseIf Rb_Ext_Revenue.Checked = True Then
            Try
                Dim tallyOdbcConnection1 As New Odbc.OdbcConnection
                Dim dt_AllLedger As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        tallyOdbcConnection1 = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        tallyOdbcConnection1 = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim strLed As String = ""
                ' Limits the results to six named income and expense primary groups, each still
                ' needing a non-zero balance or flow. At most those six names are added after the
                ' two fixed entries.
                strLed = "Select $_PrimaryGroup From ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)"
                Try
                    tallyOdbcConnection1.Open()
                    Dim da As New Odbc.OdbcDataAdapter(strLed, tallyOdbcConnection1)
                    da.Fill(dt_AllLedger)
                    tallyOdbcConnection1.Close()
                Finally
                    tallyOdbcConnection1.Dispose()
                End Try
                Dim row As DataRow
                For Each row In dt_AllLedger.Rows
                    If Cb_PrimaryGroupList.Items.Contains(row.Item(0)) = True Then
                    ElseIf IsDBNull(row.Item(0)) OrElse row.Item(0) = Nothing Then
                    Else
                        Cb_PrimaryGroupList.Items.Add(row.Item(0))
                        lst1.Add(row.Item(0))
                    End If
                Next
                Try
                    MySource1.AddRange(lst1.ToArray)
                    Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource1
                    Cb_PrimaryGroupList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cb_PrimaryGroupList.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                Cb_PrimaryGroupList.SelectedIndex = 0
            Catch ex As Exception
                Cb_PrimaryGroupList.SelectedIndex = 0
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
        ' Every branch catches its own errors, so the progress bar ends and the Excel settings are
        ' restored whichever branch ran.
        EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Does the same for the second combo and its radio buttons, without the sales or purchase
    ''' presets. It writes the same DB_PriGrp_Status flag as the first handler, so toggling either
    ''' check box overwrites the value the other one set.
    ''' </summary>
    Private Sub Chk_PrimaryGroup1_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PrimaryGroup1.CheckedChanged
        Try
            If Chk_PrimaryGroup1.Checked = True Then
                Cb_PrimaryGroupList1.Visible = True
                Call LoadPrimaryGroup1()
                Rb_Group2.Checked = False
                Rb_Ledger2.Checked = False
                Rb_Containing2.Checked = False
                GlobalVariable1.DB_PriGrp_Status = "True"
            ElseIf Chk_PrimaryGroup1.Checked = False Then
                Cb_PrimaryGroupList1.Visible = False
                GlobalVariable1.DB_PriGrp_Status = "False"
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region
End Class
