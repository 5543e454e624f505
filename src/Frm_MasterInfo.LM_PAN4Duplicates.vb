' Pulls ledger names and their PAN fields from Tally through an ADODB connection to a Tally ODBC
' DSN, places them on a new worksheet through an Excel QueryTable, then sets headers and layout.
' The connection and recordset are opened first and feed the QueryTable. They are closed in a
' Finally block once the refresh has run or failed. Between extraction and sheet creation, unless
' the rerun flag is "Yes", workbook, sheet and path details go into shared fields and
' TCAAT_AddTo_Table(1) is called. Screen updating and alerts are switched off at the start, and
' failures in most later steps are swallowed so the routine carries on.
Imports PRISAREX_PF.processThread
Imports Office = Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Management
Imports System.Security.Authentication
Imports System.Net.Http
Imports System.Net.NetworkInformation
Imports System.Drawing
Imports Microsoft.Win32.TaskScheduler
Imports Microsoft.Win32

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Public Sub LM_PAN4Duplicates()
        ' Only the two connection-failure exits below set ScreenUpdating back to True.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Try
                Dim OrgQryCriteria As String = Nothing
                Dim OrgPivQryCriteria As String = Nothing
                Dim OrgTabName As String = Nothing
                ' The Tally fields are aliased to the same names that are written into row 1
                ' later, so the two lists must be changed together.
                OrgQryCriteria = "$Name As [LedgerName],$IncomeTaxNumber As [PANNumber], $PANStatus As [PANStatus], $NameonPan As [NameonPAN], $PANApplicableFrom As [PANApplicableFrom]"
                OrgTabName = "Ledger"
                PRISAREX_PF.processThread.Show("Extracting Ledger Masters - PAN details...Please Wait")
                Dim gBQryTable As Excel.QueryTable
                Dim GBTallyConn As Object = Nothing
                Dim GBTallyRst As Object = Nothing
                Dim colNum As Integer
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, which picks the
                    ' matching DSN; any other size leaves GBTallyConn as Nothing.
                    If IntPtr.Size = 4 Then
                        GBTallyConn = CreateObject("ADODB.Connection")
                        GBTallyConn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        GBTallyConn = CreateObject("ADODB.Connection")
                        GBTallyConn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Any failure to open the connection is reported as Tally not being open,
                    ' after the progress window is closed, and the routine ends.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                colNum = 1
                Try
                    GBTallyRst = CreateObject("ADODB.Recordset")
                    ' A client-side cursor, opened with cursor type 1 (keyset) and lock type 3
                    ' (optimistic), gives a recordset the QueryTable can read from.
                    GBTallyRst.CursorLocation = 3  ' = adUseClient
                    GBTallyRst.Open("Select " & OrgQryCriteria & " From " & OrgTabName & "", GBTallyConn, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' The connection is already open at this point, so it is closed before exiting
                    ' when the query itself fails.
                    GBTallyConn.Close()
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                ' Set before the rerun check, so the function name is stored whether or not the
                ' activity log is written.
                GFName = "LM - PAN"
                Try

                    ' Exit Try leaves only this logging block; extraction still continues below.
                    If TCAAT_Rerun_Status = "Yes" Then
                        Exit Try
                    End If

                    Try
                        GetCompanyName()
                    Catch ex As Exception

                    End Try

                    ALgReActualFuncName = "LM - PAN"
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld

                    Try
                        ' Each activity-log value is read in its own Try, so a missing workbook or
                        ' sheet does not stop the other values from being captured.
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

                    ' Runs only after the shared activity-log fields above have been filled.
                    TCAAT_AddTo_Table(1)

                Catch ex As Exception

                End Try

                Try
                ' Sheets.Add activates the new sheet, so every ActiveSheet reference below points
                ' at it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_LM_PAN_Org"
                Catch ex As Exception
                    ' The suffix is the current second, from 0 to 59, giving a name such as
                    ' "Mst_LM_PAN_Org_37", and counts on while that name is taken too.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("Mst_LM_PAN_Org_" & Now.Second)
                End Try
                ' The actual sheet name is kept in a shared field, since the fallback may have
                ' produced a suffixed name.
                ActShtName4PAN = Globals.ThisAddIn.Application.ActiveSheet.Name
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                ' The QueryTable reads from the open recordset, and Refresh copies its rows onto
                ' the sheet starting at A1.
                gBQryTable = Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=GBTallyRst, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))
                cDs = New DataSet
                gBQryTable.Refresh()
                Finally
                    ' Finally runs whether or not the refresh succeeds, so the recordset and
                    ' connection are released in both cases.
                    GBTallyRst.Close()
                    GBTallyConn.Close()
                    GBTallyConn = Nothing
                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    ' Removes any "$" from row 1, from A1 across to the last filled header cell,
                    ' before the fixed names are written over those cells.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).Value = "LedgerName"
                    Globals.ThisAddIn.Application.Cells(1, 2).Value = "PANNumber"
                    Globals.ThisAddIn.Application.Cells(1, 3).Value = "PANStatus"
                    Globals.ThisAddIn.Application.Cells(1, 4).Value = "NameonPAN"
                    Globals.ThisAddIn.Application.Cells(1, 5).Value = "PANApplicableFrom"
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes freezes only the header row.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Try
                        ' Expanding A2:E2 to whole columns left-aligns all five data columns below
                        ' the centred header.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:E2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' With A1 selected, AutoFilter applies to the contiguous table around
                            ' it.
                            Globals.ThisAddIn.Application.Selection.AutoFilter
                        Catch ex As Exception
                        End Try

                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception
                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception
                    End Try


                Catch ex As Exception
                    ' Any layout failure closes the progress window, restores alerts and leaves
                    ' the block, while ScreenUpdating is left off.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Try
                End Try
                ' Closes the progress window after the layout steps finish normally.
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
            End Try
        Catch ex As Exception
        End Try
    End Sub
End Class
