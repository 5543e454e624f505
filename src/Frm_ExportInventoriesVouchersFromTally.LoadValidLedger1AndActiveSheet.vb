' Loads ledger names from a local ODBC accounting data source into the form's ledger pickers,
' keeps the financial-year box to a valid year, and indexes the active sheet's columns by data
' type. LoadValidLedger1 needs a year first, then clears and refills the checklist, the combo, lst
' and the autocomplete source MySource from one of three queries chosen by the radio buttons. The
' KeyPress and Leave handlers on Txt_FinYear keep that box to digits in the range 1901–2099 before
' LoadValidLedger1 reads it. ActiveSheet reads header text from the sheet, then opens the
' workbook's file through OLE DB to sort columns into shared typed lists and fill the append
' combos. Both long methods show failures in a message box instead of throwing.
Imports System.Data.Odbc
Imports System.Data.OleDb

Partial Public Class Frm_ExportInventoriesVouchersFromTally
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Third mode selector: when it is checked, LoadValidLedger1 limits ledgers to six income,
    ''' expense, purchase and sales primary groups.
    ''' </summary>
    Friend WithEvents Rb_Monthly_Revenue As RadioButton

    ''' <summary>
    ''' Fills Chk_SelectLedger1, Cbo_LedgerName1, lst and MySource with distinct ledger names.
    ''' Rb_All_Ledger1, Rb_Exp_ledger1 and Rb_Monthly_Revenue are tested in that order and only the
    ''' first checked one runs; with none checked, the lists end up cleared apart from the
    ''' placeholder.
    ''' </summary>
    Public Sub LoadValidLedger1()
        ' Screen updating and alerts stay off for the whole load, and each exit path below turns
        ' them back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim SelectedGroup As String = Nothing
        ' This early exit has to restore both settings itself, because the restore at the end of
        ' the method is skipped.
        If Txt_FinYear.Text = "" Then
            MessageBox.Show("Please enter Fin. Year Beginning", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        Else

            ' All four targets are cleared first, since Items.Add and MySource.AddRange append and
            ' a second call would otherwise list every name twice.
            Cbo_LedgerName1.Items.Clear()
            lst.Clear()
            MySource.Clear()
            Chk_SelectLedger1.Items.Clear()
            Cbo_LedgerName1.Items.Add("--Please Select Ledger Name--")
            ' The + converts the digit text to a number, so "2023" gives a FinYearEnd of 2024.
            FinYearStart = Txt_FinYear.Text
            FinYearEnd = Txt_FinYear.Text + 1

            ' Pairs with EndProgressBar after the branches, which still runs when a branch fails
            ' because each branch's Catch handles its error.
            STartProgressBar()

            If Rb_All_Ledger1.Checked = True Then
                Try
                    Dim OdbcCon As New Odbc.OdbcConnection
                    Dim tableName As String
                    Dim OdbcDa As Odbc.OdbcDataAdapter
                    Dim Tab As New DataTable
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each
                        ' needs its own DSN. If neither holds, OdbcCon has no connection string
                        ' and Open throws. The outer Catch then reports that, leaving only the
                        ' placeholder in the combo.
                        If IntPtr.Size = 4 Then
                            OdbcCon = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            OdbcCon = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                        Exit Try
                    End Try

                    ' With a primary group ticked and a specific group chosen, the balance filter
                    ' is dropped and every ledger in that group is returned. "All" or no tick
                    ' keeps only ledgers with a nonzero opening balance, current balance or cash
                    ' flow.
                    tableName = ""
                    If Chk_PrimaryGroup1.Checked = True Then

                        ' With no item selected, SelectedItem is Nothing and ToString throws, so
                        ' the outer Catch shows the message and nothing is loaded.
                        SelectedGroup = Cb_PrimaryGroupList1.SelectedItem.ToString

                        If SelectedGroup = "All" Then
                            tableName = "Select $Name as [Name] from ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                        Else
                            ' Single quotes in the group name are doubled so the name stays one
                            ' string literal; Bank's becomes 'Bank''s'.
                            tableName = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = '" + SelectedGroup.Replace("'", "''") + "'"
                        End If
                    Else

                        tableName = "Select $Name as [Name] from ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"

                    End If
                    ' Open sits outside the inner Try, so a failed open goes straight to the outer
                    ' Catch. Once the connection is open, the Finally closes it even when Fill
                    ' throws.
                    OdbcCon.Open()
                    Try
                        OdbcDa = New Odbc.OdbcDataAdapter(tableName, OdbcCon)
                        OdbcDa.Fill(Tab)
                    Finally
                        OdbcCon.Close()
                    End Try

                    ' Only column 0, the aliased Name, is read. The combo's items serve as the
                    ' duplicate check, so a repeated name is added once to all three lists, and a
                    ' name equal to Nothing, such as an empty string, is skipped.
                    For Each row As DataRow In Tab.Rows

                        If Cbo_LedgerName1.Items.Contains(row(0)) Then
                        ElseIf row(0) = Nothing Then
                        Else
                            Chk_SelectLedger1.Items.Add(row(0))
                            Cbo_LedgerName1.Items.Add(row(0))
                            lst.Add(row(0))
                        End If

                    Next

                    ' Autocomplete errors are ignored so the combo still gets its placeholder
                    ' selected below.
                    Try
                        MySource.AddRange(lst.ToArray)
                        Cbo_LedgerName1.AutoCompleteCustomSource = MySource
                        Cbo_LedgerName1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        Cbo_LedgerName1.AutoCompleteSource = AutoCompleteSource.CustomSource
                    Catch ex As Exception

                    End Try
                    ' Index 0 is the placeholder added at the start, so the combo opens with no
                    ' real ledger chosen.
                    Cbo_LedgerName1.SelectedIndex = 0
                Catch ex As Exception
                    ' A branch error is shown here, after which the method still ends the progress
                    ' bar and restores the two application settings.
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            ElseIf Rb_Exp_ledger1.Checked = True Then
                ' Same steps as the all-ledgers branch, but the names come from the
                ' LedgerUnderExpensesGroup collection.
                Try
                    Dim OdbcCon As New Odbc.OdbcConnection
                    Dim tableName As String
                    Dim OdbcDa As Odbc.OdbcDataAdapter
                    Dim Tab As New DataTable
                    Try
                        If IntPtr.Size = 4 Then
                            OdbcCon = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            OdbcCon = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                        Exit Try
                    End Try

                    tableName = ""
                    If Chk_PrimaryGroup1.Checked = True Then

                        SelectedGroup = Cb_PrimaryGroupList1.SelectedItem.ToString

                        If SelectedGroup = "All" Then
                            tableName = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                        Else
                            tableName = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $_PrimaryGroup = '" + SelectedGroup.Replace("'", "''") + "'"
                        End If
                    Else

                        tableName = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"

                    End If


                    OdbcCon.Open()
                    Try
                        OdbcDa = New Odbc.OdbcDataAdapter(tableName, OdbcCon)
                        OdbcDa.Fill(Tab)
                    Finally
                        OdbcCon.Close()
                    End Try

                    For Each Row As DataRow In Tab.Rows

                        If Cbo_LedgerName1.Items.Contains(Row(0)) Then
                        ElseIf Row(0) = Nothing Then
                        Else
                            Chk_SelectLedger1.Items.Add(Row(0))
                            Cbo_LedgerName1.Items.Add(Row(0))
                            lst.Add(Row(0))
                        End If
                    Next

                    Try
                        MySource.AddRange(lst.ToArray)
                        Cbo_LedgerName1.AutoCompleteCustomSource = MySource
                        Cbo_LedgerName1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        Cbo_LedgerName1.AutoCompleteSource = AutoCompleteSource.CustomSource
                    Catch ex As Exception

                    End Try
                    Cbo_LedgerName1.SelectedIndex = 0
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            ElseIf Rb_Monthly_Revenue.Checked = True Then
                ' Same steps again, reading ListofAllLedgers with a filter on the six primary
                ' groups. The group list and the balance tests are each in parentheses, so the And
                ' applies to the whole Or list.
                Try
                    Dim OdbcCon As New Odbc.OdbcConnection
                    Dim tableName As String
                    Dim OdbcDa As Odbc.OdbcDataAdapter
                    Dim Tab As New DataTable
                    Try
                        If IntPtr.Size = 4 Then
                            OdbcCon = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            OdbcCon = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                        Exit Try
                    End Try

                    tableName = ""
                    If Chk_PrimaryGroup1.Checked = True Then

                        SelectedGroup = Cb_PrimaryGroupList1.SelectedItem.ToString

                        If SelectedGroup = "All" Then
                            tableName = "Select $Name as [Name] from ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)"

                        Else
                            ' A specific group chosen here is not checked against the six groups,
                            ' so any primary group in the list is queried as chosen.
                            tableName = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = '" + SelectedGroup.Replace("'", "''") + "'"
                        End If
                    Else

                        tableName = "Select $Name as [Name] from ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)"

                    End If

                    OdbcCon.Open()
                    Try
                        OdbcDa = New Odbc.OdbcDataAdapter(tableName, OdbcCon)
                        OdbcDa.Fill(Tab)
                    Finally
                        OdbcCon.Close()
                    End Try

                    For Each Row As DataRow In Tab.Rows

                        If Cbo_LedgerName1.Items.Contains(Row(0)) Then
                        ElseIf Row(0) = Nothing Then
                        Else
                            Chk_SelectLedger1.Items.Add(Row(0))
                            Cbo_LedgerName1.Items.Add(Row(0))
                            lst.Add(Row(0))
                        End If
                    Next

                    Try
                        MySource.AddRange(lst.ToArray)
                        Cbo_LedgerName1.AutoCompleteCustomSource = MySource
                        Cbo_LedgerName1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        Cbo_LedgerName1.AutoCompleteSource = AutoCompleteSource.CustomSource
                    Catch ex As Exception

                    End Try
                    Cbo_LedgerName1.SelectedIndex = 0
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            End If

            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True

            Globals.ThisAddIn.Application.ScreenUpdating = True

        End If

    End Sub
    ''' <summary>
    ''' Only backspace (code 8) and the digits 0–9 (codes 48–57) reach the box, and every other key
    ''' is marked handled and dropped. Text pasted into the box does not raise KeyPress and is not
    ''' filtered here.
    ''' </summary>
    Private Sub Txt_FinYear_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Txt_FinYear.KeyPress
        If Asc(e.KeyChar) = 8 Then
            Exit Sub
        End If

        If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' The text is compared with numbers through implicit conversion, so the accepted range is 1901
    ''' to 2099. 2100 meets the first test and 1900 the second, and each blanks the box and sets an
    ''' error icon. 2023 reaches the last test, which clears any earlier error.
    ''' </summary>
    Private Sub Txt_FinYear_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt_FinYear.Leave
        If Txt_FinYear.Text = "" Then
            Exit Sub
        End If

        If Txt_FinYear.Text >= 2100 Then
            ErrorProvider1.SetError(Txt_FinYear, "Please enter a value less then 2100")
            Txt_FinYear.Text = ""
        ElseIf Txt_FinYear.Text <= 1900 Then
            ErrorProvider1.SetError(Txt_FinYear, "Please enter a value greater then 1900")
            Txt_FinYear.Text = ""

        ElseIf Txt_FinYear.Text <= 2100 And Txt_FinYear.Text >= 1900 Then
            ErrorProvider1.Clear()
        End If

    End Sub


    ''' <summary>
    ''' This method rebuilds the active sheet's header order, its columns grouped by data type, and
    ''' the sheet lists used for appending. Any failure is reported, leaving whatever lists were
    ''' filled up to that point.
    ''' </summary>
    Private Sub ActiveSheet()
        Try
            ' Every output list is emptied before any reading, so a failure partway leaves only
            ' this sheet's partial data and none from the previous sheet.
            PriFileFldOrder.Clear()
            EmptyGlobalVariables()
            gCFNum.Clear()
            gCFDate.Clear()
            gCFMoney.Clear()
            gCFStr.Clear()
            gCFAllFields.Clear()
            ' PriName is the sheet's tab name. It is used to address the worksheet and, below, to
            ' build the OLE DB table name.
            PriName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim aCol As Object
            Dim aRow As Object

            Try
                ' Scans row 1 from column 1 to the used range's column count. Empty cells are
                ' skipped, so PriFileFldOrder holds the non-empty headers in left-to-right order.
                ' Errors in this scan are ignored and the schema read still runs.
                aCol = Globals.ThisAddIn.Application.Worksheets(PriName).UsedRange.Columns.Count
                For aRow = 1 To aCol Step 1
                    If Globals.ThisAddIn.Application.Worksheets(PriName).Cells(1, aRow).value IsNot Nothing Then
                        PriFileFldOrder.Add(Globals.ThisAddIn.Application.Worksheets(PriName).Cells(1, aRow).value)
                    End If

                Next
            Catch ex As Exception

            End Try
            PriLst.Clear()
            Seclst.Clear()
            Dim _Connection = New OleDbConnection
            Dim _Schema, _ColSchema As New DataTable


            ' The ACE provider opens the file at the workbook's FullName with HDR=YES, so column
            ' names come from the first row and only the saved contents are read.
            _Connection = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & Globals.ThisAddIn.Application.ActiveWorkbook.FullName & ";Extended Properties=""Excel 12.0;HDR=YES;""")
            _Connection.Open()
            Try
            ' Builds the OLE DB table name for the sheet: the name plus $, wrapped in single
            ' quotes when it has a space, starts with a digit or one of the listed symbols, or
            ' contains punctuation. For example, "Sales" gives Sales$ and "Jan Data" gives 'Jan
            ' Data$'.
            tabname = PriName
            If tabname.Contains(" ") Then
                tabname = "'" & tabname & "$'"
            ElseIf tabname.StartsWith("1") Or tabname.StartsWith("2") Or tabname.StartsWith("3") Or tabname.StartsWith("4") Or tabname.StartsWith("5") Or tabname.StartsWith("6") Or tabname.StartsWith("7") Or tabname.StartsWith("8") Or tabname.StartsWith("9") Then
                tabname = "'" & tabname & "$'"
            ElseIf tabname.StartsWith("@") Or tabname.StartsWith("!") Or tabname.StartsWith("#") Or tabname.StartsWith("$") Or tabname.StartsWith("%") Or tabname.StartsWith("^") Or tabname.StartsWith("&") Or tabname.StartsWith("*") Or tabname.StartsWith("`") Then
                tabname = "'" & tabname & "$'"
            ElseIf tabname.Contains("-") Or tabname.Contains(".") Or tabname.Contains(",") Or tabname.Contains("@") Or tabname.Contains("!") Or tabname.Contains("#") Or tabname.Contains("$") Or tabname.Contains("%") Or tabname.Contains("^") Or tabname.Contains("&") Or tabname.Contains("*") Or tabname.Contains("`") Then
                tabname = "'" & tabname & "$'"
            Else
                tabname = tabname & "$"
            End If
            ' The Tables schema lists every sheet and named range, while the Columns schema is
            ' restricted by TABLE_NAME to this sheet's columns.
            _Schema = _Connection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing})
            _ColSchema = _Connection.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tabname, Nothing})
            Dim i As Integer
            Dim count As Integer = _ColSchema.Rows.Count
            ' i stays 0 when no table name matches, and the TABLE_TYPE test then looks at the
            ' first table listed.
            For q As Integer = 0 To _Schema.Rows.Count - 1
                If _Schema.Rows(q)("TABLE_NAME").ToString = tabname Then i = q
            Next
            For q As Integer = 0 To _ColSchema.Rows.Count - 1

                ' The TABLE_TYPE result is the same for every column, so either all columns are
                ' sorted or none are.
                If _Schema.Rows(i)("TABLE_TYPE").ToString = "TABLE" Then
                    ' Each column goes into PriLst and gCFAllFields plus one typed list, and a
                    ' DATA_TYPE outside all four Case lists is left out of every list. Select Case
                    ' takes the first Case that matches, so 131, which appears twice, goes to the
                    ' numeric lists.
                    Select Case _ColSchema.Rows(q)("DATA_TYPE")
                        Case 130, 201, 129, 202  ''---Text, Memo --- 
                            PriLst.Add(_ColSchema.Rows(q)("COLUMN_NAME").ToString)
                            gCFStr.Add(_ColSchema.Rows(q)("COLUMN_NAME").ToString)
                            gCFAllFields.Add(_ColSchema.Rows(q)("COLUMN_NAME").ToString)


                        Case 3, 4, 2, 14, 5, 131, 16, 21, 19, 18, 17, 20

                            PriLst.Add(_ColSchema.Rows(q)("COLUMN_NAME").ToString)
                            gCFNum.Add(_ColSchema.Rows(q)("COLUMN_NAME").ToString)
                            gCFAllFields.Add(_ColSchema.Rows(q)("COLUMN_NAME").ToString)

                        Case 7, 133, 135, 131 'Date
                            PriLst.Add(_ColSchema.Rows(q)("COLUMN_NAME").ToString)
                            gCFDate.Add(_ColSchema.Rows(q)("COLUMN_NAME").ToString)
                            gCFAllFields.Add(_ColSchema.Rows(q)("COLUMN_NAME").ToString)

                        Case 6
                            PriLst.Add(_ColSchema.Rows(q)("COLUMN_NAME").ToString)
                            gCFMoney.Add(_ColSchema.Rows(q)("COLUMN_NAME").ToString)
                            gCFAllFields.Add(_ColSchema.Rows(q)("COLUMN_NAME").ToString)

                    End Select
                End If
            Next
            Finally
                ' The Finally keeps the file connection from staying open when a schema call
                ' throws.
                _Connection.Close()
            End Try

            cboAppendSecondaryFile.Items.Clear()
            cboAppendPrimaryFile.Items.Clear()
            Dim sName As String = Nothing
            Dim rcnt As Integer
            ' Both append combos get every sheet name with $ and ' removed.
            For rcnt = 1 To Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count

                sName = Globals.ThisAddIn.Application.Worksheets(rcnt).Name

                sName = sName.Replace("$", "")
                sName = sName.Replace("'", "")

                cboAppendSecondaryFile.Items.Add(sName)
                cboAppendPrimaryFile.Items.Add(sName)
            Next
            ' Remove compares against the raw PriName, so the active sheet leaves the secondary
            ' list only when its name had no $ or ' to strip.
            cboAppendSecondaryFile.Items.Remove(PriName)

            ' Both lists are emptied before Fetch_Matching_Sheets_And_Load_in_CheckBox runs, so
            ' its results are not added to entries left from an earlier sheet.
            ChkLB_AppendFiles.Items.Clear()
            lstSelFlds.Items.Clear()
            Fetch_Matching_Sheets_And_Load_in_CheckBox()

            If ChkLB_AppendFiles.Items.Count = 0 Then Exit Sub

        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
