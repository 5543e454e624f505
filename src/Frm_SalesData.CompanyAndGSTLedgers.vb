' Switches the sales-data form between a live mode, which reads company and ledger names from
' Tally over ODBC, and a manual mode where the names are typed into text boxes.
' chk_LoadTallyData_CheckedChanged drives the switch. It flips the option checkboxes, swaps each
' combo box for its text box, and calls GetSalesLedgers, which in live mode runs three ledger
' loaders in a fixed order. Each loader opens its own connection, removes duplicate names, fills
' its combos and their autocomplete lists, and rebuilds the "LedgerName" column at position 0 of
' dgv_MutlipleColumnsEntry, so whichever loader runs last decides that column's drop-down items.
' Helper routines hide empty columns of dgv_SalesData, draw a percentage over a timer-driven
' progress bar, and set up typing with autocomplete in the grid's ledger editor.
Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hides each dgv_SalesData column that has no non-empty cell, except that the cost-centre and
    ''' bill-wise columns stay visible while their checkboxes are ticked. An exception outside the
    ''' per-column count stops the loop silently and leaves later columns as they were.
    ''' </summary>
    Protected Sub MakeColumnsVisibleBasedOnCountOfValues()
        Try
            For col As Integer = 0 To dgv_SalesData.Columns.Count - 1
                Dim countOfValues As Integer = 0
                Try
                    ' Counts the rows whose cell in this column is non-null and has non-empty
                    ' text. For example, cells Nothing, "" and "5" give 1, so the column is shown.
                    ' If counting throws, the count stays 0 and the column is hidden.
                    countOfValues = dgv_SalesData.Rows.Cast(Of DataGridViewRow)().Count(
                    Function(row) row.Cells(col).Value IsNot Nothing AndAlso
                                  Not String.IsNullOrEmpty(row.Cells(col).Value.ToString()))
                Catch ex As Exception
                End Try

                If countOfValues > 0 Then
                    dgv_SalesData.Columns(col).Visible = True
                Else
                    dgv_SalesData.Columns(col).Visible = False
                    ' Only columns that were just hidden reach this check, so ticking the box
                    ' brings back the named cost-centre columns even when they hold no values.
                    If chk_CostCentreDetails.Checked = True Then
                        If dgv_SalesData.Columns(col).Name = "CostCentre" Or dgv_SalesData.Columns(col).Name = "CostCentre" Or dgv_SalesData.Columns(col).Name = "CCDebit" Or dgv_SalesData.Columns(col).Name = "CCCredit" Then
                            dgv_SalesData.Columns(col).Visible = True
                        End If
                    End If

                    ' Works the same way for the bill-wise columns: when the box is ticked, they
                    ' are visible whether or not they have data.
                    If ch_BillWiseDetails.Checked = True Then
                        If dgv_SalesData.Columns(col).Name = "BillType" Or dgv_SalesData.Columns(col).Name = "BillRefName" Or dgv_SalesData.Columns(col).Name = "BWDebit" Or dgv_SalesData.Columns(col).Name = "BWCredit" Or dgv_SalesData.Columns(col).Name = "BillCreditPeriod" Then
                            dgv_SalesData.Columns(col).Visible = True
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Draws the percentage text centred on ProgressBar1 through CreateGraphics. The control does
    ''' not keep this drawing and wipes it on its next repaint, so it has to be redrawn after every
    ''' Refresh, as Timer1_Tick does.
    ''' </summary>
    Private Sub UpdatePBar()
        Dim x As Single, y As Single

        ' The percentage is Value / Maximum * 100, rounded by CInt with banker's rounding. For
        ' example, 1 of 8 gives 12.5, which becomes "12%", and 37 of 150 gives 24.67, which
        ' becomes "25%".
        Dim pstr As String = CStr(CInt(ProgressBar1.Value / ProgressBar1.Maximum * 100)).ToString & "%"

        Dim g As Graphics = ProgressBar1.CreateGraphics

        Dim sf As SizeF = g.MeasureString(pstr, ProgressBar1.Font, ProgressBar1.Width)
        ' Centres the text. With a bar 200 wide and text 30 wide, x = 100 - 15 = 85, and y is
        ' found the same way from the heights.
        x = ProgressBar1.Width / 2 - sf.Width / 2
        y = ProgressBar1.Height / 2 - sf.Height / 2
        g.DrawString(pstr, ProgressBar1.Font, Brushes.Black, x, y)
        g.Dispose()

    End Sub

    ''' <summary>
    ''' Each tick moves the bar forward by one step. Refresh repaints it and erases the old text, so
    ''' UpdatePBar must come after Refresh. The timer stops itself once Value reaches Maximum.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ProgressBar1.Increment(1)
        ProgressBar1.Refresh()
        UpdatePBar()
        If ProgressBar1.Value = ProgressBar1.Maximum Then
            Timer1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Ticking the box switches to live mode: Tally is checked, names are loaded into combos, and
    ''' voucher types are loaded. Unticking it switches to manual mode: text boxes are shown and the
    ''' grid gets a plain text ledger column.
    ''' </summary>
    Private Sub chk_LoadTallyData_CheckedChanged(sender As Object, e As EventArgs) Handles chk_LoadTallyData.CheckedChanged
        If chk_LoadTallyData.Checked = True Then
            ' Records the mode as the string "Yes" here and "No" in the manual branch.
            ConnectTally_Status = "Yes"
            ' Live mode hides every option and as-header checkbox, and the manual branch shows the
            ' same set again.
            chk_GSTSalesOPtion.Visible = False
            chk_IGSTOPtion.Visible = False
            chk_SGSTOption.Visible = False
            chk_CGSTOption.Visible = False
            chk_OthersOption.Visible = False
            chk_discountOption.Visible = False
            chk_roundoffOption.Visible = False
            chk_GSTSalesasHeader.Visible = False
            chk_IGSTAsLedger.Visible = False
            chk_SGSTAsLedger.Visible = False
            chk_CGSTasHeader.Visible = False
            chk_CessAsHeader.Visible = False
            chk_discountAsHeader.Visible = False
            chk_roundoffAsHeader.Visible = False
            Try
                ' The result of the check is read from TallyNtOpen right after this call.
                CheckIfTallyOpen()
                If TallyNtOpen = "Yes" Then
                    ' Unticking raises CheckedChanged again, so the manual branch runs inside this
                    ' call. After it returns, this call ends without running the live-mode steps
                    ' below.
                    chk_LoadTallyData.Checked = False
                    Exit Sub
                Else
                    ' Company names are loaded before the ledgers, and the company combo only
                    ' becomes visible once it has been filled.
                    GetCompanyNames()
                    'Get Sales Ledgers Names for including in the cb_GSTSales
                    cb_CompanyName.Visible = True
                    txt_CompanyName.Visible = False
                    ' The box is ticked at this point, so GetSalesLedgers takes its live branch
                    ' and fills every ledger combo from Tally before they are shown.
                    GetSalesLedgers()
                    cb_CessLedger.Visible = True
                    txt_CessLedger.Visible = False
                    cb_CGSTLedger.Visible = True
                    txt_CGSTLedger.Visible = False
                    cb_IGSTLedger.Visible = True
                    txt_IGSTLedger.Visible = False
                    cb_SGSTLedger.Visible = True
                    txt_SGSTLedger.Visible = False
                    cb_discountLedger.Visible = True
                    txt_DiscountLedger.Visible = False
                    cb_roundoffLedger.Visible = True
                    txt_RoundOffLedger.Visible = False
                    cb_GSTSales.Visible = True
                    txt_GSTSales.Visible = False
                    rb_ParentIGST.Visible = True
                    rb_ParentSGSTCGST.Visible = True
                    Try
                        Dim v As String = ""
                        ' Setting the placeholder and then restoring the previous item raises a
                        ' selection change even when the value ends up the same. If nothing is
                        ' selected, ToString throws and the whole step is skipped.
                        v = cb_ColumnToSegragateCGSTSGST.SelectedItem.ToString()
                        cb_ColumnToSegragateCGSTSGST.SelectedItem = "---------------Select Column---------------" 'Identifies change made
                        cb_ColumnToSegragateCGSTSGST.SelectedItem = v
                    Catch ex As Exception

                    End Try

                    ' The option to connect to Tally voucher types is offered only in live mode;
                    ' the manual branch unticks and hides it.
                    chk_ConnectToTallyTransType.Checked = True
                    chk_ConnectToTallyTransType.Visible = True
                End If
            Catch ex1 As Exception
                ' Any failure in the live setup turns the add-in host's screen updating back on;
                ' the rest of the handler then carries on.
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try

            ' Using the header as the ledger name is offered only in manual mode.
            Chk_HeaderAsLedgerName.Visible = False

            Try
                ' The voucher-type radio button is selected before Load_VoucherTypes runs.
                RB_VoucherType_Column.Checked = False
                RB_VoucherType.Checked = True
                Load_VoucherTypes()
            Catch ex As Exception

            End Try
            ' Selects the first company when any were read. If Tally returned none, or the read
            ' failed, the combo is left with no selection.
            If cb_CompanyName.Items.Count > 0 Then
                cb_CompanyName.SelectedIndex = 0
            End If
            Exit Sub
        Else
            ConnectTally_Status = "No"
            Try
                ' DropDownList stops free typing in the combos. The live loaders switch them back
                ' to DropDown so autocomplete can work.
                cb_GSTSales.DropDownStyle = ComboBoxStyle.DropDownList
                cb_IGSTLedger.DropDownStyle = ComboBoxStyle.DropDownList
                cb_SGSTLedger.DropDownStyle = ComboBoxStyle.DropDownList
                cb_CGSTLedger.DropDownStyle = ComboBoxStyle.DropDownList
                cb_CessLedger.DropDownStyle = ComboBoxStyle.DropDownList
                cb_discountLedger.DropDownStyle = ComboBoxStyle.DropDownList
                cb_roundoffLedger.DropDownStyle = ComboBoxStyle.DropDownList
            Catch ex As Exception

            End Try

            chk_GSTSalesOPtion.Visible = True
            chk_IGSTOPtion.Visible = True
            chk_SGSTOption.Visible = True
            chk_CGSTOption.Visible = True
            chk_OthersOption.Visible = True
            chk_discountOption.Visible = True
            chk_roundoffOption.Visible = True
            chk_GSTSalesasHeader.Visible = True
            chk_IGSTAsLedger.Visible = True
            chk_SGSTAsLedger.Visible = True
            chk_CGSTasHeader.Visible = True
            chk_CessAsHeader.Visible = True
            chk_discountAsHeader.Visible = True
            chk_roundoffAsHeader.Visible = True
            Try
                Dim w As String = ""
                w = cb_ColumnToSegragateCGSTSGST.SelectedItem.ToString()
                cb_ColumnToSegragateCGSTSGST.SelectedItem = "---------------Select Column---------------" 'Identifies change made
                ' Restores the previous item after the placeholder so a selection change is raised
                ' in manual mode as well.
                cb_ColumnToSegragateCGSTSGST.SelectedItem = w
            Catch ex As Exception

            End Try

            LoadGSTSalesDetails()

            txt_CompanyName.Visible = True
            cb_CompanyName.Visible = False
            cb_CessLedger.Visible = False
            txt_CessLedger.Visible = True
            cb_CGSTLedger.Visible = False
            txt_CGSTLedger.Visible = True
            cb_IGSTLedger.Visible = False
            txt_IGSTLedger.Visible = True
            cb_SGSTLedger.Visible = False
            txt_SGSTLedger.Visible = True
            cb_discountLedger.Visible = False
            txt_DiscountLedger.Visible = True
            cb_roundoffLedger.Visible = False
            txt_RoundOffLedger.Visible = True
            cb_GSTSales.Visible = False
            txt_GSTSales.Visible = True
            rb_ParentIGST.Visible = False
            rb_ParentSGSTCGST.Visible = False
            chk_ConnectToTallyTransType.Checked = False
            chk_ConnectToTallyTransType.Visible = False

            ' The box is unticked at this point, so GetSalesLedgers takes its manual branch and
            ' replaces the grid's ledger combo column with a text column.
            GetSalesLedgers()

            Chk_HeaderAsLedgerName.Visible = True
            ' In manual mode the voucher type list is cleared and the text defaults to "Sales".
            Cbo_Conect2TallyVchType.Items.Clear()
            Cbo_Conect2TallyVchType.Text = "Sales"
            ' Fills the manual company name box with a default value that the user can overwrite.
            txt_CompanyName.Text = "ABC Enterprises"
        End If
    End Sub

    ''' <summary>
    ''' Reads company names from Tally, drops duplicates, and fills cb_CompanyName and its
    ''' autocomplete list. Any error is swallowed, which leaves the combo empty.
    ''' </summary>
    Protected Sub GetCompanyNames()
        Dim lst As New List(Of String)
        Dim MySource As New AutoCompleteStringCollection
        Try
            ' DropDown style allows typing, which the SuggestAppend autocomplete below needs.
            cb_CompanyName.DropDownStyle = ComboBoxStyle.DropDown
            cb_CompanyName.Items.Clear()
            Dim DbConn As Odbc.OdbcConnection = Nothing
            ' Picks the DSN by process bitness, 4-byte pointers for 32-bit and 8-byte for 64-bit,
            ' because an ODBC data source must match the bitness of the process.
            If IntPtr.Size = 4 Then
                DbConn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            ElseIf IntPtr.Size = 8 Then
                DbConn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If

            Dim CNames As New List(Of String)
            Dim CmdString As String = "Select $Name From Company"
            Dim Cmd As New Odbc.OdbcCommand(CmdString)
            Try
            DbConn.Open()
            Cmd.Connection = DbConn
            Dim dr As Odbc.OdbcDataReader = Cmd.ExecuteReader()
            While dr.Read
                CNames.Add(dr(0).ToString)

            End While
            Dim UniqueGst As New List(Of String)
            ' Distinct keeps the first occurrence of each name in read order, so A, B, A becomes
            ' A, B.
            UniqueGst.AddRange(CNames.Distinct())
            For i As Integer = 0 To UniqueGst.Count - 1
                cb_CompanyName.Items.Add(UniqueGst(i).ToString)
                lst.Add(UniqueGst(i).ToString)
            Next
            MySource.AddRange(lst.ToArray)
            cb_CompanyName.AutoCompleteCustomSource = MySource
            cb_CompanyName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CompanyName.AutoCompleteSource = AutoCompleteSource.CustomSource
            Finally
                ' The connection is closed whether or not reading succeeded.
                DbConn.Close()
            End Try
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the "LedgerName" column of dgv_MutlipleColumnsEntry: a combo column from Tally in
    ''' live mode, a text column in manual mode.
    ''' </summary>
    Protected Sub GetSalesLedgers()
        Try
            If chk_LoadTallyData.Checked = True Then
                ' The three loaders run in this order, and each one replaces the "LedgerName"
                ' column, so the grid keeps GSTRelatedOtherLedgers' full ledger list. The loaders
                ' have no Catch around their database work, so if one of them fails, the message
                ' box below shows the error and the loaders after it are skipped.
                GSTRelatedLedgers()
                IGSTCGSTSGSTRelatedSales() ' Added to add all ledgers
                GSTRelatedOtherLedgers()

            Else
                'Manual Entry

                Dim col As New DataGridViewTextBoxColumn
                col.HeaderText = "Ledger Name"
                col.Name = "LedgerName"

                Try
                    ' Removing a column by a name that does not exist throws, so this Try lets the
                    ' column be built the first time.
                    dgv_MutlipleColumnsEntry.Columns.Remove("LedgerName")
                Catch ex As Exception

                End Try

                Try
                    ' Inserting at index 0 and forcing DisplayIndex 0 keeps the ledger column
                    ' leftmost even if the user has reordered the columns.
                    dgv_MutlipleColumnsEntry.Columns.Insert(0, col)
                    dgv_MutlipleColumnsEntry.Columns.Item("LedgerName").DisplayIndex = 0

                    dgv_MutlipleColumnsEntry.Columns.Item("LedgerName").SortMode = DataGridViewColumnSortMode.NotSortable
                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reads income and expense ledger names from Tally into cb_GSTSales and a new grid combo
    ''' column. Which account groups are read depends on the mode.
    ''' </summary>
    Private Sub GSTRelatedLedgers()
        Dim lst As New List(Of String)
        Dim MySource As New AutoCompleteStringCollection
        Try
            cb_GSTSales.DropDownStyle = ComboBoxStyle.DropDown
        Catch ex As Exception

        End Try
        cb_GSTSales.Items.Clear()
        Dim DbConn As Odbc.OdbcConnection = Nothing
        If IntPtr.Size = 4 Then
            DbConn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf IntPtr.Size = 8 Then
            DbConn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If

        Dim GSTSales As New List(Of String)
        Dim CmdString As String = Nothing
        ' A purchase return reads only purchase and expense groups. Otherwise, RB_Sales_Purchase
        ' reads both the sales/income and the purchase/expense groups, and the default reads only
        ' sales/income groups.
        If CheckReturnvalue = "purchasereturn" Then
            CmdString = "Select $Name From ListofAllLedgers Where $_PrimaryGroup = ""Purchase Accounts"" Or $_PrimaryGroup = ""Direct Expenses"" Or $_PrimaryGroup = ""Indirect Expenses"""
        Else

            If RB_Sales_Purchase.Checked = True Then
                CmdString = "Select $Name From ListofAllLedgers Where $_PrimaryGroup = ""Sales Accounts"" Or $_PrimaryGroup = ""Direct Incomes"" Or $_PrimaryGroup = ""Indirect Incomes"" Or $_PrimaryGroup = ""Purchase Accounts"" Or $_PrimaryGroup = ""Direct Expenses"" Or $_PrimaryGroup = ""Indirect Expenses"""
            Else
                CmdString = "Select $Name From ListofAllLedgers Where $_PrimaryGroup = ""Sales Accounts"" Or $_PrimaryGroup = ""Direct Incomes"" Or $_PrimaryGroup = ""Indirect Incomes"""
            End If

        End If

        Dim Cmd As New Odbc.OdbcCommand(CmdString)
        Try
        ' Errors from opening or reading leave through the Finally, which closes the connection,
        ' and are shown by GetSalesLedgers.
        DbConn.Open()
        Cmd.Connection = DbConn
        Dim dr As Odbc.OdbcDataReader = Cmd.ExecuteReader()
        While dr.Read
            GSTSales.Add(dr(0).ToString)
        End While

        ' The grid column gets the same de-duplicated names as cb_GSTSales.
        Dim col As New DataGridViewComboBoxColumn
        col.HeaderText = "Ledger Name"
        col.Name = "LedgerName"
        col.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
        Dim UniqueGst As New List(Of String)
        UniqueGst.AddRange(GSTSales.Distinct())
        For i As Integer = 0 To UniqueGst.Count - 1
            cb_GSTSales.Items.Add(UniqueGst(i).ToString)
            col.Items.Add(UniqueGst(i).ToString)
            lst.Add(UniqueGst(i).ToString)
        Next
        Try
            MySource.AddRange(lst.ToArray)
            cb_GSTSales.AutoCompleteCustomSource = MySource
            cb_GSTSales.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_GSTSales.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception

        End Try

        Try
            dgv_MutlipleColumnsEntry.Columns.Remove("LedgerName")
        Catch ex As Exception

        End Try

        Try
            dgv_MutlipleColumnsEntry.Columns.Insert(0, col)
            dgv_MutlipleColumnsEntry.Columns.Item("LedgerName").DisplayIndex = 0

            dgv_MutlipleColumnsEntry.Columns.Item("LedgerName").SortMode = DataGridViewColumnSortMode.NotSortable
        Catch ex As Exception

        End Try

        Finally
            DbConn.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Reads ledgers in the "Duties &amp; Taxes" group and gives the same list to the IGST, SGST
    ''' and CGST combos and to the grid column.
    ''' </summary>
    Private Sub IGSTCGSTSGSTRelatedSales()
        Dim lst As New List(Of String)
        Dim MySource As New AutoCompleteStringCollection
        Try
            cb_IGSTLedger.DropDownStyle = ComboBoxStyle.DropDown
            cb_SGSTLedger.DropDownStyle = ComboBoxStyle.DropDown
            cb_CGSTLedger.DropDownStyle = ComboBoxStyle.DropDown
        Catch ex As Exception

        End Try

        cb_IGSTLedger.Items.Clear()
        cb_SGSTLedger.Items.Clear()
        cb_CGSTLedger.Items.Clear()

        Dim DbConn As Odbc.OdbcConnection = Nothing
        If IntPtr.Size = 4 Then
            DbConn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf IntPtr.Size = 8 Then
            DbConn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If

        Dim GSTSales As New List(Of String)
        Dim CmdString As String = "Select $Name From ListofAllLedgers Where $_PrimaryGroup = ""Duties & Taxes"""

        Dim Cmd As New Odbc.OdbcCommand(CmdString)
        Try
        DbConn.Open()
        Cmd.Connection = DbConn
        Dim dr As Odbc.OdbcDataReader = Cmd.ExecuteReader()
        While dr.Read
            GSTSales.Add(dr(0).ToString)
        End While

        Dim col As New DataGridViewComboBoxColumn
        col.HeaderText = "Ledger Name"
        col.Name = "LedgerName"
        col.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
        Dim UniqueGst As New List(Of String)
        UniqueGst.AddRange(GSTSales.Distinct())
        ' All three tax combos receive identical items, so a name can be chosen for any of the
        ' three tax types.
        For i As Integer = 0 To UniqueGst.Count - 1
            cb_IGSTLedger.Items.Add(UniqueGst(i).ToString)
            cb_SGSTLedger.Items.Add(UniqueGst(i).ToString)
            cb_CGSTLedger.Items.Add(UniqueGst(i).ToString)
            col.Items.Add(UniqueGst(i).ToString)
            lst.Add(UniqueGst(i).ToString)
        Next
        Try
            MySource.AddRange(lst.ToArray)
            ' A single autocomplete collection instance is assigned to all three combos.
            cb_IGSTLedger.AutoCompleteCustomSource = MySource
            cb_IGSTLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_IGSTLedger.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_CGSTLedger.AutoCompleteCustomSource = MySource
            cb_CGSTLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CGSTLedger.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_SGSTLedger.AutoCompleteCustomSource = MySource
            cb_SGSTLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_SGSTLedger.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception

        End Try

        Try
            dgv_MutlipleColumnsEntry.Columns.Remove("LedgerName")
        Catch ex As Exception

        End Try

        Try
            dgv_MutlipleColumnsEntry.Columns.Insert(0, col)
            dgv_MutlipleColumnsEntry.Columns.Item("LedgerName").DisplayIndex = 0

            dgv_MutlipleColumnsEntry.Columns.Item("LedgerName").SortMode = DataGridViewColumnSortMode.NotSortable
        Catch ex As Exception

        End Try

        Finally
            DbConn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads every ledger, with no group filter, for the cess, discount and round-off combos.
    ''' Because GetSalesLedgers calls this loader last, its list becomes the grid's ledger column.
    ''' </summary>
    Private Sub GSTRelatedOtherLedgers()
        Dim lst As New List(Of String)
        Dim MySource As New AutoCompleteStringCollection
        Try
            cb_CessLedger.DropDownStyle = ComboBoxStyle.DropDown
            cb_discountLedger.DropDownStyle = ComboBoxStyle.DropDown
            cb_roundoffLedger.DropDownStyle = ComboBoxStyle.DropDown
        Catch ex As Exception

        End Try

        cb_CessLedger.Items.Clear()
        cb_discountLedger.Items.Clear()
        cb_roundoffLedger.Items.Clear()

        Dim DbConn As Odbc.OdbcConnection = Nothing
        If IntPtr.Size = 4 Then
            DbConn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf IntPtr.Size = 8 Then
            DbConn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If

        Dim GSTSales As New List(Of String)
        ' There is no Where clause here, so this list is a superset of the lists the two earlier
        ' loaders read.
        Dim CmdString As String = "Select $Name From ListofAllLedgers"

        Dim Cmd As New Odbc.OdbcCommand(CmdString)
        Try
        DbConn.Open()
        Cmd.Connection = DbConn
        Dim dr As Odbc.OdbcDataReader = Cmd.ExecuteReader()
        While dr.Read
            GSTSales.Add(dr(0).ToString)
        End While

        Dim col As New DataGridViewComboBoxColumn
        col.HeaderText = "Ledger Name"
        col.Name = "LedgerName"
        col.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
        Dim UniqueGst As New List(Of String)
        UniqueGst.AddRange(GSTSales.Distinct())
        For i As Integer = 0 To UniqueGst.Count - 1
            cb_CessLedger.Items.Add(UniqueGst(i).ToString)
            cb_discountLedger.Items.Add(UniqueGst(i).ToString)
            cb_roundoffLedger.Items.Add(UniqueGst(i).ToString)
            col.Items.Add(UniqueGst(i).ToString)
            lst.Add(UniqueGst(i).ToString)
        Next
        Try
            MySource.AddRange(lst.ToArray)
            cb_CessLedger.AutoCompleteCustomSource = MySource
            cb_CessLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CessLedger.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_discountLedger.AutoCompleteCustomSource = MySource
            cb_discountLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_discountLedger.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_roundoffLedger.AutoCompleteCustomSource = MySource
            cb_roundoffLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_roundoffLedger.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception

        End Try

        Try
            dgv_MutlipleColumnsEntry.Columns.Remove("LedgerName")
        Catch ex As Exception

        End Try

        Try
            ' This is the last column insert in the live sequence, so it is the one that stays in
            ' the grid.
            dgv_MutlipleColumnsEntry.Columns.Insert(0, col)
            dgv_MutlipleColumnsEntry.Columns.Item("LedgerName").DisplayIndex = 0

            dgv_MutlipleColumnsEntry.Columns.Item("LedgerName").SortMode = DataGridViewColumnSortMode.NotSortable
        Catch ex As Exception

        End Try

        Finally
            DbConn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Closes the drop-down on any key press in the ledger editor, so typed text goes to
    ''' autocomplete instead of scrolling the list.
    ''' </summary>
    Private Sub Dgv_MultiCols_KeyDown(sender As Object, e As KeyEventArgs) Handles Dgv_MultiCols.KeyDown
        Dgv_MultiCols.DroppedDown = False
    End Sub

    ''' <summary>
    ''' When a cell in column 0 enters edit mode, its ComboBox editor is set up for free typing with
    ''' SuggestAppend autocomplete.
    ''' </summary>
    Private Sub dgv_MutlipleColumnsEntry_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgv_MutlipleColumnsEntry.EditingControlShowing
        Try
            If dgv_MutlipleColumnsEntry.CurrentCell.ColumnIndex = 0 Then
                Dim cb As ComboBox = TryCast(e.Control, ComboBox)
                ' MySource and lst here are not the loaders' local variables; they refer to
                ' members declared outside these methods.
                MySource.AddRange(lst.ToArray)
                If cb IsNot Nothing Then
                    cb.DropDownStyle = ComboBoxStyle.DropDown
                    cb.AutoCompleteCustomSource = MySource
                    cb.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    cb.AutoCompleteSource = AutoCompleteSource.CustomSource
                End If
                ' Assigning the editing control to the WithEvents field moves the Handles
                ' Dgv_MultiCols.KeyDown subscription onto the editor that is currently active.
                Dgv_MultiCols = e.Control
            End If
        Catch ex As Exception
        End Try

    End Sub

End Class
