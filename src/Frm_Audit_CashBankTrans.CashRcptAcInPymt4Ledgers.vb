' Reads ledgers whose primary group is cash-in-hand from an ODBC data source and writes them to a
' new, formatted Excel worksheet. The connection is opened with a DSN chosen by process bitness.
' An ADO recordset is bound to a QueryTable at A1 and refreshed. The header row is then cleaned,
' and the Parent and Primary Group columns are dropped unless their checkboxes are ticked. If no
' data row came back, the sheet shows a single "No Records Found" cell. The connection and
' recordset are declared before the outer Try so that every failure path can close them.
Imports System.IO.Compression
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Security.Policy
Imports Newtonsoft.Json
Imports System.Reflection.Emit
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

#Region "----------Ledgers With Cash in hand & Bank Accounts ----------"



    ''' <summary>
    ''' Needs an active workbook. Sets CurrentSheetName to the sheet it creates, which may carry a
    ''' numeric suffix.
    ''' </summary>
    Private Sub CashRcptAcInPymt4Ledgers()
        ' This will pull ledgers list whose primary group is "Cash-In-hand" or "CashInHand".
        Dim connection As Object = Nothing
        ' Declared outside the Try so the final Catch can test its State and close it.
        Dim recordset As Object = Nothing
        Try
            Dim sqlquery As String
            Dim My_qt As Excel.QueryTable

            '---------Connection to Tally

            Try
                ' The DSN must match the process bitness, so 4-byte pointers pick the 32-bit DSN
                ' and 8-byte pointers pick the 64-bit one.
                If IntPtr.Size = 4 Then
                    connection = CreateObject("ADODB.Connection")
                    connection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    connection = CreateObject("ADODB.Connection")
                    connection.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception
                ' Any failure to open is reported as the source not being open. ScreenUpdating is
                ' set back to True before leaving.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Errors from HttpReplace are swallowed so they cannot stop the import.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            Dim i As Integer
            i = 1
            '**************Fetching Cash in Hand A/c********************
            Try
                recordset = CreateObject("ADODB.Recordset")
                ' 3 is the ADO client-side cursor. In the Open call, 1 and 3 are keyset cursor and
                ' optimistic locking.
                recordset.CursorLocation = 3
                ' Matches both spellings of the primary group. The bracketed aliases become the
                ' QueryTable's column headers.
                sqlquery = "Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Cash-In-hand' Or $_PrimaryGroup = 'CashInHand'"
                recordset.Open(sqlquery, connection, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                ' The connection is already open when the query fails, so it is closed here before
                ' exiting.
                If connection IsNot Nothing Then connection.Close()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ' The new sheet becomes the active sheet, and every later ActiveSheet reference
            ' depends on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_CashRcptAcsInPymt"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Reached when the name is taken. Appending the current millisecond (0 to 999)
                ' gives names such as LL_CashRcptAcsInPymt_417. A second clash here falls to the
                ' outer Catch.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_CashRcptAcsInPymt_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try


            '***********Pasting record set of cash in hand in new excel workbook*************
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            ' Only binds the recordset to A1. Rows are copied when Refresh runs, so the recordset
            ' and connection must stay open until after it.
            My_qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=recordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            '*******************************************************************
            GlobalVariable1.cDs = New DataSet
            My_qt.Refresh()
            recordset.Close()
            connection.Close()
            connection = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                ' Strips "$" from the contiguous header cells starting at A1. The four headers are
                ' then written explicitly.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' With row 2 selected, freezing panes keeps the header row visible while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try
                    ' Column D holds Closing Balance only while no columns have been deleted, so
                    ' this formatting must run before the checkbox deletions below.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()

                Catch ex As Exception

                End Try


                Try
                    ' Errors from these helpers are ignored, leaving the sheet as already
                    ' formatted.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try


                Dim myRow As Integer
                myRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' C is deleted before B on purpose. Deleting B first would shift Closing
                    ' Balance into C, and "C:C" would then remove it. For example, with both boxes
                    ' unchecked, the sheet ends as Name in A and Closing Balance in B.
                    If Chk_PrimaryGroup.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    End If
                    If Chk_Parent.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try
                '=================== DATA NOT AVAILABLE ==================
                Try
                    ' An empty row 2 across A to E means the query returned no ledgers. Empty
                    ' cells compare equal to Nothing here.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' This range is the whole worksheet grid, so all contents, including
                        ' headers, are cleared before the message is written.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                ' On success, alerts are left off.
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                ' Only a failure inside the formatting block turns alerts back on.
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            ' State 0 means closed, so only handles that are still open are closed before the
            ' error message is shown.
            If recordset IsNot Nothing AndAlso recordset.State <> 0 Then recordset.Close()
            If connection IsNot Nothing AndAlso connection.State <> 0 Then connection.Close()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

#End Region


End Class
