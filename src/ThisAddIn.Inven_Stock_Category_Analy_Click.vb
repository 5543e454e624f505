' Imports Tally's category analysis into a new Excel worksheet when its ribbon button is clicked.
' The handler opens an ODBC connection over ADO and runs a select of sixteen fields against the
' CategoryAnalysis collection. A QueryTable on the new sheet pulls the rows from the recordset,
' and then the header row and columns are formatted. Shared fields such as GFName, cDs and the
' ActivityLog values are set along the way, and the helper routines are called only in the order
' shown. Every exit path turns Excel's ScreenUpdating and DisplayAlerts back on after they were
' switched off for the import.
Imports System.Data
Imports Microsoft.Office.Tools.Ribbon
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing
Imports WINCER_GRD
Imports System.CodeDom
Imports System.Math
Imports System.Web
Imports Newtonsoft.Json
Imports Office = Microsoft.Office.Core
Imports System.Deployment.Application
Imports System.Security.Cryptography
Imports System.Management


Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Nothing is fetched unless the user answers Yes. Excel's alerts and screen updating are
    ''' suspended only inside that branch, and the Else branch simply re-enables them.
    ''' </summary>
    Private Sub Inven_Stock_Category_Analy_Click(Ctrl As Office.CommandBarButton, ByRef CancelDefault As Boolean) Handles Inven_Stock_Category_Analy.Click
        Try
            If MessageBox.Show("Do you want to import ""Category Analysis"" from Tally? ", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.Yes Then

                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' CN is declared outside the inner Try so that the outer Catch can close it if any
                ' later step throws.
                Dim CN As Object = Nothing
                Try
                    Dim tList As String = Nothing
                    Dim tAs As String = Nothing
                    ' The sixteen fields here map one to one onto columns A to P, so their order
                    ' must match the header labels written further down. The bracketed aliases
                    ' become the QueryTable's initial headers.
                    tList = "$Name,$Parent,$AsOriginal,$Type,$_OpeningBalance as [Opening Balance],$_CreditTotals as [Credit Totals],$_DebitTotals as [Debit Totals],$_ClosingBalance as [Closing Balance],$_OpeningValue as [Opening Value],$_InwardValue as [Inward Value],$_OutwardValue as [Outward Value],$_ClosingValue as [Closing Value],$_ThisYearBalance as [This Year Balance],$_PrevYearBalance as [Previous Year Balance],$_ThisQuarterBalance as [This Quarter Balance],$_PrevQuarterBalance as [Previous Quarter Balance]"
                    tAs = "CategoryAnalysis"
                    STartProgressBar()
                    Dim QT As Excel.QueryTable
                    Dim recSet As Object = Nothing
                    Dim ij As Integer
                    Try
                        ' IntPtr.Size reports the process bitness, which is 4 bytes in 32-bit
                        ' Office and 8 bytes in 64-bit Office. It picks the DSN whose driver
                        ' matches that bitness. If the size were anything else, CN would stay
                        ' Nothing and the Open below would fail into the outer Catch.
                        If IntPtr.Size = 4 Then
                            CN = CreateObject("ADODB.Connection")
                            CN.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            CN = CreateObject("ADODB.Connection")
                            CN.Open("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As Exception
                        HttpReplace()
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True

                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                    ij = 1
                    Try
                        recSet = CreateObject("ADODB.Recordset")
                        ' CursorLocation 3 is adUseClient. In the Open call, 1 is adOpenKeyset and
                        ' 3 is adLockOptimistic, which gives the QueryTable a client-side
                        ' recordset to read from.
                        recSet.CursorLocation = 3
                        recSet.Open("Select " & tList & " from  " & tAs & " ", CN, 1, 3)
                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try

                    Catch ex As Exception
                        HttpReplace()
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True

                        If CN IsNot Nothing Then CN.Close()
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try

                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                    GFName = "CategoryAnalysis"

                    Try
                        ' On a rerun the activity-log bookkeeping is skipped entirely. Otherwise
                        ' the workbook name, sheet name and path are captured first, and
                        ' TCAAT_AddTo_Table(1) is called after them. Each capture is wrapped
                        ' separately, so a missing active workbook only leaves that value unset.
                        If TCAAT_Rerun_Status = "Yes" Then
                        Else
                            Try
                                GetCompanyName()
                            Catch ex As Exception
                            End Try

                            ALgReActualFuncName = "CategoryAnalysis"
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

                            TCAAT_AddTo_Table(1)
                        End If
                    Catch ex As Exception
                    End Try

                    ' The data always goes to a freshly added sheet, which becomes the ActiveSheet
                    ' that every later reference relies on.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "CategoryAnalysis"
                    Catch ex As Exception
                        ' Renaming throws if a sheet named CategoryAnalysis already exists. The
                        ' fallback appends the current millisecond, for example
                        ' CategoryAnalysis_347.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "CategoryAnalysis_" & Now.Millisecond
                    End Try

                    Try
                        Delimiters()
                    Catch ex As Exception
                    End Try

                    ' The QueryTable is bound to the open recordset and anchored at A1 of the
                    ' active sheet, located through its index.
                    QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=recSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                    cDs = New DataSet
                    QT.Refresh()
                    ' The connection is closed only after Refresh has copied the rows into the
                    ' sheet.
                    CN.Close()
                    CN = Nothing

                    Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.Cells(1, 1).select()
                        ' This selects the contiguous header cells from A1 rightwards and strips
                        ' any "$" left from the field names. The fixed labels below then overwrite
                        ' all sixteen headers anyway.
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                        Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                        Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                        Globals.ThisAddIn.Application.Cells(1, 3).value = "As Original"
                        Globals.ThisAddIn.Application.Cells(1, 4).value = "Type"
                        ' These labels differ from the query aliases. For example, the column
                        ' aliased Opening Balance is shown as "OB Nos.", and the credit and debit
                        ' totals become inward and outward counts.
                        Globals.ThisAddIn.Application.Cells(1, 5).value = "OB Nos."
                        Globals.ThisAddIn.Application.Cells(1, 6).value = "Inward Total Nos."
                        Globals.ThisAddIn.Application.Cells(1, 7).value = "Outward Total Nos."
                        Globals.ThisAddIn.Application.Cells(1, 8).value = "Closing Balance Nos."
                        Globals.ThisAddIn.Application.Cells(1, 9).value = "Opening Value"
                        Globals.ThisAddIn.Application.Cells(1, 10).value = "Inward Value"
                        Globals.ThisAddIn.Application.Cells(1, 11).value = "Outward Value"
                        Globals.ThisAddIn.Application.Cells(1, 12).value = "Closing Value"
                        Globals.ThisAddIn.Application.Cells(1, 13).value = "This Year Balance"
                        Globals.ThisAddIn.Application.Cells(1, 14).value = "Previous Year Balance"
                        Globals.ThisAddIn.Application.Cells(1, 15).value = "This Quarter Balance"
                        Globals.ThisAddIn.Application.Cells(1, 16).value = "Previous Quarter Balance"

                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        ' Selecting row 2 before setting FreezePanes freezes exactly row 1, so the
                        ' headers stay visible while scrolling.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("I2:P2").Select()
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("I:P").EntireColumn.Select()
                                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                            Catch ex As Exception

                            End Try

                            Try
                                Globals.ThisAddIn.Application.Range("A1").Select
                                ' The AutoFilter is applied from A1, so it covers the contiguous
                                ' header row.
                                Globals.ThisAddIn.Application.Selection.AutoFilter
                            Catch ex As Exception
                            End Try

                            Try
                                ' These helpers run last, after the headers and sheet name are
                                ' final. Their failures are swallowed so that the import still
                                ' completes.
                                HormoniseColName()
                                HormoniseWorksheetName()
                            Catch ex As Exception
                            End Try

                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                        Catch ex As Exception
                        End Try
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                    Catch ex As Exception
                        ' If formatting fails part-way, the imported data is left in place. Only
                        ' the progress bar and alerts are reset here.
                        EndProgressBar()
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                    End Try
                    EndProgressBar()
                Catch ex As Exception
                    ' This catch covers unexpected errors after connecting. It closes the
                    ' connection if it is still open and shows the raw exception message.
                    EndProgressBar()
                    If CN IsNot Nothing Then CN.Close()
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                ' These reset lines are reached on every non-exit path. The outermost Catch below
                ' swallows everything silently, including errors raised by the MessageBox itself.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End If
        Catch ex As Exception
        End Try

    End Sub

End Class
