' Fills the primary-group combo box from Tally through ODBC, using a temporary Excel worksheet as
' the staging area. A radio button picks one of three queries. The chosen query's recordset is
' written to a new sheet by a QueryTable. The data column is copied to the clipboard, split into
' lines and added to the combo and its autocomplete list without duplicates, and then the sheet is
' deleted. Excel screen updating and alerts stay off while this runs and are turned back on at the
' end or on each early exit.
Imports System.Management.Instrumentation
Imports System.Runtime.InteropServices.ComTypes
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.MSForms
Imports Microsoft.VisualBasic.Devices
Imports TALLYINTER3
Imports PRISAREX_GRD
Imports System.Management
Imports Newtonsoft.Json
Imports System.Data.SqlClient


Partial Public Class Frm_ConsolidateLedgers
    Inherits System.Windows.Forms.Form

#Region "Load Primary Group"
    ''' <summary>
    ''' The form-level lists lst1 and MySource1 are cleared first, so each call rebuilds the combo
    ''' and its autocomplete entries instead of adding to what an earlier call loaded.
    ''' </summary>
    Private Sub LoadPrimaryGroup()
        ' Screen updating and alerts are restored by the closing lines of the method, or by each
        ' error path that leaves early through Exit Sub.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        Cb_PrimaryGroupList.Items.Clear()
        lst1.Clear()
        MySource1.Clear()
        ' The placeholder always sits at index 0 and "All" at index 1, ahead of any loaded group.
        ' The duplicate check further down also tests against these two items, so a group whose
        ' text equals either one is not added again.
        Cb_PrimaryGroupList.Items.Add("--Please Select Pri.Group--")
        Cb_PrimaryGroupList.Items.Add("All")


        ' Only the first checked radio button in this chain is used. If none is checked, the combo
        ' keeps just the two fixed entries and the method goes straight to the final restore.
        If Rb_All_Ledgers.Checked = True Then
            Try


                Dim CompanyName As String = Nothing
                Dim LastUpdated As String = Nothing
                Dim fromTable As String = Nothing
                CompanyName = "$Name as [Name]"
                fromTable = "Groups"


                Dim cCmd As Object = Nothing
                Dim cRst As Object = Nothing


                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' chosen matches the bitness of the process that loads the ODBC driver.
                    If IntPtr.Size = 4 Then
                        cCmd = CreateObject("ADODB.Connection")
                        cCmd.Open("DSN=TallyODBC_9000;")
                        'you can specify the "Company Name" and the "DataBaseName" you want to use to retrive the data
                    ElseIf IntPtr.Size = 8 Then
                        cCmd = CreateObject("ADODB.Connection")
                        'If 64 bit Tally use TallyODBC64 instead of TallyODBC
                        cCmd.Open("DSN=TallyODBC64_9000;")
                        'you can specify the "Company Name" and the "DataBaseName" you want to use to retrive the data
                    End If


                Catch ex As Exception
                    ' This handler restores Excel state itself because Exit Sub skips the restore
                    ' lines at the end of the method.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                ' These two values are passed by position to Recordset.Open, where they fill the
                ' CursorType and LockType parameters.
                Dim simpleMode As Integer = 1 ' 1: contain Parent & Name | 0 only Name
                Dim Style As Integer = 3 'always keep 3
                Try
                    cRst = CreateObject("ADODB.Recordset")

                    ' In ADO, a CursorLocation of 3 means a client-side cursor, so the rows are
                    ' fetched into the recordset when it opens.
                    cRst.CursorLocation = 3
                    ' Returns one row for each group that has any non-zero opening balance,
                    ' current-year balance or cash flow. Many groups share a primary group, so the
                    ' same value usually appears on many rows and is removed later when the combo
                    ' is filled.
                    cRst.Open("Select $_PrimaryGroup From Groups Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0", cCmd, simpleMode, Style)
                    Try
                        ' Any failure in HttpReplace is swallowed here, so it never stops the
                        ' load.
                        HttpReplace()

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
                    HttpReplace()

                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Sheets.Add makes the new sheet the active sheet, and the following lines rely on
                ' this when they address ActiveSheet.
                Dim TmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    ' At the end the temporary sheet is deleted through the reference kept when it
                    ' was added, not found by this name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "PrimaryGroup"
                Catch ex As Exception

                End Try

                ' The QueryTable is placed on the newly added active sheet at A1 and uses the open
                ' recordset as its source.
                Dim qt As QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=cRst, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                GlobalVariable1.cDs = New DataSet
                ' The refresh writes a header row of field names in row 1 and then one row per
                ' record below it.
                qt.Refresh()
                ' The connection is closed only after the refresh has written the rows to the
                ' sheet.
                cCmd.close()
                cCmd = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    ' The range runs from A1 right to the last contiguous filled cell, which
                    ' covers every header cell the refresh wrote.
                    Dim RangeOfFilling = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    RangeOfFilling.Select()
                    ' Removes every "$" from the header cells.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    CompanyName = "$_PrimaryGroup as [PrimaryGroup]"
                    ' A1 is then set to "PrimaryGroup" outright, so the header does not depend on
                    ' the field name the driver returned.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "PrimaryGroup"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    ' The range runs from A2 down to the last contiguous filled cell, which is the
                    ' block of values under the header.
                    Dim NoOfLigers = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown))
                    NoOfLigers.Select()
                    ' Copying puts the cells on the Windows clipboard as text with one line per
                    ' row. GetText reads that text back as a string.
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Dim CopiedData As String = Clipboard.GetText()
                    Try
                        ' Excel ends copied text with a line break, which Trim removes. All double
                        ' quotes are also stripped, so a value that Excel quoted on copy matches
                        ' its plain text.
                        CopiedData = CopiedData.Replace("""", "").Trim()
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                    Try
                        ' In Visual Basic, comparing a String with Nothing using "=" is also true
                        ' for an empty string, so an empty copy adds no groups.
                        If CopiedData = Nothing Then

                        Else
                            ' Example: "Sales Accounts", "Direct Incomes", "Sales Accounts"
                            ' becomes three elements. The third is skipped because the combo
                            ' already holds it, leaving the placeholder, All, Sales Accounts and
                            ' Direct Incomes.
                            Dim stuff() As String = CopiedData.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                            For Each s As String In stuff
                                ' The check runs against the combo's current items, so it catches
                                ' repeats within this batch as well as the two fixed entries.
                                If Cb_PrimaryGroupList.Items.Contains(s) Then

                                Else
                                    If s = Nothing Then

                                    Else
                                        Cb_PrimaryGroupList.Items.Add(s)
                                        lst1.Add(s)
                                    End If

                                End If

                            Next
                            Try
                                ' MySource1 was cleared at the start, so the autocomplete list
                                ' holds only the groups added in this call.
                                MySource1.AddRange(lst1.ToArray)
                                Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource1
                                Cb_PrimaryGroupList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cb_PrimaryGroupList.AutoCompleteSource = AutoCompleteSource.CustomSource
                            Catch ex As Exception

                            End Try
                        End If
                        ' Resets the visible choice to the placeholder at index 0.
                        Cb_PrimaryGroupList.SelectedIndex = 0
                    Catch ex As Exception

                    End Try
                    ' With alerts off, Excel deletes the sheet without asking for confirmation.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' The sheet is selected through its reference and deleted through the window's
                    ' selected sheets, so it has to be the only sheet selected.
                    TmpSheet.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    EndProgressBar()
                Catch ex As Exception
                    ' When the block fails, the sheet is deleted directly through its reference,
                    ' with any error from that ignored. Screen updating and alerts are switched
                    ' back on before the message is shown.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Try
                        TmpSheet.Delete()
                    Catch
                    End Try
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Primary groups could not be loaded: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                ' The progress bar is ended again after the inner block, whichever path it took.
                EndProgressBar()
            Catch ex As Exception
                ' Any other failure in this branch only ends the progress bar. The final lines of
                ' the method still restore Excel state.
                EndProgressBar()
            End Try

        ElseIf Rb_Exp_Ledgers.Checked = True Then
            Try


                Dim CompanyName As String = Nothing
                Dim LastUpdated As String = Nothing
                Dim fromTable As String = Nothing
                ' This branch uses the same flow as the first but runs a different query.
                CompanyName = "$Parent as [Parent]"
                fromTable = "LedgerUnderExpensesGroup"

                Dim cCmd As Object = Nothing
                Dim cRst As Object = Nothing


                ' Opening the connection repeats the bitness check used in the first branch.
                Try
                    If IntPtr.Size = 4 Then
                        cCmd = CreateObject("ADODB.Connection")
                        cCmd.Open("DSN=TallyODBC_9000;")
                        'you can specify the "Company Name" and the "DataBaseName" you want to use to retrive the data
                    ElseIf IntPtr.Size = 8 Then
                        cCmd = CreateObject("ADODB.Connection")
                        'If 64 bit Tally use TallyODBC64 instead of TallyODBC
                        cCmd.Open("DSN=TallyODBC64_9000;")
                        'you can specify the "Company Name" and the "DataBaseName" you want to use to retrive the data
                    End If


                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                ' These values are passed by position into CursorType and LockType, as in the
                ' first branch.
                Dim simpleMode As Integer = 1 ' 1: contain Parent & Name | 0 only Name
                Dim Style As Integer = 3 'always keep 3
                Try
                    cRst = CreateObject("ADODB.Recordset")

                    cRst.CursorLocation = 3
                    ' Reads the primary group column from LedgerUnderExpensesGroup with the same
                    ' non-zero balance and cash-flow filter used for Groups.
                    cRst.Open("Select $_PrimaryGroup From LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0", cCmd, simpleMode, Style)
                    Try
                        HttpReplace()

                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                ' As with the earlier call, any exception from HttpReplace is ignored.
                Try
                    HttpReplace()

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' The new sheet becomes active, and the QueryTable below is placed on it.
                Dim TmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "PrimaryGroup"
                Catch ex As Exception

                End Try


                ' The expense rows are written to A1 of the temporary sheet, with the header in
                ' row 1.
                Dim qt As QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=cRst, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                GlobalVariable1.cDs = New DataSet
                qt.Refresh()
                cCmd.close()
                cCmd = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Dim RangeOfFilling = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    RangeOfFilling.Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    CompanyName = "$_PrimaryGroup as [PrimaryGroup]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "PrimaryGroup"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    ' The values below the header run down to the first empty cell, and only that
                    ' block is copied.
                    Dim NoOfLigers = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown))
                    NoOfLigers.Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Dim CopiedData As String = Clipboard.GetText()
                    Try
                        ' Removing the trailing line break here keeps an empty final element out
                        ' of the split below.
                        CopiedData = CopiedData.Replace("""", "").Trim()
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                    Try
                        If CopiedData = Nothing Then

                        Else
                            ' Each line of the copied text is one primary group value.
                            Dim stuff() As String = CopiedData.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                            For Each s As String In stuff
                                ' Values already in the combo, including the two fixed entries,
                                ' are skipped.
                                If Cb_PrimaryGroupList.Items.Contains(s) Then

                                Else
                                    If s = Nothing Then

                                    Else
                                        Cb_PrimaryGroupList.Items.Add(s)

                                        lst1.Add(s)
                                    End If

                                End If

                            Next


                            Try
                                MySource1.AddRange(lst1.ToArray)
                                Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource1
                                Cb_PrimaryGroupList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cb_PrimaryGroupList.AutoCompleteSource = AutoCompleteSource.CustomSource
                            Catch ex As Exception

                            End Try
                        End If
                        ' The placeholder is selected again after loading.
                        Cb_PrimaryGroupList.SelectedIndex = 0
                    Catch ex As Exception

                    End Try
                    ' Alerts are turned off so the delete below does not ask for confirmation.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    TmpSheet.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    EndProgressBar()
                Catch ex As Exception
                    ' In this branch the failure path restores Excel state but leaves the
                    ' temporary sheet in the workbook and shows no message.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
            End Try
        ElseIf Rb_Revenue.Checked = True Then
            Try


                Dim CompanyName As String = Nothing
                Dim LastUpdated As String = Nothing
                Dim fromTable As String = Nothing
                CompanyName = "$Parent as [Parent]"
                ' This branch queries the ledger list and filters it to six revenue and expense
                ' primary groups.
                fromTable = "ListofAllLedgers"


                Dim cCmd As Object = Nothing
                Dim cRst As Object = Nothing


                Try
                    If IntPtr.Size = 4 Then
                        cCmd = CreateObject("ADODB.Connection")
                        cCmd.Open("DSN=TallyODBC_9000;")
                        'you can specify the "Company Name" and the "DataBaseName" you want to use to retrive the data
                    ElseIf IntPtr.Size = 8 Then
                        cCmd = CreateObject("ADODB.Connection")
                        'If 64 bit Tally use TallyODBC64 instead of TallyODBC
                        cCmd.Open("DSN=TallyODBC64_9000;")
                        'you can specify the "Company Name" and the "DataBaseName" you want to use to retrive the data
                    End If


                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim simpleMode As Integer = 1 ' 1: contain Parent & Name | 0 only Name
                Dim Style As Integer = 3 'always keep 3
                Try
                    cRst = CreateObject("ADODB.Recordset")

                    cRst.CursorLocation = 3
                    ' Rows must have a primary group from the six named groups and also pass the
                    ' non-zero balance or cash-flow test, which the parentheses group separately.
                    ' The combo can therefore receive at most those six names.
                    cRst.Open("Select $_PrimaryGroup From ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)", cCmd, simpleMode, Style)

                    Try
                        HttpReplace()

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
                    HttpReplace()

                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' A temporary sheet is added and becomes active, as in the other branches.
                Dim TmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "PrimaryGroup"
                Catch ex As Exception

                End Try


                ' The QueryTable writes the filtered recordset to A1 of the temporary sheet.
                Dim qt As QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=cRst, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                GlobalVariable1.cDs = New DataSet
                qt.Refresh()
                cCmd.close()
                cCmd = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Dim RangeOfFilling = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    RangeOfFilling.Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    CompanyName = "$_PrimaryGroup as [PrimaryGroup]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "PrimaryGroup"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Dim NoOfLigers = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown))
                    NoOfLigers.Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Dim CopiedData As String = Clipboard.GetText()
                    Try
                        ' Quotes are stripped and the text is trimmed before splitting, as in the
                        ' other branches.
                        CopiedData = CopiedData.Replace("""", "").Trim()
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                    Try
                        If CopiedData = Nothing Then

                        Else
                            ' Example: if only "Sales Accounts" and "Indirect Expenses" have
                            ' activity, those two lines are added after the placeholder and All.
                            Dim stuff() As String = CopiedData.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                            For Each s As String In stuff
                                If Cb_PrimaryGroupList.Items.Contains(s) Then

                                Else
                                    If s = Nothing Then

                                    Else
                                        Cb_PrimaryGroupList.Items.Add(s)
                                        lst1.Add(s)
                                    End If

                                End If

                            Next

                            Try
                                MySource1.AddRange(lst1.ToArray)
                                Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource1
                                Cb_PrimaryGroupList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cb_PrimaryGroupList.AutoCompleteSource = AutoCompleteSource.CustomSource
                            Catch ex As Exception

                            End Try
                        End If
                        ' Index 0 leaves the placeholder showing until the user picks a group.
                        Cb_PrimaryGroupList.SelectedIndex = 0
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' The temporary sheet is selected so that it is the only sheet removed by
                    ' SelectedSheets.Delete.
                    TmpSheet.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    EndProgressBar()
                Catch ex As Exception
                    ' As in the expense branch, a failure here leaves the temporary sheet in place
                    ' and reports nothing.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
            End Try
        End If
        ' Every path that does not leave through Exit Sub reaches this point, where screen
        ' updating and alerts are turned back on.
        EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

#End Region
End Class
