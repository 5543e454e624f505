' Builds the ledger-picker columns of the form's two segregated tax grids and gives their cells
' type-ahead suggestions while editing. GetledgersForSegregated reads every ledger name through
' ODBC, fills combo-box columns with those names and adds them to the CGST/SGST grid or the IGST
' grid, depending on its argument. When a combo cell in either grid opens its editor, that grid's
' EditingControlShowing handler attaches a per-column autocomplete list taken from form fields. It
' also stores the editing combo in a WithEvents field, and that field's KeyDown handler closes the
' drop-down list on each key. Suggestions are attached only while chk_LoadTallyData is checked.
Option Explicit On
Imports System.Data.Odbc
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Web.Script.Serialization

Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form

#Region "Global Variable Declaration"
#End Region
#Region "Common Function"
    ''' <summary>
    ''' Type selects the target grid: "CGSTSGST" adds four columns to dgv_SegrgatedDataCGSTSGST and
    ''' "IGST" adds three to dgv_SegrgatedDataIGST. Any other value still runs the ledger query but
    ''' adds nothing. Errors are swallowed without a message, so a failure leaves a grid unchanged
    ''' or only partly extended.
    ''' </summary>
    Protected Sub GetledgersForSegregated(ByVal Type As String)
        Dim tconn As OdbcConnection = Nothing
        Try
            ' If IntPtr.Size is neither 4 nor 8, tconn stays Nothing, Open throws, and the outer
            ' catch leaves both grids unchanged.
            'Little Hack to decide 32 bit or 64 bit Operation System
            If IntPtr.Size = 4 Then
                ' IntPtr.Size is the pointer width of the running process, so a 32-bit process
                ' uses the first DSN and a 64-bit process uses the second, whatever the operating
                ' system.
                tconn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            ElseIf IntPtr.Size = 8 Then
                tconn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If
            ' Names are kept in reader order, and duplicates pass straight through; with no rows,
            ' every combo column below gets an empty item list.
            Dim tLst_Of_ledgers As New List(Of String)
            Dim strCommand As String = "Select $Name From Ledger"

            Dim tcmd As New OdbcCommand(strCommand)
            ' If Open or ExecuteReader throws, control jumps to the outer Catch, which closes the
            ' connection and skips all column building.
            tconn.Open()
            tcmd.Connection = tconn
            Dim tdr As OdbcDataReader = tcmd.ExecuteReader()
            While tdr.Read
                tLst_Of_ledgers.Add(tdr(0).ToString())
            End While
            tdr.Close()

            ' All five columns are always built, but a call adds only three or four of them and
            ' the rest are dropped.
            Dim GSTrate1 As New System.Windows.Forms.DataGridViewComboBoxColumn
            Dim IGSTRate1 As New System.Windows.Forms.DataGridViewComboBoxColumn
            Dim CGSTRate1 As New System.Windows.Forms.DataGridViewComboBoxColumn
            Dim SGSTRate1 As New System.Windows.Forms.DataGridViewComboBoxColumn
            Dim CessRate1 As New System.Windows.Forms.DataGridViewComboBoxColumn

            GSTrate1.HeaderText = "GSTSalesLedger"
            GSTrate1.Name = "GSTSalesLedger"
            IGSTRate1.HeaderText = "IGSTRateLedger"
            IGSTRate1.Name = "IGSTRateLedger"
            CGSTRate1.HeaderText = "CGSTRateLedger"
            CGSTRate1.Name = "CGSTRateLedger"
            SGSTRate1.HeaderText = "SGSTRateLedger"
            SGSTRate1.Name = "SGSTRateLedger"
            CessRate1.HeaderText = "CessLedger"
            CessRate1.Name = "CessLedger"

            GSTrate1.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
            IGSTRate1.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
            CGSTRate1.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
            SGSTRate1.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
            CessRate1.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox

            ' Every column gets the same full ledger list as its items. The column-specific
            ' suggestion lists come from separate form fields attached during editing, not from
            ' these items.
            GSTrate1.Items.AddRange(tLst_Of_ledgers.ToArray())
            IGSTRate1.Items.AddRange(tLst_Of_ledgers.ToArray())
            CGSTRate1.Items.AddRange(tLst_Of_ledgers.ToArray())
            SGSTRate1.Items.AddRange(tLst_Of_ledgers.ToArray())
            CessRate1.Items.AddRange(tLst_Of_ledgers.ToArray())

            If Type = "CGSTSGST" Then
                ' DisplayIndex 1 to 4 places the ledger columns after the first displayed column
                ' in this order, and NotSortable stops a header click from sorting by them. If any
                ' Add or name lookup throws, the empty Catch keeps the columns added before the
                ' failure.
                Try
                    dgv_SegrgatedDataCGSTSGST.Columns.Add(GSTrate1)
                    dgv_SegrgatedDataCGSTSGST.Columns("GSTSalesLedger").DisplayIndex = 1
                    dgv_SegrgatedDataCGSTSGST.Columns("GSTSalesLedger").SortMode = DataGridViewColumnSortMode.NotSortable
                    dgv_SegrgatedDataCGSTSGST.Columns.Add(CGSTRate1)
                    dgv_SegrgatedDataCGSTSGST.Columns("CGSTRateLedger").DisplayIndex = 2
                    dgv_SegrgatedDataCGSTSGST.Columns("CGSTRateLedger").SortMode = DataGridViewColumnSortMode.NotSortable
                    dgv_SegrgatedDataCGSTSGST.Columns.Add(SGSTRate1)
                    dgv_SegrgatedDataCGSTSGST.Columns("SGSTRateLedger").DisplayIndex = 3
                    dgv_SegrgatedDataCGSTSGST.Columns("SGSTRateLedger").SortMode = DataGridViewColumnSortMode.NotSortable
                    dgv_SegrgatedDataCGSTSGST.Columns.Add(CessRate1)
                    dgv_SegrgatedDataCGSTSGST.Columns("CessLedger").DisplayIndex = 4
                    dgv_SegrgatedDataCGSTSGST.Columns("CessLedger").SortMode = DataGridViewColumnSortMode.NotSortable
                Catch ex As Exception
                End Try
            End If

            ' Same pattern for the IGST grid, with only the GST, IGST and Cess columns, at display
            ' positions 1 to 3.
            If Type = "IGST" Then
                Try
                    dgv_SegrgatedDataIGST.Columns.Add(GSTrate1)
                    dgv_SegrgatedDataIGST.Columns("GSTSalesLedger").DisplayIndex = 1
                    dgv_SegrgatedDataIGST.Columns("GSTSalesLedger").SortMode = DataGridViewColumnSortMode.NotSortable
                    dgv_SegrgatedDataIGST.Columns.Add(IGSTRate1)
                    dgv_SegrgatedDataIGST.Columns("IGSTRateLedger").DisplayIndex = 2
                    dgv_SegrgatedDataIGST.Columns("IGSTRateLedger").SortMode = DataGridViewColumnSortMode.NotSortable
                    dgv_SegrgatedDataIGST.Columns.Add(CessRate1)
                    dgv_SegrgatedDataIGST.Columns("CessLedger").DisplayIndex = 3
                    dgv_SegrgatedDataIGST.Columns("CessLedger").SortMode = DataGridViewColumnSortMode.NotSortable
                Catch ex As Exception
                End Try
            End If

            ' Reached only when everything above succeeded; on failure the outer Catch closes the
            ' connection instead.
            tconn.Close()
        Catch ex As Exception
            ' tconn is Nothing only when neither DSN branch ran, and the guard keeps the handler
            ' itself from throwing.
            If tconn IsNot Nothing Then tconn.Close()
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Fires for whichever CGST/SGST editing combo was stored last, closing its item list on every
    ''' key press while the user types against the autocomplete source.
    ''' </summary>
    Private Sub Dgv_SegCGSTSGST_KeyDown(sender As Object, e As KeyEventArgs) Handles Dgv_SegCGSTSGST.KeyDown
        Dgv_SegCGSTSGST.DroppedDown = False
    End Sub
    ''' <summary>
    ''' Runs each time a cell of the CGST/SGST grid opens its editor. Column indices 1 to 4 pick
    ''' lstGST, lstCGST, lstSGST or lstCess as the suggestion source. Any other column, or an
    ''' unchecked chk_LoadTallyData, leaves the editor as the column configured it, and any
    ''' exception is dropped by the empty Catch.
    ''' </summary>
    Private Sub dgv_SegrgatedDataCGSTSGST_EditingControlShowing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgv_SegrgatedDataCGSTSGST.EditingControlShowing
        Try
            If chk_LoadTallyData.Checked = True Then
                ' ColumnIndex is the position in the Columns collection, not the DisplayIndex set
                ' by GetledgersForSegregated. For example, if the grid had exactly one column
                ' before the call, GSTSalesLedger lands at index 1, CGSTRateLedger at 2,
                ' SGSTRateLedger at 3 and CessLedger at 4, and the lists line up. Other existing
                ' column counts shift that match.
                If dgv_SegrgatedDataCGSTSGST.CurrentCell.ColumnIndex = 1 Then
                    Dim collection As AutoCompleteStringCollection = New AutoCompleteStringCollection()
                    Dim combo As ComboBox = TryCast(e.Control, ComboBox)
                    collection.AddRange(lstGST.ToArray())
                    ' The grid's combo editor otherwise behaves as a fixed list; DropDown style
                    ' gives it an editable text box, which the autocomplete settings below work
                    ' on.
                    combo.DropDownStyle = ComboBoxStyle.DropDown
                    ' Assigning the WithEvents field moves Dgv_SegCGSTSGST_KeyDown onto this
                    ' editor, so only the most recently shown combo editor has its list closed on
                    ' key presses.
                    Dgv_SegCGSTSGST = CType(e.Control, ComboBox)
                    If combo IsNot Nothing Then
                        combo.AutoCompleteCustomSource = collection
                        ' SuggestAppend both lists matching entries and completes the typed text
                        ' inline, with matches drawn only from the custom collection built above.
                        combo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        combo.AutoCompleteSource = AutoCompleteSource.CustomSource
                    End If
                ElseIf dgv_SegrgatedDataCGSTSGST.CurrentCell.ColumnIndex = 2 Then
                    Dim collection As AutoCompleteStringCollection = New AutoCompleteStringCollection()
                    Dim combo As ComboBox = TryCast(e.Control, ComboBox)
                    collection.AddRange(lstCGST.ToArray())
                    combo.DropDownStyle = ComboBoxStyle.DropDown
                    If combo IsNot Nothing Then
                        combo.AutoCompleteCustomSource = collection
                        combo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        combo.AutoCompleteSource = AutoCompleteSource.CustomSource
                    End If
                    Dgv_SegCGSTSGST = CType(e.Control, ComboBox)
                ElseIf dgv_SegrgatedDataCGSTSGST.CurrentCell.ColumnIndex = 3 Then
                    Dim collection As AutoCompleteStringCollection = New AutoCompleteStringCollection()
                    Dim combo As ComboBox = TryCast(e.Control, ComboBox)
                    collection.AddRange(lstSGST.ToArray())
                    combo.DropDownStyle = ComboBoxStyle.DropDown
                    If combo IsNot Nothing Then
                        combo.AutoCompleteCustomSource = collection
                        combo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        combo.AutoCompleteSource = AutoCompleteSource.CustomSource
                    End If
                    Dgv_SegCGSTSGST = CType(e.Control, ComboBox)
                ElseIf dgv_SegrgatedDataCGSTSGST.CurrentCell.ColumnIndex = 4 Then
                    Dim collection As AutoCompleteStringCollection = New AutoCompleteStringCollection()
                    Dim combo As ComboBox = TryCast(e.Control, ComboBox)
                    collection.AddRange(lstCess.ToArray())
                    combo.DropDownStyle = ComboBoxStyle.DropDown
                    If combo IsNot Nothing Then
                        combo.AutoCompleteCustomSource = collection
                        combo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        combo.AutoCompleteSource = AutoCompleteSource.CustomSource
                    End If
                    Dgv_SegCGSTSGST = CType(e.Control, ComboBox)
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same as the CGST/SGST key handler, acting on the combo editor last stored by the IGST grid's
    ''' handler.
    ''' </summary>
    Private Sub Dgv_SegIGST_KeyDown(sender As Object, e As KeyEventArgs) Handles Dgv_SegIGST.KeyDown
        Dgv_SegIGST.DroppedDown = False
    End Sub
    ''' <summary>
    ''' Mirrors the CGST/SGST handler for the IGST grid. Columns 1 to 3 draw suggestions from
    ''' lstGSTIGST, lstIGST and lstIGSTCess, with the same reliance on ColumnIndex and the same
    ''' silent Catch.
    ''' </summary>
    Private Sub dgv_SegrgatedDataIGST_EditingControlShowing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgv_SegrgatedDataIGST.EditingControlShowing
        Try
            If chk_LoadTallyData.Checked = True Then
                ' No branch covers index 4 here, because this grid receives only three ledger
                ' columns.
                If dgv_SegrgatedDataIGST.CurrentCell.ColumnIndex = 1 Then
                    Dim collection As AutoCompleteStringCollection = New AutoCompleteStringCollection()
                    Dim combo As ComboBox = TryCast(e.Control, ComboBox)
                    collection.AddRange(lstGSTIGST.ToArray())
                    combo.DropDownStyle = ComboBoxStyle.DropDown
                    If combo IsNot Nothing Then
                        combo.AutoCompleteCustomSource = collection
                        combo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        combo.AutoCompleteSource = AutoCompleteSource.CustomSource
                    End If
                    Dgv_SegIGST = CType(e.Control, ComboBox)
                ElseIf dgv_SegrgatedDataIGST.CurrentCell.ColumnIndex = 2 Then
                    Dim collection As AutoCompleteStringCollection = New AutoCompleteStringCollection()
                    Dim combo As ComboBox = TryCast(e.Control, ComboBox)
                    collection.AddRange(lstIGST.ToArray())
                    combo.DropDownStyle = ComboBoxStyle.DropDown
                    If combo IsNot Nothing Then
                        combo.AutoCompleteCustomSource = collection
                        combo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        combo.AutoCompleteSource = AutoCompleteSource.CustomSource
                    End If
                    Dgv_SegIGST = CType(e.Control, ComboBox)
                ElseIf dgv_SegrgatedDataIGST.CurrentCell.ColumnIndex = 3 Then
                    Dim collection As AutoCompleteStringCollection = New AutoCompleteStringCollection()
                    Dim combo As ComboBox = TryCast(e.Control, ComboBox)
                    collection.AddRange(lstIGSTCess.ToArray())
                    combo.DropDownStyle = ComboBoxStyle.DropDown
                    If combo IsNot Nothing Then
                        combo.AutoCompleteCustomSource = collection
                        combo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        combo.AutoCompleteSource = AutoCompleteSource.CustomSource
                    End If
                    Dgv_SegIGST = CType(e.Control, ComboBox)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
