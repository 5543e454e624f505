' Shows single-row journal voucher data in a grid, checks its ledger and voucher-type names
' against lists read over ODBC, lets the user edit, validate and renumber rows, and exports the
' result to an Excel worksheet followed by a statistics sheet. Most handlers share the grid
' dgv_PreviewData and rebuild its Led_Name and VchType columns: as combo-box columns when names
' come from the data source, and as text columns otherwise. Removing a column discards its cell
' values, so each rebuild saves the values to a list first and writes them back by row index
' afterwards. The row context menu and cell-edit handlers act only after edit mode is switched on.
' Excel screen updating and alerts stay off while the form is shown, and are switched back on when
' it is minimized or closed.
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Text
Imports WINCER_PF
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.ComponentModel.Design

Public Class Frm_ServiceJvSinglerow_Preview
    ''' <summary>
    ''' Public fields are set by the caller before the form is shown. BankName fills both text boxes
    ''' on load and locks matching ledger cells in CellClick. AutoNum makes a successful data-source
    ''' load end with AutoNumberVouchers.
    ''' </summary>
    Public dtpreviewdata As New DataTable
    Public Loadtallydata As Boolean = False
    Public BankName As String = Nothing
    ''' <summary>
    ''' Holds the folder last chosen in the browse dialog. It is kept alongside txt_FolderPath,
    ''' which is what the export actually reads.
    ''' </summary>
    Public savePAth As String = Nothing
    Public AutoNum As Boolean = False
    ''' <summary>
    ''' One-way switch, turned on by the Edit Data button or a confirmed double-click and never
    ''' turned off here. It gates CellBeginEdit, CellClick and the right-click row menu.
    ''' </summary>
    Dim editModeOn As Boolean = False
    ''' <summary>
    ''' Counts empty mandatory cells found by the last ValidateMandatoryFields run. It starts at 1,
    ''' so it reads as invalid until validation has run at least once.
    ''' </summary>
    Dim MandatoryInvalidCnt As Integer = 1
    Dim newFileName As String = Nothing
    Dim SelCompanies As New List(Of String)
    Dim str As String = Nothing
    ''' <summary>
    ''' Row index under the last right-click, used as the target by the Insert Row and Delete Row
    ''' menu items.
    ''' </summary>
    Dim rindex As Integer
    Dim NewRow As DataGridViewRow
    ''' <summary>
    ''' Row marked by Copy Row. Paste reads the values from this row and shifts the index when the
    ''' inserted blank row pushes it down.
    ''' </summary>
    Dim CopyRowIndex As Integer
    Dim PasteRowIndex As Integer
    Dim sheetnameSaved As String = Nothing
    ''' <summary>
    ''' Ledger names in source order and casing. listOfledgerstoTest receives the same names
    ''' lowercased, in the same order, so an index found in one list points at the same ledger in
    ''' the other.
    ''' </summary>
    Dim ListofLedgers As New List(Of String)
    ''' <summary>
    ''' Voucher-type names used for exact, case-sensitive Contains checks. AddVoucherTypesCol
    ''' empties this list after building its drop-down.
    ''' </summary>
    Dim ListofVoucherTypes As New List(Of String)


    Dim Xmlpath As String = Nothing
    ''' <summary>
    ''' Number of SlNo groups whose debit and credit totals differ, set by ValidateDebitAndCredit.
    ''' Zero means every group balances.
    ''' </summary>
    Dim DebitCreditValid As Integer = 0

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Set by the caller. When true, the cost-centre or bill-wise columns stay visible even when
    ''' empty, and the header colour range in the export grows to cover them.
    ''' </summary>
    Public CCAvailable As Boolean = False
    Public BWAvailable As Boolean = False
    Public InventoriesAvailable As Boolean = False
    ''' <summary>
    ''' Puts the grid in read-only mode until edit mode is turned on, defaults the file name to the
    ''' bank name, and hides empty columns. Any exception is swallowed, so a failed step leaves the
    ''' form partly set up but open.
    ''' </summary>
    Private Sub Frm_ServiceJvSinglerow_Preview_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Activate()
            dgv_PreviewData.ReadOnly = True
            txt_BankName.Text = BankName
            txt_FileName.Text = BankName
            Dim column As DataGridViewColumn = dgv_PreviewData.Columns(0)

            ' The first column's header is red, as are the Led_Name and VchType headers built
            ' later; red marks the columns the user must fill.
            column.HeaderCell.Style.ForeColor = Color.Red

            ' Must run after the caller has filled the grid, because visibility depends on which
            ' cells hold values.
            MakeColumnsVisibleBasedOnCountOfValues()
            Me.BringToFront()
            EndPrb()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Excel is the host application. Minimizing the form gives Excel back its screen updates and
    ''' alerts, so the user can work in the workbook; restoring or maximizing the form suspends them
    ''' again.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize

        If Me.WindowState = FormWindowState.Minimized Then
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        ElseIf Me.WindowState = FormWindowState.Normal Or Me.WindowState = FormWindowState.Maximized Then
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
        End If

    End Sub
    ''' <summary>
    ''' Shows each column that holds at least one non-empty cell. When CCAvailable or BWAvailable is
    ''' set, the matching cost-centre or bill-wise columns are also shown even if empty. This method
    ''' only ever sets Visible to True, so a column hidden beforehand stays hidden unless it
    ''' qualifies.
    ''' </summary>
    Protected Sub MakeColumnsVisibleBasedOnCountOfValues()
        Try
            For i = 0 To dgv_PreviewData.Columns.Count - 1
                Dim valuesPresent As Integer = 0
                Try
                    ' A Nothing cell compares equal to "" in Visual Basic, so it is not counted.
                    ' If the comparison throws, valuesPresent stays 0 and the column is treated as
                    ' empty.
                    valuesPresent = (From row As DataGridViewRow In dgv_PreviewData.Rows.Cast(Of DataGridViewRow)() Where row.Cells(i).Value <> "").Count
                Catch ex As Exception
                End Try

                If valuesPresent > 0 Then
                    dgv_PreviewData.Columns(i).Visible = True
                Else
                    If CCAvailable = True Then
                        If dgv_PreviewData.Columns(i).Name = "CostCentre" Or dgv_PreviewData.Columns(i).Name = "CostCentre" Or dgv_PreviewData.Columns(i).Name = "CCDebit" Or dgv_PreviewData.Columns(i).Name = "CCCredit" Then
                            dgv_PreviewData.Columns(i).Visible = True
                        End If
                    End If
                    If BWAvailable = True Then
                        If dgv_PreviewData.Columns(i).Name = "BillType" Or dgv_PreviewData.Columns(i).Name = "BillRefName" Or dgv_PreviewData.Columns(i).Name = "BWDebit" Or dgv_PreviewData.Columns(i).Name = "BWCredit" Or dgv_PreviewData.Columns(i).Name = "CreditPeriod" Then
                            dgv_PreviewData.Columns(i).Visible = True
                        End If
                    End If
                End If

            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds Led_Name as a drop-down of ledger names read over ODBC, filling ListofLedgers and
    ''' its lowercase twin listOfledgerstoTest along the way. The old column and its values are
    ''' discarded, so callers save the values first and write them back afterwards.
    ''' </summary>
    Public Sub LoadLedgers()
        listOfledgerstoTest.Clear()
        ListofLedgers.Clear()

        Try
            ' Removing a column that is not there throws; the empty Catch makes the first call
            ' work.
            dgv_PreviewData.Columns.Remove("Led_Name")
        Catch ex As Exception

        End Try
        Dim TallyConnection As OdbcConnection = Nothing

        ' A pointer size of 4 bytes means a 32-bit process and 8 bytes a 64-bit one. Each must use
        ' the DSN registered for its own bitness.
        If IntPtr.Size = 4 Then
            TallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

        ElseIf IntPtr.Size = 8 Then

            TallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

        End If
        Dim QueryString As String

        QueryString = "Select $Name from Ledger order by $Name"

        Dim TallyCommand As New OdbcCommand(QueryString)
        ' There is no Try around the connection and read, so a failure here reaches the caller.
        ' The callers catch it and fall back to the text column from LedgerColforExcel.
        TallyConnection.Open()
        TallyCommand.Connection = TallyConnection
        Dim TallyDataReader As OdbcDataReader
        TallyDataReader = TallyCommand.ExecuteReader()

        While (TallyDataReader.Read())
            ListofLedgers.Add(TallyDataReader.Item(0).ToString())
            ' Lowercased copies allow case-insensitive lookups in rb_LoadTallyData_CheckedChanged
            ' without changing the display names.
            listOfledgerstoTest.Add(LCase(TallyDataReader.Item(0).ToString()))
        End While
        TallyDataReader.Close()
        TallyConnection.Close()
        Dim LedgCol As New DataGridViewComboBoxColumn
        LedgCol.HeaderText = "LedgerName"
        LedgCol.Name = "Led_Name"
        Dim dirtyList As New List(Of String)
        ' Distinct keeps duplicate names from appearing twice in the drop-down list.
        dirtyList.AddRange(ListofLedgers.Distinct())
        For i = 0 To dirtyList.Count - 1
            LedgCol.Items.AddRange(New Object() {dirtyList(i)})

        Next
        ' The column is inserted at index 2 and its DisplayIndex is also set to 2, so it appears
        ' in that position even if the user has reordered columns.
        dgv_PreviewData.Columns.Insert(2, LedgCol)
        dgv_PreviewData.Columns("Led_Name").Width = 200
        dgv_PreviewData.Columns("Led_Name").DisplayIndex = 2
        dgv_PreviewData.Columns("Led_Name").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("Led_Name").HeaderCell.Style.ForeColor = Color.Red

    End Sub

    ''' <summary>
    ''' Replaces Led_Name with a free-text column in the same position. Free text lets any name be
    ''' typed or written back when no name list is available or when values must not be limited to
    ''' the drop-down items.
    ''' </summary>
    Public Sub LedgerColforExcel()

        Try
            dgv_PreviewData.Columns.Remove("Led_Name")
        Catch ex As Exception

        End Try

        Dim NewLedgCol As New DataGridViewTextBoxColumn
        NewLedgCol.HeaderText = "LedgerName"
        NewLedgCol.Name = "Led_Name"

        dgv_PreviewData.Columns.Insert(2, NewLedgCol)
        dgv_PreviewData.Columns("Led_Name").Width = 200
        dgv_PreviewData.Columns("Led_Name").DisplayIndex = 2
        dgv_PreviewData.Columns("Led_Name").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("Led_Name").HeaderCell.Style.ForeColor = Color.Red
    End Sub
    ''' <summary>
    ''' Does for VchType, at index 3, what LedgerColforExcel does for Led_Name; any values in the
    ''' column are lost.
    ''' </summary>
    Public Sub VoucherColforExcel()

        Try
            dgv_PreviewData.Columns.Remove("VchType")
        Catch ex As Exception

        End Try
        Dim newVchCol As New DataGridViewTextBoxColumn
        newVchCol.HeaderText = "VchType"
        newVchCol.Name = "VchType"

        dgv_PreviewData.Columns.Insert(3, newVchCol)

        dgv_PreviewData.Columns("VchType").Width = 200
        dgv_PreviewData.Columns("VchType").DisplayIndex = 3
        dgv_PreviewData.Columns("VchType").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("VchType").HeaderCell.Style.ForeColor = Color.Red
    End Sub
    ''' <summary>
    ''' Reads voucher-type names over ODBC into ListofVoucherTypes and inserts them as a drop-down
    ''' VchType column at index 3, using the same DSN choice as LoadLedgers. Connection errors reach
    ''' the caller.
    ''' </summary>
    Public Sub LoadVoucherTypes()
        ListofVoucherTypes.Clear()
        Try
            dgv_PreviewData.Columns.Remove("VchType")


        Catch ex As Exception

        End Try
        Dim TallyConnection As OdbcConnection = Nothing

        If IntPtr.Size = 4 Then
            TallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

        ElseIf IntPtr.Size = 8 Then

            TallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

        End If
        Dim QueryString As String

        QueryString = "Select $Name from VoucherType order by $Name"

        Dim TallyCommand As New OdbcCommand(QueryString)
        TallyConnection.Open()
        TallyCommand.Connection = TallyConnection
        Dim TallyDataReader As OdbcDataReader
        TallyDataReader = TallyCommand.ExecuteReader()

        While (TallyDataReader.Read())
            ListofVoucherTypes.Add(TallyDataReader.Item(0).ToString())
        End While
        TallyDataReader.Close()
        TallyConnection.Close()
        Dim VchCol As New DataGridViewComboBoxColumn
        VchCol.HeaderText = "VchType"
        VchCol.Name = "VchType"
        Dim dirtyList As New List(Of String)
        dirtyList.AddRange(ListofVoucherTypes.Distinct())
        For i = 0 To dirtyList.Count - 1
            VchCol.Items.AddRange(New Object() {dirtyList(i)})

        Next
        ' Index 3 assumes Led_Name is already at index 2. AddVoucherTypesCol instead picks the
        ' index by checking for that column.
        dgv_PreviewData.Columns.Insert(3, VchCol)

        dgv_PreviewData.Columns("VchType").Width = 200
        dgv_PreviewData.Columns("VchType").DisplayIndex = 3
        dgv_PreviewData.Columns("VchType").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("VchType").HeaderCell.Style.ForeColor = Color.Red

    End Sub

    ''' <summary>
    ''' Exports either into the current workbook or into a new .xlsx saved under the chosen folder
    ''' and name. The new file is saved before AddDataToExcel runs, so that method's later Save
    ''' calls write to that path.
    ''' </summary>
    Private Sub btn_Edit_Click_1(sender As Object, e As EventArgs) Handles btn_Edit.Click
        Try
            If rb_CurrentWB.Checked = True Then
                ' In current-workbook mode the sheets are added to whichever workbook is active.
                AddDataToExcel()

                EndPrb()
                If MessageBox.Show(Me, "Data has been exported to excel. Do yo want to open the file?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                    ' closeform is shared state read outside this form. It is set together with
                    ' restoring Excel's display flags, just before closing, only when the user
                    ' chooses to open the file.
                    closeform = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Me.Close()
                End If
            Else
                If txt_FolderPath.Text = "" Then
                    MessageBox.Show(Me, "Please select the folder path to save the file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Return
                End If
                If txt_FileName.Text = "" Then
                    MessageBox.Show(Me, "Please enter the file name to save the file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Return
                End If
                Dim FileName As String = txt_FileName.Text
                ' Only ASCII letters and digits are kept. For example, "My Bank #1" becomes
                ' "MyBank1.xlsx". A name made only of other characters leaves just ".xlsx".
                Dim onlyAlphaNumeric As String = Regex.Replace(FileName, "[^A-Za-z0-9]", "")
                newFileName = onlyAlphaNumeric + ".xlsx"

                Dim filepath As String = txt_FolderPath.Text + "\" + newFileName
                ' The check stops before any workbook is created, so an existing file is never
                ' overwritten by SaveAs.
                If System.IO.File.Exists(filepath) = True Then
                    MessageBox.Show(Me, "The file name already exists in the selected path. Please select a different file name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                ' Workbooks.Add makes the new workbook active, and SaveAs then names that active
                ' workbook.
                Globals.ThisAddIn.Application.Workbooks.Add()

                DirectCast(Globals.ThisAddIn.Application.ActiveWorkbook, Excel._Workbook).SaveAs(filepath)
                AddDataToExcel()
                EndPrb()
                If MessageBox.Show(Me, "Data has been exported to excel. Do yo want to open the file?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                    closeform = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            ' Errors rethrown by AddDataToExcel end up here and are shown to the user.
            MessageBox.Show(Me, ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the visible grid columns into a DataTable, moves the key columns to the front, writes
    ''' captions and values cell by cell to a new last worksheet, and formats dates and amounts. It
    ''' then appends the statistics sheet and saves. On failure it hides the progress display and
    ''' rethrows to the caller.
    ''' </summary>
    Protected Sub AddDataToExcel()
        Try
            processThread.Show("Exporting to excel...Please wait")

            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The sheet is added after the last existing sheet. Excel makes the added sheet
            ' active, which is why every later line can use ActiveSheet.
            Globals.ThisAddIn.Application.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count), System.Reflection.Missing.Value, Excel.XlSheetType.xlWorksheet)
            Try
                ' ListOfSheetNames receives the base name and its result is used as the sheet
                ' name. If naming fails, the sheet keeps Excel's default name and the export
                ' continues.
                sheetnameSaved = ListOfSheetNames("ServiceVch")
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetnameSaved
                finalsheetname = sheetnameSaved
            Catch ex As Exception

            End Try
            ' Only visible columns are exported. Each DataTable column keeps the grid column's
            ' Name as its key, for reading cells, and its HeaderText as Caption, for the sheet
            ' header.
            Dim tblWithoutEmpty As New DataTable
            For Each coldt As DataGridViewColumn In dgv_PreviewData.Columns
                If coldt.Visible = True Then
                    tblWithoutEmpty.Columns.Add(coldt.Name)
                    tblWithoutEmpty.Columns.Item(coldt.Name).Caption = coldt.HeaderText
                End If
            Next

            For Each Rwdt As DataGridViewRow In dgv_PreviewData.Rows
                Dim rowdt As DataRow = tblWithoutEmpty.NewRow()
                For Each column As DataColumn In tblWithoutEmpty.Columns
                    ' Cells are looked up by column name, so every DataTable column name must
                    ' match a grid column name.
                    rowdt(column.ColumnName) = Rwdt.Cells(column.ColumnName).Value

                Next

                tblWithoutEmpty.Rows.Add(rowdt)

            Next

            ' All reorders share one Try. If a column such as VchNumber is missing, the exception
            ' skips it and every reorder after it, leaving those columns in grid order.
            Try
                tblWithoutEmpty.Columns("SlNo").SetOrdinal(0)
                tblWithoutEmpty.Columns("TrDate").SetOrdinal(1)
                tblWithoutEmpty.Columns("Led_Name").SetOrdinal(2)
                tblWithoutEmpty.Columns("VchType").SetOrdinal(3)
                tblWithoutEmpty.Columns("VchNumber").SetOrdinal(4)
                tblWithoutEmpty.Columns("Debit").SetOrdinal(5)
                tblWithoutEmpty.Columns("Credit").SetOrdinal(6)
            Catch ex As Exception

            End Try


            Dim dv As New DataView()
            dv = tblWithoutEmpty.DefaultView
            ' ToTable copies the rows through the default view, which has no filter or sort here,
            ' so row order stays as in the grid.
            Dim datas As DataTable = dv.ToTable()

            Dim i As Integer = 0
            Dim rowno As Integer = 0
            Dim dateTimeObj As New DateTime()
            Dim dobFormatted As String = Nothing
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Font.Bold = True
            ' The coloured header span depends on the optional column sets: A–H, 8 columns, with
            ' neither set; L, 12, with cost centres; M, 13, with bill-wise; Q, 17, with both.
            If CCAvailable = False And BWAvailable = False Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:H1").Select()
            ElseIf CCAvailable = True And BWAvailable = False Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:L1").Select()
            ElseIf CCAvailable = False And BWAvailable = True Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:M1").Select()
            ElseIf CCAvailable = True And BWAvailable = True Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:Q1").Select()
            End If
            ' Applies a fixed font colour value to the selected header range.
            With Globals.ThisAddIn.Application.Selection.Font
                .Color = -16776961
                .TintAndShade = 0
            End With
            For Each column As DataColumn In datas.Columns
                i = i + 1
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i) = column.Caption
            Next
            ' The first header cell is relabelled after the caption loop, so column A's grid
            ' caption is not used in the sheet.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1) = "Trans Id"
            For Each row As DataRow In datas.Rows
                rowno = rowno + 1
                i = 0
                For Each column As DataColumn In datas.Columns
                    dateTimeObj = Nothing
                    dobFormatted = ""
                    i = i + 1
                    ' Date columns are written as Excel serial numbers with a day-month-year
                    ' display format, so Excel stores them as real dates rather than text.
                    If column.ColumnName = "TrDate" Or column.ColumnName = "ValueDate" Or column.ColumnName = "SupplierDate" Or column.ColumnName = "BillDueDate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(rowno + 1, i).NumberFormat = "General"
                        Try

                            ' If the value cannot be converted, dobFormatted stays "" and the cell
                            ' is left blank rather than holding unparsed text.
                            dateTimeObj = Convert.ToDateTime(row.Item(column.ColumnName))
                            dobFormatted = dateTimeObj.ToOADate().ToString()

                        Catch ex As Exception

                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.Cells(rowno + 1, i) = dobFormatted
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(rowno + 1, i).NumberFormat = "dd-MM-yyyy"
                    Else

                        Globals.ThisAddIn.Application.ActiveSheet.Cells(rowno + 1, i) = row.Item(column.ColumnName).ToString()
                    End If

                Next
            Next
            Try
                ' IsOptionalValue is shared state set outside this method. When it is true, an
                ' extra "IS Optional" column filled with "Yes" is appended after the used range.
                If IsOptionalValue = True Then
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    Dim NumberOfColumns As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count)
                    Dim LastRow As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
                    ' UsedRange.Columns.Count is taken as the last used column, so the new header
                    ' goes one column to its right. This assumes the data starts in column A.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, NumberOfColumns + 1).Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "IS Optional"
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                        ' The header just written is found again in row 1. Its address is passed
                        ' through REMOVEALPHA, and the result is used below as the column letter
                        ' for the ranges.
                        Globals.ThisAddIn.Application.Selection.Find(What:="IS Optional", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                        Dim IsOptionalColumn As String = Globals.ThisAddIn.Application.Selection.Address
                        IsOptionalColumn = REMOVEALPHA(IsOptionalColumn)
                        Globals.ThisAddIn.Application.ActiveSheet.Range(IsOptionalColumn + "2").Select
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(IsOptionalColumn + ":" + IsOptionalColumn).EntireColumn.AutoFit
                        Globals.ThisAddIn.Application.ActiveSheet.Range(IsOptionalColumn + "2").Select
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Yes"
                        Globals.ThisAddIn.Application.ActiveSheet.Range(IsOptionalColumn + "2").Select
                        ' AutoFill copies "Yes" from row 2 down to LastRow. For example, 10 data
                        ' rows give a used range of 11 rows, so rows 2 through 11 are filled.
                        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range(IsOptionalColumn + "2:" + IsOptionalColumn & LastRow))
                        Globals.ThisAddIn.Application.ActiveSheet.Range(IsOptionalColumn + "2:" + IsOptionalColumn & LastRow).Select
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                End If
                ' The flag is cleared on both the success and the failure path, so the extra
                ' column is added for one export only.
                IsOptionalValue = False

            Catch ex As Exception
                IsOptionalValue = False

            End Try

            ' Debit and Credit were moved to positions 5 and 6, counting from zero. That makes
            ' them sheet columns 6 and 7, which are F and G, so they get a two-decimal format.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").NumberFormat = "0.00"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.AutoFit()


            ' Adds the statistics sheet after the data sheet. That method reports its own errors
            ' and does not rethrow, so the workbook is still saved here.
            AddDataToExcel_Statistics()
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            EndPrb()
        Catch ex As Exception
            EndPrb()
            ' Rethrowing sends the error to btn_Edit_Click_1, which displays it.
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Writes DataGridView1 to a new last sheet, starting at row 2. The first cell of each row is a
    ''' label that decides how the rest of the row is formatted: labels containing "Date" are kept
    ''' as text, and debit or credit totals become numbers with the Comma style. The empty first row
    ''' is deleted at the end.
    ''' </summary>
    Public Sub AddDataToExcel_Statistics()
        Try
            Dim sheetName As String = Nothing
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count), System.Reflection.Missing.Value, Excel.XlSheetType.xlWorksheet)
            Try
                sheetName = ListOfSheetNames("Statistics")
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetName
            Catch ex As Exception

            End Try
            Dim tblWithoutEmpty As New DataTable
            ' Every column of DataGridView1 is copied, including hidden ones. Unlike the main
            ' export, no visibility filter applies here.
            For Each coldt As DataGridViewColumn In DataGridView1.Columns

                tblWithoutEmpty.Columns.Add(coldt.Name)
                tblWithoutEmpty.Columns.Item(coldt.Name).Caption = coldt.HeaderText
            Next

            For Each Rwdt As DataGridViewRow In DataGridView1.Rows
                Dim rowdt As DataRow = tblWithoutEmpty.NewRow()
                For Each column As DataColumn In tblWithoutEmpty.Columns
                    rowdt(column.ColumnName) = Rwdt.Cells(column.ColumnName).Value
                Next
                tblWithoutEmpty.Rows.Add(rowdt)
            Next
            Dim datas As DataTable = tblWithoutEmpty

            Dim i As Integer = 0
            Dim rowno As Integer = 0
            Dim dateTimeObj As New DateTime()
            Dim dobFormatted As String = Nothing
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Font.Bold = True
            For Each row As DataRow In datas.Rows
                rowno = rowno + 1
                i = 0
                For Each column As DataColumn In datas.Columns
                    dateTimeObj = Nothing
                    dobFormatted = ""
                    i = i + 1
                    ' The label in column 1 sets the format for every cell in its row. The check
                    ' runs once per cell but always reads column 1.
                    If CBool(row.Item(0).ToString().Contains("Date")) Then
                        ' The leading apostrophe makes Excel store the value as text, so date
                        ' strings are not reinterpreted. Value cells are right-aligned; the label
                        ' in column 1 is not.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(rowno + 1, i) = "'" + row.Item(column.ColumnName).ToString()
                        If Not i = 1 Then
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(rowno + 1, i).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        End If
                    ElseIf CBool((row.Item(0).ToString().Contains("Debits") Or row.Item(0).ToString().Contains("Credits")) And Not row.Item(0).ToString().Contains("No.")) Then
                        If i = 1 Then
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(rowno + 1, i).Value = row.Item(column.ColumnName)
                            Catch ex As Exception
                            End Try
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(rowno + 1, i).NumberFormat = "0.00"
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(rowno + 1, i).Style = "Comma"


                            Try
                                ' Thousands separators are stripped so Excel receives a plain
                                ' number; for example "1,250.00" becomes "1250.00". The Comma
                                ' style then adds separators back for display.
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(rowno + 1, i).Value = row.Item(column.ColumnName).ToString().Replace(",", "")
                            Catch ex As Exception
                            End Try

                        End If


                    Else


                        Globals.ThisAddIn.Application.ActiveSheet.Cells(rowno + 1, i) = row.Item(column.ColumnName).ToString()
                    End If

                Next
            Next

            ' Row 1 was only made bold and never written. Deleting it shifts the data up so the
            ' statistics start at the top of the sheet.
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.AutoFit()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Catch ex As Exception
            ' The error is shown here and not rethrown, so AddDataToExcel goes on to save the
            ' workbook.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' The dialog result is not checked. After a cancel, SelectedPath keeps its previous value,
    ''' which is empty on first use.
    ''' </summary>
    Private Sub btn_BrowseForFolder_Click(sender As Object, e As EventArgs) Handles btn_BrowseForFolder.Click
        FolderBrowserDialog1.ShowDialog()

        txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
        savePAth = txt_FolderPath.Text
    End Sub

    ''' <summary>
    ''' Only switches edit mode on. A second click does nothing, because there is no path that turns
    ''' edit mode off.
    ''' </summary>
    Private Sub Btn_EditData_Click(sender As Object, e As EventArgs) Handles Btn_EditData.Click
        If editModeOn = False Then
            editModeOn = True
            dgv_PreviewData.ReadOnly = False
            MessageBox.Show(Me, "The data in the table can be edited now(Right click to insert/delete/copy/paste rows).", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected rows. Any exception ends the loop silently, so some selected rows may
    ''' remain.
    ''' </summary>
    Private Sub btn_DeleteUnwantedRows_Click(sender As Object, e As EventArgs) Handles btn_DeleteUnwantedRows.Click
        Try
            For Each row As DataGridViewRow In dgv_PreviewData.SelectedRows
                dgv_PreviewData.Rows.Remove(row)
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the ledger-creation dialog, then reloads the ledger list so new ledgers appear in the
    ''' drop-down. Led_Name values are saved first, because the rebuild discards them.
    ''' </summary>
    Private Sub btn_CreateLedgers_Click(sender As Object, e As EventArgs) Handles btn_CreateLedgers.Click
        Dim LedgerList = New List(Of String)
        Try
            For Each Rows As DataGridViewRow In dgv_PreviewData.Rows
                Dim nar As String = Nothing
                Try
                    nar = Rows.Cells("Led_Name").Value.ToString()
                Catch ex As Exception
                    nar = ""
                End Try
                LedgerList.Add(nar)
            Next
        Catch ex As Exception

        End Try

        Dim frm As New Frm_AlterLedgersNew
        frm.Text = "Create Ledgers"
        frm.Type = "Create"

        frm.Grp_ImportTo.Enabled = True
        ' ShowDialog blocks, so the reload below sees any ledgers created in the dialog.
        frm.ShowDialog()
        Me.Focus()
        Try
            ' If the data source cannot be reached, a text column is used instead, so the saved
            ' names can still be written back.
            LoadLedgers()
        Catch ex As Exception
            LedgerColforExcel()
        End Try
        ' Values are restored by position. This relies on the rows being in the same order and
        ' count as when they were saved.
        For j = 0 To LedgerList.Count - 1
            dgv_PreviewData.Rows(j).Cells("Led_Name").Value = LedgerList(j).ToString

        Next

    End Sub

    ''' <summary>
    ''' Manual mode has no name source, so the ledger-creation group and the new-workbook option are
    ''' hidden, and the export is directed to the current workbook.
    ''' </summary>
    Private Sub rb_Manual_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Manual.CheckedChanged
        If rb_Manual.Checked = True Then
            grp_CreateLedgers.Visible = False
            rb_NewWorkbook.Visible = False
            rb_CurrentWB.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Runs when the data-source option is turned on. It checks every VchType cell against the
    ''' source's voucher types and every Led_Name cell against its ledgers. Any missing name is
    ''' highlighted and the form falls back to manual mode. If every name is found, both columns
    ''' become drop-downs, the names are written back in the source's casing, and vouchers are
    ''' optionally renumbered. The VchType check runs first, so ledger checks are skipped whenever
    ''' any voucher type is missing.
    ''' </summary>
    Private Sub rb_LoadTallyData_CheckedChanged(sender As Object, e As EventArgs) Handles rb_LoadTallyData.CheckedChanged
        Dim LedgerList = New List(Of String)
        ' CheckedChanged also fires when the option is turned off; that case does nothing here.
        If rb_LoadTallyData.Checked = True Then
            Try
                ' Ledger names are saved as strings before LoadLedgers removes the column. Matches
                ' are later replaced in this list with the source's own casing.
                For Each Rows As DataGridViewRow In dgv_PreviewData.Rows
                    Dim nar As String = Nothing
                    Try
                        nar = Rows.Cells("Led_Name").Value.ToString()
                    Catch ex As Exception
                        nar = ""
                    End Try
                    LedgerList.Add(nar)
                Next
            Catch ex As Exception

            End Try

            Dim allVchTypes As New List(Of String)
            Dim distinctVchType As New List(Of Object)
            Try
                ' Captured before LoadLedgers removes the Led_Name column. After that the cell
                ' values are gone.
                distinctVchType = (From row As DataGridViewRow In dgv_PreviewData.Rows
                                   Select row.Cells("Led_Name").Value).ToList()
            Catch ex As Exception

            End Try
            Dim allLedgerNames As New List(Of Object)
            Try
                ' Despite its name, allLedgerNames holds the VchType cell values, while
                ' distinctVchType above holds the Led_Name values.
                allLedgerNames = (From row As DataGridViewRow In dgv_PreviewData.Rows
                                  Select row.Cells("VchType").Value).ToList()
            Catch ex As Exception

            End Try

            Dim rowCount As Integer = 0
            Dim rowCountVch As Integer = 0
            Dim VchFoundinTally As Integer = 0
            Dim VchNotFoundinTally As Integer = 0

            If rb_LoadTallyData.Checked = True Then
                rb_NewWorkbook.Visible = True
                Try
                    ' CheckIfTallyOpen sets TallyNtOpen. When it reads "Yes", the form switches to
                    ' manual mode instead of querying.
                    CheckIfTallyOpen()

                    If TallyNtOpen = "Yes" Then
                        rb_Manual.Checked = True
                    Else

                        ' LoadVoucherTypes fills ListofVoucherTypes. VoucherColforExcel then
                        ' replaces its drop-down with a text column, so the saved values can be
                        ' written back even when they are not in the list.
                        LoadVoucherTypes()
                        VoucherColforExcel()
                        Dim count As Integer = allLedgerNames.Count - 1
                        Dim i As Integer
                        For i = 0 To count
                            Try
                                dgv_PreviewData.Rows(i).Cells("VchType").Value = allLedgerNames(i)
                                ' The match is exact and case-sensitive. A cell "payment" does not
                                ' match a source type "Payment" and is highlighted.
                                If ListofVoucherTypes.Contains(allLedgerNames(i).ToString) Then
                                    VchFoundinTally = VchFoundinTally + 1
                                    dgv_PreviewData.Rows(i).Cells("VchType").Style.BackColor = ColorTranslator.FromHtml("#ffffff")
                                    NoreloadVoucherTypes = False

                                Else
                                    VchNotFoundinTally = VchNotFoundinTally + 1
                                    dgv_PreviewData.Rows(i).Cells("VchType").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                                    dgv_PreviewData.Rows(i).Cells("VchType").ToolTipText = "Voucher Type Not available in Tally."
                                End If
                            Catch ex As Exception

                            End Try

                        Next
                        ' A single missing voucher type stops the whole load: the form returns to
                        ' manual mode with the create options shown and leaves the highlighted
                        ' text column for correction.
                        If VchNotFoundinTally > 0 Then
                            MessageBox.Show("The Voucher Types which are highlighted are not available in Tally.Please create the Voucher types in Tally and connect to Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Question)
                            NoreloadVoucherTypes = True
                            rb_Manual.Checked = True
                            grp_CreateLedgers.Visible = True
                            btn_CreateLedgers.Visible = True
                            EndPrb()
                            Return
                        Else
                            ' Every voucher type was found, so the drop-down version is built.
                            ' That also clears ListofVoucherTypes, and the values are then written
                            ' back.
                            AddVoucherTypesCol()
                            Try
                                Dim countNew As Integer = allLedgerNames.Count - 1
                                For j = 0 To countNew
                                    Try
                                        dgv_PreviewData.Rows(j).Cells("VchType").Value = allLedgerNames(j).ToString

                                    Catch ex As Exception

                                    End Try
                                Next
                            Catch ex As Exception

                            End Try

                            btn_CreateLedgers.Visible = True
                            ' LoadLedgers fills the ledger lists, and LedgerColforExcel
                            ' immediately swaps its drop-down for text, so unknown names can be
                            ' shown and highlighted.
                            LoadLedgers()
                            LedgerColforExcel()


                            Dim countledger As Integer = distinctVchType.Count - 1
                            For i = 0 To countledger
                                Try
                                    dgv_PreviewData.Rows(i).Cells("Led_Name").Value = LedgerList(i)
                                    ' The match ignores case and surrounding spaces. For example,
                                    ' " cash " becomes "cash", which matches a source ledger
                                    ' "Cash".
                                    If listOfledgerstoTest.Contains(LCase(Trim(distinctVchType(i).ToString()))) Then
                                        rowCount = rowCount + 1
                                        dgv_PreviewData.Rows(i).Cells("Led_Name").Style.BackColor = ColorTranslator.FromHtml("#ffffff")
                                        Try
                                            Dim ind As Integer = listOfledgerstoTest.IndexOf(LCase(Trim(distinctVchType(i).ToString())))
                                            ' The two ledger lists are filled in parallel, so the
                                            ' index found in the lowercase list gives the original
                                            ' spelling. LedgerList(i) becomes "Cash" and is
                                            ' written back later.
                                            Dim K As String = ListofLedgers(ind).ToString()
                                            LedgerList(i) = K
                                        Catch ex As Exception

                                        End Try
                                    Else
                                        rowCountVch = rowCountVch + 1
                                        dgv_PreviewData.Rows(i).Cells("Led_Name").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                                        dgv_PreviewData.Rows(i).Cells("Led_Name").ToolTipText = "Ledger Not available in Tally."
                                    End If
                                Catch ex As Exception

                                End Try

                            Next

                            ' Any unmatched ledger stops here with the text column in place, so
                            ' the user can fix or create the highlighted names.
                            If rowCountVch > 0 Then
                                MessageBox.Show("The LedgerNames which are highlighted are not available in Tally.Please create the ledgers in Tally and connect to Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Question)
                                Noreloadledgers = True
                                rb_Manual.Checked = True
                                grp_CreateLedgers.Visible = True
                                btn_CreateLedgers.Visible = True
                                EndPrb()
                                Return
                            Else
                                ' Every ledger was found, so Led_Name becomes a drop-down built
                                ' from ListofLedgers.
                                addLedgcolumn()
                            End If
                        End If

                    End If
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
            Else
                txt_BankName.Visible = True
                LedgerColforExcel()
                VoucherColforExcel()
            End If


            If rb_LoadTallyData.Checked = True Then
                Try
                    ' The corrected names in LedgerList use the source's spelling, so they match
                    ' the drop-down items exactly.
                    Dim count As Integer = LedgerList.Count - 1

                    For j = 0 To count
                        dgv_PreviewData.Rows(j).Cells("Led_Name").Value = LedgerList(j).ToString

                    Next
                Catch ex As Exception

                End Try


                If rb_LoadTallyData.Checked = False Then
                    Try
                        Dim countNew As Integer = distinctVchType.Count - 1
                        For j = 0 To countNew
                            Try
                                dgv_PreviewData.Rows(j).Cells("VchType").Value = distinctVchType(j).ToString

                            Catch ex As Exception

                            End Try
                        Next
                    Catch ex As Exception

                    End Try

                End If
                Try
                    ' Renumbering runs only after both checks pass, because it reads the VchType
                    ' values written above.
                    If AutoNum = True Then
                        AutoNumberVouchers()
                    End If
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds Led_Name as a drop-down from the ListofLedgers already loaded, without querying the
    ''' source. It must follow LoadLedgers, and any values in the column are lost.
    ''' </summary>
    Protected Sub addLedgcolumn()
        Try
            dgv_PreviewData.Columns.Remove("Led_Name")
        Catch ex As Exception

        End Try

        Dim LedgCol As New DataGridViewComboBoxColumn
        LedgCol.HeaderText = "LedgerName"
        LedgCol.Name = "Led_Name"

        Dim dirtyList As New List(Of String)
        dirtyList.AddRange(ListofLedgers.Distinct())
        For i = 0 To dirtyList.Count - 1
            LedgCol.Items.AddRange(New Object() {dirtyList(i)})

        Next
        dgv_PreviewData.Columns.Insert(2, LedgCol)
        dgv_PreviewData.Columns("Led_Name").Width = 200
        dgv_PreviewData.Columns("Led_Name").DisplayIndex = 2
        dgv_PreviewData.Columns("Led_Name").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("Led_Name").HeaderCell.Style.ForeColor = Color.Red
    End Sub

    Dim Noreloadledgers As Boolean = False
    Dim NoreloadVoucherTypes As Boolean = False
    ''' <summary>
    ''' Lowercase twin of ListofLedgers, filled in the same order, used for case-insensitive
    ''' lookups.
    ''' </summary>
    Dim listOfledgerstoTest As New List(Of String)


    ''' <summary>
    ''' Builds the VchType drop-down from ListofVoucherTypes. It is placed at index 3 when Led_Name
    ''' is present and at index 2 when it is not, so it sits right after the ledger column or takes
    ''' its place. The list is emptied afterwards, so LoadVoucherTypes must run again before the
    ''' next check.
    ''' </summary>
    Public Sub AddVoucherTypesCol()
        Try
            dgv_PreviewData.Columns.Remove("VchType")
        Catch ex As Exception

        End Try
        Dim newVchCnt As Integer = 0

        Try
            Dim ind As Integer = dgv_PreviewData.Columns.IndexOf(dgv_PreviewData.Columns.Item("Led_Name"))
            ' A negative index means Led_Name was not found among the columns, so VchType moves
            ' into position 2.
            If ind < 0 Then
                newVchCnt = 2
            Else
                newVchCnt = 3
            End If
        Catch ex As Exception

        End Try


        Dim VchCol As New DataGridViewComboBoxColumn
        VchCol.HeaderText = "VchType"
        VchCol.Name = "VchType"

        Dim dirtyList As New List(Of String)
        dirtyList.AddRange(ListofVoucherTypes.Distinct())
        For i = 0 To dirtyList.Count - 1
            VchCol.Items.AddRange(New Object() {dirtyList(i)})

        Next
        dgv_PreviewData.Columns.Insert(newVchCnt, VchCol)

        dgv_PreviewData.Columns("VchType").Width = 200
        dgv_PreviewData.Columns("VchType").DisplayIndex = newVchCnt
        dgv_PreviewData.Columns("VchType").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("VchType").HeaderCell.Style.ForeColor = Color.Red
        ' Clearing the list means later Contains checks find nothing until LoadVoucherTypes
        ' refills it.
        ListofVoucherTypes.Clear()
    End Sub

    ''' <summary>
    ''' Last voucher numbers read from the source for the Payment, Receipt and Contra types. They
    ''' stay Nothing when a query fails or returns no row.
    ''' </summary>
    Dim PaymentVchNo As String = Nothing
    Dim ReceiptVchNo As String = Nothing
    Dim ContraVchNo As String = Nothing
    ''' <summary>
    ''' Runs three queries on one connection, each in its own Try, so one failing type does not stop
    ''' the others. The connection is opened only in the first block; if that open fails, the later
    ''' commands fail as well and their values stay Nothing.
    ''' </summary>
    Public Sub GetVchNofromTally()
        PaymentVchNo = Nothing
        ReceiptVchNo = Nothing
        ContraVchNo = Nothing
        Try
            Dim TallyConnection As OdbcConnection = Nothing
            Dim VchTypes As New List(Of String)
            If IntPtr.Size = 4 Then
                TallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

            ElseIf IntPtr.Size = 8 Then

                TallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

            End If

            Try
                Dim QueryStPayment As String
                QueryStPayment = "Select $LastNumber from VoucherType where $Name = 'Payment'"
                Dim TallyCommand As New OdbcCommand(QueryStPayment)
                TallyConnection.Open()
                TallyCommand.Connection = TallyConnection

                Dim TallyDataReaderPayment As OdbcDataReader
                TallyDataReaderPayment = TallyCommand.ExecuteReader()
                ' If several rows come back, the last one read wins.
                While (TallyDataReaderPayment.Read())
                    PaymentVchNo = TallyDataReaderPayment.Item(0).ToString()
                End While
            Catch ex As Exception

            End Try
            Try
                Dim QueryStReceipt As String
                QueryStReceipt = "Select $LastNumber from VoucherType where $Name = 'Receipt'"
                Dim TallyCommandReceipt As New OdbcCommand(QueryStReceipt)
                TallyCommandReceipt.Connection = TallyConnection

                Dim TallyDataReaderReceipt As OdbcDataReader
                TallyDataReaderReceipt = TallyCommandReceipt.ExecuteReader()
                While (TallyDataReaderReceipt.Read())
                    ReceiptVchNo = TallyDataReaderReceipt.Item(0).ToString()
                End While

            Catch ex As Exception

            End Try
            Try
                Dim QueryStContra As String
                QueryStContra = "Select $LastNumber from VoucherType where $Name = 'Contra'"
                Dim TallyCommandContra As New OdbcCommand(QueryStContra)
                TallyCommandContra.Connection = TallyConnection

                Dim TallyDataReaderContra As OdbcDataReader
                TallyDataReaderContra = TallyCommandContra.ExecuteReader()
                While (TallyDataReaderContra.Read())
                    ContraVchNo = TallyDataReaderContra.Item(0).ToString()
                End While
            Catch ex As Exception

            End Try


            TallyConnection.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Numbers the Receipt, Payment and Contra rows, each type continuing from its last number in
    ''' the source. Rows that share an SlNo share one number. Each stored number is split into its
    ''' non-digit characters, which become a prefix, and its digits, which become a counter, and the
    ''' counter is increased by 1. For example, "PV/12" gives prefix "PV/" and a first number of 13,
    ''' so the first Payment voucher becomes "PV/13".
    ''' </summary>
    Protected Sub AutoNumberVouchers()
        Try
            PaymentVchNo = Nothing
            ReceiptVchNo = Nothing
            ContraVchNo = Nothing
            Dim ReceiptStartNumber As Integer = 1
            Dim PaymentStartNumber As Integer = 1
            Dim ContraStartNumber As Integer = 1
            Dim stringToStorePaymentChars As StringBuilder = New StringBuilder()
            Dim stringToStorePaymentNumbers As StringBuilder = New StringBuilder()
            Dim stringToStoreReceiptChars As StringBuilder = New StringBuilder()
            Dim stringToStoreReceiptNumbers As StringBuilder = New StringBuilder()
            Dim stringToStoreContraChars As StringBuilder = New StringBuilder()
            Dim stringToStoreContraNumbers As StringBuilder = New StringBuilder()
            ' Without the data source the three numbers stay Nothing. The loops below then throw
            ' and are caught, CInt("") fails, and each type starts at 1 with no prefix.
            If rb_LoadTallyData.Checked = True Then
                GetVchNofromTally()
            End If

            Dim entrystringPayment As String = PaymentVchNo
            Try
                ' Digits and non-digits are collected separately wherever they appear. For
                ' example, "A1B2" gives prefix "AB" and digits "12", so numbering starts at
                ' "AB13". Spaces and characters outside the class are dropped.
                For Each c As Char In entrystringPayment
                    If [Char].IsNumber(c) Then
                        stringToStorePaymentNumbers.Append(c)
                    ElseIf [Char].IsLetter(c) Or [Regex].IsMatch(c, "[`~!@#\$%\^&\*\(\)_\-\+=\{\}\[\]\\\|:;""'<>,\.\?/]") Then
                        stringToStorePaymentChars.Append(c)
                    End If
                Next
            Catch ex As Exception

            End Try
            Dim entrystringReceipt As String = ReceiptVchNo
            Try
                For Each c As Char In entrystringReceipt
                    If [Char].IsNumber(c) Then
                        stringToStoreReceiptNumbers.Append(c)
                    ElseIf [Char].IsLetter(c) Or [Regex].IsMatch(c, "[`~!@#\$%\^&\*\(\)_\-\+=\{\}\[\]\\\|:;""'<>,\.\?/]") Then
                        stringToStoreReceiptChars.Append(c)
                    End If
                Next
            Catch ex As Exception

            End Try
            Dim entrystringContra As String = ContraVchNo
            Try
                For Each c As Char In entrystringContra
                    If [Char].IsNumber(c) Then
                        stringToStoreContraNumbers.Append(c)
                    ElseIf [Char].IsLetter(c) Or [Regex].IsMatch(c, "[`~!@#\$%\^&\*\(\)_\-\+=\{\}\[\]\\\|:;""'<>,\.\?/]") Then
                        stringToStoreContraChars.Append(c)
                    End If
                Next
            Catch ex As Exception

            End Try
            Try
                ' An empty or non-numeric digit string makes CInt throw, and numbering for that
                ' type starts at 1.
                ReceiptStartNumber = CInt(stringToStoreReceiptNumbers.ToString()) + 1
            Catch ex As Exception
                ReceiptStartNumber = 1
            End Try
            Try
                PaymentStartNumber = CInt(stringToStorePaymentNumbers.ToString()) + 1
            Catch ex As Exception
                PaymentStartNumber = 1
            End Try
            Try
                ContraStartNumber = CInt(stringToStoreContraNumbers.ToString()) + 1
            Catch ex As Exception
                ContraStartNumber = 1
            End Try
            Dim SlNo As String = Nothing
            Dim SlNoNow As String = Nothing
            Dim VchType As String = Nothing
            ' The counter for a type goes up only when the next row has a different SlNo, so all
            ' lines of one voucher share a number. For example, Payment rows with SlNo 1, 1, 2
            ' become "PV/13", "PV/13", "PV/14".
            For k = 0 To dgv_PreviewData.Rows.Count - 1
                Try
                    SlNoNow = dgv_PreviewData.Rows(k).Cells("SlNo").Value
                    ' On the last row, Rows(k + 1) is out of range. SlNo then keeps the previous
                    ' iteration's value, which equals SlNoNow, so the counter does not change.
                    SlNo = dgv_PreviewData.Rows(k + 1).Cells("SlNo").Value

                Catch ex As Exception
                End Try

                ' Rows with any other voucher type keep their existing VchNumber.
                If dgv_PreviewData.Rows(k).Cells("VchType").Value = "Receipt" Then
                    dgv_PreviewData.Rows(k).Cells("VchNumber").Value = stringToStoreReceiptChars.ToString() + CStr(ReceiptStartNumber)
                    If SlNoNow <> SlNo Then
                        ReceiptStartNumber = ReceiptStartNumber + 1
                    End If
                ElseIf dgv_PreviewData.Rows(k).Cells("VchType").Value = "Payment" Then
                    dgv_PreviewData.Rows(k).Cells("VchNumber").Value = stringToStorePaymentChars.ToString() + CStr(PaymentStartNumber)
                    If SlNoNow <> SlNo Then
                        PaymentStartNumber = PaymentStartNumber + 1
                    End If

                ElseIf dgv_PreviewData.Rows(k).Cells("VchType").Value = "Contra" Then
                    dgv_PreviewData.Rows(k).Cells("VchNumber").Value = stringToStoreContraChars.ToString() + CStr(ContraStartNumber)
                    If SlNoNow <> SlNo Then
                        ContraStartNumber = ContraStartNumber + 1
                    End If
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Opens the row detail form on the current row. It passes the bank name, the data-source mode,
    ''' the optional column flags and the grid itself. With no current row, the index lookup throws
    ''' and the form is not shown.
    ''' </summary>
    Private Sub btn_View_Click(sender As Object, e As EventArgs) Handles btn_View.Click
        Try
            Dim form1 As New Frm_BankStatementFormView
            form1.BankName = BankName
            If rb_LoadTallyData.Checked = True Then
                form1.TallyDataConn = True
            Else
                form1.TallyDataConn = False
            End If
            form1.dgv_BankData = dgv_PreviewData
            If CCAvailable = True Then
                form1.CCAvailable = True
            End If
            If BWAvailable = True Then
                form1.BWAvailable = True
            End If
            form1.Indx = dgv_PreviewData.CurrentRow.Index
            form1.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Closing discards unsaved edits, so it asks first. Excel's display flags are restored before
    ''' closing, because the form had suspended them.
    ''' </summary>
    Private Sub btn_Close_Click(sender As Object, e As EventArgs) Handles btn_Close.Click
        If MessageBox.Show(Me, "This will close the form without saving the data. Do you want to close?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            closeform = True
            Me.Close()
        Else
            Return
        End If
    End Sub

    ''' <summary>
    ''' Editing a cell that validation or the name checks highlighted resets it to white, so the
    ''' highlight clears once the user starts fixing the cell.
    ''' </summary>
    Private Sub dgv_PreviewData_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgv_PreviewData.CellBeginEdit
        If editModeOn = True Then
            Dim colno As Integer = dgv_PreviewData.CurrentCell.ColumnIndex
            Dim cellcolor As System.Drawing.Color = dgv_PreviewData.Rows(e.RowIndex).Cells(colno).Style.BackColor
            ' The colour is rebuilt as uppercase hex. For example, R=255, G=192, B=192 gives
            ' "#FFC0C0", the same colour the code sets from "#ffc0c0".
            Dim colorcode As String = String.Format("#{0:X2}{1:X2}{2:X2}", cellcolor.R, cellcolor.G, cellcolor.B)
            If colorcode = "#FFC0C0" Then
                dgv_PreviewData.Rows(e.RowIndex).Cells(colno).Style.BackColor = Color.White
            End If
        End If
    End Sub

    ''' <summary>
    ''' The ledger column sits at index 2. A ledger cell holding the bank's own name is made
    ''' read-only when clicked, so that line cannot be renamed while editing.
    ''' </summary>
    Private Sub dgv_PreviewData_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_PreviewData.CellClick
        If editModeOn = True Then
            Dim colno As Integer = dgv_PreviewData.CurrentCell.ColumnIndex
            If colno = 2 Then
                If dgv_PreviewData.Rows(e.RowIndex).Cells(colno).Value = BankName Then
                    dgv_PreviewData.Rows(e.RowIndex).Cells(colno).ReadOnly = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking is a second way to turn edit mode on, after confirmation. Once on,
    ''' double-clicks do nothing further.
    ''' </summary>
    Private Sub dgv_PreviewData_DoubleClick(sender As Object, e As EventArgs) Handles dgv_PreviewData.DoubleClick
        If editModeOn = False Then
            If MessageBox.Show(Me, "Do you want to edit the data?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                editModeOn = True
                dgv_PreviewData.ReadOnly = False
            Else
                Return
            End If
        End If
    End Sub

    ''' <summary>
    ''' HitTest returns -1 outside the data rows, so the menu is attached only for a real row. Once
    ''' attached, it stays on the grid for later right-clicks.
    ''' </summary>
    Private Sub dgv_PreviewData_MouseDown(sender As Object, e As MouseEventArgs) Handles dgv_PreviewData.MouseDown
        If e.Button = MouseButtons.Right And editModeOn = True Then
            rindex = dgv_PreviewData.HitTest(e.X, e.Y).RowIndex


            If rindex >= 0 Then
                Me.dgv_PreviewData.ContextMenuStrip = Me.cms_InsertRow
            End If
        End If
    End Sub

    Private Sub tsm_InsertRowMenu_Click(sender As Object, e As EventArgs) Handles tsm_InsertRowMenu.Click
        Try
            ' Inserts a blank row at the clicked position, pushing that row down by one. Failures,
            ' such as an index no longer valid, are ignored.
            dgv_PreviewData.Rows.Insert(rindex)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DeleteRowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteRowToolStripMenuItem.Click
        Try
            dgv_PreviewData.Rows.RemoveAt(rindex)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copy only records the index; the values are read at paste time, so edits made in between are
    ''' copied too.
    ''' </summary>
    Private Sub CopyRowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyRowToolStripMenuItem.Click
        Try
            CopyRowIndex = dgv_PreviewData.CurrentRow.Index
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Inserts a blank row above the current row and fills it from the copied row, column by
    ''' column.
    ''' </summary>
    Private Sub PasteRowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteRowToolStripMenuItem.Click
        Try
            PasteRowIndex = dgv_PreviewData.CurrentRow.Index
            dgv_PreviewData.Rows.Insert(PasteRowIndex)
            ' The insertion pushes the copied row down when it was at or below the paste point.
            ' For example, copying row 5 and pasting at row 3 means reading from row 6; copying
            ' row 2 and pasting at row 7 needs no shift.
            If CopyRowIndex >= PasteRowIndex Then
                CopyRowIndex = CopyRowIndex + 1
            End If

            For i = 0 To dgv_PreviewData.ColumnCount - 1
                dgv_PreviewData.Rows(PasteRowIndex).Cells(i).Value = dgv_PreviewData.Rows(CopyRowIndex).Cells(i).Value
            Next

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Menu version of the Create Ledgers button. After reloading and restoring the saved names, it
    ''' also puts CreatedLedgerNameBank into the current row's ledger cell.
    ''' </summary>
    Private Sub CreateLedgerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateLedgerToolStripMenuItem.Click
        Dim LedgerList = New List(Of String)
        Try
            For Each Rows As DataGridViewRow In dgv_PreviewData.Rows
                Dim nar As String = Nothing
                Try
                    nar = Rows.Cells("Led_Name").Value.ToString()
                Catch ex As Exception
                    nar = ""
                End Try
                LedgerList.Add(nar)
            Next
        Catch ex As Exception

        End Try

        Dim frm As New Frm_AlterLedgersNew
        frm.Text = "Create Ledgers"
        frm.Type = "Create"

        frm.Grp_ImportTo.Enabled = True
        frm.ShowDialog()

        Try
            LoadLedgers()
        Catch ex As Exception
            LedgerColforExcel()
        End Try
        For j = 0 To LedgerList.Count - 1
            dgv_PreviewData.Rows(j).Cells("Led_Name").Value = LedgerList(j).ToString

        Next
        Try
            ' This runs after the restore loop, so it replaces the restored value on the current
            ' row only.
            dgv_PreviewData.Rows(dgv_PreviewData.CurrentCell.RowIndex).Cells("Led_Name").Value = CreatedLedgerNameBank
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the detail form from the context menu, passing only the bank name, the grid and the
    ''' current row. The data-source mode and the optional column flags are left at the detail
    ''' form's defaults.
    ''' </summary>
    Private Sub ViewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewToolStripMenuItem.Click
        Try
            Dim form1 As New Frm_BankStatementFormView
            form1.BankName = BankName
            form1.dgv_BankData = dgv_PreviewData
            form1.Indx = dgv_PreviewData.CurrentCell.RowIndex
            form1.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs both checks, then reports one of four outcomes based on the two counters. Highlights
    ''' set by the checks stay on the grid until the user edits those cells.
    ''' </summary>
    Private Sub btn_Validate_Click(sender As Object, e As EventArgs) Handles btn_Validate.Click
        Try
            processThread.Show("Validating data...Please wait")
            ValidateMandatoryFields()
            ValidateDebitAndCredit()
            EndPrb()
            If MandatoryInvalidCnt = 0 And DebitCreditValid = 0 Then
                MessageBox.Show(Me, "Mandatory and Totals are valid.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndPrb()
                Return
            ElseIf MandatoryInvalidCnt <> 0 And DebitCreditValid <> 0 Then
                EndPrb()
                MessageBox.Show(Me, "Please enter the mandatory data and verify the debit and credit values for highlighted cells", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            ElseIf MandatoryInvalidCnt <> 0 And DebitCreditValid = 0 Then
                EndPrb()
                MessageBox.Show(Me, "Please enter the data required for the mandatory fields.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            ElseIf DebitCreditValid <> 0 And MandatoryInvalidCnt = 0 Then
                EndPrb()
                MessageBox.Show(Me, "The debit and credit values for the highlighted cells are not tallying.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            EndPrb()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Counts and highlights every empty cell in the TrDate, Led_Name, VchType, VchNumber and
    ''' TransType columns, skipping the grid's blank new row. The count is per cell, not per row: a
    ''' row missing both date and voucher number adds 2. If a named column is missing, the exception
    ''' ends the scan with the count reached so far.
    ''' </summary>
    Protected Sub ValidateMandatoryFields()
        Try
            MandatoryInvalidCnt = 0
            For Each Rows As DataGridViewRow In dgv_PreviewData.Rows
                If Not Rows.IsNewRow Then
                    ' Or evaluates both sides, but a Nothing cell compares equal to "" in Visual
                    ' Basic, so either test alone would flag it.
                    If Rows.Cells("TrDate").Value Is Nothing Or Rows.Cells("TrDate").Value = "" Then
                        MandatoryInvalidCnt = MandatoryInvalidCnt + 1

                        Rows.Cells("TrDate").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                        Rows.Cells("TrDate").Tag = "Mandatory data."
                    End If
                    If Rows.Cells("Led_Name").Value Is Nothing Or Rows.Cells("Led_Name").Value = "" Then
                        MandatoryInvalidCnt = MandatoryInvalidCnt + 1

                        Rows.Cells("Led_Name").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                        Rows.Cells("Led_Name").Tag = "Mandatory data."
                    End If
                    If Rows.Cells("VchType").Value Is Nothing Or Rows.Cells("VchType").Value = "" Then
                        MandatoryInvalidCnt = MandatoryInvalidCnt + 1

                        Rows.Cells("VchType").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                        Rows.Cells("VchType").Tag = "Mandatory data."
                    End If
                    If Rows.Cells("VchNumber").Value Is Nothing Or Rows.Cells("VchNumber").Value = "" Then
                        MandatoryInvalidCnt = MandatoryInvalidCnt + 1

                        Rows.Cells("VchNumber").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                        Rows.Cells("VchNumber").Tag = "Mandatory data."
                    End If
                    If Rows.Cells("TransType").Value Is Nothing Or Rows.Cells("TransType").Value = "" Then
                        MandatoryInvalidCnt = MandatoryInvalidCnt + 1

                        Rows.Cells("TransType").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                        Rows.Cells("TransType").Tag = "Mandatory data."
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Walks the rows in order, grouping consecutive rows that share an SlNo. Debits and credits
    ''' are summed per group, and when a group ends its totals are compared. Each unbalanced group
    ''' adds 1 to DebitCreditValid and highlights its Debit and Credit cells. Values that cannot be
    ''' converted add nothing to the sums.
    ''' </summary>
    Protected Sub ValidateDebitAndCredit()
        Try
            DebitCreditValid = 0
            Dim DebitSum As Decimal = 0.0
            Dim CreditSum As Decimal = 0.0
            Dim cellStorage As New List(Of Integer)
            For ro = 0 To dgv_PreviewData.Rows.Count - 1
                Try
                    ' A row belongs to the open group when the next row has the same SlNo;
                    ' otherwise it closes the group. For example, SlNo 1, 1, 2 with debits 100, 0,
                    ' 50 and credits 0, 100, 0 gives a balanced group 1 and an unbalanced group 2,
                    ' so DebitCreditValid becomes 1.
                    If ro < dgv_PreviewData.Rows.Count - 1 AndAlso dgv_PreviewData.Rows(ro).Cells("SlNo").Value = dgv_PreviewData.Rows(ro + 1).Cells("SlNo").Value Then
                        cellStorage.Add(ro)

                        Try
                            DebitSum = DebitSum + Convert.ToDecimal(dgv_PreviewData.Rows(ro).Cells("Debit").Value)
                        Catch ex As Exception

                        End Try
                        Try
                            CreditSum = CreditSum + Convert.ToDecimal(dgv_PreviewData.Rows(ro).Cells("Credit").Value)
                        Catch ex As Exception

                        End Try

                    Else
                        cellStorage.Add(ro)

                        Try
                            DebitSum = DebitSum + Convert.ToDecimal(dgv_PreviewData.Rows(ro).Cells("Debit").Value)
                        Catch ex As Exception

                        End Try
                        Try
                            CreditSum = CreditSum + Convert.ToDecimal(dgv_PreviewData.Rows(ro).Cells("Credit").Value)
                        Catch ex As Exception

                        End Try

                        ' The sums and the row list are reset after every group, so each voucher
                        ' is compared on its own.
                        If (DebitSum = CreditSum) Then
                            DebitSum = 0.00
                            CreditSum = 0.00
                            cellStorage.Clear()
                        Else
                            DebitCreditValid = DebitCreditValid + 1
                            For ce = 0 To cellStorage.Count - 1
                                dgv_PreviewData.Rows(cellStorage(ce)).Cells("Debit").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                                dgv_PreviewData.Rows(cellStorage(ce)).Cells("Debit").ToolTipText = "Debit & Credit does not Tally"
                                dgv_PreviewData.Rows(cellStorage(ce)).Cells("Credit").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                                dgv_PreviewData.Rows(cellStorage(ce)).Cells("Credit").ToolTipText = "Debit & Credit does not Tally"
                            Next

                            DebitSum = 0.00
                            CreditSum = 0.00
                            cellStorage.Clear()
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The current-workbook option needs no folder or file name, so those inputs are hidden;
    ''' choosing the other option shows them again.
    ''' </summary>
    Private Sub rb_CurrentWB_CheckedChanged(sender As Object, e As EventArgs) Handles rb_CurrentWB.CheckedChanged
        If rb_CurrentWB.Checked = True Then

            txt_FolderPath.Visible = False
            Label1.Visible = False
            btn_BrowseForFolder.Visible = False
            txt_FileName.Visible = False

        Else

            txt_FolderPath.Visible = True
            Label1.Visible = True
            btn_BrowseForFolder.Visible = True
            txt_FileName.Visible = True

        End If
    End Sub
End Class
