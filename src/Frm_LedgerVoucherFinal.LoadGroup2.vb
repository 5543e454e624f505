' Fills the Cbo_LoadGroup2 drop-down with group or parent names read over ODBC, and picks the
' source table by which of three radio buttons is checked. Each branch opens an ADO connection to
' a DSN chosen by process bitness and runs a one-column SELECT into a client-side recordset. An
' Excel QueryTable writes those rows to a temporary worksheet, and the column below the header
' goes through the clipboard as text. The text is split into lines and added to the combo box, the
' form-level list lst and the autocomplete collection MySource, skipping blanks and duplicates.
' The temporary sheet is deleted afterwards, and Excel's ScreenUpdating and DisplayAlerts stay off
' while the sheet is in use.
Imports System.Deployment.Application
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.XlBordersIndex
Imports Microsoft.Office.Interop.Excel.XlHAlign
Imports Microsoft.Office.Interop.Excel.XlLineStyle
Imports Microsoft.Office.Interop.Excel.XlBorderWeight
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Web.UI.WebControls
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports System.Net.NetworkInformation
Imports Newtonsoft.Json
Imports T_CAAT.GlobalVariable1
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Tab
Imports System.Drawing.Text
Imports Microsoft.Office.Interop.Word
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32.TaskScheduler
Imports System.Text.RegularExpressions.Regex
Imports System.Diagnostics
Imports System.Globalization.CultureInfo
Imports System.Windows.Controls
Imports Microsoft.Office.Interop.Excel.XlCalculation
Imports System.ComponentModel.Design
Imports System.Runtime.InteropServices.ComTypes
Imports System.Runtime.InteropServices.Marshal
Imports System.Linq.Expressions

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Empties Cbo_LedgerName2 and Chk_Grpledger2 as well as Cbo_LoadGroup2, so anything chosen in
    ''' them before the call is gone. If none of the three radio buttons is checked, the combo box
    ''' ends up holding only the placeholder entry.
    ''' </summary>
    Private Sub LoadGroup2()
        ' With alerts off, the later deletions of the temporary sheet go through without Excel's
        ' confirmation prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        GlobalVariable1.STartProgressBar()
        Cbo_LedgerName2.Items.Clear()
        Chk_Grpledger2.Items.Clear()
        Cbo_LoadGroup2.Items.Clear()
        ' lst and MySource are form-level and are cleared here together with the combo box. After
        ' a load all three hold the same names, with the combo box also holding the placeholder in
        ' front.
        lst.Clear()
        MySource.Clear()
        ' The placeholder is always item 0, which is what SelectedIndex = 0 picks once loading is
        ' done.
        Cbo_LoadGroup2.Items.Add("--Please Select Parent Name--")
        ' All-groups branch: reads the Name column of the Groups table.
        If Rb_All_Ledger1.Checked = True Then
            Try
                Dim lcode As String = vbNullString
                Dim Sqlstr As String = vbNullString
                Dim tblname As String = vbNullString
                ' lcode is the SELECT column list. The header cell it produces is overwritten with
                ' "Name" later, so the alias has no effect on what reaches the combo box.
                lcode = "$Name as [Name]"
                tblname = "Groups"

                Dim cn As Object
                Dim rs As Object
                cn = Nothing
                rs = Nothing
                Dim reccount As Integer
                Try

                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The DSN is
                    ' chosen to match the bitness of the host process, because 32-bit and 64-bit
                    ' ODBC data sources are registered separately.
                    If IntPtr.Size = 4 Then 'x32
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then 'x64
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception
                    ' Any failure to open the DSN ends the load with the "not opened" message; cn
                    ' never opened, so there is nothing to close here.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub ' To handle the error in connection
                End Try

                reccount = 1

                'Now create the recordset, use variables of same name so we can process the data 
                Try
                    rs = CreateObject("ADODB.Recordset")
                    ' 3 is adUseClient: the whole result is fetched into the recordset on the
                    ' client side, and the QueryTable below reads it from there.
                    rs.CursorLocation = 3 ' YOU MUST USE THIS
                    ' CursorType 1 is keyset and LockType 3 is optimistic. For this branch the
                    ' statement reads "Select $Name as [Name] From  Groups".
                    rs.Open("Select " & lcode & " From  " & "" & tblname & "", cn, 1, 3)


                    Try
                        ' Any exception from HttpReplace is swallowed, so it cannot stop the load.
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A failed query closes the open connection and restores Excel's display
                    ' settings before leaving.
                    GlobalVariable1.EndProgressBar()
                    cn.Close() : cn = Nothing
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                ' Sheets.Add inserts a new sheet and makes it active, so ActiveSheet right after
                ' this is the new sheet. tmpSheet keeps a reference to it for the deletions
                ' further down.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Dim tmpSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Try
                    ' The deletion below finds the temporary sheet through tmpSheet, so a
                    ' failed rename does not change which sheet is removed.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
                Catch ex As Exception
                End Try

                ' The active sheet's index finds the new sheet in Worksheets. The QueryTable takes
                ' the open recordset as its connection and writes to A1 of that sheet.
                Dim qt As QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                cDs = New DataSet
                Try
                    ' Refresh copies the recordset onto the sheet, with the field name in row 1
                    ' and one record per row from row 2.
                    qt.Refresh()
                Catch ex As Exception
                    ' A failed refresh deletes the temporary sheet before the message. The Finally
                    ' below still runs after Exit Sub and closes both rs and cn.
                    tmpSheet.Delete()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Finally
                    ' Runs on success and on failure alike, so the recordset and connection are
                    ' closed once the rows are on the sheet. Everything after this works only on
                    ' the worksheet.
                    rs.Close() : rs = Nothing
                    cn.Close() : cn = Nothing
                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    ' Selects from A1 rightward to the last filled header cell; for a one-column
                    ' query that is just A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    ' Removes every "$" from the selected header cells; xlPart matches it inside
                    ' longer text too.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    lcode = "$Name as [Name]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    ' Data start in A2. End(xlDown) stretches the selection to the last filled
                    ' cell of the contiguous block, so only names above the first blank cell in
                    ' column A are taken.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                    ' Copy puts the range on the clipboard. GetText returns it as text, one cell
                    ' per line, with the lines separated by CR LF.
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Dim Clipobj As String
                    Clipobj = Clipboard.GetText()
                    Try
                        ' Double-quote characters are removed. Trim drops leading and trailing
                        ' whitespace, including the line break after the last cell, which would
                        ' otherwise leave a trailing empty item.
                        Clipobj = Clipobj.Replace(Chr(34), "").Trim
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                    Try
                        ' Empty text means nothing usable was copied, and the combo box keeps only
                        ' the placeholder.
                        If Clipobj = "" Then
                        Else
                            Dim Clpbardlst() As String
                            ' Example: "Capital Account" & vbCrLf & "Current Assets" & vbCrLf &
                            ' "Capital Account" splits into three items. The loop adds "Capital
                            ' Account" and "Current Assets" once each, because the third item is
                            ' already in Items.
                            Clpbardlst = Clipobj.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                            For Each item As String In Clpbardlst
                                ' Items.Contains compares with Equals, so the duplicate check is
                                ' exact and case-sensitive: "Sales" and "sales" would both be
                                ' added.
                                If Cbo_LoadGroup2.Items.Contains(item) Then
                                Else
                                    ' Blank strings left by empty cells are skipped, so they never
                                    ' reach the combo box or lst.
                                    If item = "" Then
                                    Else
                                        Cbo_LoadGroup2.Items.Add(item)
                                        lst.Add(item)
                                    End If

                                End If

                            Next
                            Try
                                ' MySource receives all of lst in one call. Both were cleared at
                                ' the top, so it holds exactly the names just added.
                                MySource.AddRange(lst.ToArray())

                                Cbo_LoadGroup2.AutoCompleteCustomSource = MySource
                                ' SuggestAppend together with CustomSource makes typing in the
                                ' combo box suggest and complete names from MySource.
                                Cbo_LoadGroup2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cbo_LoadGroup2.AutoCompleteSource = AutoCompleteSource.CustomSource
                            Catch ex As Exception
                            End Try
                        End If
                        ' Selects the placeholder whether or not any names were loaded.
                        Cbo_LoadGroup2.SelectedIndex = 0
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' Selecting tmpSheet makes it the selected sheet of the active window, so
                    ' SelectedSheets.Delete removes that sheet, with no prompt because alerts are
                    ' off.
                    tmpSheet.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception
                    ' Errors while reading the sheet are swallowed here after the progress bar is
                    ' ended and Excel's display settings are restored.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                GlobalVariable1.EndProgressBar()
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
            End Try
        ElseIf Rb_Exp_ledger1.Checked = True Then
            ' Expense branch: reads the Parent column of LedgerUnderExpensesGroup. The steps
            ' otherwise match the all-groups branch.
            Try
                Dim lcode As String = vbNullString
                Dim Sqlstr As String = vbNullString
                Dim tblname As String = vbNullString
                lcode = "$Parent as [Parent]"
                tblname = "LedgerUnderExpensesGroup"

                Dim cn As Object
                Dim rs As Object
                cn = Nothing
                rs = Nothing
                Dim reccount As Integer

                Try

                    ' The same bitness test as in the first branch picks the 32-bit or 64-bit DSN.
                    If IntPtr.Size = 4 Then 'x32
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then 'x64
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                reccount = 1

                'Now create the recordset, use variables of same name so we can process the data 
                Try
                    rs = CreateObject("ADODB.Recordset")
                    rs.CursorLocation = 3 ' YOU MUST USE THIS
                    ' The statement reads "Select $Parent as [Parent] From
                    ' LedgerUnderExpensesGroup". Ledgers under the same group repeat a Parent, and
                    ' the Items.Contains check further down reduces each one to a single entry.
                    rs.Open("Select " & lcode & " From  " & "" & tblname & "", cn, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    cn.Close() : cn = Nothing
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Dim tmpSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Try
                    ' A failed rename is ignored here too, and tmpSheet still identifies the sheet
                    ' to delete.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
                Catch ex As Exception
                End Try

                ' The recordset's single Parent column lands in column A of the temporary sheet,
                ' with its header in A1.
                Dim qt As QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                cDs = New DataSet
                Try
                    qt.Refresh()
                Catch ex As Exception
                    ' The temporary sheet is removed, and the Finally still closes rs and cn after
                    ' Exit Sub.
                    tmpSheet.Delete()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Finally
                    rs.Close() : rs = Nothing
                    cn.Close() : cn = Nothing
                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    lcode = "$Name as [Name]"
                    ' A1 is forced to "Name" even though this branch selected Parent; only cells
                    ' from A2 down are read, so the header text never reaches the list.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    ' Selection ends at the last cell before the first blank in column A.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Dim Clipobj As String
                    Clipobj = Clipboard.GetText()
                    Try
                        Clipobj = Clipobj.Replace(Chr(34), "").Trim
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                    Try
                        If Clipobj = "" Then
                        Else
                            Dim Clpbardlst() As String
                            ' Each CR LF-separated line is one Parent value; repeated parents are
                            ' dropped by the Contains test below.
                            Clpbardlst = Clipobj.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                            For Each item As String In Clpbardlst
                                If Cbo_LoadGroup2.Items.Contains(item) Then
                                Else
                                    If item = "" Then
                                    Else
                                        Cbo_LoadGroup2.Items.Add(item)
                                        lst.Add(item)
                                    End If

                                End If

                            Next
                            Try
                                ' AddRange copies the names collected for this branch into the
                                ' autocomplete source.
                                MySource.AddRange(lst.ToArray())

                                Cbo_LoadGroup2.AutoCompleteCustomSource = MySource
                                Cbo_LoadGroup2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cbo_LoadGroup2.AutoCompleteSource = AutoCompleteSource.CustomSource
                            Catch ex As Exception
                            End Try
                        End If
                        ' The placeholder at index 0 is shown after the load.
                        Cbo_LoadGroup2.SelectedIndex = 0
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' Removes only the temporary sheet created for this branch.
                    tmpSheet.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                GlobalVariable1.EndProgressBar()
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
            End Try
        ElseIf Rb_Monthly_Revenue.Checked = True Then
            ' Monthly-revenue branch: reads the parents of ledgers in ListofAllLedgers, limited to
            ' six primary groups by the WHERE clause.
            Try
                Dim lcode As String = vbNullString
                Dim Sqlstr As String = vbNullString
                Dim tblname As String = vbNullString
                lcode = "$Parent as [Parent]"
                tblname = "ListofAllLedgers"

                Dim cn As Object
                Dim rs As Object
                cn = Nothing
                rs = Nothing
                Dim reccount As Integer

                Try

                    If IntPtr.Size = 4 Then 'x32
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then 'x64
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                reccount = 1

                'Now create the recordset, use variables of same name so we can process the data 
                Try
                    rs = CreateObject("ADODB.Recordset")
                    rs.CursorLocation = 3 ' YOU MUST USE THIS
                    ' The WHERE keeps rows whose $_PrimaryGroup exactly equals one of six names:
                    ' Direct Expenses, Direct Incomes, Indirect Expenses, Indirect Incomes,
                    ' Purchase Accounts or Sales Accounts. A ledger under any other primary group
                    ' contributes no Parent.
                    rs.Open("Select " & lcode & " From  " & "" & tblname & " Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts')" & "", cn, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    cn.Close() : cn = Nothing
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Dim tmpSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
                Catch ex As Exception
                End Try

                ' The filtered Parent column is written from A1 of the new sheet, like the other
                ' branches.
                Dim qt As QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                cDs = New DataSet
                Try
                    ' A refresh failure goes to the same cleanup: sheet deleted, progress bar
                    ' ended and settings restored, then the Finally closes rs and cn.
                    qt.Refresh()
                Catch ex As Exception
                    tmpSheet.Delete()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Finally
                    rs.Close() : rs = Nothing
                    cn.Close() : cn = Nothing
                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    ' Strips "$" from the header row; A1 is overwritten with "Name" on the next
                    ' lines anyway.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    lcode = "$Name as [Name]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Dim Clipobj As String
                    Clipobj = Clipboard.GetText()
                    Try
                        Clipobj = Clipobj.Replace(Chr(34), "").Trim
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                    Try
                        If Clipobj = "" Then
                        Else
                            Dim Clpbardlst() As String
                            ' Lines are split on CR LF; a parent shared by several income or
                            ' expense ledgers appears once per ledger before the duplicate check.
                            Clpbardlst = Clipobj.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                            For Each item As String In Clpbardlst
                                ' Keeps the first occurrence of each parent name, in sheet order.
                                If Cbo_LoadGroup2.Items.Contains(item) Then
                                Else
                                    If item = "" Then
                                    Else
                                        Cbo_LoadGroup2.Items.Add(item)
                                        lst.Add(item)
                                    End If

                                End If

                            Next
                            Try
                                MySource.AddRange(lst.ToArray())

                                Cbo_LoadGroup2.AutoCompleteCustomSource = MySource
                                Cbo_LoadGroup2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cbo_LoadGroup2.AutoCompleteSource = AutoCompleteSource.CustomSource
                            Catch ex As Exception
                            End Try
                        End If
                        ' Shows the placeholder at index 0.
                        Cbo_LoadGroup2.SelectedIndex = 0
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' tmpSheet is selected so the window's selected-sheets delete removes it.
                    tmpSheet.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                GlobalVariable1.EndProgressBar()
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
            End Try

        End If
        ' Restores Excel's display settings for every path that reaches the end of the sub,
        ' including when no radio button is checked. Paths that leave through Exit Sub do not pass
        ' this line.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
