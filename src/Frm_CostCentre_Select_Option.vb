' Lets the user choose how day-book results are laid out (row-wise or column-wise, details or
' summary) and which fields to group and summarize on, and stores those choices in shared DB_*
' variables declared outside this form. On load it resets the save location and file name, fills
' the three field lists and reads the cost category names over ODBC into Ary_ListOfCC. The number
' of categories then decides how many numbered Category/CostCentre/Debit/Credit choices the
' row-wise lists offer, and whether OK shows a column-limit warning. OK writes the chosen mode,
' option, optional folder, grouping field and summary fields, then closes; Cancel closes without
' writing any of them.
Imports System.Data.Odbc
Public Class Frm_CostCentre_Select_Option
    ''' <summary>
    ''' Holds the cost category names read by ListOfCostCategory; its Count sets the row-wise field
    ''' lists and triggers the more-than-four warning in OK.
    ''' </summary>
    Dim Ary_ListOfCC As New ArrayList
    Dim Ary_Count_CC As New ArrayList


    Private Sub Frm_CostCentre_Select_Option_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' Resetting these on each load means a Cancel, or a cancelled folder dialog, leaves
            ' them Nothing rather than carrying a value from an earlier use of the form.
            DB_SaveLocation = Nothing
            DB_FileName = Nothing
            Stylize(Me)
            Cbo_DB_SelectFld.Items.Clear()
            Cbo_DB_SummarizedOn.Items.Clear()
            Cbo_DB_SummarizedOnSec.Items.Clear()
            ' These default lists are the same as the column-wise lists built in
            ' Rb_Column_Wise_CheckedChanged, and index 0 selects the first item of each.
            Cbo_DB_SelectFld.Items.Add("LedgerName")
            Cbo_DB_SelectFld.Items.Add("VchType")
            Cbo_DB_SelectFld.Items.Add("Category")
            Cbo_DB_SelectFld.Items.Add("CostCentre")
            Cbo_DB_SummarizedOn.Items.Add("VchNumber")
            Cbo_DB_SummarizedOn.Items.Add("Debit")
            Cbo_DB_SummarizedOn.Items.Add("Credit")
            Cbo_DB_SummarizedOn.Items.Add("CC_Debit")
            Cbo_DB_SummarizedOn.Items.Add("CC_Credit")
            Cbo_DB_SummarizedOnSec.Items.Add("VchNumber")
            Cbo_DB_SummarizedOnSec.Items.Add("Debit")
            Cbo_DB_SummarizedOnSec.Items.Add("Credit")
            Cbo_DB_SummarizedOnSec.Items.Add("CC_Debit")
            Cbo_DB_SummarizedOnSec.Items.Add("CC_Credit")
            Cbo_DB_SelectFld.SelectedIndex = 0
            Cbo_DB_SummarizedOn.SelectedIndex = 0
            Cbo_DB_SummarizedOnSec.SelectedIndex = 0
            '***** View List Of CostCategory *****
            ListOfCostCategory()
            ' In Month-Wise mode Summary cannot be chosen, and OK also skips the folder prompt for
            ' Month-Wise.
            If DB_TabPages = "Month-Wise" Then
                Rb_Summary.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Btn_Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub
    Private Sub Btn_Ok_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Ok.Click
        Try
            If Rb_Row_Wise.Checked = True Then
                DB_DisplayResults = "Row-Wise"
                ' The prompt appears only for row-wise output with more than four categories, so
                ' exactly four categories proceed with no question; a window title other than the
                ' two checked below also proceeds silently.
                If Ary_ListOfCC.Count > 4 Then
                    If Me.Text = "Day Book - Cost Centre" Then
                        Dim response1 As Object
                        response1 = MessageBox.Show("Only Max. of 4 Cost centre allocation will be displayed in additional columns. Do you want to proceed? " & vbNewLine & " Click ""Yes"" to proceed." & vbNewLine & " Click ""No"" to exit.", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                        ' Yes simply falls through to the rest of OK. No returns while the form
                        ' stays open, but DB_DisplayResults has already been set to Row-Wise by
                        ' that point.
                        If response1 = DialogResult.Yes Then

                        ElseIf response1 = DialogResult.No Then
                            Exit Sub
                        End If
                    ElseIf Me.Text = "Day Book - Bill-wise" Then
                        Dim response1 As Object
                        ' This uses the same cost-category count test as the branch above and
                        ' differs only in its message text.
                        response1 = MessageBox.Show("Only Max. of 3 Bill-wise allocation will be displayed in additional columns. Do you want to proceed? " & vbNewLine & " Click ""Yes"" to proceed." & vbNewLine & " Click ""No"" to exit.", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                        If response1 = DialogResult.Yes Then

                        ElseIf response1 = DialogResult.No Then
                            Exit Sub
                        End If
                    End If
                End If
            ElseIf Rb_Column_Wise.Checked = True Then
                DB_DisplayResults = "Column-Wise"
            End If
            If Rb_Details.Checked = True Then
                DB_DisplayOptions = "Details"
            ElseIf Rb_Summary.Checked = True Then
                DB_DisplayOptions = "Summary"
                ' For Month-Wise summaries no folder is asked for. Otherwise, cancelling the
                ' dialog leaves DB_SaveLocation as it was, which is Nothing after a fresh load.
                If DB_TabPages = "Month-Wise" Then
                Else
                    If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
                        DB_SaveLocation = Me.FolderBrowserDialog1.SelectedPath
                    End If
                End If
            End If
            Try
                DB_FirstFld = Nothing : DB_SecondFld = Nothing
                ' Every list rebuild sets SelectedIndex to 0, so SelectedItem is normally set. Any
                ' failure here is caught by the inner Try, so the form still closes.
                DB_FirstFld = Cbo_DB_SelectFld.SelectedItem.ToString
                DB_SecondFld = Cbo_DB_SummarizedOn.SelectedItem.ToString
                ' Example: "Debit" and "Credit" give "Debit,Credit,", and TrimEnd then removes the
                ' trailing comma to give "Debit,Credit". If the same field is picked twice, it is
                ' kept twice, as in "Debit,Debit".
                DB_SecondFld = DB_SecondFld & "," & Cbo_DB_SummarizedOnSec.SelectedItem.ToString & ","
                DB_SecondFld = DB_SecondFld.TrimEnd(CChar(","))
                ' Trim removes surrounding spaces, so an empty or all-blank box yields an empty
                ' string rather than Nothing.
                DB_FileName = Trim(Txt_WorkbookName.Text)
            Catch ex As Exception

            End Try
            ' This runs even when the inner Try failed, so the form closes with whatever fields
            ' were set before the error.
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Rb_Summary_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Rb_Summary.CheckedChanged
        Try
            ' Grp_Summary stays visible only while Summary is checked; choosing Details raises
            ' this same event with Checked False and hides the group.
            If Rb_Summary.Checked = True Then
                Grp_Summary.Visible = True
            Else
                Grp_Summary.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' CheckedChanged is raised on both checking and unchecking, so these lists are rebuilt and
    ''' reset to their first items in either case.
    ''' </summary>
    Private Sub Rb_Column_Wise_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Rb_Column_Wise.CheckedChanged
        Cbo_DB_SelectFld.Items.Clear()
        Cbo_DB_SummarizedOn.Items.Clear()
        Cbo_DB_SummarizedOnSec.Items.Clear()
        Cbo_DB_SelectFld.Items.Add("LedgerName")
        Cbo_DB_SelectFld.Items.Add("VchType")
        Cbo_DB_SelectFld.Items.Add("Category")
        Cbo_DB_SelectFld.Items.Add("CostCentre")
        Cbo_DB_SummarizedOn.Items.Add("VchNumber")
        Cbo_DB_SummarizedOn.Items.Add("Debit")
        Cbo_DB_SummarizedOn.Items.Add("Credit")
        Cbo_DB_SummarizedOn.Items.Add("CC_Debit")
        Cbo_DB_SummarizedOn.Items.Add("CC_Credit")
        Cbo_DB_SummarizedOnSec.Items.Add("VchNumber")
        Cbo_DB_SummarizedOnSec.Items.Add("Debit")
        Cbo_DB_SummarizedOnSec.Items.Add("Credit")
        Cbo_DB_SummarizedOnSec.Items.Add("CC_Debit")
        Cbo_DB_SummarizedOnSec.Items.Add("CC_Credit")
        Cbo_DB_SelectFld.SelectedIndex = 0
        Cbo_DB_SummarizedOn.SelectedIndex = 0
        Cbo_DB_SummarizedOnSec.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The list contents depend on the category count n. With 0 categories, only the base fields
    ''' appear. With 1 to 3, numbered sets 1..n are added. With 4 or more, the lists stop at set 3.
    ''' For example, 2 categories give six grouping fields and seven summary fields.
    ''' </summary>
    Private Sub Rb_Row_Wise_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Rb_Row_Wise.CheckedChanged
        Cbo_DB_SelectFld.Items.Clear()
        Cbo_DB_SummarizedOn.Items.Clear()
        Cbo_DB_SummarizedOnSec.Items.Clear()
        ' This branch adds exactly the same items as the Count = 3 branch, so extra categories
        ' never add a fourth numbered set.
        If Ary_ListOfCC.Count >= 4 Then
            Cbo_DB_SelectFld.Items.Add("LedgerName")
            Cbo_DB_SelectFld.Items.Add("VchType")

            Cbo_DB_SelectFld.Items.Add("Category1")
            Cbo_DB_SelectFld.Items.Add("CostCentre1")
            Cbo_DB_SelectFld.Items.Add("Category2")
            Cbo_DB_SelectFld.Items.Add("CostCentre2")
            Cbo_DB_SelectFld.Items.Add("Category3")
            Cbo_DB_SelectFld.Items.Add("CostCentre3")

            Cbo_DB_SummarizedOn.Items.Add("VchNumber")
            Cbo_DB_SummarizedOn.Items.Add("Debit")
            Cbo_DB_SummarizedOn.Items.Add("Credit")
            Cbo_DB_SummarizedOn.Items.Add("Debit1")
            Cbo_DB_SummarizedOn.Items.Add("Credit1")
            Cbo_DB_SummarizedOn.Items.Add("Debit2")
            Cbo_DB_SummarizedOn.Items.Add("Credit2")
            Cbo_DB_SummarizedOn.Items.Add("Debit3")
            Cbo_DB_SummarizedOn.Items.Add("Credit3")

            Cbo_DB_SummarizedOnSec.Items.Add("VchNumber")
            Cbo_DB_SummarizedOnSec.Items.Add("Debit")
            Cbo_DB_SummarizedOnSec.Items.Add("Credit")
            Cbo_DB_SummarizedOnSec.Items.Add("Debit1")
            Cbo_DB_SummarizedOnSec.Items.Add("Credit1")
            Cbo_DB_SummarizedOnSec.Items.Add("Debit2")
            Cbo_DB_SummarizedOnSec.Items.Add("Credit2")
            Cbo_DB_SummarizedOnSec.Items.Add("Debit3")
            Cbo_DB_SummarizedOnSec.Items.Add("Credit3")
        ElseIf Ary_ListOfCC.Count = 3 Then
            Cbo_DB_SelectFld.Items.Add("LedgerName")
            Cbo_DB_SelectFld.Items.Add("VchType")

            Cbo_DB_SelectFld.Items.Add("Category1")
            Cbo_DB_SelectFld.Items.Add("CostCentre1")
            Cbo_DB_SelectFld.Items.Add("Category2")
            Cbo_DB_SelectFld.Items.Add("CostCentre2")
            Cbo_DB_SelectFld.Items.Add("Category3")
            Cbo_DB_SelectFld.Items.Add("CostCentre3")

            Cbo_DB_SummarizedOn.Items.Add("VchNumber")
            Cbo_DB_SummarizedOn.Items.Add("Debit")
            Cbo_DB_SummarizedOn.Items.Add("Credit")
            Cbo_DB_SummarizedOn.Items.Add("Debit1")
            Cbo_DB_SummarizedOn.Items.Add("Credit1")
            Cbo_DB_SummarizedOn.Items.Add("Debit2")
            Cbo_DB_SummarizedOn.Items.Add("Credit2")
            Cbo_DB_SummarizedOn.Items.Add("Debit3")
            Cbo_DB_SummarizedOn.Items.Add("Credit3")

            Cbo_DB_SummarizedOnSec.Items.Add("VchNumber")
            Cbo_DB_SummarizedOnSec.Items.Add("Debit")
            Cbo_DB_SummarizedOnSec.Items.Add("Credit")
            Cbo_DB_SummarizedOnSec.Items.Add("Debit1")
            Cbo_DB_SummarizedOnSec.Items.Add("Credit1")
            Cbo_DB_SummarizedOnSec.Items.Add("Debit2")
            Cbo_DB_SummarizedOnSec.Items.Add("Credit2")
            Cbo_DB_SummarizedOnSec.Items.Add("Debit3")
            Cbo_DB_SummarizedOnSec.Items.Add("Credit3")

        ElseIf Ary_ListOfCC.Count = 2 Then
            Cbo_DB_SelectFld.Items.Add("LedgerName")
            Cbo_DB_SelectFld.Items.Add("VchType")

            Cbo_DB_SelectFld.Items.Add("Category1")
            Cbo_DB_SelectFld.Items.Add("CostCentre1")
            Cbo_DB_SelectFld.Items.Add("Category2")
            Cbo_DB_SelectFld.Items.Add("CostCentre2")

            Cbo_DB_SummarizedOn.Items.Add("VchNumber")
            Cbo_DB_SummarizedOn.Items.Add("Debit")
            Cbo_DB_SummarizedOn.Items.Add("Credit")
            Cbo_DB_SummarizedOn.Items.Add("Debit1")
            Cbo_DB_SummarizedOn.Items.Add("Credit1")
            Cbo_DB_SummarizedOn.Items.Add("Debit2")
            Cbo_DB_SummarizedOn.Items.Add("Credit2")

            Cbo_DB_SummarizedOnSec.Items.Add("VchNumber")
            Cbo_DB_SummarizedOnSec.Items.Add("Debit")
            Cbo_DB_SummarizedOnSec.Items.Add("Credit")
            Cbo_DB_SummarizedOnSec.Items.Add("Debit1")
            Cbo_DB_SummarizedOnSec.Items.Add("Credit1")
            Cbo_DB_SummarizedOnSec.Items.Add("Debit2")
            Cbo_DB_SummarizedOnSec.Items.Add("Credit2")

        ElseIf Ary_ListOfCC.Count = 1 Then
            Cbo_DB_SelectFld.Items.Add("LedgerName")
            Cbo_DB_SelectFld.Items.Add("VchType")

            Cbo_DB_SelectFld.Items.Add("Category1")
            Cbo_DB_SelectFld.Items.Add("CostCentre1")

            Cbo_DB_SummarizedOn.Items.Add("VchNumber")
            Cbo_DB_SummarizedOn.Items.Add("Debit")
            Cbo_DB_SummarizedOn.Items.Add("Credit")
            Cbo_DB_SummarizedOn.Items.Add("Debit1")
            Cbo_DB_SummarizedOn.Items.Add("Credit1")

            Cbo_DB_SummarizedOnSec.Items.Add("VchNumber")
            Cbo_DB_SummarizedOnSec.Items.Add("Debit")
            Cbo_DB_SummarizedOnSec.Items.Add("Credit")
            Cbo_DB_SummarizedOnSec.Items.Add("Debit1")
            Cbo_DB_SummarizedOnSec.Items.Add("Credit1")
        Else
            ' This is the zero-category case, which also covers a failed ODBC read, because
            ' ListOfCostCategory clears the list before reading.
            Cbo_DB_SelectFld.Items.Add("LedgerName")
            Cbo_DB_SelectFld.Items.Add("VchType")

            Cbo_DB_SummarizedOn.Items.Add("VchNumber")
            Cbo_DB_SummarizedOn.Items.Add("Debit")
            Cbo_DB_SummarizedOn.Items.Add("Credit")

            Cbo_DB_SummarizedOnSec.Items.Add("VchNumber")
            Cbo_DB_SummarizedOnSec.Items.Add("Debit")
            Cbo_DB_SummarizedOnSec.Items.Add("Credit")
        End If
        ' Every branch above adds at least two grouping fields and three summary fields, so index
        ' 0 always exists here.
        Cbo_DB_SelectFld.SelectedIndex = 0
        Cbo_DB_SummarizedOn.SelectedIndex = 0
        Cbo_DB_SummarizedOnSec.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Refills Ary_ListOfCC with the name of each cost category read through ODBC. Load calls it
    ''' before the user can change any radio button, so the row-wise handler and OK see the current
    ''' count.
    ''' </summary>
    Private Sub ListOfCostCategory()
        'Clear ArrayList
        Ary_ListOfCC.Clear()
        Dim obj_Conn As New OdbcConnection
        Dim obj_DataTable As New DataTable
        Dim obj_OdbcDataAdapter As OdbcDataAdapter
        Dim strSql As String
        Try
            Try
                ' The data source is chosen by process bitness: a 4-byte pointer means a 32-bit
                ' process and an 8-byte pointer a 64-bit one. Any other size leaves a connection
                ' with no connection string, whose Open then fails into the outer Catch.
                If IntPtr.Size = 4 Then
                    obj_Conn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    obj_Conn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            'Assign blank
            strSql = ""
            'SQL Statement 
            strSql = "Select $Name From CostCategory"
            'Open Connection
            obj_Conn.Open()
            ' read data from tally
            'Pass  query into adapter
            obj_OdbcDataAdapter = New OdbcDataAdapter(strSql, obj_Conn)
            'Fill Table from adapter
            obj_OdbcDataAdapter.Fill(obj_DataTable)
            'Close Connection
            obj_Conn.Close()
            ' The first column of each row is added as it stands, with no trimming or duplicate
            ' check, so Count equals the number of rows returned.
            For Each obj_rw As DataRow In obj_DataTable.Rows
                Ary_ListOfCC.Add(obj_rw.Item(0))
            Next
        Catch ex As Exception
            ' The error is shown to the user, and because the list was cleared first it is left
            ' empty, so the row-wise lists fall back to the base fields.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Disposing in Finally releases the connection on both the success and the failure
            ' path; on success Close has already run.
            obj_Conn.Dispose()
        End Try
    End Sub
End Class
