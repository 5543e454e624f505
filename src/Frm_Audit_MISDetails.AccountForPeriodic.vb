' Fills two lookup columns on an Excel worksheet and loads a list of ledger names from an ODBC
' source, both as private helpers of the audit form. AccountForPeriodic works on the worksheet
' named by Act_ShtName through the add-in's Excel Application object. It looks up each column A
' key in the sheet named by Deleted_ShtName1 and stores the results as plain values. It then
' formats the sheet, sorts it and blanks any lookup errors. Before that call, the class-level
' values Act_ShtName, Deleted_ShtName1 and LedgersCnt must hold the sheet names and the last row
' of the lookup table. FixedAssets4Ledgers refills the shared Ary_FixedAssetsLedgers list from an
' ODBC query.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports WINCER_PF
Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub AccountForPeriodic()
        Try
            Dim ActRowsCnt As Integer
            Globals.ThisAddIn.Application.Sheets(Act_ShtName & "").Select()
            ' The used range's row count includes the header row, so the data runs from row 2 to
            ' ActRowsCnt, provided the used range starts at row 1.
            ActRowsCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
            Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
            ' RC[-4] from column E refers to column A of the same row. The table is
            ' A2:C{LedgersCnt} on the lookup sheet, so if LedgersCnt is 50 the range is A2:C50.
            ' The formula returns that table's column 2 and requires an exact match.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-4]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
            ' RC[-5] from column F also refers to column A; this formula returns column 3 of the
            ' same table.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-5]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F2").Select()

            ' Any AutoFill failure is ignored, so the value conversion below still runs on
            ' whatever formulas exist.
            Try
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F" & ActRowsCnt & ""))
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F" & ActRowsCnt & "").Select()
            ' Pasting values over the formulas fixes the results, so the later sort cannot shift
            ' the references. Unmatched keys become #N/A constants, which the Replace calls below
            ' clear.
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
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
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Extends the selection from A1 to the last contiguous filled header cell on the
            ' right, then centres those headers.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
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
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName & "").Sort.SortFields.Clear
            ' Sorts by column B in descending order. Because the range includes row 1 and Header
            ' is xlYes, the header row stays in place.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & ActRowsCnt & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlDescending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName & "").Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & ActRowsCnt & ""))
                .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Constants.xlBoth
                .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
        Catch ex As Exception
            ' If any step above fails, this handler still tries to blank error values in E:F.
            ' DisplayAlerts is off so Excel shows no dialogs during Replace.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="#REF!", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Catch
            End Try
        End Try
        ' These clean-up blocks run whether or not the main block failed. Each one swallows its
        ' own errors, so a failure in one block does not stop the next. For example, a column A
        ' key missing from the lookup sheet ends up as an empty cell instead of #N/A.
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
            ' This removes #REF! results, which the lookups produce when the lookup table range is
            ' invalid.
            Globals.ThisAddIn.Application.Selection.Replace(What:="#REF!", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
    End Sub

    Private Sub FixedAssets4Ledgers()
        Try
            ' The list is cleared first, so repeated calls do not accumulate duplicates. If any
            ' later step fails, the list is left empty.
            Ary_FixedAssetsLedgers.Clear()

            Dim Ledger_ODBC_Conn As New OdbcConnection
            Dim Ledger_ODBC_DataTable As DataTable
            Dim Ledger_Odbc_dataAdapter As OdbcDataAdapter
            Dim Ledger_strSQL As String
            Ledger_ODBC_DataTable = New DataTable

            Try
                ' An IntPtr.Size of 4 means a 32-bit process and 8 means a 64-bit process, and
                ' each picks the DSN registered for that bitness. Any other size leaves the bare
                ' connection from the declaration, whose Open fails and is caught by the outer
                ' handler.
                If IntPtr.Size = 4 Then
                    Ledger_ODBC_Conn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Ledger_ODBC_Conn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            Ledger_strSQL = ""
            Ledger_strSQL = "Select $Name From Ledger Where $_PrimaryGroup = 'Fixed Assets'"

            Try
                Ledger_ODBC_Conn.Open()
                Ledger_Odbc_dataAdapter = New OdbcDataAdapter(Ledger_strSQL, Ledger_ODBC_Conn)
                Ledger_Odbc_dataAdapter.Fill(Ledger_ODBC_DataTable)
            Finally
                Ledger_ODBC_Conn.Close()
            End Try

            For Each dr As DataRow In Ledger_ODBC_DataTable.Rows
                ' Only one column is selected, so dr(0) is the ledger name. It is added as an
                ' Object, without conversion.
                Ary_FixedAssetsLedgers.Add(dr(0))
            Next

        Catch ex As Exception
        End Try
    End Sub

End Class
