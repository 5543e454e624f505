' Imports the Cost Category records from Tally into a new Excel worksheet when a command bar
' button is clicked. Once the user confirms, it opens an ADODB connection to a Tally ODBC DSN
' chosen by process bitness and reads a fixed list of fields into a recordset. Unless a rerun is
' flagged, it fills the GlobalVariable1 activity log fields and adds a log entry. It then loads
' the recordset into a new sheet through a QueryTable and relabels and formats that sheet. Screen
' updating and alerts are off during the work, and the progress bar started before connecting is
' ended on each path that follows.
Imports System.Data
Imports System.Data.DataTable
Imports System.Data.DataSet
Imports System.Data.OleDb
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Core
Imports System.Net ' For Transedition in Excel Notification
Imports System.Net.NetworkInformation 'To  CheckInternet Function
Imports Newtonsoft.Json ' JSON
Imports System.Text ' To intrect
Imports System.Net.Mail
Imports System.Net.Http 'For handling Web requests
Imports System.Web 'For serialize Web requests 
Imports Microsoft.Office.Tools
Imports IWshRuntimeLibrary
Imports System.ComponentModel

Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Drawing
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports WINCER_Tab.CustomTabControl
Imports System.Data.SqlClient

Imports XlBorderWeight = Microsoft.Office.Interop.Excel.XlBorderWeight
Imports XlVAlign = Microsoft.Office.Interop.Excel.XlVAlign
Imports XlHAlign = Microsoft.Office.Interop.Excel.XlHAlign
Imports System.Deployment.Application
Imports IWshRuntimeLibrary.IWshShortcut
Imports Microsoft.Win32
Imports Mixpanel
Imports Microsoft.Office.Interop


Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase


    '0601
    Private Sub Cost_Centre_Categort_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Cost_Centre_Categort.Click
        ' This outermost handler swallows every error, so a failure in the prompt or in the final
        ' restore ends silently.
        Try
            Dim FieldNames As String = Nothing
            Dim ResponseResult = MessageBox.Show("Do you want to import ""Cost Category details"" from Tally? ", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            ' Declining returns at once and sets alerts and screen updating back on, although
            ' nothing has changed them yet.
            If Not ResponseResult = DialogResult.Yes Then 'If Click No
                Application.DisplayAlerts = True
                Application.ScreenUpdating = True
                Exit Sub
            End If

            ' These stay off until the end of the method, and each early exit below switches them
            ' back on first.
            Application.ScreenUpdating = False
            Application.DisplayAlerts = False
            ' The connection and recordset are late-bound Objects created from ADODB ProgIDs. The
            ' connection is closed and cleared after the refresh, and the error handlers close it
            ' only when it is not Nothing.
            Dim ConnectionCCat As Object = Nothing, CMDCCat As Object = Nothing

            Try


                '2185
                Dim CostCenterFields As String = Nothing
                Dim CostCenterTable As String = Nothing

                ' The leading $ characters are later stripped from the header cells, and the cells
                ' are then overwritten by position, so any field added or reordered here needs a
                ' matching change to the heading labels.
                CostCenterFields = "$Name,$AffectsStock,$AllocateRevenue,$AllocateNonRevenue,$Alterid,$_OpeningBalance,$_ClosingBalance,$_CreditTotals,$_DebitTotals "
                CostCenterTable = "CostCategory"

                GlobalVariable1.STartProgressBar()

                Dim QtbCostCenter As Microsoft.Office.Interop.Excel.QueryTable
                Dim RecCount As Integer

                Try

                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the matching
                    ' DSN is used because ODBC drivers load only into a process of the same
                    ' bitness.
                    If IntPtr.Size = 4 Then
                        ConnectionCCat = CreateObject("ADODB.Connection")
                        ConnectionCCat.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        ConnectionCCat = CreateObject("ADODB.Connection")
                        ConnectionCCat.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Any failure to open the connection is shown to the user as Tally not being
                    ' open.
                    GlobalVariable1.HttpReplace()

                    GlobalVariable1.EndProgressBar()

                    Application.ScreenUpdating = True
                    Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                RecCount = 1
                Try
                    CMDCCat = CreateObject("ADODB.Recordset")
                    ' CursorLocation 3 is adUseClient, and the Open arguments 1 and 3 are
                    ' adOpenKeyset and adLockOptimistic.
                    CMDCCat.CursorLocation = 3


                    ' The query text is put together only from the two fixed strings above.
                    CMDCCat.Open("Select " & CostCenterFields & " from  " & CostCenterTable & " ", ConnectionCCat, 1, 3)

                    Try
                        ' Here HttpReplace also runs after a successful open, and any error from
                        ' it is ignored.
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    GlobalVariable1.HttpReplace()

                    GlobalVariable1.EndProgressBar()

                    Application.ScreenUpdating = True
                    Application.DisplayAlerts = True
                    If ConnectionCCat IsNot Nothing Then ConnectionCCat.Close()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    GlobalVariable1.HttpReplace()

                Catch ex As Exception

                End Try

                'Activity log Start
                GlobalVariable1.GFName = "CostCentre_Category"

                Try
                    ' When the rerun status is "Yes", no activity log fields are set and no entry
                    ' is added for this run.
                    If GlobalVariable1.TCAAT_Rerun_Status = "Yes" Then

                    Else
                        'Activity log Start

                        Try
                            GlobalVariable1.GetCompanyName()
                        Catch ex As Exception

                        End Try

                        GlobalVariable1.ALgReActualFuncName = "CostCentre_Category"
                        ' The log copies the current report fields before the entry is written.
                        GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld
                        GlobalVariable1.ALgReSecFld = GlobalVariable1.gReSecFld

                        Try
                            ' Each workbook and sheet lookup has its own Try, so a missing active
                            ' workbook or sheet leaves only that log field unchanged and the entry
                            ' is still added.
                            GlobalVariable1.ActivityLogWrkBkName = Application.ActiveWorkbook.Name
                        Catch ex As Exception

                        End Try

                        Try
                            GlobalVariable1.ActivityLogWrkShtName = Application.ActiveSheet.Name
                        Catch ex As Exception

                        End Try

                        Try
                            GlobalVariable1.ActivityLogFilePath = Application.ActiveWorkbook.FullName
                        Catch ex As Exception

                        End Try

                        GlobalVariable1.TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception

                End Try

                'Activity log End
                Application.ActiveWorkbook.Sheets.Add()
                'Address Renaming
                Try
                    ' Renaming the active sheet works only because Sheets.Add has just made the
                    ' new sheet active.
                    Application.ActiveSheet.Name = "CostCategory"
                Catch ex As Exception
                    ' Renaming fails when a sheet named "CostCategory" already exists. The
                    ' millisecond suffix gives a name such as "CostCategory_347". A second clash
                    ' throws, and the outer handler ends the progress bar and reports the failure.
                    Application.ActiveSheet.Name = "CostCategory" & "_" & Now.Millisecond
                End Try


                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try


                ' The QueryTable is placed at A1 on the new sheet with the open recordset as its
                ' source. Refresh writes the field names to row 1 and one row per record below
                ' them.
                QtbCostCenter = Application.Worksheets(Application.ActiveSheet.index).QueryTables.Add(Connection:=CMDCCat, Destination:=Application.Worksheets(Application.ActiveSheet.index).Range("A1"))

                GlobalVariable1.cDs = New DataSet
                QtbCostCenter.Refresh()


                ' The connection is closed only after the refresh has copied the rows. Clearing it
                ' stops the outer handler from closing it a second time.
                ConnectionCCat.Close()

                ConnectionCCat = Nothing

                '===========T-CAAT New Code================
                Try
                    Application.DisplayAlerts = False '0710

                    Application.Cells(1, 1).select()
                    ' Starting at A1, the selection runs right to the last filled cell, which
                    ' covers the whole header row, so the $ removal that follows touches only the
                    ' header names.
                    Application.ActiveSheet.Range(Application.Selection, Application.Selection.End(XlDirection.xlToRight)).Select()


                    '====
                    Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                                                SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                    ' These labels map one to one onto the nine fields in query order.
                    Application.Cells(1, 1).value = "Name"
                    Application.Cells(1, 2).value = "Affects Stock"
                    Application.Cells(1, 3).value = "Allocated to Revenue"
                    Application.Cells(1, 4).value = "Allocated to NonRevenue"
                    Application.Cells(1, 5).value = "Altered By"
                    Application.Cells(1, 6).value = "Opening Balance"
                    Application.Cells(1, 7).value = "Closing Balance"
                    Application.Cells(1, 8).value = "Credit Totals"
                    Application.Cells(1, 9).value = "Debit Totals"

                    'Changing Yes / No 
                    '===1/0
                    Application.ActiveSheet.Range("B2:D2").Select()
                    ' The selection spans columns B to D from row 2 down to the last filled row.
                    ' With whole-cell matching, 1 and -1 become Yes and 0 becomes No, while a
                    ' value such as 10 is left as it is.
                    Application.ActiveSheet.Range(Application.Selection, Application.Selection.End(XlDirection.xlDown)).Select()
                    Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=XlLookAt.xlWhole, _
                                            SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=XlLookAt.xlWhole, _
                                                 SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=XlLookAt.xlWhole, _
                                            SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    '2290======

                    Application.Cells(1, 1).select()
                    Application.ActiveSheet.Tab.ColorIndex = 33
                    Application.ActiveSheet.columns.autofit()

                    Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

                    Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Application.ActiveSheet.Rows(2).Select()
                    ' With row 2 selected, FreezePanes fixes the header row so it stays visible
                    ' while scrolling.
                    Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    Application.ActiveSheet.cells(1, 1).select()

                    ' These settings override the earlier left and top alignment for row 1 only,
                    ' so the headers are centred and bold over left-aligned data.
                    Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Application.ActiveSheet.columns.autofit()

                    Try
                        Application.ActiveSheet.Range("E2:J2").Select()
                        Application.Selection.entirecolumn.select()
                        ' Selecting the entire columns from E to J right-aligns them, which
                        ' overrides the left alignment set on the used range.
                        Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                        Application.ActiveSheet.cells(1, 1).select()

                    Catch ex As Exception

                    End Try

                    Try
                        Application.ActiveSheet.Columns("F:I").EntireColumn.Select()
                        Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try

                    '=================

                    Try
                        Application.Range("A1").Select()
                        ' AutoFilter on the block around A1 adds filter buttons to the header row.
                        Application.Selection.AutoFilter()
                    Catch ex As Exception

                    End Try
                    Try
                        GlobalVariable1.HormoniseColName()

                    Catch ex As Exception

                    End Try

                    Application.ActiveSheet.cells(1, 1).select()

                    Application.DisplayAlerts = True

                Catch ex As Exception
                    ' After a formatting error the sheet keeps whatever was applied so far, and
                    ' the progress bar is ended again just after this block.
                    GlobalVariable1.EndProgressBar()

                    Application.DisplayAlerts = True
                End Try
                GlobalVariable1.EndProgressBar()

            Catch ex As Exception
                ' Errors from adding the sheet, renaming it or refreshing the query land here. The
                ' connection is closed only if it was not already released after the refresh.
                GlobalVariable1.EndProgressBar()
                If ConnectionCCat IsNot Nothing Then ConnectionCCat.Close()
                MessageBox.Show("Cost Category details could not be imported from Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End Try
            '0701

            Application.ScreenUpdating = True
            ' This runs after both success and a handled failure, so Excel is never left with
            ' alerts or screen updating off once the import has begun.
            Application.DisplayAlerts = True
        Catch ex As Exception


        End Try

    End Sub

End Class
