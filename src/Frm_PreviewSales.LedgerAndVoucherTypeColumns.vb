' Shows imported sales rows in a read-only grid, hides columns that hold no values, and adds
' ledger and voucher-type columns whose choices are read by ODBC queries. LoadLedgers fills the
' ledger lists that addLedgcolumn reads, and LoadVoucherTypes fills the voucher-type list that
' AddVoucherTypesCol reads and then empties. So each loader must run before the column builder
' that uses its list. Closing the form, by any route, turns the host application's alerts and
' screen updating back on.
Imports System.Data.Odbc
Partial Public Class Frm_PreviewSales
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every close, including the Close button path, so alerts and screen updating are
    ''' restored even when the form is dismissed another way.
    ''' </summary>
    Private Sub Frm_PreviewSales_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    Private Sub Frm_PreviewSales_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        dgv_PreviewData.ReadOnly = True
        ' Runs once at load, so it sees only the columns and rows the grid holds at that moment.
        MakeColumnsVisibleBasedOnCountOfValues()
        Me.Focus()
    End Sub
    Protected Sub MakeColumnsVisibleBasedOnCountOfValues()
        ' Any exception outside the per-column counting ends the loop silently, and the remaining
        ' columns keep their current visibility.
        Try
            ' Loop through each column in the DataGridView

            For col As Integer = 0 To dgv_PreviewData.Columns.Count - 1
                ' Stays 0 if counting throws, so the Else branch below also runs for that column.
                Dim count As Integer = 0
                ' Count the number of non-null or non-empty values in the column
                Try
                    ' Counts cells whose value is not Nothing and whose text is not empty. A cell
                    ' holding a single space still counts, so its column is shown.
                    count = dgv_PreviewData.Rows.Cast(Of DataGridViewRow)().Count(Function(row) row.Cells(col).Value IsNot Nothing AndAlso Not String.IsNullOrEmpty(row.Cells(col).Value.ToString()))
                Catch ex As Exception
                    ' The grouped columns are forced visible only when their flag is set, and the
                    ' headers are renamed only when InventoriesAvailable is set. Other empty
                    ' columns keep whatever visibility they already had.
                    If CCAvailable = True Then
                        If dgv_PreviewData.Columns(col).Name = "CostCategory" Or dgv_PreviewData.Columns(col).Name = "CostCentre" Or dgv_PreviewData.Columns(col).Name = "CCDebit" Or dgv_PreviewData.Columns(col).Name = "CCCredit" Then
                            dgv_PreviewData.Columns(col).Visible = True
                        End If
                    End If
                    If BWAvailable = True Then
                        If dgv_PreviewData.Columns(col).Name = "BillType" Or dgv_PreviewData.Columns(col).Name = "RefName" Or dgv_PreviewData.Columns(col).Name = "BWDebit" Or dgv_PreviewData.Columns(col).Name = "BWCredit" Or dgv_PreviewData.Columns(col).Name = "CreditPeriod" Then
                            dgv_PreviewData.Columns(col).Visible = True
                        End If
                    End If
                    If InventoriesAvailable = True Then
                        If dgv_PreviewData.Columns(col).Name = "ItemName" Or dgv_PreviewData.Columns(col).Name = "UOM" Or dgv_PreviewData.Columns(col).Name = "Rate" Or dgv_PreviewData.Columns(col).Name = "Quantity" Or dgv_PreviewData.Columns(col).Name = "LedgerItem" Then
                            dgv_PreviewData.Columns(col).Visible = True
                        End If
                        If dgv_PreviewData.Columns(col).Name = "BillDueDate" Then
                            dgv_PreviewData.Columns(col).HeaderText = "Due Date"
                        End If
                        If dgv_PreviewData.Columns(col).Name = "BuyerName" Then
                            dgv_PreviewData.Columns(col).HeaderText = "BuyerName/Seller Name/Buyers Debit Note No"
                        End If
                        If dgv_PreviewData.Columns(col).Name = "PartyLedgerName" Then
                            dgv_PreviewData.Columns(col).HeaderText = "PartyName"
                        End If
                    End If
                End Try

                ' Make the column visible if the count is greater than 0
                If count > 0 Then
                    ' Address is hidden even when it has values. Every other non-empty column is
                    ' shown.
                    If dgv_PreviewData.Columns(col).Name = "Address" Then
                        dgv_PreviewData.Columns(col).Visible = False
                    Else
                        dgv_PreviewData.Columns(col).Visible = True
                    End If

                Else
                    ' Example: a Rate column with every cell blank gives count 0. It becomes
                    ' visible only when InventoriesAvailable is True and otherwise is left as it
                    ' was.
                    If CCAvailable = True Then
                        If dgv_PreviewData.Columns(col).Name = "CostCategory" Or dgv_PreviewData.Columns(col).Name = "CostCentre" Or dgv_PreviewData.Columns(col).Name = "CCDebit" Or dgv_PreviewData.Columns(col).Name = "CCCredit" Then
                            dgv_PreviewData.Columns(col).Visible = True
                        End If
                    End If
                    If BWAvailable = True Then
                        If dgv_PreviewData.Columns(col).Name = "BillType" Or dgv_PreviewData.Columns(col).Name = "RefName" Or dgv_PreviewData.Columns(col).Name = "BWDebit" Or dgv_PreviewData.Columns(col).Name = "BWCredit" Or dgv_PreviewData.Columns(col).Name = "CreditPeriod" Then
                            dgv_PreviewData.Columns(col).Visible = True
                        End If
                    End If
                    If InventoriesAvailable = True Then
                        If dgv_PreviewData.Columns(col).Name = "ItemName" Or dgv_PreviewData.Columns(col).Name = "UOM" Or dgv_PreviewData.Columns(col).Name = "Rate" Or dgv_PreviewData.Columns(col).Name = "Quantity" Or dgv_PreviewData.Columns(col).Name = "LedgerItem" Then
                            dgv_PreviewData.Columns(col).Visible = True
                        End If
                        If dgv_PreviewData.Columns(col).Name = "BillDueDate" Then
                            dgv_PreviewData.Columns(col).HeaderText = "Due Date"
                        End If
                        If dgv_PreviewData.Columns(col).Name = "BuyerName" Then
                            dgv_PreviewData.Columns(col).HeaderText = "BuyerName/Seller Name/Buyers Debit Note No"
                        End If
                        If dgv_PreviewData.Columns(col).Name = "PartyLedgerName" Then
                            dgv_PreviewData.Columns(col).HeaderText = "PartyName"
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Both lists are cleared first, so a failed connection leaves them empty. There is no Catch,
    ''' so the exception reaches the caller.
    ''' </summary>
    Public Sub LoadLedgers()   ''load ledgers in another sub itself

        ListofLedgers.Clear()
        listOfledgerstoTest.Clear()

        Dim Conn As OdbcConnection = Nothing   ''storing connection with ODBC provider
        ' The DSN is picked by process bitness, because ODBC data sources are registered
        ' separately for 32-bit and 64-bit processes.
        If IntPtr.Size = 4 Then '32-bit system
            Conn = New OdbcConnection("DSN=TallyODBC_9000;" &
"PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

        ElseIf IntPtr.Size = 8 Then '64-bit system
            Conn = New OdbcConnection("DSN=TallyODBC64_9000;" &
"PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

        End If

        ' The query text goes unchanged to the ODBC driver. Rows arrive sorted by name, and the
        ' lists keep that order.
        Dim SQlquery As String = "Select $Name from Ledger order by $Name"
        Dim sqlcommand As OdbcCommand = New OdbcCommand(SQlquery)

        Try
            Conn.Open()

            sqlcommand.Connection = Conn

            Using reader As OdbcDataReader = sqlcommand.ExecuteReader()

                While reader.Read()

                    ListofLedgers.Add(reader(0).ToString())
                    ' Holds a lowercase copy at the same index as each original name, for
                    ' case-insensitive matching.
                    listOfledgerstoTest.Add(LCase(reader(0).ToString()))
                End While
            End Using
        Finally
            ' These run whether reading succeeds or throws, so the connection is always released.
            sqlcommand.Dispose()
            Conn.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Call after LoadLedgers. With an empty list the combo column has no choices.
    ''' </summary>
    Protected Sub addLedgcolumn()

        Try
            ' Remove throws when the column is absent, and that is ignored. Repeated calls
            ' therefore replace the column instead of adding a second one.
            dgv_PreviewData.Columns.Remove("Led_Name")
        Catch ex As Exception
        End Try


        Dim cbocolLed As New DataGridViewComboBoxColumn()
        cbocolLed.HeaderText = "LedgerName"
        cbocolLed.Name = "Led_Name"

        Dim myCategoryN As New List(Of String)

        ' Distinct keeps first-occurrence order, so ["Bank","Cash","Cash"] becomes ["Bank","Cash"]
        ' and the query's sort order survives.
        myCategoryN.AddRange((From ledgerName In ListofLedgers Select ledgerName).Distinct())

        For k As Integer = 0 To myCategoryN.Count - 1
            cbocolLed.Items.AddRange(myCategoryN(k))
        Next
        ' Inserting at index 2 shifts the existing columns from index 2 one place right.
        ' DisplayIndex is then set to match.
        dgv_PreviewData.Columns.Insert(2, cbocolLed)
        dgv_PreviewData.Columns("Led_Name").Width = 200
        dgv_PreviewData.Columns("Led_Name").DisplayIndex = 2
        dgv_PreviewData.Columns("Led_Name").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("Led_Name").HeaderCell.Style.ForeColor = Color.Red
    End Sub
    ''' <summary>
    ''' Uses the same Led_Name slot as addLedgcolumn, so either method replaces the other's column.
    ''' This one is a free-text column and needs no ledger list.
    ''' </summary>
    Public Sub LedgerColforExcel()
        Try
            dgv_PreviewData.Columns.Remove("Led_Name")
        Catch ex As Exception
        End Try

        Dim cbocolLed As New DataGridViewTextBoxColumn()
        cbocolLed.HeaderText = "LedgerName"
        cbocolLed.Name = "Led_Name"

        dgv_PreviewData.Columns.Insert(2, cbocolLed)
        dgv_PreviewData.Columns("Led_Name").Width = 200
        dgv_PreviewData.Columns("Led_Name").DisplayIndex = 2
        dgv_PreviewData.Columns("Led_Name").HeaderCell.Style.ForeColor = Color.Red
        dgv_PreviewData.Columns("Led_Name").SortMode = DataGridViewColumnSortMode.NotSortable

    End Sub
    Private Sub btn_Close_Click(sender As Object, e As EventArgs) Handles btn_Close.Click
        ' Only Yes sets the close flag, restores the host settings and closes. No leaves the form
        ' open and unchanged.
        If MessageBox.Show("This will close the form without saving the data. Do you want to close?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            GlobalVariable1.closeform = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Me.Close()
        End If
    End Sub
    Private Sub rb_Manual_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Manual.CheckedChanged
        ' Only hides the group. Unchecking Manual does not show it again here.
        If rb_Manual.Checked = True Then

            grp_CreateLedgers.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Follows the same connection and disposal pattern as LoadLedgers, but fills only one list.
    ''' </summary>
    Public Sub LoadVoucherTypes()

        ListofVoucherTypes.Clear()

        Dim Conn As OdbcConnection = Nothing   ''storing connection with ODBC provider
        If IntPtr.Size = 4 Then '32-bit system
            Conn = New OdbcConnection("DSN=TallyODBC_9000;" &
"PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

        ElseIf IntPtr.Size = 8 Then '64-bit system
            Conn = New OdbcConnection("DSN=TallyODBC64_9000;" &
"PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

        End If

        Dim SQlquery As String = "Select $Name from VoucherType order by $Name"
        Dim sqlcommand As OdbcCommand = New OdbcCommand(SQlquery)

        Try
            Conn.Open()

            sqlcommand.Connection = Conn

            Using reader As OdbcDataReader = sqlcommand.ExecuteReader()

                While reader.Read()

                    ListofVoucherTypes.Add(reader(0).ToString())
                End While
            End Using
        Finally
            sqlcommand.Dispose()
            Conn.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Inserts at index 3, next to the ledger column at index 2, and removes any earlier VchType
    ''' column first.
    ''' </summary>
    Sub AddVoucherTypesCol()

        Try
            dgv_PreviewData.Columns.Remove("VchType")
        Catch ex As Exception
        End Try


        Dim cbovchtype1 As New DataGridViewComboBoxColumn()
        cbovchtype1.HeaderText = "VchType"
        cbovchtype1.Name = "VchType"

        Dim myCategory1 As New List(Of String)

        myCategory1.AddRange((From voucherTypeName In ListofVoucherTypes Select voucherTypeName).Distinct())

        For i As Integer = 0 To myCategory1.Count - 1
            cbovchtype1.Items.AddRange(myCategory1(i))
        Next
        dgv_PreviewData.Columns.Insert(3, cbovchtype1)
        dgv_PreviewData.Columns("VchType").Width = 200
        dgv_PreviewData.Columns("VchType").DisplayIndex = 3
        dgv_PreviewData.Columns("VchType").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("VchType").HeaderCell.Style.ForeColor = Color.Red
        ' Empties the list after use, so LoadVoucherTypes must run again before the next call, or
        ' the combo will have no items.
        ListofVoucherTypes.Clear()
    End Sub
End Class
