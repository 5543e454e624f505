' Imports Tally's Category Analysis table through ODBC into a new worksheet of the active
' workbook. The handler first checks the TallyCrush gate, saves an unsaved workbook, and asks the
' user to confirm. It then opens an ADO connection and recordset, records the activity unless this
' is a rerun, binds the recordset to a QueryTable on a fresh sheet, and rewrites and formats the
' header row. Results and context are shared with the rest of the add-in through class-level
' fields such as CrushTally, GFName, TCAAT_Rerun_Status and the ActivityLog and ALg fields. Option
' Strict Off allows the late-bound calls on con, rs and the Excel selection objects.
Option Strict Off

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop.Excel
Partial Public Class Ribbon1
    Inherits RibbonBase

    Private Sub Mnu_tCAAT_Inv_CategoryAnalysis_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_CategoryAnalysis.Click
        ' TallyCrush sets CrushTally, which is read right after it; on "Yes" the handler leaves
        ' before touching Excel's alert, screen or workbook state.
        TallyCrush()
        If CrushTally = "Yes" Then
            Exit Sub
        End If
        Dim query As Object
        Try
            ' Alerts are turned off before the SaveAs below so that no prompt can interrupt it;
            ' they stay off until restored at the end or on an early exit.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim ss As String
            ss = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            ' An unsaved workbook has no folder in FullName. It is saved as .xlsx under the user's
            ' temporary folder. For example, Book1 on 5 Jan 2024 at 10:07:02.352 becomes
            ' Book1_20240105_100702_352.xlsx. Any failure here is ignored and the import continues.
            If (ss.Contains("\") Or ss.Contains("/")) = True Then
            Else
                Dim bk As String
                bk = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & bk & ".xlsx", XlFileFormat.xlOpenXMLWorkbook)
            End If

        Catch ex As Exception
        End Try
        Try
            If MessageBox.Show("Do you want to import " & Chr(34) & "Category Analysis" & Chr(34) & " from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.Yes Then
            Else
                ' Declining the import restores both application flags here, because alerts were
                ' already switched off above.
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            ' Both flags stay off for the whole import and are restored together after it, whether
            ' it succeeded or failed.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim gTblAlias As String = Nothing
            Dim strTableName As String = Nothing
            Try
                ' The select list has 17 expressions, and their order fixes the column positions
                ' that the header rewrite below relies on. Column 5, for example, arrives as
                ' "Opening Balance" and is later relabelled "OB Nos." purely by its position.
                gTblAlias = "$Name,$Parent,$AsOriginal,$Type,$_OpeningBalance as [Opening Balance],$_CreditTotals as [Credit Totals],$_DebitTotals as [Debit Totals],$_ClosingBalance as [Closing Balance],$_OpeningValue as [Opening Value],$_InwardValue as [Inward Value],$_OutwardValue as [Outward Value],$_ClosingValue as [Closing Value],$_ThisYearBalance as [This Year Balance],$_PrevYearBalance as [Previous Year Balance],$_ThisQuarterBalance as [This Quarter Balance],$_PrevQuarterBalance as [Previous Quarter Balance],$$Alias as [Alias]"
                strTableName = "CategoryAnalysis"

                Dim qt As Excel.QueryTable
                Dim con As Object = Nothing
                Dim rs As Object = Nothing
                Dim CWL As Integer

                STartProgressBar()
                Try
                    ' ODBC data sources exist separately for 32-bit and 64-bit processes, so the
                    ' DSN is chosen by pointer size: 4 bytes selects TallyODBC_9000 and 8 bytes
                    ' selects TallyODBC64_9000. Any other size leaves con as Nothing.
                    If System.IntPtr.Size = 4 Then
                        con = CreateObject("ADODB.Connection")
                        con.Open("DSN=TallyODBC_9000;")
                    ElseIf System.IntPtr.Size = 8 Then
                        con = CreateObject("ADODB.Connection")
                        con.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception
                    ' Any failure to open the connection is reported as Tally not being open,
                    ' after the progress bar and application flags have been restored.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try


                CWL = 1
                Try
                    rs = CreateObject("ADODB.Recordset")
                    ' These are ADO constants: cursor location 3 is a client-side cursor, and the
                    ' Open arguments 1 and 3 are a keyset cursor and optimistic locking. The
                    ' resulting query reads "Select $Name,$Parent,... from  CategoryAnalysis ".
                    rs.CursorLocation = 3
                    rs.Open("Select " & gTblAlias & " from  " & strTableName & " ", con, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A failed query is reported with the same Tally message. Here the connection
                    ' is also closed, because it did open successfully.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    con.Close()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try


                GFName = "CategoryAnalysis"

                Try
                    ' On a rerun the logging block is skipped. Otherwise the workbook, sheet and
                    ' path are captured before Sheets.Add, so they describe the sheet the user was
                    ' on and not the new one.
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
                        ALgReintFld = "Category Analysis"
                        ' This runs only after every ALg and ActivityLog field above has been
                        ' assigned, and any exception it raises is swallowed by the surrounding
                        ' Try.
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception

                End Try


                ' Sheets.Add makes the new sheet active, so every later ActiveSheet reference
                ' targets the import sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    ' Renaming fails if a sheet with this name already exists. The fallback
                    ' appends the current millisecond, for example Mst_CategoryAnalysis_352. If
                    ' that name collides as well, the error reaches the outer handler and the
                    ' failure message is shown.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_CategoryAnalysis"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_CategoryAnalysis" & "_" & Now.Millisecond
                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                qt = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))


                cDs = New DataSet()

                ' The connection is closed only once Refresh has finished with the recordset,
                ' whether or not it succeeded.
                Try
                    ' Refresh copies the recordset rows to the sheet starting at A1, with the
                    ' field names or aliases written as the first row.
                    qt.Refresh()
                Finally
                    con.Close()
                    con = Nothing
                End Try

                Try ' ''''''''''''''''''''''''''''''''cell formatiing() '''''''''''''''''''''''



                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()

                    ' The range runs from A1 to the last non-blank cell to its right, so it covers
                    ' only the header row as long as no header cell is empty.
                    query = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    query.Select()

                    ' Header cells are searched for "$" as a partial match, so "$Name" becomes
                    ' "Name". Columns 1–17 are then overwritten by position below.
                    Globals.ThisAddIn.Application.Selection.Replace(
                       What:="$",
                       Replacement:="",
                       LookAt:=XlLookAt.xlPart,
                       SearchOrder:=XlSearchOrder.xlByRows,
                       MatchCase:=False,
                       SearchFormat:=False,
                       ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"

                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"

                    Globals.ThisAddIn.Application.Cells(1, 3).value = "As Original"

                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Type"

                    ' Columns 5–8 are relabelled from the balance and total aliases to count
                    ' labels: Credit Totals becomes "Inward Total Nos." and Debit Totals becomes
                    ' "Outward Total Nos.".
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
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' With row 2 selected, FreezePanes freezes everything above it, which keeps
                    ' the header row visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                    Try
                        ' Columns I:P hold Opening Value through Previous Quarter Balance (columns
                        ' 9–16). They are right-aligned and given the Comma style, while columns
                        ' 5–8 keep the default formatting.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("I2:P2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()

                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("I:P").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try

                        Try

                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' AutoFilter applied with only A1 selected extends over the contiguous
                            ' imported block.
                            Globals.ThisAddIn.Application.Selection.AutoFilter
                        Catch ex As Exception
                        End Try

                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()

                        Catch ex As Exception

                        End Try
                        ' FreezeHeaderRow is not inside its own Try, so if it fails, the final
                        ' reselection of A1 is skipped.
                        FreezeHeaderRow()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = True

                Catch ex As Exception

                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try


                EndProgressBar()
            Catch ex As Exception
                ' Failures in sheet creation, QueryTable binding or refresh end up here and are
                ' shown with the exception text.
                EndProgressBar()
                MessageBox.Show("Category Analysis could not be imported: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
        End Try

        Try
            ' The analytics call is started on a background task and not awaited, so this Try
            ' covers only scheduling the task. It is reached after a completed or failed import,
            ' but not after a declined prompt or a connection or query failure, because those
            ' paths exit earlier.
            Task.Run(Function() Add_MixPanel(String.Concat("Stock Items -", Mnu_TCAAT_CategoryAnalysis.Label), Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Inventory.Label))
        Catch ex As Exception
        End Try

    End Sub

End Class
