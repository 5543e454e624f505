' Imports Tally's cost centre records into a new, formatted Excel worksheet when the user clicks
' the ribbon button and confirms. Control runs in a fixed order: switch off screen updating and
' alerts, open an ADODB connection whose DSN depends on process bitness, open a recordset over the
' listed fields, and optionally write an activity-log entry. It then adds a sheet, binds a query
' table to the recordset and refreshes it. After that it closes the connection, relabels the
' headers, turns flag values into Yes/No and formats the sheet. It relies on class-level state
' such as GFName, TCAAT_Rerun_Status, the activity-log fields and cDs, and on the class's
' progress-bar and helper methods.
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop.Excel
Imports System.Data
Imports System.Data.Odbc
Imports System.Environment
Imports WINCER_GRD
Imports WINCER_TAB
Imports WINCER_PF
Imports System.IO.IsolatedStorage
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Mixpanel
Imports Newtonsoft.Json
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Each failure path closes the progress bar and, where a connection is open, closes it, so
    ''' Excel is not left frozen with a stale connection.
    ''' </summary>
    Private Sub Cost_Centre_Breakup_Ledgercost_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Cost_Centre_Breakup_Ledgercost.Click
        Try
            ' Answering No exits before anything has changed; both Excel flags are still set back
            ' to True.
            If MessageBox.Show("Do you want to import ""Cost Centre Breakup"" from Tally? ", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.No Then
                Application.DisplayAlerts = True
                Application.ScreenUpdating = True
                Exit Sub
            End If
            ' Screen updating and alerts stay off for the whole import and are restored at the end
            ' or on each early exit that reports an error.
            Application.ScreenUpdating = False
            Application.DisplayAlerts = False
            Dim conn As Object = Nothing
            Try
                Dim sql1 As String = Nothing
                Dim sql As String = Nothing
                ' Field names carry Tally's "$" prefix. The query table writes them as the row-1
                ' headers, and those headers are later replaced by the labels set below, in the
                ' same positional order.
                sql1 = "$Name,$Parent,$Category,$EmpDisplayName,$IdentityNumber,$AffectsStock,$ForPayroll,$ForJobCosting,$IsEmployeeGroup,$Alterid "
                sql = "CostCentreBreakup"
                STartProgressBar()
                Dim qt As QueryTable
                Dim Rs As Object = Nothing
                Dim x As Integer
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The DSN must
                    ' match the bitness of the ODBC driver that the process can load.
                    If IntPtr.Size = 4 Then
                        conn = CreateObject("ADODB.Connection")
                        conn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        conn = CreateObject("ADODB.Connection")
                        conn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Any failure to open the connection is reported to the user as Tally not
                    ' being open.
                    HttpReplace()
                    EndProgressBar()
                    Application.ScreenUpdating = True
                    Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                x = 1
                Try
                    Rs = CreateObject("ADODB.Recordset")
                    ' 3 is the ADO client-side cursor. The Open arguments 1 and 3 are a keyset
                    ' cursor and optimistic locking. A client cursor lets the query table read the
                    ' full result.
                    Rs.CursorLocation = 3
                    ' The built text reads "Select $Name,$Parent,... from  CostCentreBreakup ".
                    Rs.Open("Select " & sql1 & " from  " & sql & " ", conn, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Application.ScreenUpdating = True
                    Application.DisplayAlerts = True
                    If conn IsNot Nothing Then conn.Close()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

                GFName = "CostCentre_Breakup"
                Try
                    ' On a rerun, logging is skipped. Otherwise each workbook and sheet read is
                    ' guarded separately, so a missing active workbook still lets the log entry be
                    ' added.
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else
                        Try
                            GetCompanyName()
                        Catch ex As Exception
                        End Try
                        ALgReActualFuncName = "CostCentre_Breakup"
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        Try
                            ActivityLogWrkBkName = Application.ActiveWorkbook.Name
                        Catch ex As Exception
                        End Try
                        Try
                            ActivityLogWrkShtName = Application.ActiveSheet.Name
                        Catch ex As Exception
                        End Try
                        Try
                            ActivityLogFilePath = Application.ActiveWorkbook.FullName
                        Catch ex As Exception
                        End Try
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception
                End Try

                ' The added sheet becomes the active sheet, so every later ActiveSheet and
                ' Selection call works on it.
                Application.ActiveWorkbook.Sheets.Add()
                Try
                    Application.ActiveSheet.Name = "CostCentreBreakup"
                Catch ex As Exception
                    ' When the plain name is already taken, the current millisecond is appended,
                    ' for example "CostCentreBreakup_347".
                    Application.ActiveSheet.Name = "CostCentreBreakup" & "_" & Now.Millisecond
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                ' The recordset itself is the query table's source, and output starts at A1 with
                ' field names in row 1.
                qt = Application.Worksheets(Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs, Destination:=Application.Worksheets(Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet()
                ' Refresh copies the rows onto the sheet. It must run before the connection is
                ' closed on the next line.
                qt.Refresh()
                conn.Close()
                conn = Nothing
                Try
                    Application.DisplayAlerts = False
                    Application.Cells(1, 1).select()
                    Application.ActiveSheet.Range(Application.Selection, Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    ' The selection runs from A1 to the last filled cell in row 1, so only the
                    ' header row loses its "$" characters.
                    Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart,
                    SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows,
                    MatchCase:=False, SearchFormat:=False,
                    ReplaceFormat:=False)
                    ' The labels follow the sql1 field order, column A to J. The last field,
                    ' $Alterid, is labelled "Altered By".
                    Application.Cells(1, 1).value = "Name"
                    Application.Cells(1, 2).value = "Parent"
                    Application.Cells(1, 3).value = "Cost Category"
                    Application.Cells(1, 4).value = "Employee Name"
                    Application.Cells(1, 5).value = "Identity Number"
                    Application.Cells(1, 6).value = "Affects Stock"
                    Application.Cells(1, 7).value = "Impacts Payroll"
                    Application.Cells(1, 8).value = "Impacts JobCosting"
                    Application.Cells(1, 9).value = "Is Employee Group"
                    Application.Cells(1, 10).value = "Altered By"

                    ' End(xlDown) extends from the top of column F to the last cell before a
                    ' blank. This covers the four flag columns F to I, the stock, payroll,
                    ' job-costing and employee-group fields.
                    Application.ActiveSheet.Range("F2:I2").Select()
                    Application.ActiveSheet.Range(Application.Selection, Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()

                    ' Whole-cell matching means only cells exactly equal to 1 change; a value such
                    ' as 10 is left alone. Both 1 and -1 are treated as true.
                    Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole,
                    SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows,
                    MatchCase:=False, SearchFormat:=False,
                    ReplaceFormat:=False)
                    Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole,
                    SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows,
                    MatchCase:=False, SearchFormat:=False,
                    ReplaceFormat:=False)
                    ' A zero flag becomes No. It runs after the true replacements, which never
                    ' produce a "0", so the order does not change any result.
                    Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole,
                    SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows,
                    MatchCase:=False, SearchFormat:=False,
                    ReplaceFormat:=False)


                    Application.Cells(1, 1).select()
                    Application.ActiveSheet.Tab.ColorIndex = 33

                    Application.ActiveSheet.columns.autofit
                    Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes keeps header row 1 visible while
                    ' scrolling.
                    Application.ActiveSheet.Rows(2).Select()
                    Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Application.ActiveSheet.cells(1, 1).select
                    ' Header row 1 is centred and bold and the other cells are left-aligned.
                    ' Columns are autofitted again afterwards, so the widths reflect the bold
                    ' headers.
                    Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                    Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Application.ActiveSheet.columns.autofit
                    Try
                        ' Column J, the alter id, is right-aligned like a number, overriding the
                        ' left alignment set on the used range.
                        Application.ActiveSheet.Range("J2").Select()
                        Application.Selection.entirecolumn.select()
                        Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Try
                            Application.Range("A1").Select()
                            ' AutoFilter on A1 applies to the contiguous block around it, which is
                            ' the imported table.
                            Application.Selection.AutoFilter()
                        Catch ex As Exception
                        End Try
                        Try
                            ' Both helpers run inside one guard, so an error in either leaves the
                            ' sheet usable without stopping the import.
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception
                        End Try

                        Application.ActiveSheet.cells(1, 1).select
                        Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception
                    End Try
                    Application.DisplayAlerts = True
                Catch ex As Exception
                    ' A formatting failure still closes the progress bar and restores alerts.
                    ' Screen updating is restored after the outer block.
                    EndProgressBar()
                    Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch
                ' This handler catches failures in adding the sheet, building the query table or
                ' refreshing it, and reports that the import could not be completed.
                EndProgressBar()
                If conn IsNot Nothing Then conn.Close()
                MessageBox.Show("Cost Centre Breakup could not be imported.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            ' Reached after both success and the reported import failure, so Excel always becomes
            ' interactive again on these paths.
            Application.ScreenUpdating = True
            Application.DisplayAlerts = True
        Catch

        End Try
    End Sub
End Class
