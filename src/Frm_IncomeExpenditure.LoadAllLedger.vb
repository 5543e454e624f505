' Loads the names of Tally voucher types that have at least one voucher into the form's
' voucher-type checklist. It opens an ADO connection to Tally's ODBC DSN and queries into a
' recordset. The rows go into a temporary worksheet through an Excel QueryTable, and column A is
' read back through the clipboard. The names are added to Chk_Ext_VchType only when Rb_Ext_Select
' is checked. The temporary sheet is then deleted, and Excel's screen updating and alerts,
' switched off at the start, are restored before each exit.
Imports System.Data.OleDb
Imports System.Windows.Forms.DataVisualization.Charting
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_IncomeExpenditure
    Inherits System.Windows.Forms.Form

    Private Sub LoadAllLedger()

        ' With alerts off, deleting the temporary sheet later runs without a confirmation prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Dim Name, Condi, Table As String
            Name = Nothing

            Condi = Nothing
            Table = Nothing

            Name = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
            ' Tally prefixes its field names with "$", and this condition skips voucher types
            ' whose voucher count is zero.
            Condi = "$_TotalVouchers > 0"


            Table = "VoucherType"

            Dim qt As Excel.QueryTable
            Dim cn As Object
            cn = Nothing
            Dim rs As Object
            rs = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the bitness of the ODBC driver the process can load.
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A connection failure is always reported as Tally not being open, and the method
                ' exits after restoring Excel's settings.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim Sync As Integer
            Sync = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' The arguments 1 and 3 open the recordset with a keyset cursor and optimistic
                ' locking.
                rs.CursorLocation = 3 '3: UseClient;

                rs.Open("Select " & Name & " from  " & Table & " where " & Condi & " ", cn, 1, 3)
            Catch ex As Exception
                EndProgressBar()
                cn.Close()
                cn = Nothing
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                ' Any error from HttpReplace is ignored, so the load carries on regardless.
                HttpReplace()
            Catch ex As Exception

            End Try
            ' The reference is kept so this sheet can be deleted at the end, even if the rename
            ' below fails because the name is already taken.
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = Table
            Catch ex As Exception
            End Try

            Try
                ' The QueryTable uses the recordset as its source at A1, and Refresh writes the
                ' header row and data rows. The Finally block closes the connection whether or not
                ' the refresh succeeds.
                qt = (Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(rs, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1")))
                cDs = New DataSet()
                qt.Refresh()
            Finally
                cn.Close()
                cn = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False


                ' The header cells are selected up to the last contiguous column and stripped of
                ' "$". A1 and B1 are then set explicitly.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Name = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Total Vouchers"


                ' Only column A is copied, from A2 down to the last filled cell, so the clipboard
                ' holds the voucher type names without the header or counts, one per line; with A3
                ' empty, A2 alone is taken.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                If CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Value) <> "" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                End If
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim vch As String = Windows.Forms.Clipboard.GetText
                Try
                    ' Trimming drops the trailing line break of the copied range. For example,
                    ' "Sales\r\nPurchase\r\n" splits into "Sales" and "Purchase" with no empty
                    ' item.
                    vch = vch.Replace("""", "").Trim
                Catch ex As Exception

                End Try

                Dim sp() As String
                sp = vch.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                ' The empty check matters because splitting "" gives one empty string, which would
                ' otherwise be added as a blank item.
                If Rb_Ext_Select.Checked = True AndAlso vch <> "" Then
                    For Each Str As String In sp
                        Chk_Ext_VchType.Items.Add(Str)
                    Next

                End If
                TempSheet.Select()
                ' The sheet is removed through SelectedSheets, so TempSheet must be the selected
                ' sheet at this point.
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()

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
        End Try
        ' This also restores the settings when the outer Catch handled an error.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
