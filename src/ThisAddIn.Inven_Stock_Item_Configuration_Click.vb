' Imports stock item configuration data into a new Excel worksheet when its menu button is clicked
' and the user confirms. It opens an ADO connection through an ODBC DSN chosen by process bitness
' and queries sixteen item fields from the ItemMovementAnalysis table. Unless TCAAT_Rerun_Status
' is "Yes", it records the run in shared activity-log fields, then adds a sheet and fills it from
' the recordset with an Excel QueryTable. The header row is then rewritten with readable names,
' the two "as higher" flag columns become Yes/No text, and the sheet is aligned, frozen, filtered
' and autofitted. Screen updating and alerts are off during the import and are turned back on by
' the early exits and at the end of the confirmed branch.
Imports System.ComponentModel
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Web.Script.Serialization
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Tools.Word
Imports Microsoft.Win32.TaskScheduler
Imports Newtonsoft.Json
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.Data.OleDb
Imports WINCER_GRD
Imports WINCER_PF

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    Private Sub Inven_Stock_Item_Configuration_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Inven_Stock_Item_Configuration.Click

        ' The outer handler discards any exception that the inner handlers do not catch, so such a
        ' failure shows no message.
        Try

            Dim msgval As Integer
            msgval = MessageBox.Show("Do you want to import ""Stock Items Configuration"" from Tally? ", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            ' Choosing No only restores the alert and screen-updating settings in the Else branch,
            ' so nothing is queried or created.
            If msgval = DialogResult.Yes Then

                ' These two settings stay off until one of the early Exit Sub paths or the end of
                ' the Yes branch turns them back on.
                Application.ScreenUpdating = False
                Application.DisplayAlerts = False
                ' The connection is declared outside the inner Try blocks so that both the failure
                ' handlers and the final close can reach it.
                Dim OdbcConnection As Object = Nothing
                Try


                    Dim Tally_Field_Name As String = Nothing

                    Dim Tally_Sheet_Name As String = Nothing

                    Dim Tally_Table_Name As String = Nothing

                    Tally_Field_Name = "$Name,$PriceLevel as [Price Level],$Parent,$Category,$CostingMethod as [Costing Method],$ValuationMethod as [Valuation Method],$BaseUnits as [Basic Units],$AdditionalUnits as [Additional Units],$ExciseItemClassification as [Excise Item Classification],$ReOrderPeriod as [Re Order Period],$MinOrderPeriod as [Min Order Period],$ReOrderAsHigher as [Re Order As Higher],$MinOrderAsHigher as [Min Order as Higher],$ReOrderPeriodLength as [Re Order Period Length],$MinOrderPeriodLength as [Min Order Period Length],$MinOrderRoundLimit as [Min Order Round Limit]"
                    ' The query returns columns in this order, and the header text, the Yes/No
                    ' columns (L and M) and the right-aligned columns (N to P) below rely on it.
                    ' Adding or reordering a field here means updating those places too.
                    Tally_Field_Name = "$Name,$PriceLevel,$Parent,$Category,$CostingMethod,$ValuationMethod,$BaseUnits,$AdditionalUnits,$ExciseItemClassification,$ReOrderPeriod,$MinOrderPeriod,$ReOrderAsHigher,$MinOrderAsHigher,$ReOrderPeriodLength,$MinOrderPeriodLength,$MinOrderRoundLimit"

                    Tally_Table_Name = "ItemMovementAnalysis"

                    STartProgressBar()

                    Dim TallyQTblItemList As Excel.QueryTable
                    Dim rs As Object = Nothing
                    Dim Increment As Integer = 1
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                        ' must match the bitness of the Office process. For any other size the
                        ' connection stays Nothing.
                        If IntPtr.Size = 4 Then
                            OdbcConnection = CreateObject("ADODB.Connection")
                            OdbcConnection.Open("DSN=TallyODBC_9000;")

                        ElseIf IntPtr.Size = 8 Then
                            OdbcConnection = CreateObject("ADODB.Connection")
                            OdbcConnection.Open("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As Exception
                        HttpReplace()
                        EndProgressBar()
                        Application.ScreenUpdating = True
                        Application.DisplayAlerts = True
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                    Try
                        rs = CreateObject("ADODB.Recordset")
                        ' 3 is adUseClient. A client-side cursor lets ADO hold the whole result
                        ' locally for the QueryTable. The Open arguments 1 and 3 are adOpenKeyset
                        ' and adLockOptimistic.
                        rs.CursorLocation = 3
                        rs.Open("Select " & Tally_Field_Name & " from  " & Tally_Table_Name & " ", OdbcConnection, 1, 3)

                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try

                    Catch ex As Exception
                        HttpReplace()
                        EndProgressBar()
                        Application.ScreenUpdating = True
                        Application.DisplayAlerts = True
                        If OdbcConnection IsNot Nothing Then OdbcConnection.Close()
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                    Try
                        'Activity Log
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                    ' GFName is shared state set here before the logging and sheet steps that
                    ' follow.
                    GFName = "Item Configuration"

                    Try
                        ' A rerun skips logging. Otherwise the company name and the active
                        ' workbook, sheet and path are captured now, before Sheets.Add, so they
                        ' describe what was active when the user clicked.
                        If TCAAT_Rerun_Status = "Yes" Then

                        Else
                            Try
                                Call GetCompanyName()
                            Catch ex As Exception

                            End Try
                            ALgReActualFuncName = "Item Configuration"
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

                            ' Each capture above is in its own Try, so a missing active workbook
                            ' or sheet leaves that field unchanged and logging still proceeds.
                            TCAAT_AddTo_Table(1)
                        End If

                    Catch ex As Exception

                    End Try



                    ' Sheets.Add makes the new sheet active, and all later steps work on
                    ' ActiveSheet, so nothing must activate another sheet in between.
                    Application.ActiveWorkbook.Sheets.Add()
                    Try
                        Application.ActiveSheet.Name = "Item_Configuration"
                    Catch ex As Exception
                        ' Renaming fails when "Item_Configuration" already exists. The fallback
                        ' appends the current millisecond (0 to 999), for example
                        ' "Item_Configuration_482".
                        Application.ActiveSheet.Name = "Item_Configuration" & "_" & Now.Millisecond
                    End Try

                    Try
                        Call Delimiters()
                    Catch ex As Exception

                    End Try

                    ' The QueryTable is bound to the open recordset and anchored at A1. Refresh
                    ' writes a header row plus one row per item starting there.
                    TallyQTblItemList = Application.Worksheets(Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Application.Worksheets(Application.ActiveSheet.index).Range("A1"))
                    TallyQTblItemList.Refresh()


                    ' Once Refresh has written the rows, the connection is no longer needed.
                    ' Setting it to Nothing makes the close in the outer handler skip it.
                    OdbcConnection.Close()
                    OdbcConnection = Nothing

                    Try
                        Application.DisplayAlerts = False
                        Application.Cells(1, 1).select()
                        Application.ActiveSheet.Range(Application.Selection, Application.Selection.End(XlDirection.xlToRight)).Select()
                        ' The returned header names carry the "$" prefix from the field list.
                        ' Removing it across the contiguous header row from A1 is done before the
                        ' headers are overwritten below.
                        Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder _
                                                            :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                                             ReplaceFormat:=False)

                        ' These sixteen names follow the field list order, so column A is Name and
                        ' column P is Min Order Round Limit.
                        Application.Cells(1, 1).value = "Name"
                        Application.Cells(1, 2).value = "Price Level"
                        Application.Cells(1, 3).value = "Parent"
                        Application.Cells(1, 4).value = "Category"
                        Application.Cells(1, 5).value = "Costing Method"
                        Application.Cells(1, 6).value = "Valuation Method"
                        Application.Cells(1, 7).value = "Basic Units"
                        Application.Cells(1, 8).value = "Additional Units"
                        Application.Cells(1, 9).value = "Excise Item Classification"
                        Application.Cells(1, 10).value = "Re Order Period"
                        Application.Cells(1, 11).value = "Min Order Period"
                        Application.Cells(1, 12).value = "Re Order As Higher"
                        Application.Cells(1, 13).value = "Min Order as Higher"
                        Application.Cells(1, 14).value = "Re Order Period Length"
                        Application.Cells(1, 15).value = "Min Order Period Length"
                        Application.Cells(1, 16).value = "Min Order Round Limit"
                        ' Column L holds Re Order As Higher. The selection runs from row 2 down to
                        ' the last contiguous non-empty cell, so the replacements stop at the
                        ' first blank.
                        Application.Cells(2, 12).select()
                        Application.ActiveSheet.Range(Application.Selection, Application.Selection.End(XlDirection.xlDown)).Select()
                        ' "-1" must be replaced before "1". Otherwise the partial match would turn
                        ' "-1" into "-Yes". For example, "-1" becomes "Yes", "1" becomes "Yes" and
                        ' "0" becomes "No".
                        Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder _
                                                            :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                                             ReplaceFormat:=False)

                        Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder _
                                                            :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                                             ReplaceFormat:=False)

                        Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=XlLookAt.xlPart, SearchOrder _
                                                            :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                                             ReplaceFormat:=False)

                        ' The same three-step replacement is applied to column M, Min Order as
                        ' Higher, in the same order for the same reason.
                        Application.Cells(2, 13).select()
                        Application.ActiveSheet.Range(Application.Selection, Application.Selection.End(XlDirection.xlDown)).Select()
                        Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder _
                                                            :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                                             ReplaceFormat:=False)

                        Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder _
                                                            :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                                             ReplaceFormat:=False)

                        Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=XlLookAt.xlPart, SearchOrder _
                                                            :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                                             ReplaceFormat:=False)

                        Application.ActiveSheet.Tab.ColorIndex = 33

                        Application.ActiveSheet.columns.autofit()

                        Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                        Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        ' Selecting row 2 before setting FreezePanes freezes everything above it,
                        ' keeping the header row visible while scrolling.
                        Application.ActiveSheet.Rows(2).Select()
                        Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                        Application.ActiveSheet.cells(1, 1).select()
                        Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        ' Columns are autofitted again because the bold, centred header row can be
                        ' wider than the first fit allowed.
                        Application.ActiveSheet.columns.autofit()
                        Try
                            ' N2:P2 covers the three period length and round limit columns, and
                            ' their entire columns are right-aligned. A failure here is ignored so
                            ' the remaining formatting still runs.
                            Application.ActiveSheet.Range("N2:P2").Select()
                            Application.Selection.entirecolumn.select()
                            Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            Application.ActiveSheet.cells(1, 1).select()
                        Catch ex As Exception

                        End Try

                        Try


                            Application.Range("A1").Select()
                            ' AutoFilter on A1 applies to the contiguous header and data region
                            ' around it.
                            Application.Selection.AutoFilter()
                        Catch ex As Exception

                        End Try

                        Try
                            ' Both calls share one Try, so if the first throws, the second is
                            ' skipped.
                            Call HormoniseColName()
                            Call HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try

                        Application.ActiveSheet.cells(1, 1).select()
                        Application.DisplayAlerts = True
                    Catch ex As Exception
                        ' A formatting failure leaves the data on the sheet and only restores
                        ' alerts and the progress bar. Screen updating is restored after the outer
                        ' Try.
                        EndProgressBar()
                        Application.DisplayAlerts = True

                    End Try

                    EndProgressBar()
                Catch ex As Exception
                    ' Any other failure after the connection step closes the connection if it is
                    ' still open and shows the exception text. Execution then continues to the
                    ' restore lines below.
                    EndProgressBar()
                    If OdbcConnection IsNot Nothing Then OdbcConnection.Close()
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End Try


                ' Reached after both success and the outer handler, so the import never leaves
                ' screen updating or alerts switched off on those paths.
                Application.ScreenUpdating = True
                Application.DisplayAlerts = True
            Else
                Application.DisplayAlerts = True
                Application.ScreenUpdating = True
            End If

        Catch ex As Exception

        End Try
    End Sub

End Class
