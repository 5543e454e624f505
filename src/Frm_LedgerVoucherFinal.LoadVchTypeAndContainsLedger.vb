' Fills two list controls on the form from an accounting data source reached through an ODBC DSN.
' LoadVchType goes through Excel: it opens an ADO connection and loads the recordset into a query
' table on a temporary worksheet. It then copies the name column through the clipboard, removes
' duplicates and deletes the sheet. LoadContainsLedger instead fills a DataTable through
' OdbcDataAdapter, using the radio buttons and the optional primary-group filter to build the
' query. Both turn off Excel screen updating and alerts while they work and call EndProgressBar
' when they finish.
Imports Microsoft.Office.Interop
Imports System.Reflection

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These radio buttons, together with Rb_Ext_Revenue, choose which of the three branches
    ''' LoadContainsLedger runs; if none is checked, the list is only cleared.
    ''' </summary>
    Friend WithEvents Rb_Exp_Ledgers As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_All_Ledgers As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Cb_PrimaryGroupList is read only when Chk_PrimaryGroup is checked, and its "All" entry adds
    ''' no extra group condition.
    ''' </summary>
    Friend WithEvents Cb_PrimaryGroupList As System.Windows.Forms.ComboBox
    Friend WithEvents Chk_PrimaryGroup As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Loads voucher-type mailing names into Chk_Ext_VchType1 by way of a temporary worksheet; the
    ''' list is cleared first so repeated calls do not pile up entries.
    ''' </summary>
    Private Sub LoadVchType()
        ' Screen updating and alerts stay off during the sheet work; they are switched back on
        ' after the sheet is deleted, in the inner Catch, and again at the end.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Chk_Ext_VchType1.Items.Clear()
        Try
            Dim Str As String = Nothing
            Dim queryStr As String = Nothing
            Dim table_name As String = Nothing
            Str = "$MailingName as [Mailing Name]"
            table_name = "VoucherType"
            Dim oQryTable As Excel.QueryTable
            Dim oConn As Object = Nothing
            Dim rs As Object = Nothing
            Dim cnt As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching
                ' the running bitness is opened.
                If IntPtr.Size = 4 Then
                    oConn = CreateObject("ADODB.Connection")
                    oConn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    oConn = CreateObject("ADODB.Connection")
                    oConn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any failure to open the connection is reported as the data source not being
                ' open, and the method returns at once.
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            cnt = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                rs.CursorLocation = 3
                ' The condition $_TotalVouchers > 0 keeps only voucher types that have at least
                ' one voucher.
                rs.Open("Select " & Str & " from  " & table_name & " where $_TotalVouchers > 0", oConn, 1, 3)
                Try
                    ' Exceptions from HttpReplace are ignored both here and at the second call
                    ' below, so it never stops the load.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' The new sheet becomes the active sheet and is captured in tempSheet before the
            ' rename, so it can be reselected and deleted later even if the rename fails.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(Type:=Missing.Value, After:=Missing.Value, Before:=Missing.Value, count:=Missing.Value)
            Dim tempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                ' Renaming fails when the workbook already has a sheet of that name; the error is
                ' ignored and the sheet keeps its default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LoadLedger"
            Catch ex As Exception

            End Try
            ' The query table is anchored at A1 of the new active sheet. Refresh pulls the
            ' recordset rows in, with the heading in row 1, and only after that is the connection
            ' closed.
            oQryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet()
            oQryTable.Refresh(BackgroundQuery:=Missing.Value)
            oConn.Close()
            oConn = Nothing
            Try
                ' Alerts must be off so the sheet deletion below does not stop for a confirmation
                ' prompt.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Strips "$" from the heading row, from A1 across to the last filled cell; A1 is
                ' then set explicitly to the heading text.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                            SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Str = "$MailingName as [Mailing Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Mailing Name"
                ' Starting at A2 leaves the heading out. End(xlDown) stops at the last cell before
                ' the first blank, so names below a blank cell are not copied.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                ' The copied range is read back as clipboard text, one cell per line.
                Dim str1 As String = Clipboard.GetText
                Try
                    ' Quotes are removed, and Trim drops the trailing line break so Split yields
                    ' no empty last entry. For example, "Sales", "Purchase", "Sales" split into
                    ' three lines, and Distinct leaves "Sales" and "Purchase".
                    str1 = str1.Replace("""", "").Trim()
                Catch ex As Exception

                End Try
                Dim lines As String() = str1.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                Dim distincntLines As String() = lines.Distinct().ToArray()
                ' In VB, comparing a String with Nothing is also true for an empty string, so an
                ' empty copy adds nothing to the list.
                If str1 = Nothing Then
                Else
                    For Each ABC As String In distincntLines
                        Chk_Ext_VchType1.Items.Add(ABC)
                    Next
                End If

                ' The temporary sheet is reselected so that SelectedSheets.Delete removes it and
                ' no other sheet.
                tempSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            ' EndProgressBar is also called in each Catch, so it runs whichever way the loading
            ' ends.
            EndProgressBar()

        Catch ex As Exception
            EndProgressBar()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Fills Chk_Containing with ledger names that contain the text in Txt_Containing, drawn from
    ''' the ledger set chosen by the radio buttons.
    ''' </summary>
    Private Sub LoadContainsLedger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False


        ' Blank or whitespace-only text stops the method before the progress bar starts; the Excel
        ' settings are restored before the message is shown.
        If Trim(Txt_Containing.Text) = "" Then

            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        STartProgressBar()

        Chk_Containing.Items.Clear()

        If Rb_All_Ledgers.Checked = True Then
            Try

                ' The connection is first created empty. If building the DSN-based one throws, the
                ' empty one remains, Open then fails, and the outer Catch shows the error.
                Dim oConn _
                As New System.Data.Odbc.OdbcConnection

                Dim oTable _
                As New DataTable

                Try
                    If IntPtr.Size = 4 Then
                        oConn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;" _
                        & "DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        oConn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;" _
                        & "DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim QueryString As String = ""
                ' ContainsLedger keeps the trimmed text and is passed as the query's only ?
                ' parameter rather than being joined into the query string.
                ContainsLedger = Trim(Txt_Containing.Text)


                If Chk_PrimaryGroup.Checked = True Then
                    Dim PrimaryGroupList As String = Nothing
                    ' When the group filter is on, a group must be selected. Otherwise ToString
                    ' throws, the outer Catch reports it, and the list stays empty.
                    PrimaryGroupList = Cb_PrimaryGroupList.SelectedItem.ToString
                    If PrimaryGroupList = "All" Then
                        ' "All" produces the same query as leaving the group filter unchecked.
                        QueryString = "Select $Name as [Name] From ListofAllLedgers where $Name Contains ?"
                    Else
                        ' A named group is added to the query text as a double-quoted literal.
                        QueryString = "Select $Name as [Name] From ListofAllLedgers where $Name Contains ? And $_PrimaryGroup = """ & PrimaryGroupList & """"

                    End If
                Else
                    QueryString = "Select $Name as [Name] From ListofAllLedgers where $Name Contains ?"
                End If

                oConn.Open()

                Dim dAdapter _
                As New System.Data.Odbc.OdbcDataAdapter(QueryString, oConn)
                ' ODBC binds ? parameters by position, so the value fills the single placeholder
                ' whatever name it is given.
                dAdapter.SelectCommand.Parameters.AddWithValue("Name", ContainsLedger)

                Try
                    ' Finally closes the connection even when Fill throws; the exception then
                    ' reaches the outer Catch.
                    dAdapter.Fill(oTable)
                Finally
                    oConn.Close()
                End Try

                ' Loop through all the table collection, 
                ' one-by-one.
                For Each oDataRow As DataRow _
                In oTable.Rows
                    ' Items.Contains compares strings by value, so a name returned twice is added
                    ' once; rows "Rent", "Rent", "Rent Payable" give two entries. Empty names and
                    ' any name containing "Profit & Loss A/c" are also left out.
                    If Chk_Containing.Items.Contains(oDataRow.Item(0)) Then
                    Else
                        If oDataRow.Item(0) = Nothing Then
                        Else
                            If oDataRow.Item(0).ToString().Contains("Profit & Loss A/c") Then

                            Else
                                Chk_Containing.Items.Add(oDataRow.Item(0))
                            End If
                        End If

                    End If

                Next
            Catch ex As Exception
                ' Every error in this branch, including a missing group selection, is shown here,
                ' and the list keeps whatever was added before the failure.
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        ElseIf Rb_Exp_Ledgers.Checked = True Then
            ' This branch works like the all-ledgers branch, but the names come from
            ' LedgerUnderExpensesGroup.
            Try

                Dim oConn _
               As New System.Data.Odbc.OdbcConnection

                Dim oTable _
                As New DataTable

                Try
                    If IntPtr.Size = 4 Then
                        oConn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;" _
                        & "DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        oConn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;" _
                        & "DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim QueryString As String = ""
                ContainsLedger = Trim(Txt_Containing.Text)


                If Chk_PrimaryGroup.Checked = True Then
                    Dim PrimaryGroupList As String = Nothing
                    ' The same rule applies here: with the group filter on, an item must be
                    ' selected, or ToString throws into the Catch below.
                    PrimaryGroupList = Cb_PrimaryGroupList.SelectedItem.ToString
                    If PrimaryGroupList = "All" Then

                        QueryString = "Select $Name as [Name] From LedgerUnderExpensesGroup where $Name Contains ?"
                    Else

                        QueryString = "Select $Name as [Name] From LedgerUnderExpensesGroup where $Name Contains ? And $_PrimaryGroup = """ & PrimaryGroupList & """"
                    End If
                Else

                    QueryString = "Select $Name as [Name] From LedgerUnderExpensesGroup where $Name Contains ?"
                End If


                oConn.Open()

                Dim dAdapter _
                As New System.Data.Odbc.OdbcDataAdapter(QueryString, oConn)
                dAdapter.SelectCommand.Parameters.AddWithValue("Name", ContainsLedger)

                Try
                    dAdapter.Fill(oTable)
                Finally
                    oConn.Close()
                End Try

                ' Loop through all the table collection, 
                ' one-by-one.
                For Each oDataRow As DataRow _
                In oTable.Rows
                    If Chk_Containing.Items.Contains(oDataRow.Item(0)) Then
                    Else
                        If oDataRow.Item(0) = Nothing Then
                        Else
                            If oDataRow.Item(0).ToString().Contains("Profit & Loss A/c") Then

                            Else
                                Chk_Containing.Items.Add(oDataRow.Item(0))
                            End If
                        End If
                    End If

                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        ElseIf Rb_Ext_Revenue.Checked = True Then
            ' By default this branch restricts the names to six listed primary groups of income,
            ' expense, purchase and sales accounts.
            Try

                Dim oConn _
                As New System.Data.Odbc.OdbcConnection

                Dim oTable _
                As New DataTable

                Try
                    If IntPtr.Size = 4 Then
                        oConn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;" _
                        & "DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        oConn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;" _
                        & "DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim QueryString As String = ""
                ContainsLedger = Trim(Txt_Containing.Text)


                If Chk_PrimaryGroup.Checked = True Then
                    Dim PrimaryGroupList As String = Nothing
                    PrimaryGroupList = Cb_PrimaryGroupList.SelectedItem.ToString
                    If PrimaryGroupList = "All" Then
                        QueryString = "Select $Name as [Name] From ListofAllLedgers where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes'" &
                         " Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And $Name Contains ?"
                    Else
                        ' A specific group replaces the six-group restriction entirely, so
                        ' choosing a group outside those six still returns its ledgers that match
                        ' the text.
                        QueryString = "Select $Name as [Name] From ListofAllLedgers where $Name Contains ? And $_PrimaryGroup = """ & PrimaryGroupList & """"
                    End If
                Else
                    QueryString = "Select $Name as [Name] From ListofAllLedgers where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes'" &
                          " Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And $Name Contains ?"
                End If


                oConn.Open()

                Dim dAdapter _
                As New System.Data.Odbc.OdbcDataAdapter(QueryString, oConn)
                dAdapter.SelectCommand.Parameters.AddWithValue("Name", ContainsLedger)

                Try
                    dAdapter.Fill(oTable)
                Finally
                    oConn.Close()
                End Try

                ' Loop through all the table collection, 
                ' one-by-one.
                For Each oDataRow As DataRow _
                In oTable.Rows
                    If Chk_Containing.Items.Contains(oDataRow.Item(0)) Then
                    Else
                        If oDataRow.Item(0) = Nothing Then
                        Else
                            ' Rows are filtered by the same rules as in the first branch: no
                            ' duplicates, no empty names, and no "Profit & Loss A/c".
                            If oDataRow.Item(0).ToString().Contains("Profit & Loss A/c") Then

                            Else
                                Chk_Containing.Items.Add(oDataRow.Item(0))
                            End If
                        End If
                    End If

                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If

        ' Reached after any branch or a reported error, so the progress bar and screen settings
        ' are restored on every path past the empty-text check.
        EndProgressBar()

        ' Screen updating and alerts are switched back on after every branch, including a branch
        ' that showed an error.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
