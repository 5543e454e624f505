' Shows purchase data in a read-only grid and adjusts which columns appear and how they are
' titled, using cell contents and the CCAvailable, BWAvailable and InventoriesAvailable flags. It
' reads ledger and voucher-type names over ODBC into shared lists, which then fill combo-box
' columns in the grid. Call LoadLedgers before addLedgcolumn and LoadVoucherTypes before
' AddVoucherTypesCol. AddVoucherTypesCol places VchType at index 3 when Led_Name exists, so adding
' the ledger column first keeps VchType just to its right.
Imports System.Data.SqlClient
Imports T_CAAT.GlobalVariable1
Imports System.Data.Odbc

Partial Public Class Frm_PreviewPurchase
    Inherits System.Windows.Forms.Form


    Private Sub Frm_PreviewPurchase_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        dgv_PreviewData.ReadOnly = True
        ' The grid is made read-only first, then column visibility is set from the rows already
        ' loaded.
        MakeColumnsVisibleBasedOnCountOfValues()

        Me.BringToFront()
    End Sub
    ''' <summary>
    ''' Columns are only shown here, never hidden, except Address. An empty column keeps its current
    ''' visibility unless it belongs to a group whose flag is True. Any exception outside the
    ''' per-column counting aborts the rest of the loop silently.
    ''' </summary>
    Protected Sub MakeColumnsVisibleBasedOnCountOfValues()
        Try


            For i = 0 To dgv_PreviewData.Columns.Count - 1
                Dim itemcount As Integer = 0
                Try
                    ' Counts rows whose cell is not Nothing and not blank after trimming. Example:
                    ' values "A", "  " and Nothing give a count of 1, so the column is shown.
                    ' Convert.ToString turns Nothing into "", so the Nothing test and the trim
                    ' test never fail on a null.
                    itemcount = (From row As DataGridViewRow In dgv_PreviewData.Rows Where Not row.Cells(i).Value Is Nothing And Not Convert.ToString(row.Cells(i).Value).Trim.Equals("")).Count
                Catch ex As Exception

                    ' If counting throws, itemcount stays 0, so the same group rules run again in
                    ' the Else branch below. This block only repeats that effect earlier.
                    If CCAvailable = True Then
                        If dgv_PreviewData.Columns.Item(i).Name = "CostCentre" Or dgv_PreviewData.Columns.Item(i).Name = "CostCategory" Or dgv_PreviewData.Columns.Item(i).Name = "CCDebit" Or dgv_PreviewData.Columns.Item(i).Name = "CCCredit" Then
                            dgv_PreviewData.Columns.Item(i).Visible = True
                        End If
                    End If
                    If BWAvailable = True Then

                        If dgv_PreviewData.Columns.Item(i).Name = "BillType" Or dgv_PreviewData.Columns.Item(i).Name = "RefName" Or dgv_PreviewData.Columns.Item(i).Name = "BWDebit" Or dgv_PreviewData.Columns.Item(i).Name = "BWCredit" Or dgv_PreviewData.Columns.Item(i).Name = "CreditPeriod" Then
                            dgv_PreviewData.Columns.Item(i).Visible = True
                        End If
                    End If
                    If InventoriesAvailable = True Then
                        If dgv_PreviewData.Columns.Item(i).Name = "ItemName" Or dgv_PreviewData.Columns.Item(i).Name = "UOM" Or dgv_PreviewData.Columns.Item(i).Name = "Rate" Or dgv_PreviewData.Columns.Item(i).Name = "Quantity" Or dgv_PreviewData.Columns.Item(i).Name = "LedgerItem" Then
                            dgv_PreviewData.Columns.Item(i).Visible = True
                        End If
                        If dgv_PreviewData.Columns.Item(i).Name = "BillDueDate" Then
                            dgv_PreviewData.Columns.Item(i).HeaderText = "Due Date"
                        End If
                        If dgv_PreviewData.Columns.Item(i).Name = "BuyerName" Then
                            dgv_PreviewData.Columns.Item(i).HeaderText = "BuyerName/Seller Name/Buyers Debit Note No"
                        End If
                        If dgv_PreviewData.Columns.Item(i).Name = "PartyLedgerName" Then
                            dgv_PreviewData.Columns.Item(i).HeaderText = "PartyName"
                        End If

                    End If
                End Try

                ' A column with at least one non-blank value is shown, but Address is hidden
                ' instead.
                If itemcount > 0 Then
                    If dgv_PreviewData.Columns.Item(i).Name = "Address" Then
                        dgv_PreviewData.Columns.Item(i).Visible = False
                    Else
                        dgv_PreviewData.Columns.Item(i).Visible = True
                    End If
                Else

                    ' Columns with no values are forced visible only when their group flag is set:
                    ' cost-centre columns for CCAvailable, bill-wise columns for BWAvailable and
                    ' item columns for InventoriesAvailable.
                    If CCAvailable = True Then
                        If dgv_PreviewData.Columns.Item(i).Name = "CostCentre" Or dgv_PreviewData.Columns.Item(i).Name = "CostCategory" Or dgv_PreviewData.Columns.Item(i).Name = "CCDebit" Or dgv_PreviewData.Columns.Item(i).Name = "CCCredit" Then
                            dgv_PreviewData.Columns.Item(i).Visible = True
                        End If
                    End If
                    If BWAvailable = True Then
                        If dgv_PreviewData.Columns.Item(i).Name = "BillType" Or dgv_PreviewData.Columns.Item(i).Name = "RefName" Or dgv_PreviewData.Columns.Item(i).Name = "BWDebit" Or dgv_PreviewData.Columns.Item(i).Name = "BWCredit" Or dgv_PreviewData.Columns.Item(i).Name = "CreditPeriod" Then
                            dgv_PreviewData.Columns.Item(i).Visible = True
                        End If
                    End If
                    If InventoriesAvailable = True Then
                        If dgv_PreviewData.Columns.Item(i).Name = "ItemName" Or dgv_PreviewData.Columns.Item(i).Name = "UOM" Or dgv_PreviewData.Columns.Item(i).Name = "Rate" Or dgv_PreviewData.Columns.Item(i).Name = "Quantity" Or dgv_PreviewData.Columns.Item(i).Name = "LedgerItem" Then
                            dgv_PreviewData.Columns.Item(i).Visible = True
                        End If
                        ' Header renames apply only when InventoriesAvailable is True; column
                        ' Names stay unchanged, so lookups by name still work.
                        If dgv_PreviewData.Columns.Item(i).Name = "BillDueDate" Then
                            dgv_PreviewData.Columns.Item(i).HeaderText = "Due Date"
                        End If
                        If dgv_PreviewData.Columns.Item(i).Name = "BuyerName" Then
                            dgv_PreviewData.Columns.Item(i).HeaderText = "BuyerName/Seller Name/Buyers Debit Note No"
                        End If
                        If dgv_PreviewData.Columns.Item(i).Name = "PartyLedgerName" Then
                            dgv_PreviewData.Columns.Item(i).HeaderText = "PartyName"
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' ListofLedgers and listOfledgerstoTest must already be assigned. Both are cleared, so their
    ''' positions keep matching across calls.
    ''' </summary>
    Public Sub LoadLedgers()
        ' Both lists are rebuilt together so each lowercased entry sits at the same index as its
        ' original name.
        ListofLedgers.Clear()
        listOfledgerstoTest.Clear()
        Dim Con As OdbcConnection = Nothing
        ' The DSN is chosen to match process bitness: 4-byte pointers use the 32-bit DSN, 8-byte
        ' pointers the 64-bit one. Any other size leaves Con as Nothing and Open then throws.
        If IntPtr.Size = 4 Then
            Con = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf IntPtr.Size = 8 Then
            Con = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        ' Results come back ordered by name, so both lists are filled in sorted order.
        Dim Str As String = "Select $Name from Ledger order by $Name"
        Dim Cmd As New Odbc.OdbcCommand(Str)
        ' The connection is opened before the Try, so an open failure goes straight to the caller
        ' with the lists already cleared.
        Con.Open()
        Try
            Cmd.Connection = Con
            Using DR As Odbc.OdbcDataReader = Cmd.ExecuteReader()

                While DR.Read()
                    ListofLedgers.Add(DR.Item(0).ToString())
                    listOfledgerstoTest.Add(LCase(DR.Item(0).ToString()))
                End While
            End Using
        Finally
            ' Dispose closes the connection even when reading throws partway, leaving the lists
            ' partly filled.
            Con.Dispose()
        End Try
    End Sub
    Public Sub LoadVoucherTypes()
        ' Cleared before reading so repeated calls do not append duplicates.
        ListofVoucherTypes.Clear()
        Dim Con As OdbcConnection = Nothing
        If IntPtr.Size = 4 Then
            Con = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf IntPtr.Size = 8 Then
            Con = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        Dim Str As String = "Select $Name from VoucherType order by $Name"
        Dim Cmd As New Odbc.OdbcCommand(Str)
        Con.Open()
        Try
            Cmd.Connection = Con
            Using DR As OdbcDataReader = Cmd.ExecuteReader()

                While DR.Read()
                    ListofVoucherTypes.Add(DR.Item(0).ToString())
                End While
            End Using
        Finally
            Con.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the voucher-type choice column from ListofVoucherTypes, which must be loaded just
    ''' before this call.
    ''' </summary>
    Public Sub AddVoucherTypesCol()
        Try
            ' Removes any existing VchType column so repeated calls do not add a second one; the
            ' error raised when it is absent is ignored.
            dgv_PreviewData.Columns.Remove("VchType")
        Catch ex As Exception

        End Try
        Dim colum As Integer = 0
        Try

            ' An absent Led_Name gives a negative index and the column goes at 2. Otherwise it
            ' goes at 3, right after Led_Name, which the ledger methods insert at 2. If this
            ' lookup throws, colum stays 0.
            Dim Colinde As Integer = dgv_PreviewData.Columns.IndexOf(dgv_PreviewData.Columns("Led_Name"))

            If Colinde < 0 Then
                colum = 2
            Else
                colum = 3
            End If

        Catch ex As Exception

        End Try

        Dim missingComboBox As DataGridViewComboBoxColumn = New DataGridViewComboBoxColumn()
        missingComboBox.HeaderText = "VchType"
        missingComboBox.Name = "VchType"
        Dim missingList As List(Of String) = New List(Of String)()
        ' Distinct drops repeated names, so each voucher type appears once in the drop-down.
        missingList.AddRange(ListofVoucherTypes.Distinct)
        For z As Integer = 0 To missingList.Count - 1
            ' AddRange takes a parameter array, so each call adds exactly one item.
            missingComboBox.Items.AddRange(missingList(z))
        Next
        dgv_PreviewData.Columns.Insert(colum, missingComboBox)
        dgv_PreviewData.Columns("VchType").Width = 200
        ' DisplayIndex is set explicitly so the on-screen order matches the insert position.
        dgv_PreviewData.Columns("VchType").DisplayIndex = colum
        dgv_PreviewData.Columns("VchType").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("VchType").HeaderCell.Style.ForeColor = Color.Red
        ' The list is emptied after use, so a second call without LoadVoucherTypes builds a column
        ' with no choices.
        ListofVoucherTypes.Clear()

    End Sub
    ''' <summary>
    ''' Same steps as AddVoucherTypesCol, but for ledgers at index 2. ListofLedgers is not cleared
    ''' here, so later calls reuse the same names.
    ''' </summary>
    Protected Sub addLedgcolumn()
        Try

            dgv_PreviewData.Columns.Remove("Led_Name")
        Catch ex As Exception

        End Try

        Dim missingComboBox As DataGridViewComboBoxColumn = New DataGridViewComboBoxColumn()
        missingComboBox.HeaderText = "LedgerName"
        missingComboBox.Name = "Led_Name"

        Dim missingList As List(Of String) = New List(Of String)()
        missingList.AddRange(ListofLedgers.Distinct)
        For z As Integer = 0 To missingList.Count - 1
            missingComboBox.Items.AddRange(missingList(z))
        Next
        dgv_PreviewData.Columns.Insert(2, missingComboBox)
        dgv_PreviewData.Columns("Led_Name").Width = 200
        dgv_PreviewData.Columns("Led_Name").DisplayIndex = 2
        dgv_PreviewData.Columns("Led_Name").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("Led_Name").HeaderCell.Style.ForeColor = Color.Red
    End Sub
    ''' <summary>
    ''' Puts a plain text column at index 2 under the same Led_Name name, so it needs no ledger list
    ''' and replaces any combo column from addLedgcolumn.
    ''' </summary>
    Public Sub LedgerColforExcel()
        Try
            dgv_PreviewData.Columns.Remove("Led_Name")
        Catch ex As Exception

        End Try

        Dim missingComboBox As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        missingComboBox.HeaderText = "LedgerName"
        missingComboBox.Name = "Led_Name"
        dgv_PreviewData.Columns.Insert(2, missingComboBox)
        dgv_PreviewData.Columns("Led_Name").Width = 200
        dgv_PreviewData.Columns("Led_Name").DisplayIndex = 2
        dgv_PreviewData.Columns("Led_Name").HeaderCell.Style.ForeColor = Color.Red
        dgv_PreviewData.Columns("Led_Name").SortMode = DataGridViewColumnSortMode.NotSortable

    End Sub

    Private Sub btn_Close_Click(sender As Object, e As EventArgs) Handles btn_Close.Click

        ' closeform is set only when the user answers Yes, and before Close runs; No leaves the
        ' form open and the flag unchanged.
        If MessageBox.Show("This will close the form without saving the data. Do you want to close?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            closeform = True
            Me.Close()
        End If
    End Sub
    Private Sub rb_Manual_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Manual.CheckedChanged
        ' Only hides the ledger-creation group. Unchecking this button does not show it again
        ' here.
        If rb_Manual.Checked = True Then
            grp_CreateLedgers.Visible = False
        End If
    End Sub


End Class
