' Fills the voucher-type checklist by loading a query result into a temporary worksheet and
' reading it back through the clipboard. LoadAllLedger opens an ADO connection whose DSN depends
' on process bitness and queries voucher types with at least one voucher. It loads the recordset
' into a QueryTable on a new sheet, rewrites the headers, copies the name column and adds each
' line to Chk_Ext_VchType when Rb_Ext_Select is checked. It then deletes the sheet, and restores
' screen updating and alerts before returning.
Imports System.Runtime.InteropServices

Imports iTextSharp
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.XlBarShape
Imports Microsoft.VisualBasic.ApplicationServices

Partial Public Class Frm_InFlowOutFlow_Statement
    Inherits System.Windows.Forms.Form

#Region "1. Load Controls"

    Private Sub LoadAllLedger()

        ' Alerts stay off so deleting the temporary sheet later raises no confirmation prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Declared outside the Try so the outer handler can close a connection that a later
        ' failure leaves open.
        Dim Connection2 As Object = Nothing

        Try

            Dim strSql As String = Nothing
            Dim strFrmTablename As String = Nothing
            Dim strFrmWhere As String = Nothing

            ' Field names carry a "$" prefix in this query syntax, and the aliases give the
            ' columns readable headers.
            strSql = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
            strFrmWhere = "$_TotalVouchers > 0"
            strFrmTablename = "VoucherType"

            Dim QT As QueryTable
            Dim _Connection2 As Object = Nothing

            'Open the Connection to Tally ODBC Server.
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching
                ' the host's bitness is chosen.
                If IntPtr.Size = 4 Then
                    Connection2 = CreateObject("ADODB.Connection")
                    Connection2.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    Connection2 = CreateObject("ADODB.Connection")
                    Connection2.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            Dim intConnection2 As Integer = 1
            Try
                _Connection2 = CreateObject("ADODB.Recordset")
                ' In ADO, 3 requests a client-side cursor, and the Open arguments 1 and 3 select a
                ' keyset cursor with optimistic locking.
                _Connection2.CursorLocation = 3
                _Connection2.Open("Select " & strSql & " from  " & strFrmTablename & " where " & strFrmWhere & " ", Connection2, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' This early exit bypasses the outer handler, so the connection opened above is
                ' closed here.
                Connection2.Close()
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

            ' Sheets.Add makes the new sheet active, which is why the following lines work through
            ' ActiveSheet.
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' Renaming fails when a sheet with this name already exists, and the import then
                ' continues under the default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = strFrmTablename
            Catch ex As Exception
            End Try

            QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=_Connection2, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet

            ' Refresh writes the header row and the data rows from A1, after which the connection
            ' is no longer needed.
            QT.Refresh()

            Connection2.Close()
            Connection2 = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select

                ' Removes any "$" left in the header row by the query's field names.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                strSql = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Total Vouchers"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select

                ' The selection runs down from A2 to the last contiguous name, so the names must
                ' have no blank cell between them; with A3 empty, A2 alone is taken.
                If CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Value) <> "" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                End If

                Globals.ThisAddIn.Application.Selection.Copy()

                ' The copied cells arrive as text with one cell per line, so splitting on line
                ' breaks gives one voucher type per element.
                Dim list As String = Clipboard.GetText()

                Try
                    ' Trim also drops the trailing line break of the copied text, which would
                    ' otherwise add an empty last item.
                    list = list.Replace("""", "").Trim
                Catch exx As Exception
                End Try

                Dim arrayFromList As String() = list.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                If Rb_Ext_Select.Checked = True AndAlso list <> "" Then
                    For Each item As String In arrayFromList
                        Chk_Ext_VchType.Items.Add(item)
                    Next
                End If

                ' Selecting TempSheet first makes it the only selected sheet, so only that sheet
                ' is deleted.
                TempSheet.Select()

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
            ' State 0 is ADO's closed state, so only a connection that is still open gets closed.
            If Connection2 IsNot Nothing AndAlso Connection2.State <> 0 Then Connection2.Close()
            EndProgressBar()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

#End Region

End Class
