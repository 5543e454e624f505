' Imports Tally's cost-centre breakup over ODBC into a new, formatted worksheet when the ribbon
' item is clicked. The handler first checks the shared CrushTally flag, then saves an unsaved
' workbook and asks the user to confirm. It opens an ADO connection and recordset, and records an
' activity-log entry unless TCAAT_Rerun_Status is "Yes". It then fills a new sheet through a
' QueryTable and rewrites the headers and flag values. The connection and recordset must be open
' before the QueryTable is added, and the header and flag rewrites rely on the column order of the
' SELECT list.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Ribbon
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools
Imports PRISAREX_PF
Imports Newtonsoft

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

#Region "   Tally COST CENTRE   "



    ''' <summary>
    ''' Imports the cost-centre master from Tally into a new sheet. Errors raised by the import
    ''' steps past the connection step are shown to the user in a message.
    ''' </summary>
    Private Sub Mnu_tCAAT_Cost_CostBreakup_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles Mnu_TCAAT_BreakUp_CostCentre.Click

        ' TallyCrush runs before anything else, and its result is read from the shared CrushTally
        ' field. When that field is "Yes", the handler returns before it changes any Excel setting
        ' or contacts Tally.
        TallyCrush()
        If CrushTally = "Yes" Then
            Exit Sub
        End If

        ' Any error while saving an unsaved workbook is swallowed, so a failed SaveAs (for
        ' example, a folder that does not exist) does not stop the import.
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim path As String
            path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            ' A workbook that has never been saved has no "\" or "/" in its FullName. Only then is it
            ' saved as .xlsx under the per-user TemporaryFiles folder.
            If path.Contains("\") Or path.Contains("/") Then
            Else
                Dim strDate As String
                ' The suffix is the date and time down to the millisecond, e.g. Book1 on 5 Jan
                ' 2024 at 10:12:07.345 becomes "Book1_20240105_101207_345".
                strDate = Now.ToString("yyyyMMdd_HHmmss_fff")
                Dim WbName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & strDate
                Dim xlWb As Excel.Workbook
                xlWb = Globals.ThisAddIn.Application.ActiveWorkbook
                ' SaveAs renames the active workbook, so the activity-log capture further down
                ' reads the new name and path.
                xlWb.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & System.Environment.UserName & "\TemporaryFiles\" + WbName + ".xlsx", FileFormat:=Excel.XlFileFormat.xlOpenXMLWorkbook)
            End If

        Catch ex As Exception

        End Try

        Try

            Dim IMPORT_YN As DialogResult

            IMPORT_YN = MessageBox.Show("Do you want to import ""Cost Centre Breakup"" from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            ' On Yes, screen updating and alerts are turned off for the import. On No, both are
            ' restored and the handler returns, so no sheet is added and no analytics event is
            ' sent.
            If IMPORT_YN = System.Windows.Forms.DialogResult.Yes Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If


            Try
                Dim SqlCon$ = Nothing
                Dim sSql As String = Nothing

                ' The order of this column list fixes where each field lands. Name through Alterid
                ' fill columns A to J, so the four flags AffectsStock, ForPayroll, ForJobCosting
                ' and IsEmployeeGroup become columns F to I.
                SqlCon = "$Name,$Parent,$Category,$EmpDisplayName,$IdentityNumber,$AffectsStock,$ForPayroll,$ForJobCosting,$IsEmployeeGroup,$Alterid "
                sSql = "CostCentreBreakup"

                'STEP4:Exports the data from tally to excel table
                STartProgressBar()


                Dim qt As QueryTable
                Dim objConn As Object = Nothing
                Dim objRs As Object = Nothing
                Dim index As Integer

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each case
                    ' opens the DSN registered for that bitness.
                    If IntPtr.Size = 4 Then
                        objConn = CreateObject("ADODB.Connection")
                        objConn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        objConn = CreateObject("ADODB.Connection")
                        objConn.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception

                    ' Any failure to connect is reported as Tally not being open. The progress bar
                    ' is ended and both Excel settings are restored before returning.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                End Try


                index = 1

                Try

                    objRs = CreateObject("ADODB.Recordset")
                    ' Cursor location 3 requests a client-side cursor, and the open uses keyset
                    ' cursor type 1 and optimistic lock type 3. The query text becomes "Select
                    ' $Name,...,$Alterid  from  CostCentreBreakup ".
                    objRs.CursorLocation = 3
                    objRs.Open("Select " & SqlCon & " from  " & sSql & " ", objConn, 1, 3)

                    Try

                        HttpReplace()

                    Catch ex As Exception
                    End Try

                Catch ex As Exception

                    ' If the recordset cannot be opened, the same message is shown and the
                    ' already-open connection is closed before returning.
                    HttpReplace()

                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    objConn.Close()
                    Exit Sub

                End Try


                Try

                    HttpReplace()

                Catch ex As Exception
                End Try

                GFName = "CostCentre_Breakup"

                Try
                    ' On a rerun the logging block is skipped entirely. Otherwise each value is
                    ' captured in its own Try, so a failure leaves that shared field at its
                    ' previous value. The capture happens before the new sheet exists, so the
                    ' logged sheet name is the one active beforehand.
                    If TCAAT_Rerun_Status = "Yes" Then
                        'Rerun
                    Else
                        Try

                            GetCompanyName()

                        Catch ex As Exception

                        End Try
                        ALgReActualFuncName = "CostCentre_Breakup"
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
                        ALgReintFld = "Cost Centre"
                        TCAAT_AddTo_Table(1)
                    End If

                Catch ex As Exception

                End Try

                Try
                    ' Sheets.Add makes the new sheet active. Every later step addresses
                    ' ActiveSheet or Selection, so nothing may change activation between here and
                    ' the formatting.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                    Try
                        ' Renaming fails when a sheet with that name already exists. The fallback
                        ' appends the current millisecond (0–999), e.g.
                        ' "Mst_CostCentreBreakup_345". If that name also clashes, the error
                        ' reaches the outer handler's message box.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_CostCentreBreakup"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_CostCentreBreakup_" & Now.Millisecond
                    End Try
                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try

                    ' The QueryTable is bound to the open recordset and anchored at A1. Refresh
                    ' writes the field names as row 1 and the records below them.
                    qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))


                    cDs = New DataSet

                    qt.Refresh()
                    objConn.Close()
                    objConn = Nothing
                Finally
                    ' The Finally block closes whatever is still open, whether or not the refresh
                    ' succeeded. After a successful refresh objConn is already Nothing, so only
                    ' the recordset is closed here.
                    If objRs IsNot Nothing AndAlso objRs.State <> 0 Then objRs.Close()
                    If objConn IsNot Nothing AndAlso objConn.State <> 0 Then objConn.Close()
                End Try

                Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Dim ifind As Object
                    Dim JK As Object

                    ' The header row is selected from A1 to the last contiguous filled cell on its
                    ' right, and "$" is stripped from it. The fixed names written next then
                    ' overwrite the first ten headers by position.
                    JK = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    JK.Select

                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"

                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Cost Category"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Employee Name"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Identity Number"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Affects Stock"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Impacts Payroll"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Impacts JobCosting"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Is Employee Group"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Altered By"

                    Globals.ThisAddIn.Application.ActiveSheet.Range("F2:I2").Select
                    ' F2:I2 is extended down to the last contiguous filled cell, covering the four
                    ' flag columns. Because matching is whole-cell, "1" and "-1" become "Yes" and
                    ' "0" becomes "No". For example, "-1" is not also caught by the "1" rule, and
                    ' "10" stays unchanged.
                    ifind = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown))
                    ifind.Select

                    Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.Cells(1, 1).select

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' Row 2 is selected before FreezePanes, so the freeze falls above row 2 and
                    ' keeps the header visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Try
                        ' Column J holds the Alterid field and is right-aligned as a whole column.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select

                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()

                            ' AutoFilter applied from A1 covers the contiguous block of imported
                            ' data.
                            Globals.ThisAddIn.Application.Selection.AutoFilter

                        Catch ex As Exception

                        End Try

                        Try
                            ' Both harmonising helpers run in one Try, so if the first throws, the
                            ' second is skipped and no error is shown.
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try

                        FreezeHeaderRow()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                    Catch ex As Exception

                    End Try


                    Globals.ThisAddIn.Application.DisplayAlerts = True

                Catch ex As Exception
                    ' A failure in the formatting block ends the progress bar and restores alerts
                    ' without telling the user. The sheet keeps whatever formatting had been
                    ' applied by then.
                    EndProgressBar()

                    Globals.ThisAddIn.Application.DisplayAlerts = True

                End Try

                EndProgressBar()

            Catch ex As Exception
                ' Errors that reach this point, such as a failed fallback rename or a failed
                ' refresh, are shown with their message text.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            ' Both settings are restored here after a completed or failed import. The early exits
            ' above restore them themselves.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        Catch ex As Exception
        End Try

        Try
            ' The analytics event runs on a background task that is not awaited. An exception
            ' inside that task is held by the task rather than caught by this Try. The event is
            ' sent after any import attempt that got past the connection and recordset steps.
            Task.Run(Function() GlobalFunctions.Add_MixPanel("Breakup -" + Mnu_TCAAT_BreakUp_CostCentre.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_CostCentre.Label))
        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
