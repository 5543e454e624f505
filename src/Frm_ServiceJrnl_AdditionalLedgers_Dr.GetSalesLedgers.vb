' Fills the form's ledger pickers with ledger names read over ODBC from a local data source.
' GetSalesLedgers makes ten combo boxes editable and clears them. It then reads every $Name from
' Ledger, drops duplicates, and copies each name into all ten boxes, a new grid combo column and
' the shared lst list. Next it points each box's autocomplete at MySource, refilled from lst, and
' swaps the rebuilt column into dgv_MutlipleColumnsEntry at position 0.
Imports System.Data.Odbc
Imports Newtonsoft.Json

Partial Public Class Frm_ServiceJrnl_AdditionalLedgers_Dr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds every ledger picker from the ledger names in the local accounting data. A failed
    ''' connection or read is shown to the user and leaves the boxes empty.
    ''' </summary>
    Protected Sub GetSalesLedgers()

        Try
            Try
                ' DropDown style lets the user type into each box, which the autocomplete set up
                ' below relies on; any error here is ignored so loading still goes ahead.
                cb_GSTSales.DropDownStyle = ComboBoxStyle.DropDown
                cb_IGSTLedger.DropDownStyle = ComboBoxStyle.DropDown
                cb_SGSTLedger.DropDownStyle = ComboBoxStyle.DropDown
                cb_CGSTLedger.DropDownStyle = ComboBoxStyle.DropDown
                cb_CessLedger.DropDownStyle = ComboBoxStyle.DropDown
                cb_discountLedger.DropDownStyle = ComboBoxStyle.DropDown
                Cbo_LedgerName1.DropDownStyle = ComboBoxStyle.DropDown
                Cbo_LedgerName2.DropDownStyle = ComboBoxStyle.DropDown
                Cbo_LedgerName3.DropDownStyle = ComboBoxStyle.DropDown
                Cbo_LedgerName4.DropDownStyle = ComboBoxStyle.DropDown
            Catch ex As Exception
            End Try

            ' Clearing first means a repeated call replaces the names instead of appending a
            ' second copy of each.
            cb_GSTSales.Items.Clear()
            cb_IGSTLedger.Items.Clear()
            cb_SGSTLedger.Items.Clear()
            cb_CGSTLedger.Items.Clear()
            cb_CessLedger.Items.Clear()
            cb_discountLedger.Items.Clear()
            Cbo_LedgerName1.Items.Clear()
            Cbo_LedgerName2.Items.Clear()
            Cbo_LedgerName3.Items.Clear()
            Cbo_LedgerName4.Items.Clear()


            Dim Connection As OdbcConnection = Nothing
            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the DSN chosen has
            ' to match the bitness of the running process.
            If IntPtr.Size = 4 Then
                Connection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            ElseIf IntPtr.Size = 8 Then
                Connection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If


            Dim dtList As New List(Of String)
            ' The query returns a single column, which the loop below reads by index 0.
            Dim sqlquery As String = "Select $Name From Ledger"
            Dim cmd As New OdbcCommand(sqlquery)

            ' Open sits outside the Try that owns the Finally, so a failed open skips Close and
            ' goes straight to the outer message box.
            Connection.Open()
            Try
            cmd.Connection = Connection
            Dim dtReader As OdbcDataReader = cmd.ExecuteReader()
            Do While dtReader.Read()
                dtList.Add(dtReader(0).ToString)
            Loop

            ' Create DataGridViewComboBoxColumn for ledger names
            Dim comboBoxColumn As New DataGridViewComboBoxColumn()
            comboBoxColumn.HeaderText = "Ledger Name"
            comboBoxColumn.Name = "LedgerName"
            comboBoxColumn.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox


            Dim ledgerList As New List(Of String)
            ' Distinct keeps the first-seen order, so reading Cash, Sales, Cash gives Cash, Sales,
            ' and each box then gets two items.
            ledgerList.AddRange(dtList.Distinct())
            For i = 0 To ledgerList.Count - 1
                cb_GSTSales.Items.Add(ledgerList(i).ToString)
                cb_IGSTLedger.Items.Add(ledgerList(i).ToString)
                cb_SGSTLedger.Items.Add(ledgerList(i).ToString)
                cb_CGSTLedger.Items.Add(ledgerList(i).ToString)
                cb_CessLedger.Items.Add(ledgerList(i).ToString)
                cb_discountLedger.Items.Add(ledgerList(i).ToString)
                Cbo_LedgerName1.Items.Add(ledgerList(i).ToString)
                Cbo_LedgerName2.Items.Add(ledgerList(i).ToString)
                Cbo_LedgerName3.Items.Add(ledgerList(i).ToString)
                Cbo_LedgerName4.Items.Add(ledgerList(i).ToString)
                comboBoxColumn.Items.Add(ledgerList(i).ToString) ' Add ledger names
                ' lst is not cleared in this method, so it can still hold names from earlier
                ' calls; the Distinct below stops those from repeating in the autocomplete list.
                lst.Add(ledgerList(i).ToString)
            Next
            Try
                ' All ten boxes share this one collection, so clearing and refilling it once
                ' updates the suggestions in every box.
                MySource.Clear()
                MySource.AddRange(lst.Distinct().ToArray)
                cb_GSTSales.AutoCompleteCustomSource = MySource
                cb_GSTSales.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                cb_GSTSales.AutoCompleteSource = AutoCompleteSource.CustomSource
                cb_IGSTLedger.AutoCompleteCustomSource = MySource
                cb_IGSTLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                cb_IGSTLedger.AutoCompleteSource = AutoCompleteSource.CustomSource
                cb_SGSTLedger.AutoCompleteCustomSource = MySource
                cb_SGSTLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                cb_SGSTLedger.AutoCompleteSource = AutoCompleteSource.CustomSource
                cb_discountLedger.AutoCompleteCustomSource = MySource
                cb_discountLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                cb_discountLedger.AutoCompleteSource = AutoCompleteSource.CustomSource
                cb_CGSTLedger.AutoCompleteCustomSource = MySource
                cb_CGSTLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                cb_CGSTLedger.AutoCompleteSource = AutoCompleteSource.CustomSource
                cb_CessLedger.AutoCompleteCustomSource = MySource
                cb_CessLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                cb_CessLedger.AutoCompleteSource = AutoCompleteSource.CustomSource

                Cbo_LedgerName1.AutoCompleteCustomSource = MySource
                Cbo_LedgerName1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_LedgerName1.AutoCompleteSource = AutoCompleteSource.CustomSource

                Cbo_LedgerName2.AutoCompleteCustomSource = MySource
                Cbo_LedgerName2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_LedgerName2.AutoCompleteSource = AutoCompleteSource.CustomSource

                Cbo_LedgerName3.AutoCompleteCustomSource = MySource
                Cbo_LedgerName3.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_LedgerName3.AutoCompleteSource = AutoCompleteSource.CustomSource

                Cbo_LedgerName4.AutoCompleteCustomSource = MySource
                Cbo_LedgerName4.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_LedgerName4.AutoCompleteSource = AutoCompleteSource.CustomSource

            Catch ex As Exception
            End Try

            ' Add the new DataGridViewComboBoxColumn to the existing DataGridView
            Try
                ' Remove throws when no LedgerName column exists yet, as on the first call;
                ' swallowing that lets each call replace the column instead of adding a second one
                ' with the same name.
                dgv_MutlipleColumnsEntry.Columns.Remove("LedgerName")
            Catch ex As Exception
            End Try

            Try
                dgv_MutlipleColumnsEntry.Columns.Insert(0, comboBoxColumn)
                ' Insert(0) sets the column's place in the collection, while DisplayIndex sets
                ' where it appears on screen, and the two can differ once columns have been
                ' reordered.
                dgv_MutlipleColumnsEntry.Columns("LedgerName").DisplayIndex = 0 ' Move to first position
                dgv_MutlipleColumnsEntry.Columns("LedgerName").SortMode = DataGridViewColumnSortMode.NotSortable
            Catch ex As Exception
            End Try
            Finally
                ' Runs whether or not the read and the control updates succeed, so an opened
                ' connection is always closed.
                Connection.Close()
            End Try
        Catch ex As Exception
            ' Uses the form's caption as the title, so the user can tell which window reported the
            ' error.
            System.Windows.Forms.MessageBox.Show(ex.Message, Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

End Class
