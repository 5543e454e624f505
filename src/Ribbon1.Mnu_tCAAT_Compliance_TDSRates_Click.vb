' Handles a ribbon menu click that imports TDS rate master records over ODBC into a new worksheet
' and formats them as a filtered table. Control runs through a guard check, saving an unsaved
' workbook, a confirmation prompt, opening an ADO connection picked by process bitness, and
' querying the TDSRate table into a recordset. It then logs the activity unless a rerun is
' flagged, and loads the recordset through a QueryTable onto a new sheet named Mst_TDSRate. After
' loading, it renames headers, turns flag values into Yes/No, formats the sheet and writes a
' placeholder when no rows came back. Excel's ScreenUpdating and DisplayAlerts are switched off
' during the work and restored before each early return and at the normal end.
Imports Microsoft.Office.Tools.Ribbon
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Every early Exit Sub below also skips the usage call at the end, so that call runs only when
    ''' control falls through the outer Try.
    ''' </summary>
    Private Sub Mnu_tCAAT_Compliance_TDSRates_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_TDSRates.Click
        Try
            TallyCrush()
            ' Returning here happens before any Excel setting is changed, so nothing needs
            ' restoring.
            If CrushTally = "Yes" Then
                Exit Sub
            End If

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim checkFilePath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                ' An unsaved workbook has no folder in its FullName. It is saved under a per-user
                ' temporary folder with the date and time added, e.g.
                ' "Book1_20240105_104205_317.xlsx". A failure here is ignored and the import goes on.
                If checkFilePath.Contains("\") Or checkFilePath.Contains("/") Then
                Else
                    Dim newFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & newFileName & ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook)
                End If
            Catch ex As Exception
            End Try

            ' DisplayAlerts was already turned off above, so declining must turn it back on before
            ' leaving.
            If MessageBox.Show("Do you want to import ""TDS Rates"" from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) <> Windows.Forms.DialogResult.Yes Then
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim ODBCCnn As Object = Nothing

            Try
                Dim cNames As String = Nothing
                Dim TableName As String = Nothing

                ' Each field keeps its "$" prefix in the SQL, so the QueryTable header row comes
                ' back with "$" names that are stripped later.
                cNames = "$TdsRateChallanCode,$TDSRateSection,$Notes,$SectionName,$AsOriginal,$IsActive,$MarkforDeletion,$IsForTCS,$Alterid,$SingleBillLimit"
                TableName = "TDSRate"
                STartProgressBar()
                Dim cQueryTable As Excel.QueryTable

                Dim I As Integer
                Dim RS As Object = Nothing

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, which picks the
                    ' matching DSN. Any failure to open is reported as the source not being open.
                    If IntPtr.Size = 4 Then
                        ODBCCnn = CreateObject("ADODB.Connection")
                        ODBCCnn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        ODBCCnn = CreateObject("ADODB.Connection")
                        ODBCCnn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                I = 1

                Try
                    RS = CreateObject("ADODB.Recordset")
                    ' CursorLocation 3 is ADO's client-side cursor, and the Open arguments 1 and 3
                    ' are a keyset cursor with optimistic locking. This gives the QueryTable a
                    ' fully fetched recordset.
                    RS.CursorLocation = 3
                    RS.Open("Select " & cNames & " from  " & TableName & " ", ODBCCnn, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A failed query restores the Excel state and closes the already opened
                    ' connection before returning, unlike the open failure above, where no
                    ' connection exists.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    If ODBCCnn IsNot Nothing Then ODBCCnn.Close()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try


                ' GFName is set even on a rerun, while the activity log fields below are filled
                ' only when TCAAT_Rerun_Status is not "Yes".
                GFName = "TDSRate"
                Try
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else
                        Try
                            GetCompanyName()
                        Catch ex As Exception
                        End Try
                        ' These shared fields are all assigned just before TCAAT_AddTo_Table(1) is
                        ' called. Each workbook lookup is wrapped so that a missing active
                        ' workbook leaves the old value in place instead of stopping the import.
                        ALgReActualFuncName = "TDSRate"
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
                        ALgReintFld = "TDS Rates"
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception
                End Try
                ' The new sheet becomes the active sheet, and every later ActiveSheet reference
                ' depends on that.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_TDSRate"
                Catch ex As Exception
                    ' A name clash falls back to a millisecond suffix, e.g. "Mst_TDSRate_317". A
                    ' second clash in the same millisecond would throw into the outer handler.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_TDSRate" & "_" & Now.Millisecond
                End Try
                Try
                    Call Delimiters()
                Catch ex As Exception
                End Try
                ' The QueryTable is bound to the open recordset at A1 of the new sheet. Refresh
                ' writes field names in row 1 and records below, so the connection can only be
                ' closed after Refresh.
                cQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                cQueryTable.Refresh()
                ODBCCnn.Close()

                ODBCCnn = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    ' The selection runs from A1 to the last contiguous non-empty header cell, so
                    ' only header text loses its "$".
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Dim nLastCellAddress As String = Globals.ThisAddIn.Application.ActiveSheet.usedrange.address
                    ' The used range address, e.g. "$A$1:$J$25", becomes "$A$2:$J$25".
                    ' Intersecting it with E:H then gives "$E$2:$H$25", which keeps the header row
                    ' out of the flag rewrite.
                    nLastCellAddress = nLastCellAddress.Replace("$A$1", "$A$2")
                    Globals.ThisAddIn.Application.Intersect(Globals.ThisAddIn.Application.ActiveSheet.Range(nLastCellAddress), Globals.ThisAddIn.Application.ActiveSheet.Range("E:H")).Select()
                    ' Only the flag columns E:H (As Original to Is For TCS) are rewritten. Whole-cell
                    ' matching leaves values such as "10" or "0.5" unchanged. Both 1 and -1 become
                    ' Yes, and 0 becomes No.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).select()

                    ' Fixed header text overwrites row 1 by position, so it assumes the column
                    ' order of cNames. Column C, from $Notes, is headed "Payment Type".
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "TDS Rate Challan Code"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "TDS Rate Section"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Payment Type"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Section Name"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "As Original"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Is Active"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Marked for Deletion"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Is For TCS"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Alter Id"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Single Bill Limit"

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes freezes everything above it,
                    ' which is the header row.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True ''headings
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Try
                        ' Column J holds Single Bill Limit, which gets the workbook's "Comma"
                        ' number style. A missing style is ignored.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("J:J").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("I2:J2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Catch ex As Exception
                    End Try

                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception
                    End Try
                    Try
                        Call HormoniseColName()
                        Call HormoniseWorksheetName()
                    Catch ex As Exception
                    End Try
                    Try
                        ' An empty first five cells in row 2 is taken to mean the query returned
                        ' no rows. The sheet is then cleared, including headers and filter values,
                        ' and left with only a message in A1.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents()
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                        End If
                    Catch ex As Exception
                    End Try
                    Call FreezeHeaderRow()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                If ODBCCnn IsNot Nothing Then ODBCCnn.Close()
            End Try
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
        End Try
        Try
            ' The usage record is started on a background task that is not awaited, built from the
            ' three ribbon labels. A failure inside it does not reach this Try.
            Task.Run(Function() GlobalFunctions.Add_MixPanel("Income Tax - " & Mnu_TCAAT_TDSRates.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_IncomeTax.Label))
        Catch ex As Exception
        End Try
    End Sub

End Class
