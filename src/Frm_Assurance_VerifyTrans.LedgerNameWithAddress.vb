' Copies every Tally ledger whose primary group is Sundry Debtors or Sundry Creditors, with its
' parent, address lines, state, country and pin code, into a new Excel worksheet. It then reshapes
' that sheet into an address report. The ledger method opens an ADODB connection through a DSN
' chosen by process bitness and runs a filtered client-side query. Unless the run is flagged as a
' rerun, it records the run through the shared activity-log fields and TCAAT_AddTo_Table. It then
' binds the recordset to a QueryTable on a new sheet named Address and refreshes it. Finally it
' formats the result, merges the five address columns into one wrapped column, or replaces
' everything with "No Records Found" when the query returns no rows.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Security.Cryptography
Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

#Region "Ledger Name with Address"

    ''' <summary>
    ''' Builds the address sheet in one pass; each stage has its own Try, so most cosmetic failures
    ''' are swallowed and the rest of the report still gets built.
    ''' </summary>
    Private Sub LedgerNameWithAddress()
        Try
            ' The outer Try swallows everything, while this inner one at least closes the progress
            ' bar when an unexpected error escapes the stages below.
            Try
                Dim SqlOdbcQryStr As String = Nothing
                Dim SqlConString As String = Nothing
                Dim SqlOdbcTableNm As String = Nothing
                ' Fields use Tally's $-prefixed ODBC names; the select order here fixes the column
                ' order that the header overwrite and the column-letter logic further down depend
                ' on.
                SqlOdbcQryStr = "$Name as [Ledger Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_Address1 as [Address1], $_Address2 as [Address2], $_Address3 as [Address3], $_Address4 as [Address4], $_Address5 as [Address5], $LedStateName as [State], $CountryName as [Country],$PinCode As [PinCode]"
                SqlOdbcTableNm = "Ledger"
                Dim ConnStatus As Excel.QueryTable
                'Opening the ODBC connection
                Dim Cn = Nothing
                Dim cRst = Nothing
                Try
                    'Sql connections
                    If IntPtr.Size = 4 Then
                        Cn = CreateObject("ADODB.Connection") '32 bit machine
                        Cn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        Cn = CreateObject("ADODB.Connection") '64 bit machine
                        Cn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception

                    ' A failed connection is reported as Tally not being open; the sub leaves
                    ' before any sheet is added, so the workbook is left untouched.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                End Try
                Dim j As Integer = 1

                Try
                    ' CursorLocation 3 is the ADO client-side cursor, so the whole result is
                    ' fetched locally before it is handed to Excel.
                    cRst = CreateObject("ADODB.Recordset")

                    'Updating the cursor location property of adodb
                    cRst.CursorLocation = 3

                    'fetching the data from odbc by query string and odbc connection
                    cRst.Open("Select " & SqlOdbcQryStr & " From " & SqlOdbcTableNm & " Where $_PrimaryGroup = 'Sundry Debtors' Or $_PrimaryGroup = 'Sundry Creditors'", Cn, 1, 3)
                    ' The result of HttpReplace is not needed, so any error from it is ignored
                    ' rather than allowed to abort the export.
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try


                ' GFName is shared state read elsewhere and identifies this report as "Address".
                GFName = Nothing
                GFName = "Address"
                Try
                    ' On a rerun, no activity-log entry is written; otherwise the function name,
                    ' report fields and the active workbook details are gathered and stored by
                    ' TCAAT_AddTo_Table(1).
                    If TCAAT_Rerun_Status = "Yes" Then

                    Else
                        Try
                            GetCompanyName()
                        Catch ex As Exception

                        End Try
                        ALgReActualFuncName = Nothing
                        ALgReActualFuncName = "Address"
                        ALgReFirstFld = Nothing
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = Nothing
                        ALgReSecFld = gReSecFld
                        ' Each workbook property is read in its own Try, so with no active
                        ' workbook the field simply stays Nothing and logging still proceeds.
                        Try
                            ActivityLogWrkBkName = Nothing
                            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                        Catch ex As Exception

                        End Try
                        Try
                            ActivityLogWrkShtName = Nothing
                            ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex As Exception

                        End Try
                        Try
                            ActivityLogFilePath = Nothing
                            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Catch ex As Exception

                        End Try

                        ALgReintFld = Nothing
                        ALgReintFld = "Audit-Exceptions"
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception

                End Try

                Try
                    ' Sheets.Add(Before, After) is called with only After, so the new sheet goes
                    ' right after the active one; if that fails it is added at Excel's default
                    ' place.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                End Try
                ' If a sheet named Address already exists, the current second is appended, for
                ' example "Address_37" at hh:mm:37.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Address"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Address" & "_" & Now.Second
                End Try
                Try

                    Delimiters()
                Catch ex As Exception

                End Try

                ' The recordset becomes the QueryTable's data source at A1; Refresh writes the
                ' header row and all rows, and only after that can the connection be closed.
                ConnStatus = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=cRst, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                ConnStatus.Refresh()
                Cn.Close()
                Cn = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' The header row is selected from A1 to its last contiguous cell so the "$"
                    ' prefixes from Tally field names can be stripped.
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    ' Headers are then written explicitly by position; columns 1 to 11 must match
                    ' the order of the select list.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Ledger Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Address1"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Address2"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Address3"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Address4"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Address5"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "State"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Country"
                    Globals.ThisAddIn.Application.Cells(1, 11).value = "PinCode"

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before FreezePanes freezes everything above it, keeping the
                    ' header row visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                    Try
                        ' Columns A to J are left-aligned across their whole height, not just the
                        ' data rows.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:J2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Dim UsedRows As Integer
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select
                            Globals.ThisAddIn.Application.Selection.AutoFilter
                        Catch ex As Exception

                        End Try
                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try
                        UsedRows = 0
                        ' UsedRows includes the header, so 1 header plus 40 ledgers gives 41 and
                        ' the fill below covers I2:I41.
                        UsedRows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count


                        Try
                            ' The merge runs only when row 2 has a value in any of A to C, that
                            ' is, when the query returned at least one ledger.
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing Then
                            Else

                                Globals.ThisAddIn.Application.DisplayAlerts = False
                                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                                Globals.ThisAddIn.Application.Columns("I:I").Select
                                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                                Globals.ThisAddIn.Application.Range("I1").Select
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Address"
                                Globals.ThisAddIn.Application.Range("I2").Select
                                ' From column I, RC[-5] to RC[-1] are D to H, i.e. Address1 to
                                ' Address5, joined with commas.
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=CONCATENATE(RC[-5],"","",RC[-4],"","",RC[-3],"","",RC[-2],"","",RC[-1])"
                                Globals.ThisAddIn.Application.Range("I2").Select
                                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=(Globals.ThisAddIn.Application.Range("I2:I" & UsedRows & "")))
                                Globals.ThisAddIn.Application.Range("I2:I" & UsedRows & "").Select
                                ' Pasting as values freezes the joined text; without it, deleting
                                ' D:H would leave the formulas pointing at removed cells.
                                Globals.ThisAddIn.Application.Selection.Copy
                                Globals.ThisAddIn.Application.Range("I2").Select
                                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                                Globals.ThisAddIn.Application.Application.CutCopyMode = False
                                Globals.ThisAddIn.Application.Range("I2").Select
                                Globals.ThisAddIn.Application.Columns("D:H").Select
                                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

                                Globals.ThisAddIn.Application.Range("D1").Select
                                Globals.ThisAddIn.Application.Columns("D:D").Select
                                Globals.ThisAddIn.Application.Selection.ColumnWidth = 60


                                'Wrap Text
                                Globals.ThisAddIn.Application.Columns("D:D").Select
                                ' Column D is widened and wrapped so long merged addresses stay
                                ' readable instead of spilling into the next columns.
                                With Globals.ThisAddIn.Application.Selection
                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                    .WrapText = True
                                    .Orientation = 0
                                    .AddIndent = False
                                    .IndentLevel = 0
                                    .ShrinkToFit = False
                                    .ReadingOrder = Excel.Constants.xlContext
                                    .MergeCells = False
                                End With

                                Globals.ThisAddIn.Application.Columns("D:D").Select
                                ' Comma runs left by blank address lines are removed longest
                                ' first; for example "12 Main St,,,," with four blank lines loses
                                ' ",,,," and becomes "12 Main St".
                                Globals.ThisAddIn.Application.Selection.Replace(What:=",,,,", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                                Globals.ThisAddIn.Application.Selection.Replace(What:=",,,", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                                Globals.ThisAddIn.Application.Selection.Replace(What:=",,", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                                Globals.ThisAddIn.Application.Range("A2").Select
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            ' After the merge, an empty row 2 across A to E means no ledgers
                            ' matched, so the whole grid is cleared and only a "No Records Found"
                            ' note is left.
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                ' A1:XFD1048576 spans every cell of a worksheet in the current
                                ' Excel format, so headers and formatting text are cleared as
                                ' well.
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                                Globals.ThisAddIn.Application.Selection.ClearContents
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                            End If

                        Catch ex As Exception

                        End Try
                        ' The cursor is returned to A1 so the user sees the top of the report.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                Catch ex As Exception
                    ' A failure during formatting still closes the progress bar and turns Excel's
                    ' alerts back on.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                ' The normal path ends by closing the progress bar and setting screen updating
                ' off.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = False
            Catch ex As Exception
                ' Closes the progress bar for any error not caught by the inner stages.
                EndProgressBar()
            End Try
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
