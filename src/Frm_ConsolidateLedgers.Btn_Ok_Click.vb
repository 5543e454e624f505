' Consolidates ledger data for the chosen companies into Excel, reading company details from a
' Tally ODBC source. The checklist and select-all handlers clear the ledger-wise option, and the
' workbook radio buttons show or hide the new-workbook name and folder inputs. The OK handler
' loops over every checked company and sets Active_CompanyName and ShtPrefix before running the
' day book or ledger voucher routine for it. After the loop it can consolidate and sort, append,
' delete default sheets, record an activity-log entry and build an index sheet.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Tools.Excel

Imports System.Data
Imports System.Data.Odbc
Imports System.Management
Imports System.Threading


Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel


Imports Mixpanel

Imports Newtonsoft.Json.Linq
Imports Microsoft.Office.Interop.Excel.Sheets


Partial Public Class Frm_ConsolidateLedgers
    Inherits System.Windows.Forms.Form

    Private Sub Chk_Containing_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_Containing.SelectedIndexChanged
        ' Only a count of exactly one clears Chk_Ledgerwise. A count above one falls into the
        ' empty branch, and a count of zero matches no branch, so both leave the option unchanged.
        If Chk_Containing.CheckedItems.Count > 1 Then
        ElseIf Chk_Containing.CheckedItems.Count = 1 Then
            Chk_Ledgerwise.Checked = False
        End If
    End Sub

    Private Sub Chk_Con_SelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_Con_SelectAll.CheckedChanged
        ' After SelectAll, Chk_Ledgerwise is cleared only when exactly one item ends up checked.
        ' After UnSelectAll, it is cleared when zero or one items remain checked.
        If Chk_Con_SelectAll.Checked = True Then
            SelectAll(Chk_Containing)
            If Chk_Containing.CheckedItems.Count > 1 Then
            ElseIf Chk_Containing.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            End If
        Else

            UnSelectAll(Chk_Containing)
            If Chk_Containing.CheckedItems.Count > 1 Then
            ElseIf Chk_Containing.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            ElseIf Chk_Containing.CheckedItems.Count = 0 Then
                Chk_Ledgerwise.Checked = False
            End If
        End If
    End Sub

    Private Sub Rb_ActiveWorkbook_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_ActiveWorkbook.CheckedChanged
        ' Each radio button reacts only when it becomes checked, because its partner's handler
        ' covers the opposite state.
        If Rb_ActiveWorkbook.Checked = True Then
            Txt_WorkBookName.Visible = False
            Btn_Selectpath.Visible = False
            Txt_FolderPath.Visible = False
            Label6.Visible = False
        End If
    End Sub

    Private Sub Rb_NewWorkbook_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_NewWorkbook.CheckedChanged
        If Rb_NewWorkbook.Checked = True Then
            Txt_WorkBookName.Visible = True
            Btn_Selectpath.Visible = True
            Txt_FolderPath.Visible = True
            Label6.Visible = True
        End If
    End Sub

    Private Sub Btn_Selectpath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Selectpath.Click
        If Rb_NewWorkbook.Checked = True Then
            ' The dialog result is not consulted, so the text box receives SelectedPath whichever
            ' way the dialog closes.
            FolderBrowserDialog1.ShowDialog()
            Txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    Private Sub Btn_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Ok.Click
        ' These are set back in the Finally at the end of this handler.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try


        STartProgressBar()

        ' Names are collected in list order, so companies are processed in the order they appear
        ' in the checklist.
        Dim Arr As New ArrayList
        For i As Integer = 0 To Clb_ListOfCompanies.Items.Count - 1
            If Clb_ListOfCompanies.GetItemChecked(i) = True Then
                Arr.Add(Clb_ListOfCompanies.Items(i).ToString())
            End If
        Next

        For ArrI As Integer = 0 To Arr.Count - 1
            Thread.Sleep(3000)
            Active_CompanyName = Arr(ArrI).ToString()


            ShtPrefix = ""
            Dim tallyConnection As New OdbcConnection()
            Try
                Try
                    ' A pointer size of 4 means a 32-bit process and 8 means a 64-bit one, and
                    ' each bitness gets its own DSN. Any other size keeps the empty connection
                    ' from above, so Open fails, the error is swallowed, and ShtPrefix stays
                    ' empty.
                    If IntPtr.Size = 4 Then
                        tallyConnection = New OdbcConnection("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        tallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception

                End Try
                tallyConnection.Open()
                ' Single quotes are doubled to escape them inside the literal, so A'B Ltd becomes
                ' 'A''B Ltd'.
                Dim selectLedgerCommand As New OdbcCommand("Select $CompanyNumber From ListOfCompanies Where $Name = '" + Replace(Active_CompanyName, "'", "''") + "'", tallyConnection)
                Using LedgerReader As OdbcDataReader = selectLedgerCommand.ExecuteReader()
                    ' When several rows match, the last one read wins. When no row matches or the
                    ' query fails, ShtPrefix remains empty for this company.
                    While LedgerReader.Read()
                        ShtPrefix = LedgerReader.Item(0)
                    End While
                End Using
            Catch ex As Exception

            Finally
                tallyConnection.Dispose()
            End Try


            ' The grid is cleared before each company so that rows from the previous company are
            ' not carried into this run. Only one of the two routines runs per company.
            If Rb_DayBookVouchers.Checked = True Then
                DGV_DisplayExt.Rows.Clear()
                Consolidate_Ledgers()
            ElseIf Rb_LedgerVoucher.Checked = True Then
                DGV_LedVch_Summary.Rows.Clear()
                LedgerVouchers()
            End If
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Next



        Try
            If chk_Consolidate.Checked = True Then
                Thread.Sleep(3000)

                Consolidate_Files()
                ' The sheet left active by Consolidate_Files becomes the sort target, and its name
                ' and used row count are captured before the selection moves.
                Dim ShtName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                Dim ExlRw As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count


                Try
                    Dim sOrderBy As String = ""
                    ' LedgerName sorts on column A, SumOfDebit on C and SumOfCredit on E. With no
                    ' selection, ToString on Nothing throws and the catch below skips the sort.
                    ' Unmatched text leaves the key empty, and Range fails the same way.
                    If Cbo_OrderBy.SelectedItem.ToString() = "LedgerName" Then
                        sOrderBy = "A2"
                    ElseIf Cbo_OrderBy.SelectedItem.ToString() = "SumOfDebit" Then
                        sOrderBy = "C2"
                    ElseIf Cbo_OrderBy.SelectedItem.ToString() = "SumOfCredit" Then
                        sOrderBy = "E2"
                    End If


                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtName).Sort.SortFields.Clear()

                    If rb_Ascending.Checked = True Then
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range(sOrderBy), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                    ElseIf rb_Descending.Checked = True Then
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range(sOrderBy), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlDescending, DataOption:=XlSortDataOption.xlSortNormal)
                    End If


                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtName).Sort
                        ' Row 1 is excluded as the header. A used range of 51 rows gives A2:E51,
                        ' which sorts 50 data rows, but this matches the last row only when the
                        ' used range begins at row 1.
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:E" & ExlRw))
                        .Header = XlYesNoGuess.xlNo
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlBoth
                        .SortMethod = XlSortMethod.xlPinYin
                        .Apply()
                    End With
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try
            End If

            ' Appending is independent of consolidation but shares its Try, so a failure during
            ' consolidation also skips AppendFiles.
            If Chk_Append.Checked = True Then
                AppendFiles()
            End If
        Catch ex As Exception

        End Try

        Try
            ' Each default sheet is deleted in its own Try so that a missing sheet does not stop
            ' the others. With DisplayAlerts off, Excel shows no delete confirmation.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("Sheet3").Delete()
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("Sheet2").Delete()
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("Sheet1").Delete()
        Catch ex As Exception

        End Try

        ' GFName is set before GetCompanyName runs and is then copied into the activity-log
        ' function name. The workbook, sheet and path lookups are each guarded on their own before
        ' the entry is added.
        GFName = "Consolidate_Ledgers"
        Try
            GetCompanyName()
        Catch ex As Exception

        End Try


        ALgReActualFuncName = GFName
        ALgReFirstFld = gReFirstFld
        ALgReSecFld = gReSecFld

        Try
            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
        Catch ex As Exception

        End Try
        Try
            ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
        Catch ex As Exception

        End Try


        Try
            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
        Catch ex As Exception

        End Try


        ALgReintFld = "Consolidate_Ledgers"
        ' This call sits outside any inner Try, so an exception here goes straight to Finally and
        ' skips the progress-bar end and the form close.
        TCAAT_AddTo_Table(1)

        Try
            If Chk_IndexSheet.Checked = True Then
                Dim sSheetName As String = Nothing
                sSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' No index sheet is built when the active sheet is still Sheet1.
                If sSheetName = "Sheet1" Then
                Else
                    IndexSheet()
                End If
            End If
        Catch ex As Exception

        End Try

        EndProgressBar()
        ' This is reached only when nothing unhandled was thrown earlier in the handler.
        Me.Close()

        Finally
            ' Finally restores alerts and screen updating even when an exception escapes the
            ' handler.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub


End Class
