' Pulls every ledger's name, parent and primary group from an ODBC data source into a new
' worksheet, then uses that sheet to add Parent and PrimaryGroup columns to another sheet.
' ListOfLedgers opens the connection, loads the recordset through an Excel QueryTable, formats the
' sheet, and stores its name in Deleted_ShtName1 and its used row count in LedgersCnt.
' AddParentAndPrimaryGroup reads those two shared values to build VLOOKUP formulas against the
' ledger sheet, freezes the results as values, and then deletes the ledger sheet, so it needs
' ListOfLedgers to have run first. Connection and query errors show a message and end the progress
' bar; most other errors are swallowed.
Imports System.Runtime.InteropServices.ComTypes
Imports Excel = Microsoft.Office.Interop.Excel
Imports Mixpanel
Imports System.Net.Http
Imports System.Web.Script.Serialization
Imports System.Drawing.Drawing2D
Imports System.Security.Cryptography
Imports T_CAAT.Universal
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_Queries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills columns B and C of the sheet named by Act_ShtName with each row's parent and primary
    ''' group, looked up by the ledger name in column A, then removes the ledger sheet whether or
    ''' not the work succeeded.
    ''' </summary>
    Private Sub AddParentAndPrimaryGroup()
        Call STartProgressBar()
        Try
            Globals.ThisAddIn.Application.Sheets(Act_ShtName & "").Select()
            ' Row count of the used range, header included; it sets how far down the lookup
            ' formulas are filled.
            Dim LastCellMrJoin As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            ' The lookup table spans rows 2 to LedgersCnt, columns A to C of the ledger sheet, so
            ' its header row is skipped; with LedgersCnt = 501 that is R2C1:R501C3, which holds
            ' 500 ledgers. Index 2 returns Parent, the final 0 demands an exact name match, and
            ' RC[-1] is column A of the same row.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            ' Same table with index 3 for the primary group; RC[-2] points back from column C to
            ' column A.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
            ' The fill reaches the sheet's last used row. Any AutoFill error is ignored, which
            ' leaves only the row-2 formulas, and the routine carries on.
            Try
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & LastCellMrJoin & ""))
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & LastCellMrJoin & "").Select()
            ' The formulas are replaced by their values because the ledger sheet they refer to is
            ' deleted at the end; deleting it first would turn every lookup into #REF!.
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            ' Clears the copy marquee so the copied range is let go before further selections.
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:C").Select
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Constants.xlLeft
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' Selects from A1 rightwards to the last filled header cell, which is the header row.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Constants.xlBoth
                .VerticalAlignment = Constants.xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Constants.xlContext
                .MergeCells = False
            End With
            ' This second block overrides the alignment set by the first one, so the header cells
            ' end up centred both ways.
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Constants.xlCenter
                .VerticalAlignment = Constants.xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Constants.xlContext
                .MergeCells = False
            End With
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:C").Select
                ' A name with no match on the ledger sheet yields #N/A; matching the whole cell
                ' blanks those, so unmatched rows keep empty Parent and PrimaryGroup cells.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=XlLookAt.xlWhole,
                            SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' Called with no arguments, AutoFilter toggles the filter on the region around A1.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
            ' When any step above fails, the ledger sheet is removed without Excel's delete
            ' confirmation, the progress bar is closed and the error text is shown.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets(Deleted_ShtName1 & "").Delete()
            Call EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Try
            ' On the normal path this removes the ledger sheet, which only served as the lookup
            ' source. On the error path the sheet is already gone, and the resulting error is
            ' swallowed.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets(Deleted_ShtName1 & "").Delete()
        Catch ex As Exception

        End Try
        Call EndProgressBar()
    End Sub

    ''' <summary>
    ''' Releases the COM wrapper for obj and forces a garbage collection; the Finally runs the
    ''' collection even when the release throws, for example for an object that is not a COM object.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Builds a new worksheet listing every ledger's name, parent and primary group. It leaves the
    ''' sheet's name in Deleted_ShtName1 and its row count in LedgersCnt for
    ''' AddParentAndPrimaryGroup.
    ''' </summary>
    Private Sub ListOfLedgers()
        ' Errors that the inner blocks do not handle end the routine here with no message.
        Try
            Dim Conn As Object = Nothing
            Dim Rs As Object = Nothing
            Dim qry As Excel.QueryTable

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each bitness
                ' uses its own registered DSN. Any other size leaves Conn as Nothing.
                If IntPtr.Size = 4 Then
                    Conn = CreateObject("ADODB.Connection")
                    Conn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    Conn = CreateObject("ADODB.Connection")
                    Conn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection is reported as the data source not being open. Screen
                ' updating is restored because the routine exits early.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            Dim intx As Integer = 1
            Try
                Rs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, which gives a client-side cursor; the Open arguments 1 and 3
                ' are adOpenKeyset and adLockOptimistic. The query gives the $-prefixed fields
                ' readable column names.
                Rs.CursorLocation = 3
                Rs.Open("Select $Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group] From  ListofAllLedgers", Conn, 1, 3)

            Catch ex As Exception
                ' A failed query closes the already open connection before taking the same early
                ' exit as a failed connect.
                Conn.Close()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            GFName = "List of Ledgers"
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' The rename throws if a sheet named ListofLedgers already exists, and the
                ' fallback adds the current millisecond, for example ListofLedgers_347. Whichever
                ' name succeeds is kept in Deleted_ShtName1 so the sheet can be found and deleted
                ' later.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofLedgers"

                Deleted_ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofLedgers" & "_" & Now.Millisecond
                Deleted_ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' Binds the open recordset to a QueryTable anchored at A1 of the new sheet. Refresh
            ' copies the rows into cells, after which the recordset and connection are no longer
            ' needed and are closed.
            qry = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            qry.Refresh()
            Rs.Close()
            Conn.Close()
            Conn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Dim lr As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                lr.Select()
                Try
                    ' Only when msoffice equals this version string are "$" characters stripped
                    ' from the header row. The headers are then overwritten with fixed text in
                    ' every case.
                    If msoffice = "Excel.Application.14" Then
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart _
                                                                          , SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False _
                                                                          , SearchFormat:=False, ReplaceFormat:=False)
                    End If
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"


                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                ' Row 2 is selected, so freezing panes keeps the header row in view while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


                Try
                    ' Empty cells in row 2 mean the query returned no ledgers. The whole sheet is
                    ' then cleared and replaced by a single message cell.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception

                End Try


                ' The count includes the header row, so with data it is the ledger count plus one.
                ' AddParentAndPrimaryGroup uses it as the last row of its lookup table.
                LedgersCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

    End Sub

End Class
