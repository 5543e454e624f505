' Loads inventory category analysis rows from an ODBC data source into a new Excel worksheet and
' formats them as a filtered report. The method builds a column list from either a fixed default
' set or the user's chosen fields, then opens an ADO connection and recordset. It hands the
' recordset to an Excel QueryTable that writes the rows into the new sheet. It then relabels and
' formats the header row, sets number styles and filters, and replaces an empty result with a
' notice. Each failure path closes the progress display before leaving.
Imports System.ComponentModel
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Math
Imports PRISAREX_PF

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opening the connection must come before the sheet is created, so a failed connection leaves
    ''' the workbook unchanged. The connection is closed only after the QueryTable refresh, because
    ''' the refresh reads the open recordset.
    ''' </summary>
    Sub Inventory_CategoryAnalysis()
        Try
            Dim tally As Object = Nothing
            Dim recordset As Object = Nothing
            Try
                Dim stateString As String = Nothing
                Dim tableName As String = Nothing
                If Rb_Default.Checked = True Then
                    ' The default list has 17 columns. Their order must match the fixed header
                    ' labels written after the refresh, because those labels are assigned by
                    ' column position, not by name.
                    stateString = "$Name,$Parent,$AsOriginal,$Type,$_OpeningBalance as [Opening Balance],$_CreditTotals as [Credit Totals],$_DebitTotals as [Debit Totals]," _
                                   & "$_ClosingBalance as [Closing Balance],$_OpeningValue as [Opening Value],$_InwardValue as [Inward Value],$_OutwardValue as [Outward Value]," _
                                   & "$_ClosingValue as [Closing Value],$_ThisYearBalance as [This Year Balance],$_PrevYearBalance as [Previous Year Balance]," _
                                   & "$_ThisQuarterBalance as [This Quarter Balance],$_PrevQuarterBalance as [Previous Quarter Balance],$$Alias as [Alias]"
                ElseIf Rb_Display_Flds.Checked = True Then
                    ' If the chosen field list is empty, stateString stays Nothing, so the user
                    ' is told to pick a field and nothing is run.
                    For i As Integer = 0 To TCAAT_DisplayFldList10.Count - 1
                        ' Each chosen field gets a trailing comma, for example "$Name" and
                        ' "$Parent" give "$Name,$Parent,". The TrimEnd below then removes the last
                        ' comma, leaving "$Name,$Parent".
                        stateString &= TCAAT_DisplayFldList10.Item(i).ToString & ","
                    Next
                    If stateString Is Nothing Then
                        MessageBox.Show("Please select at least one field to display.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    stateString = stateString.TrimEnd(","c)
                End If
                ' The table name is fixed, and the SELECT statement is put together by plain
                ' string concatenation of the column list and this name.
                tableName = "CategoryAnalysis"
                processThread.Show("Loading Category Analysis Results...Please Wait")

                Try
                    ' The DSN is picked by process bitness: IntPtr.Size is 4 in a 32-bit process
                    ' and 8 in a 64-bit one. The data source name must match the driver of the
                    ' same bitness.
                    If IntPtr.Size = 4 Then
                        tally = CreateObject("ADODB.Connection")
                        tally.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        tally = CreateObject("ADODB.Connection")
                        tally.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Any error while opening the connection is reported to the user as the source
                    ' not being open. Screen updating is turned back on before the message
                    ' appears, and the method then returns.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Dim RecordCount As Integer = 1
                Try
                    recordset = CreateObject("ADODB.Recordset")
                    ' CursorLocation 3 is the ADO client-side cursor. Open uses cursor type 1
                    ' (keyset) and lock type 3 (optimistic), so the QueryTable gets a fully
                    ' fetched recordset.
                    recordset.CursorLocation = 3
                    recordset.Open("Select " + stateString + " from  " + tableName + " ", tally, 1, 3)

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' The connection is already open when the query fails, so it is closed here
                    ' before returning.
                    tally.Close()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try


                GFName = "Category Analysis"

                ' Sheets.Add makes the new sheet active. Every later step works through
                ' ActiveSheet, so nothing may change the active sheet in between.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_CategoryAnalysis"
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                    ' Renaming fails if the workbook already has a sheet with this name. A suffix
                    ' of the current millisecond, 0 to 999, is then added, for example
                    ' "Mst_CategoryAnalysis_347".
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_CategoryAnalysis_" & Now.Millisecond
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                ' The QueryTable is bound to the open recordset with A1 as its anchor. Refresh
                ' writes the field names into row 1 and the data rows below them.
                Dim qt As Excel.QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=recordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                cDs = New DataSet()

                qt.Refresh()
                tally.Close()
                tally = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    ' This removes "$" from every header cell in the contiguous run of row 1 that
                    ' starts at A1, so "$Name" becomes "Name". Because of the xlToRight selection,
                    ' data rows are not touched.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:= _
             Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat _
             :=False)
                    ' In default mode, the headers are overwritten by position with fixed labels,
                    ' so the aliases in the query do not decide the final header text. In
                    ' selected-field mode, the cleaned field names from the query are kept.
                    If Rb_Default.Checked = True Then
                        Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                        Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                        Globals.ThisAddIn.Application.Cells(1, 3).value = "As Original"
                        Globals.ThisAddIn.Application.Cells(1, 4).value = "Type"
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
                        Globals.ThisAddIn.Application.Cells(1, 17).value = "Alias"
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Row 2 is selected before FreezePanes is set, so the freeze lands just under
                    ' the header row and keeps it visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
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
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' AutoFilter is applied from A1, so it covers the contiguous header
                            ' and data block.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception

                        End Try


                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try

                    Try
                        ' An empty result leaves only the header row. Row 2 is treated as empty
                        ' when its columns A to E all hold no value.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value Is Nothing Then
                            ' A1:XFD1048576 is the whole grid of a modern Excel sheet. Clearing it
                            ' removes the header row before the notice text is written.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents()
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

                        End If
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                Catch ex As Exception
                    ' A formatting failure ends the progress display and turns alerts back on. The
                    ' data already written to the sheet stays in place.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try


            Catch ex As Exception
                EndProgressBar()
                ' State 0 is the ADO closed state, so the recordset is closed only if it was
                ' actually opened. The connection is then closed if it was created.
                If recordset IsNot Nothing AndAlso recordset.State <> 0 Then recordset.Close()
                If tally IsNot Nothing Then tally.Close()
            End Try
        Catch ex As Exception

        End Try


    End Sub


End Class
