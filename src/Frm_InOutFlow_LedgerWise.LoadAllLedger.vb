' Fills the Chk_Ext_VchType list with the names of Tally voucher types that have at least one
' voucher, read over ODBC. LoadAllLedger opens an ADODB connection, runs the query and lands the
' recordset on a newly added worksheet through an Excel QueryTable. It then copies the name column
' through the clipboard, splits it into list items, and deletes the temporary sheet. Each failure
' path calls EndProgressBar and turns Excel screen updating and alerts back on.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32.TaskScheduler
Imports Mixpanel
Partial Public Class Frm_InOutFlow_LedgerWise
    Inherits System.Windows.Forms.Form

    Private Sub LoadAllLedger()
        ' These stay off while sheets are added, selected and deleted, so those steps do not flash
        ' or raise confirmation prompts.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim conn As Object = Nothing
        Try
            Dim cName As String = Nothing
            Dim comp As String = Nothing
            Dim tbl As String = Nothing
            cName = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
            comp = "$_TotalVouchers > 0"
            tbl = "VoucherType"
            Dim SQLQuery As Excel.QueryTable
            Dim rs As Object = Nothing
            Dim rowcount As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the bitness of the running Excel.
                If IntPtr.Size = 4 Then
                    conn = CreateObject("ADODB.Connection")
                    conn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    conn = CreateObject("ADODB.Connection")
                    conn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try


            rowcount = 1

            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient; the open below uses cursor type 1 (keyset) and lock type 3
                ' (optimistic).
                rs.CursorLocation = 3
                ' The query sent is "Select $Name as [Name],$_TotalVouchers as [Total Vouchers]
                ' from  VoucherType where $_TotalVouchers > 0 ".
                rs.Open("Select " & cName & " from  " & tbl & " where " & comp & " ", conn, 1, 3)
                Try
                    HttpReplace()
                Catch
                End Try
            Catch ex As Exception
                conn.Close()
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try


            Try
                HttpReplace()
            Catch
            End Try
            ' TempSheet keeps a reference to the new sheet, which becomes active, so it can still
            ' be deleted if an error occurs later.
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming fails if a sheet with this name already exists; the error is ignored
                ' and the sheet keeps its default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "VoucherType"
            Catch ex As Exception
            End Try

            ' Both the QueryTable and its destination use the active sheet, which is the one just
            ' added, starting at A1.
            SQLQuery = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New System.Data.DataSet
            ' Refresh must run before the connection is closed, because it reads the rows from rs.
            SQLQuery.Refresh()
            conn.Close()
            conn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                ' Removes any "$" from the header cells, from A1 rightward to the last contiguous
                ' filled cell.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                cName = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Total Vouchers"


                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' The names are taken from A2 down to the last non-blank cell before the first gap
                ' in column A; with A3 empty, A2 alone is taken.
                If CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Value) <> "" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                End If
                Globals.ThisAddIn.Application.Selection.Copy()
                ' The copied cells arrive as text with one line per cell. For cells "Sales" and
                ' "Purchase", Trim turns "Sales\r\nPurchase\r\n" into "Sales\r\nPurchase", so the
                ' split yields two items and no empty one.
                Dim n As String = Windows.Forms.Clipboard.GetText()
                Dim ArrLedgr As String()
                Try
                    n = n.Replace("""", "").Trim
                Catch ex As Exception

                End Try

                ArrLedgr = n.Split(New String() {Environment.NewLine},
                   StringSplitOptions.None)

                ' When no names were copied, n is empty and nothing is added. Existing items are
                ' not cleared first.
                If Rb_Ext_Select.Checked = True AndAlso n <> "" Then
                    For Each s As String In ArrLedgr
                        Chk_Ext_VchType.Items.Add(s)
                    Next
                End If


                TempSheet.Select()

                ' With alerts off, the temporary sheet is deleted without a confirmation prompt.
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Try
                    TempSheet.Delete()
                Catch
                End Try
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            EndProgressBar()
        Catch ex As Exception
            ' State 0 means the connection is closed, so Close is called only on an open
            ' connection.
            If conn IsNot Nothing AndAlso conn.State <> 0 Then conn.Close()
            EndProgressBar()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
