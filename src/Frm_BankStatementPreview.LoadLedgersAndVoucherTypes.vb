' Shows imported bank statement rows in a read-only grid inside an Excel add-in, then writes them
' to a workbook or posts them to the accounting program. While the form is up and not minimized,
' it switches off Excel's screen updating and alerts, and it turns them back on when the form is
' minimized or closed. On load, only the grid columns that hold data are made visible, plus the
' cost centre or bill-wise columns when those features are flagged. The ledger and voucher type
' columns are rebuilt on request, either as drop-downs filled by an ODBC query or as plain text
' columns. The export button writes to the current workbook, to a newly saved workbook, or to the
' active sheet, which is then posted as vouchers.
Imports System.Data.Odbc

Partial Public Class Frm_BankStatementPreview
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Closing the form always hands Excel back its alerts and screen updating, whichever path
    ''' closed it.
    ''' </summary>
    Private Sub Frm_BankStatementPreview_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Minimizing gives Excel normal redraw and alerts so the user can work in it. Restoring or
    ''' maximizing suppresses them again, because the form writes to Excel in bulk while it is in
    ''' view.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If Me.WindowState = FormWindowState.Minimized Then
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        ElseIf Me.WindowState = FormWindowState.Normal Or Me.WindowState = FormWindowState.Maximized Then
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
        End If
    End Sub

    ''' <summary>
    ''' Any exception during load is caught here, so the form still opens with whatever setup
    ''' finished before the failure.
    ''' </summary>
    Private Sub Frm_BankStatementPreview_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Activate()
            dgv_PreviewData.ReadOnly = True

            txt_BankName.Text = BankName
            txt_FileName.Text = BankName
            ' The red header on column 0 matches the red headers given to the Led_Name and VchType
            ' columns added later.
            Dim Col1 As DataGridViewColumn = dgv_PreviewData.Columns(0)
            Col1.HeaderCell.Style.ForeColor = Color.Red

            MakeColumnsVisibleBasedOnCountOfValues()

            Me.BringToFront()

            EndPrb()


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Only ever sets Visible to True and never hides a column, so a column hidden before this runs
    ''' stays hidden unless it holds data or one of the feature flags below applies.
    ''' </summary>
    Protected Sub MakeColumnsVisibleBasedOnCountOfValues()
        Try
            For number As Integer = 0 To dgv_PreviewData.Columns.Count - 1
                Dim count As Integer = 0

                Try
                    ' Counts rows whose cell in this column is non-null with non-empty text. For
                    ' example, cells of Nothing, "" and "250" give a count of 1. If the query
                    ' throws, count stays 0 and the column is treated as empty.
                    count = Aggregate dr As DataGridViewRow In dgv_PreviewData.Rows Into nonEmptyCount = Count(dr.Cells(number).Value IsNot Nothing AndAlso dr.Cells(number).Value.ToString <> "")
                Catch ex As Exception

                End Try

                If count > 0 Then
                    dgv_PreviewData.Columns(number).Visible = True
                Else
                    ' Cost centre columns are shown even when empty whenever CCAvailable is set,
                    ' so the user can fill them in.
                    If CCAvailable = True Then
                        If dgv_PreviewData.Columns(number).Name = "Cost Centre" Or dgv_PreviewData.Columns(number).Name = "Cost Centre" Or dgv_PreviewData.Columns(number).Name = "CC Debit" Or dgv_PreviewData.Columns(number).Name = "CC Credit" Then
                            dgv_PreviewData.Columns(number).Visible = True
                        End If
                    End If


                    ' Bill-wise columns are likewise shown empty whenever BWAvailable is set.
                    If BWAvailable = True Then
                        If dgv_PreviewData.Columns(number).Name = "BillType" Or dgv_PreviewData.Columns(number).Name = "RefName" Or dgv_PreviewData.Columns(number).Name = "BWDebit" Or dgv_PreviewData.Columns(number).Name = "BWCredit" Or dgv_PreviewData.Columns(number).Name = "CreditPeriod" Then
                            dgv_PreviewData.Columns(number).Visible = True
                        End If
                    End If


                End If


            Next
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds Led_Name as a drop-down of ledger names read through ODBC. Removing the old column
    ''' first lets the method be called again without adding a duplicate. The Try absorbs the
    ''' exception that Columns.Remove raises when no column of that name exists yet.
    ''' </summary>
    Public Sub LoadLedgers()
        listOfledgerstoTest.Clear()

        Try
            dgv_PreviewData.Columns.Remove("Led_Name")
        Catch ex As Exception
        End Try

        Dim Conn As OdbcConnection = Nothing

        If IntPtr.Size = 4 Then
            'This connection string is for 32 bit system
            Conn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

        ElseIf IntPtr.Size = 8 Then
            'This connection string is for 64 bit system
            Conn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If

        ' The query's order by sorts the names, and that order carries through to the drop-down.
        Dim Qry As String = "Select $Name from Ledger order by $Name"
        Dim Cmd As OdbcCommand = New OdbcCommand(Qry)

        Conn.Open()
        Cmd.Connection = Conn
        'Handle the database results
        Dim reader As OdbcDataReader = Cmd.ExecuteReader

        While reader.Read
            listOfledgerstoTest.Add(reader(0).ToString)
        End While
        reader.Close()
        Conn.Close()

        Dim LedgerCol As New DataGridViewComboBoxColumn
        LedgerCol.HeaderText = "LedgerName"
        LedgerCol.Name = "Led_Name"

        Dim newListOfLedgers As List(Of String) = New List(Of String)
        ' Distinct drops repeated names and keeps their first-seen order, so each ledger appears
        ' once in the list.
        newListOfLedgers.AddRange(listOfledgerstoTest.Distinct)

        For i As Integer = 0 To newListOfLedgers.Count - 1
            ' AddRange takes a ParamArray, so passing one string adds exactly one item.
            LedgerCol.Items.AddRange(newListOfLedgers(i))
        Next
        ' Inserting at collection index 2 and setting DisplayIndex 2 makes the column third both
        ' in storage and on screen. NotSortable stops a header click from reordering the rows.
        dgv_PreviewData.Columns.Insert(2, LedgerCol)
        dgv_PreviewData.Columns("Led_Name").Width = 200
        dgv_PreviewData.Columns("Led_Name").DisplayIndex = 2
        dgv_PreviewData.Columns("Led_Name").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("Led_Name").HeaderCell.Style.ForeColor = Color.Red

    End Sub
    ''' <summary>
    ''' Builds the same Led_Name column as free text instead of a drop-down, with no ODBC query.
    ''' Code that finds the column by name therefore works with either version.
    ''' </summary>
    Public Sub LedgerColforExcel()

        Try
            dgv_PreviewData.Columns.Remove("Led_Name")
        Catch ex As Exception
        End Try


        Dim LedgerCol As New DataGridViewTextBoxColumn
        LedgerCol.HeaderText = "LedgerName"
        LedgerCol.Name = "Led_Name"

        dgv_PreviewData.Columns.Insert(2, LedgerCol)
        dgv_PreviewData.Columns("Led_Name").Width = 200
        dgv_PreviewData.Columns("Led_Name").DisplayIndex = 2
        dgv_PreviewData.Columns("Led_Name").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("Led_Name").HeaderCell.Style.ForeColor = Color.Red

    End Sub

    ''' <summary>
    ''' Free-text counterpart of LoadVoucherTypes. Its index 3 places it right after Led_Name.
    ''' </summary>
    Public Sub VoucherColforExcel()

        Try
            dgv_PreviewData.Columns.Remove("VchType")
        Catch ex As Exception
        End Try


        Dim VchCol As New DataGridViewTextBoxColumn
        VchCol.HeaderText = "VchType"
        VchCol.Name = "VchType"

        dgv_PreviewData.Columns.Insert(3, VchCol)
        dgv_PreviewData.Columns("VchType").Width = 200
        dgv_PreviewData.Columns("VchType").DisplayIndex = 3
        dgv_PreviewData.Columns("VchType").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("VchType").HeaderCell.Style.ForeColor = Color.Red

    End Sub

    ''' <summary>
    ''' Follows the same steps as LoadLedgers for voucher types and puts the VchType drop-down at
    ''' index 3. The variable named LedgerCol holds the voucher type column here.
    ''' </summary>
    Public Sub LoadVoucherTypes()
        ListofVoucherTypes.Clear()

        Try
            dgv_PreviewData.Columns.Remove("VchType")
        Catch ex As Exception
        End Try

        Dim Conn As OdbcConnection = Nothing

        If IntPtr.Size = 4 Then
            'This connection string is for 32 bit system
            Conn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

        ElseIf IntPtr.Size = 8 Then
            Conn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If

        Dim Qry As String = "Select $Name from VoucherType order by $Name"
        Dim Cmd As OdbcCommand = New OdbcCommand(Qry)

        Conn.Open()
        Cmd.Connection = Conn
        'Handle the database results
        Dim reader As OdbcDataReader = Cmd.ExecuteReader

        While reader.Read
            ListofVoucherTypes.Add(reader(0).ToString)
        End While
        reader.Close()
        Conn.Close()

        Dim LedgerCol As New DataGridViewComboBoxColumn
        LedgerCol.HeaderText = "VchType"
        LedgerCol.Name = "VchType"

        Dim newListOfVchTypes As List(Of String) = New List(Of String)
        newListOfVchTypes.AddRange(ListofVoucherTypes.Distinct)
        For i As Integer = 0 To newListOfVchTypes.Count - 1
            LedgerCol.Items.AddRange(newListOfVchTypes(i))
        Next

        dgv_PreviewData.Columns.Insert(3, LedgerCol)
        dgv_PreviewData.Columns("VchType").Width = 200
        dgv_PreviewData.Columns("VchType").DisplayIndex = 3
        dgv_PreviewData.Columns("VchType").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("VchType").HeaderCell.Style.ForeColor = Color.Red

    End Sub

    ''' <summary>
    ''' Three paths. Current workbook: write, then offer to close. New file: validate, create and
    ''' save a workbook, then write. Otherwise: write, post the active sheet, and close without
    ''' asking. Exceptions on any path are caught and the form stays as it is.
    ''' </summary>
    Private Sub btn_Edit_Click_1(sender As Object, e As EventArgs) Handles btn_Edit.Click
        Try
            If RB_Excelsheet.Checked = True Then
                If rb_CurrentWB.Checked Then
                    AddDataToExcel()

                    EndPrb()

                    Dim result As Integer = MessageBox.Show(Me, "Data has been exported to excel. Do yo want to open the file?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                    If result = DialogResult.Yes Then
                        ' Choosing Yes turns Excel's alerts and redraw back on and closes the
                        ' form. Choosing No leaves the form open for further edits.
                        closeform = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Me.Close()
                    Else

                    End If
                Else
                    ' Both checks return before any workbook is created, so a failed check leaves
                    ' Excel untouched.
                    If txt_FolderPath.Text = "" Then
                        MessageBox.Show(Me, "Please select the folder path to save the file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If

                    If txt_FileName.Text = "" Then
                        MessageBox.Show(Me, "Please enter the file name to save the file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If

                    Dim origName As String = txt_FileName.Text
                    ' Keeps only ASCII letters and digits, so "My Bank (Main)" becomes
                    ' "MyBankMain.xlsx".
                    Dim newName As String = System.Text.RegularExpressions.Regex.Replace(origName, "[^A-Za-z0-9]", "")
                    newFileName = newName & ".xlsx"
                    Dim objColFullPath As String = txt_FolderPath.Text & "\" & newFileName
                    ' Refuses to overwrite an existing file; the user has to pick another name.
                    If System.IO.File.Exists(objColFullPath) = True Then
                        MessageBox.Show(Me, "The file name already exists in the selected path. Please select a different file name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If

                    ' The added workbook becomes the active one. SaveAs gives it the chosen path
                    ' before AddDataToExcel runs.
                    Globals.ThisAddIn.Application.Workbooks.Add(System.Reflection.Missing.Value)

                    Dim bookname As String = objColFullPath
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(bookname, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlNoChange, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value)

                    AddDataToExcel()

                    EndPrb()

                    Dim result As Integer = MessageBox.Show(Me, "Data has been exported to excel. Do yo want to open the file?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                    If result = DialogResult.Yes Then
                        closeform = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Me.Close()
                    Else

                    End If
                End If
            Else
                'Export to Tally
                AddDataToExcel()

                ImportAccVouchers_NEw()

                EndPrb()

                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>Imports the voucher sheet just written (the active sheet) into the accounting program.</summary>
    Private Sub ImportAccVouchers_NEw()
        AccountingVoucherSheets.PostAccountingVoucherSheet(Globals.ThisAddIn.Application.ActiveSheet.Name)
    End Sub

End Class
