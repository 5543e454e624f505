' Pulls the ledger list from an ODBC data source into a new worksheet, then uses it to add Parent
' and Primary Group lookups to the trend-line sheet. LedgersList runs the query and lands the rows
' on a fresh sheet through an Excel QueryTable. It then formats that sheet and records its name in
' LedgersListName and its used row count in RCnt. Add_ParentAndPrimaryGroup calls LedgersList
' first because its VLOOKUP formulas read those two fields. It then turns the formulas into values
' and deletes the ledger sheet. Nearly every step acts on the active sheet and the current
' selection, so each Select call decides what the following lines change.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.XlListDataType
Imports Microsoft.Office.Interop.Excel.XlCellType


Partial Public Class Frm_PayRoll_Transactions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Most steps sit in their own Try with an empty handler, so a failing step is skipped and the
    ''' later steps still run; the ledger sheet is left active with A1 selected.
    ''' </summary>
    Private Sub LedgersList()
        Try
            Dim GodownQuery As String = Nothing
            ' The headers are overwritten by position later, so Add_ParentAndPrimaryGroup relies
            ' on this column order, not on these aliases: Parent must come second and Primary
            ' Group third.
            Dim GodownColumns As String = "$Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group]"
            GodownQuery = "ListofAllLedgers"

            Dim qt As Excel.QueryTable
            Dim cnADO As Object = Nothing
            Dim cmADO As Object = Nothing
            Dim i As Integer

            Try
                ' The process bitness picks the DSN: a 32-bit process (size 4) uses
                ' tconnectionstr1 and a 64-bit process (size 8) uses tconnectionstr. This is
                ' because an ODBC DSN must match the bitness of the process that opens it.
                If IntPtr.Size = 4 Then
                    cnADO = CreateObject("ADODB.Connection")
                    cnADO.Open("DSN=" & GlobalVariable1.tconnectionstr1 & ";")
                ElseIf IntPtr.Size = 8 Then
                    cnADO = CreateObject("ADODB.Connection")
                    cnADO.Open("DSN=" & GlobalVariable1.tconnectionstr & ";")
                End If
            Catch Ex As Exception
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            i = 1
            Try
                cmADO = CreateObject("ADODB.Recordset")
                ' Cursor location 3 puts the cursor on the client, which the recordset must be set
                ' to before Open.
                cmADO.CursorLocation = 3
                ' Opens a client-side cursor (3) that is keyset (1) with optimistic locking (3).
                ' If the connection failed above, cmADO is not open: the error is shown here,
                ' and it surfaces again at QueryTables.Add in the outer handler.
                cmADO.Open("Select " + GodownColumns + " From  " + GodownQuery + " ", cnADO, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch Ex As Exception
                ' This message appears for any failure to open the recordset, whatever the cause;
                ' the connection is closed only if it had reached the open state, 1.
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                If cnADO IsNot Nothing AndAlso cnADO.State = 1 Then cnADO.Close()
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' The added sheet becomes the active sheet, so every later ActiveSheet reference,
            ' including the query table target, points at it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_ListofLedgers"
                ' Keeps the name actually given to the sheet so it can be found again at the
                ' AutoFilter step.
                LedgersListName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch Exx As Exception
                ' Renaming throws when a sheet of that name already exists, so the current
                ' millisecond is appended, e.g. All_ListofLedgers_437.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_ListofLedgers" & "_" & Now().Millisecond
                LedgersListName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try

            Try
                ' Worksheets(ActiveSheet.Index) is the new sheet; the recordset is bound at A1, so
                ' the field headers land in row 1 and the data starts in row 2.
                qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(cmADO, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                ' cDs is reset to an empty DataSet here and is not filled by this method.
                cDs = New DataSet

                ' Refreshes synchronously so the rows are on the sheet before the recordset is closed
                ' and the formatting below runs.
                qt.Refresh(BackgroundQuery:=False)
            Finally
                ' Finally runs even when Add or Refresh throws; if either object was never
                ' created, the Close call throws and the outer handler takes over.
                cmADO.Close()
                cmADO = Nothing
                cnADO.Close()
            End Try

            Try
                ' Alerts are switched off for the formatting block and this method never switches
                ' them back on.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells.Item(1, 1).select()
                ' Selects from A1 rightwards to the last contiguous filled cell, which is the
                ' header row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Try
                    ' On Excel 14 only, strips "$" from the header cells, from A1 rightwards to
                    ' the last contiguous cell.
                    If msoffice = "Excel.Application.14" Then
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    End If
                Catch ex As Exception

                End Try
                ' The headers are rewritten by position whatever the source returned; column C
                ' gets Primary_Group with an underscore.
                Globals.ThisAddIn.Application.Cells.Item(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells.Item(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells.Item(1, 3).value = "Primary_Group"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop 'Only Excel.Application.14 version latest version - To autoFit Height

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                ' Row 2 must be selected first so that FreezePanes locks row 1 as the header.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                    .VerticalAlignment = XlVAlign.xlVAlignCenter
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow
                    .HorizontalAlignment = XlHAlign.xlHAlignCenter
                End With

                With Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font
                    .bold = True
                End With

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try
                    ' Selects A1 through the saved sheet name, so AutoFilter covers the contiguous
                    ' block around A1; if this fails, the sheet simply stays unfiltered.
                    Globals.ThisAddIn.Application.Worksheets(LedgersListName).Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try
                    ' If the first five cells of row 2 are all empty, the query returned no rows.
                    ' The whole grid is then cleared and a message is left in A1.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' Clears every cell on the sheet, headers included, before the message is
                        ' written.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception
                End Try

                ' Counts the header row too, so the "No Records Found" case gives 1.
                RCnt = (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch Ex As Exception

            End Try

        Catch ex As Exception
            ' Runs only when the outer block throws. Errors between the DisplayAlerts and
            ' DisplayAlerts lines are caught by their own handler and never reach here.
            EndProgressBar()
        End Try

    End Sub


    ''' <summary>
    ''' Adds Parent and PrimaryGroup columns to the sheet named TrendLine_SheetName by looking up
    ''' the names in its column A against the ledger sheet. Each added column is then removed again
    ''' when its status flag is not "True". Screen updating is switched off here and is not switched
    ''' back on.
    ''' </summary>
    Private Sub Add_ParentAndPrimaryGroup()
        Dim r As Integer
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' This call must come first, because it sets LedgersListName and RCnt, which the formulas
        ' below use.
        Call LedgersList()
        Try
            Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
            ' r counts the used rows of the trend sheet, header included, and is the last row the
            ' formulas fill; for example, r = 50 fills B2:C50.
            r = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
            ' Each insert pushes column B rightwards, so two inserts leave B and C empty and move
            ' the old column B to D.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            ' RC[-1] is column A of the same row. The table spans rows 2 to RCnt and columns 1 to
            ' 3 of the ledger sheet, so RCnt = 120 gives A2:C120. Index 2 returns Parent, and the
            ' final 0 demands an exact match, so a name that is not found gives #N/A.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & LedgersListName & "!R2C1:R" & RCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            ' From column C, RC[-2] again points at column A; index 3 returns Primary Group.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & LedgersListName & "!R2C1:R" & RCnt & "C3,3,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
            Try
                ' Copies both formulas down to row r, and the relative references shift with each
                ' row; if this fails, the error is ignored and only row 2 holds formulas.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & r & ""))
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & r & "").Select()
            ' Pasting values replaces the formulas with their results. This is needed because the
            ' ledger sheet is deleted below, and formulas that still pointed at it would turn into
            ' reference errors.
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False _
        , Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False


            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' The ledger sheet is only a temporary lookup source; with alerts off, it is deleted
            ' without a confirmation prompt.
            Globals.ThisAddIn.Application.Sheets(LedgersListName).Delete()
            Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
        Catch ex As Exception
            ' On any error above, this path still tries to delete the ledger sheet and return to
            ' the trend sheet, so the temporary sheet is not left behind.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.Sheets(LedgersListName).Delete()
            Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
        End Try

        Try
            ' The flag is compared as text, so any value other than "True" removes the column.
            If DB_Trendline_PrimaryGroupStatus = "True" Then
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                ' Searches row 1 for a cell whose whole text is PrimaryGroup; if none is found,
                ' Find returns Nothing, Select throws, and the handler skips the deletion.
                Globals.ThisAddIn.Application.Selection.Find(What:="PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, _
                             LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False _
        , SearchFormat:=False).Select()

                ' The address of the found header has the form "$C$1"; the result of REMOVEALPHA
                ' is used as both ends of a Columns range, so exactly one column is deleted.
                Dim tmpField As String = Globals.ThisAddIn.Application.Selection.Address
                tmpField = REMOVEALPHA(tmpField)
                Globals.ThisAddIn.Application.ActiveSheet.Columns("" & tmpField & ":" & tmpField & "").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            End If
        Catch ex As Exception

        End Try

        Try
            ' The same steps run for Parent. The whole-cell match keeps it from hitting the
            ' PrimaryGroup header, and because the column is found by its text, the earlier
            ' deletion does not affect it.
            If DB_Trendline_ParentStatus = "True" Then
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:="Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, _
                             LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False _
        , SearchFormat:=False).Select()
                Dim tmpField As String = Globals.ThisAddIn.Application.Selection.Address
                tmpField = REMOVEALPHA(tmpField)
                Globals.ThisAddIn.Application.ActiveSheet.Columns("" & tmpField & ":" & tmpField & "").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
