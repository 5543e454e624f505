' Loads every ledger name from a local ODBC data source and offers them as choices in ten ledger
' combo boxes and in a combo column of the entry grid. The boxes are first set to editable and
' emptied. A connection matching the process bitness is then opened and the names are read and
' de-duplicated. The same list fills every picker and one shared autocomplete collection, and the
' grid column is removed and inserted again. Reader, command and connection are released in the
' Finally block whether loading succeeds or fails.
Imports System.Data.Odbc
Imports System.Linq

Partial Class Frm_AdditionalLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Refills every ledger picker on each call. Clearing first and replacing the grid column by
    ''' name let it run again without doubling entries or columns.
    ''' </summary>
    Protected Sub GetSalesLedgers()
        ' Gets the de-duplicated names in the same order as the combo items, so the autocomplete
        ' suggestions match the drop-down lists.
        Dim lsr As New List(Of String)
        Dim ldata As New AutoCompleteStringCollection
        Dim objCmdSelect As OdbcCommand = Nothing
        Dim objCnAccess As OdbcConnection = Nothing
        Dim drLedgers1 As OdbcDataReader = Nothing

        ' A failed connection or read is shown to the user. Because the items are cleared first, it
        ' leaves all the pickers empty.
        Try
            'make sure that the DropDownStyle is set to DropDown!
            Try
                ' Custom autocomplete needs a combo box the user can type into, so each box is set
                ' to DropDown. Errors are ignored so loading still goes on.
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
            Catch ex2 As Exception

            End Try

            ' Emptying the lists before the read stops a second load from adding every name twice.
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

            objCnAccess = Nothing
            ' The data source name is chosen from the pointer size of the running process. For any
            ' other size the connection stays Nothing, and Open then fails into the outer Catch.
            If IntPtr.Size = 4 Then
                ' 32-bit Process
                objCnAccess = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            ElseIf IntPtr.Size = 8 Then
                ' 64-bit Process
                objCnAccess = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If

            ' Holds every row as it was read, repeats included. The query returns a single column,
            ' read by index 0.
            Dim Ledgers1 = New List(Of String)
            Dim sqlStr1 As String
            'SQL statement to extract data
            sqlStr1 = "Select $Name From ListofAllLedgers"

            'Create the command to execute the SQL statement
            objCmdSelect = New OdbcCommand(sqlStr1)

            'Open the database connection
            objCnAccess.Open()

            'Set the connection that will be used by the command.
            objCmdSelect.Connection = objCnAccess

            'Execute the SQL statement, return DataReader
            drLedgers1 = objCmdSelect.ExecuteReader()

            'Loop till the end of the DataReader
            Do While drLedgers1.Read
                ' A null name becomes an empty string through ToString rather than stopping the
                ' loop.
                Ledgers1.Add(drLedgers1.Item(0).ToString)
            Loop

            ' The name "LedgerName" given below is the key later used to find, remove and place
            ' this column in the grid.
            Dim ComboBoxColoumn1 As New DataGridViewComboBoxColumn

            ComboBoxColoumn1.HeaderText = "Ledger Name"
            ComboBoxColoumn1.Name = "LedgerName"
            ComboBoxColoumn1.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox

            Dim distinctDatas As List(Of String)
            distinctDatas = New List(Of String)
            ' Repeated names are dropped with the default case-sensitive string comparison. For
            ' example, rows "Sales", "Cash", "Sales" give two items, but "Sales" and "sales" both
            ' stay.
            distinctDatas.AddRange(Ledgers1.Distinct())
            For as1 As Integer = 0 To distinctDatas.Count - 1
                cb_GSTSales.Items.Add(distinctDatas(as1).ToString)
                cb_IGSTLedger.Items.Add(distinctDatas(as1).ToString)
                cb_SGSTLedger.Items.Add(distinctDatas(as1).ToString)
                cb_CGSTLedger.Items.Add(distinctDatas(as1).ToString)
                cb_CessLedger.Items.Add(distinctDatas(as1).ToString)
                cb_discountLedger.Items.Add(distinctDatas(as1).ToString)
                Cbo_LedgerName1.Items.Add(distinctDatas(as1).ToString)
                Cbo_LedgerName2.Items.Add(distinctDatas(as1).ToString)
                Cbo_LedgerName3.Items.Add(distinctDatas(as1).ToString)
                Cbo_LedgerName4.Items.Add(distinctDatas(as1).ToString)
                ComboBoxColoumn1.Items.Add(distinctDatas(as1).ToString)

                ' Each name goes to all ten combo boxes, the grid column and the autocomplete list
                ' in one pass, so they all hold the same set.
                lsr.Add(distinctDatas(as1).ToString)
            Next

            Try
                ' One collection instance serves as the suggestion source for all ten boxes, so a
                ' later change to it shows up in every box.
                ldata.AddRange(lsr.ToArray())

                cb_GSTSales.AutoCompleteCustomSource = ldata
                cb_GSTSales.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                cb_GSTSales.AutoCompleteSource = AutoCompleteSource.CustomSource

                cb_IGSTLedger.AutoCompleteCustomSource = ldata
                cb_IGSTLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                cb_IGSTLedger.AutoCompleteSource = AutoCompleteSource.CustomSource

                cb_SGSTLedger.AutoCompleteCustomSource = ldata
                cb_SGSTLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                cb_SGSTLedger.AutoCompleteSource = AutoCompleteSource.CustomSource

                cb_discountLedger.AutoCompleteCustomSource = ldata
                cb_discountLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                cb_discountLedger.AutoCompleteSource = AutoCompleteSource.CustomSource

                cb_CGSTLedger.AutoCompleteCustomSource = ldata
                cb_CGSTLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                cb_CGSTLedger.AutoCompleteSource = AutoCompleteSource.CustomSource

                cb_CessLedger.AutoCompleteCustomSource = ldata
                cb_CessLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                cb_CessLedger.AutoCompleteSource = AutoCompleteSource.CustomSource

                Cbo_LedgerName1.AutoCompleteCustomSource = ldata
                Cbo_LedgerName1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_LedgerName1.AutoCompleteSource = AutoCompleteSource.CustomSource

                Cbo_LedgerName2.AutoCompleteCustomSource = ldata
                Cbo_LedgerName2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_LedgerName2.AutoCompleteSource = AutoCompleteSource.CustomSource

                Cbo_LedgerName3.AutoCompleteCustomSource = ldata
                Cbo_LedgerName3.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_LedgerName3.AutoCompleteSource = AutoCompleteSource.CustomSource

                Cbo_LedgerName4.AutoCompleteCustomSource = ldata
                Cbo_LedgerName4.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_LedgerName4.AutoCompleteSource = AutoCompleteSource.CustomSource

            Catch ex As Exception

            End Try

            'remove column and launch the ledger combo column
            Try
                ' On the first load there is no such column, so the exception from Remove is
                ' swallowed. On reloads this removes the old column before the new one is added.
                dgv_MutlipleColumnsEntry.Columns.Remove("LedgerName")
            Catch ex As Exception

            End Try

            Try
                ' Inserting at index 0 and also setting DisplayIndex 0 keeps the ledger column
                ' shown first even if the grid's display order differs from its column order.
                dgv_MutlipleColumnsEntry.Columns.Insert(0, ComboBoxColoumn1)
                dgv_MutlipleColumnsEntry.Columns("LedgerName").DisplayIndex = 0
                dgv_MutlipleColumnsEntry.Columns("LedgerName").SortMode = DataGridViewColumnSortMode.NotSortable
            Catch ex As Exception

            End Try

            'Close the connection to release system resources
            objCnAccess.Close()

        Catch objException As Exception
            ' Any failure in connecting, querying or filling is reported in a dialog titled with
            ' the form's caption.
            System.Windows.Forms.MessageBox.Show(objException.Message, Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Finally
            ' Cleanup runs on success and on error, and the reader is closed before its
            ' connection. Closing a connection that was already closed in the Try block is
            ' harmless.
            If drLedgers1 IsNot Nothing AndAlso Not drLedgers1.IsClosed Then drLedgers1.Close()
            If objCmdSelect IsNot Nothing Then objCmdSelect.Dispose()
            If objCnAccess IsNot Nothing Then objCnAccess.Close()
        End Try
    End Sub

End Class
