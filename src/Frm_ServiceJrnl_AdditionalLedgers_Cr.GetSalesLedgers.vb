' Loads ledger names over ODBC and offers them as choices in ten dropdowns on the form and in a
' grid column. The method opens the connection, reads every row into a list, drops duplicates, and
' then fills each control from that one list. The names also go into the shared lst field and from
' there into the shared MySource collection, which all ten dropdowns use for type-ahead. Any error
' in reading or in the column swap reaches the outer handler and is shown in a message box.
Imports System.Data.Odbc
Imports Newtonsoft.Json
Imports WINCER_Tab.CustomTabControl
Imports Capital
Imports System.Drawing.Drawing2D
Imports System.Runtime.CompilerServices

Partial Public Class Frm_ServiceJrnl_AdditionalLedgers_Cr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the ten ledger dropdowns and a grid column with the distinct ledger names read over
    ''' ODBC, and turns on type-ahead for the dropdowns. An error that ends the fill is shown to the
    ''' user and leaves the controls only partly filled.
    ''' </summary>
    Protected Sub GetSalesLedgers()
        ' Errors from the inner steps that are not caught locally end up here and are shown in a
        ' message box instead of being thrown to the caller.
        Try
            Try
                ' DropDown style lets the user type into the box, which the autocomplete set up
                ' later relies on. A failure on any of these lines is ignored, and the lines after
                ' it in this block are skipped.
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
            ' The items are cleared first so that calling the method again replaces the lists
            ' instead of adding to them.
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
            Dim TallyConn As OdbcConnection = Nothing

            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit process. ODBC data sources
            ' are registered separately for each bitness, so the DSN has to match the running
            ' process.
            If IntPtr.Size = 4 Then
                TallyConn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            ElseIf IntPtr.Size = 8 Then
                TallyConn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If
            Dim objStockitemlist As New List(Of String)
            Dim query As String = "Select $Name From Ledger"
            Dim Cmd As OdbcCommand = New OdbcCommand(query)
            Dim reader As OdbcDataReader = Nothing
            ' The Finally block closes the reader and the connection even when the read or the
            ' grid work fails. The exception still passes to the outer handler.
            Try
            TallyConn.Open()
            Cmd.Connection = TallyConn
            reader = Cmd.ExecuteReader()
            Dim objStockitem As String
            While reader.Read()

                ' Only the first column is read. A database null becomes an empty string through
                ' ToString.
                objStockitem = reader(0).ToString()
                objStockitemlist.Add(objStockitem)
            End While


            Dim newColumn As DataGridViewComboBoxColumn


            ' A new column is built on every call and then swapped in for the old one below.
            newColumn = New DataGridViewComboBoxColumn()
            newColumn.HeaderText = "Ledger Name"
            newColumn.Name = "LedgerName"
            newColumn.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
            Dim ledgerNames As New List(Of String)

            ' Remove duplicates
            ledgerNames.AddRange(objStockitemlist.Distinct())
            ' Step 1: Adding the search string to comboboxes dropdown list
            For i = 0 To ledgerNames.Count - 1
                cb_GSTSales.Items.Add(ledgerNames(i).ToString)
                cb_IGSTLedger.Items.Add(ledgerNames(i).ToString)
                cb_SGSTLedger.Items.Add(ledgerNames(i).ToString)
                cb_CGSTLedger.Items.Add(ledgerNames(i).ToString)
                cb_CessLedger.Items.Add(ledgerNames(i).ToString)
                cb_discountLedger.Items.Add(ledgerNames(i).ToString)
                Cbo_LedgerName1.Items.Add(ledgerNames(i).ToString)
                Cbo_LedgerName2.Items.Add(ledgerNames(i).ToString)
                Cbo_LedgerName3.Items.Add(ledgerNames(i).ToString)
                Cbo_LedgerName4.Items.Add(ledgerNames(i).ToString)

                newColumn.Items.Add(ledgerNames(i).ToString)
                ' lst is a field, not a local, and it is the source copied into MySource for
                ' autocomplete.
                lst.Add(ledgerNames(i).ToString)
            Next


            'step 3: Adding autocomplete to comboboxes

            Try
                ' All ten dropdowns share the single MySource collection, so anything added to it
                ' shows up in the suggestions of every box. An error here is swallowed and can
                ' leave some boxes without autocomplete.
                MySource.AddRange(lst.ToArray)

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

            Try

                ' The old LedgerName column is removed so the insert below does not add a second
                ' column with the same name. Any error from the removal is ignored, so the insert
                ' still runs.
                dgv_MutlipleColumnsEntry.Columns.Remove("LedgerName")
            Catch ex As Exception

            End Try

            Try
                ' The column is inserted at index 0. DisplayIndex is also set to 0 because a
                ' column's display order can differ from its index in the collection.
                dgv_MutlipleColumnsEntry.Columns.Insert(0, newColumn)
                dgv_MutlipleColumnsEntry.Columns("LedgerName").DisplayIndex = 0
                dgv_MutlipleColumnsEntry.Columns("LedgerName").SortMode = DataGridViewColumnSortMode.NotSortable
            Catch ex As Exception

            End Try



            Finally
                If reader IsNot Nothing Then reader.Close()
                TallyConn.Close()
            End Try

        Catch ex As Exception
            ' The form's title is used as the caption of the error box.
            System.Windows.Forms.MessageBox.Show(ex.Message, Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

End Class
