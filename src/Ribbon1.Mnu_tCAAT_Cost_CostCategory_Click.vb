' Imports a cost category list from an ODBC data source into a new worksheet of the active
' workbook, when its ribbon menu item is clicked. The handler first runs the shared TallyCrush
' check and saves an unsaved workbook, then asks for confirmation. It then opens an ADO
' connection, selects the CostCategory fields into a client-side recordset and copies them to a
' new sheet through a QueryTable. Finally it rewrites the header row, turns the flag columns into
' Yes/No, formats the sheet and queues the usage call on a background task.
Imports Microsoft.Office.Core
Imports System.Data.OleDb
Imports System.Management
Imports System.Drawing.Drawing2D
Imports Microsoft.Office.Interop
Imports System.Drawing.Imaging
Imports Microsoft.Office.Tools.Ribbon

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Each exit path turns DisplayAlerts and ScreenUpdating back on before leaving, because they
    ''' are switched off while sheets are created and edited. The early exits skip the background
    ''' call at the end.
    ''' </summary>
    Private Sub Mnu_tCAAT_Cost_CostCategory_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_CC_Category.Click
        TallyCrush()
        ' Any value other than "Yes" lets the import go ahead; TallyCrush must run first so that
        ' CrushTally is current.
        If CrushTally = "Yes" Then
            Exit Sub
        End If
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim WC As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            ' A workbook that has never been saved has no folder in its FullName, so it is first
            ' saved as .xlsx into a per-user temporary folder. For example, Book1 on 5 Jan 2024 at
            ' 10:42:07.317 becomes Book1_20240105_104207_317.xlsx. Any failure here is ignored and the
            ' import continues.
            If (WC.Contains("\") Or WC.Contains("/")) = True Then

            Else
                Dim TT1 As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                Dim TT2 As String = "C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & TT1 & ".xlsx"
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(TT2, Excel.XlFileFormat.xlOpenXMLWorkbook, , , , False)
            End If
        Catch ex As Exception

        End Try
        Try
            ' Only a Yes answer goes on. Any other answer restores the two application flags and
            ' ends the handler with no sheet added.
            If MessageBox.Show("Do you want to import ""Cost Category details"" from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True ' To ensure every process is updated
                Exit Sub
            End If
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim MyConnection As Object = Nothing
            Try
                Dim TB1 As String
                Dim TB2 As String
                ' The order of these nine fields fixes the column order on the sheet. The header
                ' text written to cells 1 to 9 further down, and the column letters used for the
                ' Yes/No and number formatting, depend on it.
                TB1 = "$Name,$AffectsStock,$AllocateRevenue,$AllocateNonRevenue,$Alterid,$_OpeningBalance,$_ClosingBalance,$_CreditTotals,$_DebitTotals "
                TB2 = "CostCategory"
                STartProgressBar()

                Dim MyRecordset As Object
                Dim Index As Integer
                Dim QT As Microsoft.Office.Interop.Excel.QueryTable
                MyConnection = Nothing
                MyRecordset = Nothing
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The DSN must
                    ' match the process bitness, so each case opens a different DSN name.
                    If IntPtr.Size = 4 Then
                        MyConnection = CreateObject("ADODB.Connection")
                        MyConnection.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        MyConnection = CreateObject("ADODB.Connection")
                        MyConnection.Open("DSN=TallyODBC64_9000;") ' Give here your DSN entry
                    End If

                Catch ex As Exception
                    ' A failed open leaves no connection to close, so this path only restores the
                    ' flags, shows the message and exits before any sheet is added.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                ' RECORDSET SETTINGS...

                Index = 1

                Try
                    MyRecordset = CreateObject("ADODB.Recordset")
                    MyRecordset.CursorLocation = 3 ' adUseClient

                    ' SELECT DATA INTO RECORDSET...
                    MyRecordset.Open("Select " & TB1 & " from  " & TB2 & " ", MyConnection, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    If MyConnection IsNot Nothing Then MyConnection.Close()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                ' GFName is set on every run, including reruns.
                GFName = "CostCentre_Category"
                Try
                    ' When TCAAT_Rerun_Status is "Yes", the activity-log fields are not refreshed
                    ' and TCAAT_AddTo_Table is not called. Each workbook and sheet lookup has its
                    ' own Try, so a failed lookup keeps that field's earlier value instead of
                    ' stopping the import.
                    If TCAAT_Rerun_Status = "Yes" Then

                    Else
                        Try
                            GetCompanyName()
                        Catch ex As Exception

                        End Try
                        ALgReActualFuncName = "CostCentre_Category"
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
                        ALgReintFld = "Category"
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception

                End Try

                ' The new sheet becomes the active sheet. Every later ActiveSheet, Cells and
                ' Selection call works on it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_CostCategory"
                Catch ex As Exception
                    ' When the plain name is already taken, the current millisecond is appended,
                    ' for example Mst_CostCategory_317. If that name is also taken, the exception
                    ' goes to the outer handler, which shows its message.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_CostCategory_" & Now.Millisecond
                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' The QueryTable is anchored at A1 of the new sheet. Refresh writes the field
                ' names as row 1 and the records below them. The recordset and connection are
                ' closed only after the rows are in the cells.
                QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=MyRecordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New System.Data.DataSet
                QT.Refresh()

                MyRecordset.Close()
                MyRecordset = Nothing
                MyConnection.Close()
                MyConnection = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    ' The row selection runs from A1 to the last filled cell on the right. Each
                    ' "$" in the returned field names is removed, for example "$Name" becomes
                    ' "Name", before the labels below replace them.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
                        :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Affects Stock"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Allocated to Revenue"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Allocated to NonRevenue"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Altered By"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Credit Totals"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Debit Totals"
                    ' Columns B to D hold the three flag fields. The selection runs from row 2
                    ' down to the end of the filled block.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                    ' The matches are on the whole cell, so only a cell holding exactly 1, -1 or 0
                    ' changes. A value such as 10 stays as it is.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                        :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                        :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
                        :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.usedrange.verticalalignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.usedrange.horizontalalignment = Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    ' Row 2 is selected first so that FreezePanes keeps the header row 1 visible
                    ' while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Try
                        ' The selection is widened to whole columns so that every row in E onward,
                        ' not just row 2, is right-aligned.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("E2:J2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:I").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' AutoFilter is applied from A1, so it covers the contiguous block of
                        ' header and data rows around it.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception

                    End Try
                    Try
                        HormoniseColName()
                    Catch ex As Exception

                    End Try
                    FreezeHeaderRow()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception

                    ' A formatting failure does not stop the handler. The data already copied
                    ' stays on the sheet, and only the progress bar and alerts are reset.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                ' Any other failure after the connection opened ends up here. The connection is
                ' closed if it still exists, and the exception text is shown to the user.
                EndProgressBar()
                Try
                    If MyConnection IsNot Nothing Then MyConnection.Close()
                Catch
                End Try
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            ' These two lines run after both success and the handled failures above, so Excel
            ' always ends in its normal interactive state.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
        End Try
        Try
            ' The call is started without being awaited, so it does not hold up the ribbon. Only
            ' an exception raised while starting the task is swallowed here.
            Task.Run(Function() Add_MixPanel(Mnu_TCAAT_CC_Category.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_CostCentre.Label))
        Catch ex As Exception
        End Try

    End Sub
End Class
