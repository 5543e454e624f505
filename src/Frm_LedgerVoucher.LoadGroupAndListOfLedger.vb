' Fills this form's group and ledger pickers from the Tally ODBC source, using late-bound ADODB
' objects and a temporary Excel worksheet. LoadGroup and ListOfLedger follow the same steps. They
' turn off screen updating and alerts and start the progress bar. They open a connection and a
' recordset, then pour the recordset into a new sheet through a QueryTable. They copy the name
' column back through the clipboard and split it into lines. The lines fill the combo boxes and
' the form-level lst and MySource collections, and then the sheet is deleted. Neither method
' clears MySource, and only LoadGroup clears lst.
Imports System.Data.Common
Imports Microsoft.Office.Interop
Partial Public Class Frm_LedgerVoucher
    Inherits Form

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
    End Sub

    Private Sub Btn_Clear_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Clear.Click

        ' Only empties the criteria box; nothing is queried again.
        Txt_Criteria.Text = ""

    End Sub

    Private Sub Btn_criteria_Click(sender As Object, e As EventArgs) Handles Btn_criteria.Click
        ' ShowDialog blocks until the criteria dialog closes, and Using then disposes it. Ext_Qry
        ' is read afterwards whether the dialog was confirmed or cancelled.
        Using criteria As New Frm_DayBookcriteria
            criteria.ShowDialog()
        End Using
        Txt_Criteria.Text = Ext_Qry

    End Sub

    Private Sub LoadGroup()

        ' Both Excel flags stay off while a temporary sheet is added and deleted, so the work is
        ' not redrawn and the delete asks no confirmation. Every exit path below sets them back to
        ' True.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        Cbo_LedgerName.Items.Clear()
        Chk_Grpledger.Items.Clear()
        Cbo_LoadGroup.Items.Clear()
        ' Resetting lst here means the group list starts empty, while MySource keeps whatever
        ' earlier loads added to it.
        lst.Clear()
        ' The placeholder takes index 0, and the SelectedIndex = 0 near the end selects it.
        Cbo_LoadGroup.Items.Add("--Please Select Parent Name--")

        Dim fld As String = Nothing
        Dim Sorting As String = Nothing
        Dim tbl As String = Nothing
        Try
            fld = "$Name as [Name]"
            tbl = "Groups"
            Dim cnt As Excel.QueryTable
            Dim cn = Nothing
            Dim rs = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the bitness of the host Excel.
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Dim k As Integer = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' In ADO, 3 is adUseClient, and the Open arguments 1 and 3 are adOpenKeyset and
                ' adLockOptimistic.
                rs.CursorLocation = 3
                ' With the values above this sends "Select $Name as [Name] From  Groups"; the
                ' doubled space is harmless.
                rs.Open("Select " & fld & " From " & " " & tbl & "", cn, 1, 3)
            Catch ex As Exception
                cn.Close()
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Try
                ' Failures of HttpReplace are ignored so that loading continues.
                HttpReplace()
            Catch ex As Exception
            End Try
            ' Sheets.Add activates the new sheet, so every ActiveSheet reference below means this
            ' temporary sheet.
            Dim tmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming throws if the workbook already has a sheet with this name; the error is
                ' swallowed and the sheet keeps its default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
            Catch
            End Try
            cnt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet()
            Try
                ' BackgroundQuery:=False makes the refresh finish before the Finally closes the
                ' recordset and connection, so the rows are on the sheet before they are read.
                cnt.Refresh(BackgroundQuery:=False)
            Finally
                rs.Close()
                cn.Close()
            End Try
            cn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Selects the header row from A1 to its last filled cell and strips "$" from the
                ' header text. A1 is then overwritten with "Name" anyway.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                fld = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Selects from A2 down to the last contiguous filled cell, so a blank name would
                ' cut the list short at that row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                ' Excel puts one cell per line on the clipboard, separated by CRLF. Every double
                ' quote is removed, and Trim drops the trailing newline so the split yields no
                ' empty last item. For example, "Cash" CRLF "Sundry Debtors" CRLF becomes two
                ' entries.
                Dim Items As String = Clipboard.GetText()
                Try
                    Items = Items.Replace("""", "").Trim()
                Catch
                End Try
                Dim rows As String() = Items.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                For Each rowAsString In rows
                    lst.Add(rowAsString)
                Next
                Try
                    Dim count As Integer = lst.Count - 1
                    ' Because lst was cleared above, the combo gets exactly the group rows after
                    ' the placeholder.
                    For k = 0 To count
                        Cbo_LoadGroup.Items.Add(lst(k))
                    Next

                    ' AddRange appends, so repeated loads add duplicate suggestions to the shared
                    ' MySource.
                    MySource.AddRange(lst.ToArray())
                    Cbo_LoadGroup.AutoCompleteCustomSource = MySource
                    Cbo_LoadGroup.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LoadGroup.AutoCompleteSource = AutoCompleteSource.CustomSource

                Catch ex As Exception

                End Try
                ' The temporary sheet is selected again so that deleting SelectedSheets removes
                ' it, and with alerts off no prompt appears.
                tmpSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete
                EndProgressBar()
                Cbo_LoadGroup.SelectedIndex = 0
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' On the success path EndProgressBar has already run once, so it can be called twice.
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        End Try

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub
    ''' <summary>
    ''' Loads the ledger names into both Chk_SelectLedger and Cbo_LedgerName by the same
    ''' sheet-and-clipboard route as LoadGroup, with a balance filter.
    ''' </summary>
    Private Sub ListOfLedger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        ' Only the checklist is emptied here; Cbo_LedgerName is cleared by LoadGroup, and lst is
        ' not cleared at all.
        Chk_SelectLedger.Items.Clear()
        Chk_GrpSelectAll.CheckState = CheckState.Unchecked
        Dim fld As String = Nothing
        Dim criteria As String = Nothing
        Dim Sorting As String = Nothing
        Dim tbl As String = Nothing
        Try
            fld = "$Name as [Name]"
            ' Keeps only ledgers whose current-year balance or opening balance is above zero.
            criteria = "$_ThisYearBalance > 0 Or $OpeningBalance > 0"
            tbl = "ListofAllLedgers"
            Dim cnt As Excel.QueryTable
            Dim cn = Nothing
            Dim rs = Nothing
            Try
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Dim k As Integer = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                rs.CursorLocation = 3
                ' The query sent is "Select $Name as [Name] from  ListofAllLedgers where
                ' $_ThisYearBalance > 0 Or $OpeningBalance > 0".
                rs.Open("Select " & fld & " from " & " " & tbl & " where " & "" & criteria & "", cn, 1, 3)
            Catch ex As Exception
                cn.Close()
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            Dim tmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' This runs under the same swallowed-rename rule as the "Groups" sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"
            Catch
            End Try
            cnt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet()
            Try
                cnt.Refresh(BackgroundQuery:=False)
            Finally
                rs.Close()
                cn.Close()
            End Try
            cn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                fld = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim Items As String = Clipboard.GetText()
                Try
                    Items = Items.Replace("""", "").Trim()
                Catch Ex As Exception
                End Try
                Dim rows As String() = Items.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                ' In VB an empty string compares equal to Nothing, so an empty copy leaves every
                ' list untouched.
                If Items = Nothing Then
                Else
                    For Each rowAsString In rows
                        Chk_SelectLedger.Items.Add(rowAsString)
                        ' Rows are appended to lst without clearing it, so entries still in lst
                        ' from LoadGroup are placed ahead of the ledgers.
                        lst.Add(rowAsString)
                    Next
                    Try
                        ' Every entry in lst goes into Cbo_LedgerName, including any entries left
                        ' from LoadGroup.
                        Dim count As Integer = lst.Count - 1
                        For k = 0 To count
                            Cbo_LedgerName.Items.Add(lst(k))
                        Next

                        MySource.AddRange(lst.ToArray())
                        Cbo_LedgerName.AutoCompleteCustomSource = MySource
                        Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                    Catch ex As Exception

                    End Try
                    ' There is no placeholder here, so index 0 is the first entry lst held.
                    Cbo_LedgerName.SelectedIndex = 0
                End If
                tmpSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' This runs after the inner Try on both its success and failure paths.
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()

        End Try
        ' These are set again even after the inner paths, so Excel is always left with updating
        ' and alerts back on.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub
End Class
