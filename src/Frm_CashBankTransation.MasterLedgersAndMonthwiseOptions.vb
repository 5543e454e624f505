' Reads ledger data through an ODBC data source and presents it in two ways. Master_LedgerNames
' copies each ledger's name, parent and primary group into a new, formatted worksheet. The
' radio-button handlers show one group of month-wise options and fill its checklist. In both paths
' the 32-bit or 64-bit DSN is picked from IntPtr.Size, so the process bitness decides which DSN
' must exist. The cash-and-bank list is queried from the data source, while the cash list holds
' only a fixed Cash entry.
Imports Microsoft.Office.Interop
Imports System.Data.Odbc
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Opens a late-bound ADODB connection, loads the ledger query into a QueryTable on a new
    ''' sheet, then sets the headers and formats the sheet. Every failure path calls EndProgressBar
    ''' and turns ScreenUpdating back on before leaving. On success it sets Trans_Deleted_ShtName1
    ''' to the sheet name and LedgersCnt to the used row count.
    ''' </summary>
    Private Sub Master_LedgerNames()
        'Get Ledgers Data
        Dim CONN = Nothing
        Try

            Dim QryTbl As Excel.QueryTable
            Dim rs = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. Any other size
                ' leaves CONN as Nothing.
                If IntPtr.Size = 4 Then
                    CONN = CreateObject("ADODB.Connection")
                    CONN.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    CONN = CreateObject("ADODB.Connection")
                    CONN.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            'Set the PORT to 9000 in the user DSN after creating a User DSN.

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Dim i As Integer
            i = 1

            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient. In the Open call, 1 and 3 are adOpenKeyset and
                ' adLockOptimistic.
                rs.CursorLocation = 3
                rs.Open("Select $Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group] From  ListofAllLedgers", CONN, 1, 3)


            Catch ex As Exception
                If CONN IsNot Nothing Then CONN.Close()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            GFName = "List of Ledgers"

            'Create New Work Sheet for Ledgers Data
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming fails if a sheet named Trans_Ledgers already exists. The fallback then
                ' appends the current millisecond, for example Trans_Ledgers_457.
                Globals.ThisAddIn.Application.ActiveSheet.name = "Trans_Ledgers"
                Trans_Deleted_ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.name = "Trans_Ledgers_" & Now().Millisecond
                Trans_Deleted_ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.name

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' The QueryTable is bound to the open recordset at A1 of the active sheet. Refresh
            ' pulls the rows in, which is why the connection is closed only after it.
            QryTbl = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(rs, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet
            QryTbl.Refresh()


            CONN.Close()
            CONN = Nothing

            'Name, Parent, Primary Group
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Removes $ from the header cells, from A1 up to the first blank. A1:C1 are then
                ' overwritten with fixed names in the same order as the query's columns.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart,
                    SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
                ' header stays in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Blank cells in A2 through E2 mean the query returned no ledgers. In that
                    ' case the whole sheet is cleared and replaced by a single message in A1.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

                    End If
                Catch ex As Exception
                End Try

                ' The count includes the header row. For example, 250 ledgers give 251, and an
                ' empty result gives 1 because only the message remains.
                LedgersCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
            End Try

        Catch ex As Exception
            ' State 1 is adStateOpen, so the connection is closed only if it is still open.
            If CONN IsNot Nothing AndAlso CONN.State = 1 Then CONN.Close()
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub

    ''' <summary>
    ''' Shows only the cash-and-bank group and reloads its checklist each time this option is
    ''' chosen. The loader shows its own message on failure, so nothing more is reported here.
    ''' </summary>
    Private Sub Rb_CashBankTransactions_MW_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_CashBankTransactions_MW.CheckedChanged
        If Rb_CashBankTransactions_MW.Checked = True Then
            Grp_CashBankTransations_MW.Visible = True
            Grp_BankTransactions_MW.Visible = False
            Grp_CashTransactions_MW.Visible = False

            Try
                Chk_Grpledger_MW_CashBank.Items.Clear()
                Load_LedgersForCashAndBank()
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Hides the checklist and the Select All box. The item check states are left as they were.
    ''' </summary>
    Private Sub Rb_SL_All_MW_CashBank_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_SL_All_MW_CashBank.CheckedChanged
        If Rb_SL_All_MW_CashBank.Checked = True Then
            Chk_Grpledger_MW_CashBank.Visible = False
            Chk_SelectAll_MW_CashBank.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Setting Checked to True raises the Select All handler only if the box was unchecked. If it
    ''' was already ticked, items cleared one by one stay cleared.
    ''' </summary>
    Private Sub Rb_SL_Specific_MW_CashBank_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_SL_Specific_MW_CashBank.CheckedChanged
        If Rb_SL_Specific_MW_CashBank.Checked = True Then
            Chk_Grpledger_MW_CashBank.Visible = True
            Chk_SelectAll_MW_CashBank.Visible = True

            Chk_SelectAll_MW_CashBank.Checked = True
        End If
    End Sub

    Private Sub Chk_SelectAll_MW_CashBank_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll_MW_CashBank.CheckedChanged
        If Chk_SelectAll_MW_CashBank.Checked = True Then
            SelectAll(Chk_Grpledger_MW_CashBank)
        Else
            UnSelectAll(Chk_Grpledger_MW_CashBank)
        End If
    End Sub

    ''' <summary>
    ''' Fills the Cash and Bank list with ledgers whose primary group is Bank Accounts or Bank OD
    ''' A/c, then appends Cash. Any error is shown in a message. A failure before the last step leaves the
    ''' list partly filled and without Cash.
    ''' </summary>
    Private Sub Load_LedgersForCashAndBank()

        Try

            Dim Conn As New Odbc.OdbcConnection
            Dim DT As New System.Data.DataTable
            Dim ODA As Odbc.OdbcDataAdapter

            Dim SStr As String

            Try
                ' Builds the connection string from the bitness-matched DSN plus port, driver and
                ' local server. If neither size matches, Conn stays the empty connection created
                ' above, and Open throws into the outer handler.
                If IntPtr.Size = 4 Then
                    Conn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;" & "PORT=9000;" & "DRIVER=Tally ODBC Driver;" & "SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Conn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;" & "PORT=9000;" & "DRIVER=Tally ODBC Driver;" & "SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            ' Group names are matched exactly, so a ledger whose primary group is spelled
            ' differently is left out of the list.
            SStr = "Select $Name as [Name] From ListofAllLedgers Where $_PrimaryGroup = 'Bank Accounts' Or $_PrimaryGroup = 'Bank OD A/c'"

            Conn.Open()
            Try
                ODA = New Odbc.OdbcDataAdapter(SStr, Conn)

                ODA.Fill(DT)

            Finally
                ' Closing in Finally frees the connection even when Fill throws. The exception
                ' still reaches the outer handler.
                Conn.Close()
            End Try

            For Each DR As DataRow In DT.Rows
                ' Skips names already in the list, empty names, and any name containing Profit &
                ' Loss A/c. Because the caller clears the list first, repeats can only come from
                ' the query rows.
                If Chk_Grpledger_MW_CashBank.Items.Contains(DR(0)) Then
                ElseIf DR(0) = Nothing Then
                ElseIf DR(0).ToString.Contains("Profit & Loss A/c") Then
                Else
                    Chk_Grpledger_MW_CashBank.Items.Add(DR(0))
                End If
            Next

            ' Cash is appended after the bank ledgers without the duplicate check above. A bank
            ' ledger named Cash would therefore appear twice.
            Chk_Grpledger_MW_CashBank.Items.Add("Cash")
        Catch ex As Exception
            MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Shows only the cash group. Its list is rebuilt on each selection and holds just the fixed
    ''' Cash entry.
    ''' </summary>
    Private Sub Rb_CashTransactions_MW_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_CashTransactions_MW.CheckedChanged
        If Rb_CashTransactions_MW.Checked = True Then
            Grp_CashBankTransations_MW.Visible = False
            Grp_BankTransactions_MW.Visible = False
            Grp_CashTransactions_MW.Visible = True

            Try
                Chk_Grpledger_MW2_Cash.Items.Clear()
                Chk_Grpledger_MW2_Cash.Items.Add("Cash")

            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Hides the cash checklist and its Select All box, the same way the cash-and-bank All option
    ''' does.
    ''' </summary>
    Private Sub Rb_SL_All_MW2_Cash_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_SL_All_MW2_Cash.CheckedChanged
        If Rb_SL_All_MW2_Cash.Checked = True Then
            Chk_Grpledger_MW2_Cash.Visible = False
            Chk_SelectAll_MW2_Cash.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Shows the one-item cash list and ticks its Select All box, matching the cash-and-bank
    ''' Specific option.
    ''' </summary>
    Private Sub Rb_SL_Specific_MW2_Cash_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_SL_Specific_MW2_Cash.CheckedChanged
        If Rb_SL_Specific_MW2_Cash.Checked = True Then
            Chk_Grpledger_MW2_Cash.Visible = True
            Chk_SelectAll_MW2_Cash.Visible = True

            Chk_SelectAll_MW2_Cash.Checked = True
        End If
    End Sub

End Class
