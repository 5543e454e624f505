' Two command-bar click handlers for the add-in. The cash flow handler asks for confirmation, then
' opens an ADO connection to the Tally ODBC source and reads ledgers with non-zero cash inflow or
' outflow into a recordset. Unless a rerun is flagged, it logs the run through GlobalVariable1,
' loads the recordset into a new worksheet through a QueryTable, closes the connection and formats
' the sheet. The progress bar, activity-log fields and flags it uses all live in GlobalVariable1.
' Both handlers end by turning Excel's ScreenUpdating and DisplayAlerts back on.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Tools.Excel
Imports System.Windows.Forms
Imports System.Management
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Xml.XPath
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports WINCER_GRD
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports Microsoft.Office.Interop.Word
Imports System.Data.OleDb
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Newtonsoft.Json
Imports System.Net.Http

Imports Mixpanel
Imports System.Security
Imports System.Security.Permissions
Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' The connection must be open before the recordset, and the recordset must be open before the
    ''' QueryTable is bound and refreshed. A failure before the sheet is created shows a "Tally is
    ''' not opened" message and exits. A failure after that is reported through the outermost
    ''' handler.
    ''' </summary>
    Private Sub Reports_Final_Acs_CashFlow_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_Final_Acs_CashFlow.Click

        ' These are turned off before the prompt, and every exit path below, including the No
        ' answer, turns them back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Globals.ThisAddIn.Application.DisplayAlerts = False


        ' MessageBox.Show returns a DialogResult; DialogResult.Yes and vbYes share the value 6, so
        ' the comparison below holds for Yes.
        Dim ans As Integer = MessageBox.Show("Do you want to import ""Cash Flow Statement"" from Tally? ", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        If ans = vbYes Then
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Try
                Dim cfields As String = Nothing
                Dim CCons As String = Nothing

                Dim GFmtTb As String = Nothing

                ' Joined at the Open call below, this gives "Select $Name, $Parent, $_CashInFlow,
                ' $_CashOutFlow from  Ledger where $_CashInFlow <> 0 Or $_CashOutFlow <> 0", so
                ' ledgers where both flows are zero are left out.
                cfields = "$Name, $Parent, $_CashInFlow, $_CashOutFlow"
                CCons = "$_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                GFmtTb = "Ledger"


                ' Every path after this point, success or failure, calls EndProgressBar.
                GlobalVariable1.STartProgressBar()

                Dim my_QryTable As QueryTable

                Dim RSet1 As Object = Nothing
                Dim ConObj As Object = Nothing

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one; ODBC DSNs are
                    ' registered per bitness, so each process opens the DSN of its own width.
                    If IntPtr.Size = 4 Then
                        ConObj = CreateObject("ADODB.Connection")
                        ConObj.Open("DSN=TallyODBC_9000;")

                    ElseIf IntPtr.Size = 8 Then
                        ConObj = CreateObject("ADODB.Connection")
                        ConObj.Open("DSN=TallyODBC64_9000;")

                    End If

                Catch ex As Exception

                    ' If the connection cannot open, the settings are restored here before
                    ' exiting, because Exit Sub skips the restore at the end of the method.
                    GlobalVariable1.HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim i As Integer = 1



                Try
                    RSet1 = CreateObject("ADODB.Recordset")
                    ' 3 is adUseClient, a client-side cursor; in the Open call, 1 and 3 are
                    ' adOpenKeyset and adLockOptimistic.
                    RSet1.CursorLocation = 3

                    RSet1.Open("Select " & cfields & " from  " & GFmtTb & " where " & CCons & " ", ConObj, 1, 3)

                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                    GlobalVariable1.HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    ' ConObj is Nothing if CreateObject itself failed, so Close is only called on
                    ' a created connection.
                    If ConObj IsNot Nothing Then ConObj.Close()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
                ' This is set before logging so that ALgReActualFuncName below records
                ' "CashFlowStatement".
                GlobalVariable1.GFName = "CashFlowStatement"

                Try
                    ' On a rerun, the jump skips the activity-log block but still reaches the
                    ' sheet creation after it.
                    If GlobalVariable1.TCAAT_Rerun_Status = "Yes" Then
                        GoTo AddtoTable1
                    End If
                    Try
                        GlobalVariable1.GetCompanyName()
                    Catch ex As Exception

                    End Try
                    GlobalVariable1.ALgReActualFuncName = GlobalVariable1.GFName
                    GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld
                    GlobalVariable1.ALgReSecFld = GlobalVariable1.gReSecFld


                    ' Each read has its own Try. If no workbook is active, the assignment does not
                    ' happen and the field keeps its earlier value, while logging still goes
                    ' ahead.
                    Try
                        GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception

                    End Try

                    Try
                        GlobalVariable1.ActivityLogWrkShtName = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
                    Catch ex As Exception

                    End Try
                    Try
                        GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception

                    End Try
                    GlobalVariable1.TCAAT_AddTo_Table(1)

AddtoTable1:
                Catch ex As Exception

                End Try

                Try
                ' Sheets.Add activates the new sheet, so every ActiveSheet reference that follows
                ' means the import sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "CashFlowStatement"
                Catch ex As Exception
                    ' A duplicate sheet name throws, so the name gets a millisecond suffix, for
                    ' example "CashFlowStatement_347". A failure here closes the connection and
                    ' falls to the outermost handler, which skips the import and reports it.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "CashFlowStatement" & "_" & Now.Millisecond
                End Try
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try
                ' The new sheet is found again by its index, and the QueryTable writes the
                ' recordset with A1 as its top-left cell.
                With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index)
                    my_QryTable = .QueryTables.Add(Connection:=RSet1, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                End With


                GlobalVariable1.cDs = New DataSet()

                ' Refresh writes the recordset rows into the sheet.
                my_QryTable.Refresh()
                Catch ex As Exception
                    ConObj.Close()
                    Throw
                End Try

                ' The connection is no longer needed once Refresh has copied the rows, so it is
                ' released before the formatting starts.
                ConObj.Close()
                ConObj = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.Cells(1, 1).select()

                    ' This selects the header row from A1 to the last filled cell to its right,
                    ' and the "$" prefix that Tally field names carry is removed from it.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                                         SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                        ReplaceFormat:=False)

                    ' The first four headers are set to fixed labels in the same order as cfields.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "CashInFlow"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "CashOutFlow"


                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before FreezePanes freezes the header row above it.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Try
                        ' Selecting C2:D2 and then its entire columns right-aligns the two amount
                        ' columns.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                        Try
                            ' This extends the selection from column C rightward and strips every
                            ' "-" from it, so an outflow of -1500 reads 1500. A failure here only
                            ' skips this step.
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                            Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=XlLookAt.xlPart, _
                                                SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                               ReplaceFormat:=False)

                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Catch ex As Exception

                        End Try


                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").EntireColumn.Select
                            ' Comma style gives the amount columns thousands separators and two
                            ' decimals.
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"

                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' AutoFilter switches the filter on, because the new sheet has none
                            ' yet.
                            Globals.ThisAddIn.Application.Selection.AutoFilter
                        Catch ex As Exception

                        End Try
                        Try
                            GlobalVariable1.HormoniseColName()

                            GlobalVariable1.HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = True


                Catch ex As Exception
                    ' If any formatting step above fails unhandled, the imported data stays on the
                    ' sheet; only the progress bar and alerts are reset here.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                End Try

                ' This is reached after the handler above as well, so EndProgressBar can run
                ' twice.
                GlobalVariable1.EndProgressBar()

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                ' This shows, among others, the error rethrown when the QueryTable setup or
                ' refresh fails.
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            ' Runs after both success and a failure, so Excel does not stay with screen
            ' updating off.
            Globals.ThisAddIn.Application.ScreenUpdating = True

            Globals.ThisAddIn.Application.DisplayAlerts = True
        Else
            ' The No answer only restores the settings that were turned off before the prompt.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

        End If

    End Sub


    ''' <summary>
    ''' GlobalVariable1.TallyCrush runs first. Only when CrushTally is not "Yes" does the sales
    ''' register form open, modally. Any exception is swallowed, and Excel's display settings are
    ''' restored either way.
    ''' </summary>
    Private Sub Reports_Sales_Reg_Registers_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_Sales_Reg_Registers.Click
        Try


            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then

            Else
                Dim Frm As New Frm_SalesReg_Basic
                Frm.ShowDialog()
            End If

        Catch ex As Exception

        End Try
        ' These are reset even when the form was not shown or an exception was swallowed.
        Globals.ThisAddIn.Application.ScreenUpdating = True

        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub


End Class
