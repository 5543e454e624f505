' Fills the Chk_Containing checklist with ledger names that contain the text typed in
' Txt_Containing, reading them over an ADO connection to an ODBC data source. LoadContainsLedger
' picks one of three queries from the radio buttons: all ledgers, the LedgerUnderExpensesGroup
' table, or ledgers in six income and expense primary groups. Each query can be narrowed by the
' primary group combo box, and the search text is escaped with QuoteLiteralText. The recordset is
' written to a temporary worksheet through an Excel QueryTable, and the name column is copied to
' the clipboard. The clipboard text is then split into lines that become list items. Excel's
' ScreenUpdating and DisplayAlerts are off for the run and are switched back on at every exit
' after the input check.
Imports System.Data.OleDb
Imports System.Enum
Imports System.Data
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports ADODB
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class Frm_ConsolidateLedgers
    Inherits System.Windows.Forms.Form

#Region " LoadContainsLedger "
    ''' <summary>
    ''' Reads form controls and the clipboard, so it must run on the UI thread. The three branches
    ''' differ only in table name and WHERE clause, so a change to the sheet and clipboard steps has
    ''' to be made in each branch.
    ''' </summary>
    Private Sub LoadContainsLedger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Whitespace-only input counts as empty because Trim runs before the comparison, and no
        ' connection is opened in that case.
        If Trim(Txt_Containing.Text) = "" Then
            EndProgressBar()
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' The progress bar is started only once the input check has passed.
        STartProgressBar()
        ' The list is cleared before any query runs, so a failed connection leaves it empty
        ' instead of showing the previous search's names.
        Chk_Containing.Items.Clear()
        ' Only one branch runs. When none of the three radio buttons is checked, only the clear
        ' above and the restore at the end of the method take effect.
        If Rb_All_Ledgers.Checked = True Then
            Try
                Dim strList As String = Nothing
                Dim strList2 As String = Nothing
                Dim TallyTable As String = Nothing

                strList = "$Name as [Name]"

                TallyTable = "ListofAllLedgers"

                ' The trimmed search text is stored in the form-level ContainsLedger field. It is
                ' the only user text put into the name filter, after QuoteLiteralText doubles its
                ' single quotes.
                ContainsLedger = Trim(Txt_Containing.Text)

                '''''''''create ado connect to tally
                Dim adoConn As Object = Nothing
                Dim adoRS As Object = Nothing
                Try
                    ' The DSN is chosen by process bitness. IntPtr.Size is 4 in a 32-bit process
                    ' and 8 in a 64-bit one, and the ODBC driver that is loaded must match that
                    ' bitness.
                    If IntPtr.Size = 4 Then         ' 32-bit system
                        adoConn = CreateObject("ADODB.Connection")
                        adoConn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        adoConn = CreateObject("ADODB.Connection")
                        adoConn.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception
                    ' These exits restore ScreenUpdating and DisplayAlerts themselves because Exit
                    ' Sub skips the restore at the end of the method.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim RowNumIns As Integer
                RowNumIns = 1
                Try
                    adoRS = CreateObject("ADODB.Recordset")
                    ' CursorLocation 3 is ADO's client-side cursor, so the whole result is fetched
                    ' into the recordset that the QueryTable reads later. The 1 and 3 passed to
                    ' Open are ADO's keyset cursor and optimistic lock values.
                    adoRS.CursorLocation = 3
                    If Chk_PrimaryGroup.Checked = True Then
                        Dim SelectedPrimaryGroup As String
                        SelectedPrimaryGroup = Nothing
                        ' If the box is checked but no item is selected, SelectedItem is Nothing
                        ' and ToString throws. The Catch below then reports it with the same
                        ' connection message.
                        SelectedPrimaryGroup = Cb_PrimaryGroupList.SelectedItem.ToString()
                        ' "All" keeps only the name filter. Any other group adds an equality test
                        ' on $_PrimaryGroup, with the group text placed between double quotes.
                        If SelectedPrimaryGroup = "All" Then
                            adoRS.Open("Select " & strList & " from  " & TallyTable & " where $Name Contains '" & QuoteLiteralText(ContainsLedger) & "'", adoConn, 1, 3)
                        Else
                            adoRS.Open("Select " & strList & " From " & TallyTable & " Where $Name Contains '" & QuoteLiteralText(ContainsLedger) & "' And $_PrimaryGroup = """ & SelectedPrimaryGroup & """", adoConn, 1, 3)
                        End If
                    Else
                        adoRS.Open("Select " & strList & " from " & TallyTable & " where $Name Contains '" & QuoteLiteralText(ContainsLedger) & "'", adoConn, 1, 3)
                    End If

                    Try
                        ' Any exception from HttpReplace is ignored so it cannot reach the Catch
                        ' below and be shown as a connection failure.
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try


                Catch ex As Exception
                    ' Reached when the recordset cannot be created or opened, including when the
                    ' source rejects the query, so all such errors show one message.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                '''' Import data to sheet
                Dim listobject1 As Excel.QueryTable
                ' Sheets.Add inserts and activates the new sheet, so every later ActiveSheet
                ' reference means this sheet. TmpSheet keeps a reference to it for the delete at
                ' the end.
                Dim TmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' A failed rename is ignored. The deletion further down goes through TmpSheet,
                    ' not through this name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "ContainsLedger"
                Catch ex As Exception
                End Try
                Dim ObjQueryTable As Object
                ' An open ADO Recordset is accepted as the QueryTable connection. The destination
                ' is A1 of the sheet at the active sheet's index, which is the new sheet.
                ObjQueryTable = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=adoRS, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                listobject1 = ObjQueryTable
                cDs = New DataSet

                ' Refresh copies the recordset into the sheet, with field names in row 1 and one
                ' ledger name per row from row 2. The connection is closed only after this, once
                ' the rows are on the sheet.
                listobject1.Refresh()

                ' Close The Connection
                adoConn.Close
                adoConn = Nothing


                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select

                    ' From A1, End(xlToRight) extends the selection across the header row. With
                    ' one column and B1 empty it runs to the sheet's last column, and the replace
                    ' below leaves those blank cells unchanged.
                    With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                        .Select

                    End With

                    With Globals.ThisAddIn.Application.Selection
                        ' Removes "$" from the header cells that Refresh wrote. A1 is then set to
                        ' "Name" regardless of how the field name came out.
                        .Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    End With

                    strList = "$Name as [Name]"

                    With Globals.ThisAddIn.Application.Cells(1, 1)
                        .value = "Name"
                    End With

                    With Globals.ThisAddIn.Application.ActiveSheet
                        ' Starting at row 2 keeps the header out of the copied text.
                        .Range("A2").Select

                    End With

                    With Globals.ThisAddIn.Application.ActiveSheet
                        ' With two or more adjacent names, End(xlDown) stops at the last name.
                        ' With zero or one name it runs to the sheet's last row, so the copy
                        ' carries trailing blank lines that the Trim below removes.
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                    End With

                    With Globals.ThisAddIn.Application.Selection
                        ' Copy puts the selection on the clipboard as text, one cell per line, and
                        ' GetText reads it back. The user's previous clipboard content is replaced
                        ' as a side effect.
                        .Copy
                        Dim res As String 'variable to hold result of clipboard into
                        res = Clipboard.GetText() 'gets the text from the clipboard

                        Try
                            ' Worked example: clipboard text "Cash" CRLF "Bank" CRLF CRLF has its
                            ' quote characters removed, and Trim then drops the trailing line
                            ' breaks, giving "Cash" CRLF "Bank". Quote characters are removed
                            ' wherever they occur, including inside a name.
                            res = res.Replace("""", "").Trim 'replaces text with empty character (removes text) and trims out whitespace at the start/end of the string
                        Catch ex As Exception

                        End Try

                        ' Environment.NewLine is CR LF on Windows, which matches the line ends in
                        ' Excel's copied text. StringSplitOptions.None keeps empty entries, and
                        ' the loop drops them.
                        Dim resLines As String() = res.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                        Try
                            ' In VB, comparing a string to Nothing with = is also true for an
                            ' empty string. So a result trimmed to "", meaning no matching
                            ' ledgers, takes this branch.
                            If res = Nothing Then
                                EndProgressBar()
                                MessageBox.Show("Ledgername not found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                For Each item In resLines
                                    ' Names already in the list are skipped, so repeated rows
                                    ' produce one item. Contains compares with String.Equals, so
                                    ' names that differ only in case are both added.
                                    If Chk_Containing.Items.Contains(item) Then
                                        Continue For
                                    End If
                                    ' An empty line compares equal to Nothing and is not added.
                                    If item = Nothing Then
                                    Else
                                        Chk_Containing.Items.Add(item)
                                    End If
                                Next
                            End If
                        Catch ex As Exception

                        End Try
                    End With

                    ' DisplayAlerts must be False when SelectedSheets.Delete runs. Otherwise Excel
                    ' asks for confirmation and the delete waits on the user.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    With TmpSheet
                        ' Selecting TmpSheet makes it the only selected sheet in the window, so
                        ' the delete below removes that sheet alone.
                        .Select
                    End With

                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                Catch ex As Exception
                    ' Errors in the sheet and clipboard steps are not reported. The list keeps any
                    ' names added before the error.
                    EndProgressBar()

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                ' Catches errors outside the inner blocks, such as a failed Sheets.Add or Refresh,
                ' and shows the exception text. Control then falls through to the settings restore
                ' at the end of the method.
                EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        ElseIf Rb_Exp_Ledgers.Checked = True Then
            Try
                Dim strList As String = Nothing
                Dim strList2 As String = Nothing
                Dim TallyTable As String = Nothing

                strList = "$Name as [Name]"

                ' Follows the same steps and filters as the all-ledgers branch, but reads
                ' LedgerUnderExpensesGroup instead of ListofAllLedgers.
                TallyTable = "LedgerUnderExpensesGroup"

                ContainsLedger = Trim(Txt_Containing.Text)

                '''''''''create ado connect to tally
                Dim adoConn As Object = Nothing
                Dim adoRS As Object = Nothing
                Try
                    ' The bitness check and the restore-before-Exit-Sub rule work as in the first
                    ' branch.
                    If IntPtr.Size = 4 Then         ' 32-bit system
                        adoConn = CreateObject("ADODB.Connection")
                        adoConn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        adoConn = CreateObject("ADODB.Connection")
                        adoConn.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim RowNumIns As Integer
                RowNumIns = 1
                Try
                    adoRS = CreateObject("ADODB.Recordset")
                    adoRS.CursorLocation = 3

                    If Chk_PrimaryGroup.Checked = True Then
                        Dim SelectedPrimaryGroup As String
                        SelectedPrimaryGroup = Nothing
                        ' As in the first branch, an empty selection makes ToString throw, and the
                        ' Catch below reports it as a connection failure.
                        SelectedPrimaryGroup = Cb_PrimaryGroupList.SelectedItem.ToString()
                        If SelectedPrimaryGroup = "All" Then
                            adoRS.Open("Select " & strList & " from  " & TallyTable & " where $Name Contains '" & QuoteLiteralText(ContainsLedger) & "'", adoConn, 1, 3)
                        Else
                            adoRS.Open("Select " & strList & " from  " & TallyTable & " where $Name Contains '" & QuoteLiteralText(ContainsLedger) & "' And $_PrimaryGroup = """ & SelectedPrimaryGroup & """", adoConn, 1, 3)
                        End If
                    Else
                        adoRS.Open("Select " & strList & " from  " & TallyTable & " where $Name Contains '" & QuoteLiteralText(ContainsLedger) & "'", adoConn, 1, 3)
                    End If
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                '' Import data to sheet
                Dim listobject1 As Excel.QueryTable
                Dim TmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' A rename fails, for example, when a sheet named ContainsLedger already
                    ' exists. That failure is ignored here too.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "ContainsLedger"
                Catch ex As Exception
                End Try
                Dim ObjQueryTable As Object
                ObjQueryTable = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=adoRS, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                listobject1 = ObjQueryTable
                cDs = New DataSet

                ' Rows reach the sheet here, and only after that is the connection closed.
                listobject1.Refresh()

                ' Close The Connection
                adoConn.Close
                adoConn = Nothing


                Try
                    ' Alerts stay off through the copy and the sheet delete that follow.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select

                    With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                        .Select

                    End With

                    With Globals.ThisAddIn.Application.Selection
                        .Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    End With

                    strList = "$Name as [Name]"

                    With Globals.ThisAddIn.Application.Cells(1, 1)
                        .value = "Name"
                    End With

                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range("A2").Select
                    End With
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                    End With

                    With Globals.ThisAddIn.Application.Selection
                        .Copy
                        Dim res As String 'variable to hold result of clipboard into
                        res = Clipboard.GetText() 'gets the text from the clipboard

                        Try
                            res = res.Replace("""", "").Trim 'replaces text with empty character (removes text) and trims out whitespace at the start/end of the string
                        Catch ex As Exception

                        End Try

                        Dim resLines As String() = res.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                        Try
                            If res = Nothing Then
                                EndProgressBar()
                                MessageBox.Show("Ledgername not found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                For Each item In resLines
                                    If Chk_Containing.Items.Contains(item) Then
                                        Continue For
                                    End If
                                    If item = Nothing Then
                                    Else
                                        If item = Nothing Then ''Do Nothing
                                        Else
                                            ' Each non-empty name not yet in the list is added
                                            ' once.
                                            Chk_Containing.Items.Add(item)
                                        End If
                                    End If
                                Next
                            End If
                        Catch ex As Exception

                        End Try
                    End With

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    With TmpSheet
                        .Select
                    End With

                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception
                    EndProgressBar()

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

                EndProgressBar()
            Catch ex As Exception
                ' Falls through to the final settings restore, as in the first branch.
                EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        ElseIf Rb_Revenue.Checked = True Then
            Try
                Dim strList As String = Nothing
                Dim strList2 As String = Nothing
                Dim TallyTable As String = Nothing

                strList = "$Name as [Name]"

                ' Reads ListofAllLedgers like the first branch, but the WHERE clause limits rows
                ' to six primary groups.
                TallyTable = "ListofAllLedgers"

                ContainsLedger = Trim(Txt_Containing.Text)

                '''''''''create ado connect to tally
                Dim adoConn As Object = Nothing
                Dim adoRS As Object = Nothing
                Try
                    If IntPtr.Size = 4 Then         ' 32-bit system
                        adoConn = CreateObject("ADODB.Connection")
                        adoConn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        adoConn = CreateObject("ADODB.Connection")
                        adoConn.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim RowNumIns As Integer
                RowNumIns = 1
                Try
                    adoRS = CreateObject("ADODB.Recordset")
                    adoRS.CursorLocation = 3

                    If Chk_PrimaryGroup.Checked = True Then

                        Dim SelectedPrimaryGroup As String
                        SelectedPrimaryGroup = Nothing
                        SelectedPrimaryGroup = Cb_PrimaryGroupList.SelectedItem.ToString()
                        If SelectedPrimaryGroup = "All" Then
                            ' "All" here means all six income and expense groups, not all ledgers.
                            ' A matching ledger whose primary group is outside those six is left
                            ' out.
                            adoRS.Open("Select " & strList & " from  " & TallyTable & " where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And $Name Contains '" & QuoteLiteralText(ContainsLedger) & "'", adoConn, 1, 3)
                        Else
                            ' A specific group replaces the six-group restriction, so choosing a
                            ' group outside those six still returns its matching ledgers.
                            adoRS.Open("Select " & strList & " from  " & TallyTable & " where $Name Contains '" & QuoteLiteralText(ContainsLedger) & "' And $_PrimaryGroup = """ & SelectedPrimaryGroup & """", adoConn, 1, 3)
                        End If
                    Else
                        ' With the group filter unchecked, the six-group restriction still
                        ' applies, giving the same rows as the "All" case.
                        adoRS.Open("Select " & strList & " from  " & TallyTable & " where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And $Name Contains '" & QuoteLiteralText(ContainsLedger) & "'", adoConn, 1, 3)
                    End If

                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                '' Import data to sheet
                Dim listobject1 As Excel.QueryTable
                Dim TmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "ContainsLedger"
                Catch ex As Exception
                End Try

                Dim ObjQueryTable As Object
                ObjQueryTable = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=adoRS, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                listobject1 = ObjQueryTable
                cDs = New DataSet

                ' The recordset is read into the temporary sheet here, and the connection is
                ' closed right after.
                listobject1.Refresh()

                ' Close The Connection
                adoConn.Close
                adoConn = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select

                    With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                        .Select

                    End With

                    With Globals.ThisAddIn.Application.Selection
                        .Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    End With

                    strList = "$Name as [Name]"

                    With Globals.ThisAddIn.Application.Cells(1, 1)
                        .value = "Name"
                    End With

                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range("A2").Select
                    End With

                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select

                    End With


                    With Globals.ThisAddIn.Application.Selection
                        .Copy
                        Dim res As String 'variable to hold result of clipboard into
                        res = Clipboard.GetText() 'gets the text from the clipboard

                        Try
                            res = res.Replace("""", "").Trim 'replaces text with empty character (removes text) and trims out whitespace at the start/end of the string
                        Catch ex As Exception

                        End Try

                        ' Each line is one name because only column A from row 2 down was copied.
                        Dim resLines As String() = res.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                        Try
                            If res = Nothing Then
                                EndProgressBar()
                                MessageBox.Show("Ledgername not found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                For Each item In resLines
                                    If Chk_Containing.Items.Contains(item) Then
                                        Continue For
                                    End If
                                    If item = Nothing Then
                                    Else
                                        If item = Nothing Then ''Do Nothing
                                        Else
                                            Chk_Containing.Items.Add(item)
                                        End If
                                    End If
                                Next
                            End If
                        Catch ex As Exception

                        End Try
                    End With

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    With TmpSheet
                        .Select
                    End With

                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception
                    EndProgressBar()

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

        End If

        ' Final restore for every path that reaches the end of the method, including the outer
        ' Catch blocks, which do not restore these settings themselves.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

    ''' <summary>
    ''' Doubles each single quote so the text can sit between single quotes in the query. For
    ''' example, Director's Fee becomes Director''s Fee. Nothing becomes an empty string, which
    ''' turns the filter into Contains ''.
    ''' </summary>
    Private Shared Function QuoteLiteralText(ByVal value As String) As String
        If value Is Nothing Then
            Return String.Empty
        End If
        Return value.Replace("'", "''")
    End Function

#End Region
End Class
