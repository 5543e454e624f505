' Builds a temporary worksheet of ledger names with their parent and primary group, read through
' an ODBC data source, and uses it to add Parent and PrimaryGroup columns to the trend-line sheet.
' LedgersList opens the connection and recordset, loads the rows onto a new sheet through a
' QueryTable, formats that sheet, and stores its name and used-row count in LedgersListName and
' RCnt. Add_ParentAndPrimaryGroup calls it first, because its VLOOKUP formulas are built from
' those two fields. It then turns the lookups into plain values, deletes the temporary sheet and
' drops either new column when its status flag is not "True".
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32
Imports System.Net.Mail
Imports System.Security.Cryptography

Partial Public Class Frm_PurcReg_Basic
    Inherits System.Windows.Forms.Form
    Private Sub LedgersList()
        Try
            Dim MasterName As String = Nothing
            Dim SelectMaster As String
            ' Three fields are selected and aliased, so the sheet gets three columns in this
            ' order: A is the name, B the parent and C the primary group.
            SelectMaster = "$Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group]"
            MasterName = "ListofAllLedgers"
            Dim CON As Object = Nothing, Rs As Object = Nothing, i As Integer, X As Integer
            Dim QT As QueryTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the data source
                ' name is chosen to match the process bitness. If the open fails, the error is
                ' swallowed and CON stays Nothing.
                If IntPtr.Size = 4 Then 'if 32 bit
                    CON = CreateObject("ADODB.Connection") : CON.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then 'if 64 bit
                    CON = CreateObject("ADODB.Connection") : CON.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            i = 1
            Try
                ' CursorLocation 3 asks ADO for a client-side cursor, which lets the recordset be
                ' handed to an Excel QueryTable as its connection.
                Rs = CreateObject("ADODB.Recordset") : Rs.CursorLocation = 3 : Rs.Open("Select " & SelectMaster & " From  " & MasterName & " ", CON, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            With Globals.ThisAddIn.Application.ActiveWorkbook
                .Sheets.Add()
            End With
            ' Excel refuses a sheet name that already exists in the workbook. On that error the
            ' name gets the current millisecond (0 to 999) as a suffix, and LedgersListName
            ' records whichever name was actually applied.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_ListofLedgers"
                LedgersListName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_ListofLedgers_" & Now.Millisecond
                LedgersListName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' The QueryTable takes the open recordset as its source and writes it from A1 of the
            ' active sheet, header row first.
            QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New Data.DataSet
            Try
                QT.Refresh()
            Finally
                ' The recordset and connection are closed only after Refresh has pulled the rows onto the sheet or has failed.
                Try
                    Rs.Close() : Rs = Nothing
                Catch ex As Exception
                End Try
                CON.Close() : CON = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Extends the selection from A1 rightward to the last filled cell of the header
                ' row, so the Replace below touches only the header cells.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Try
                    ' The dollar sign is stripped only when msoffice holds exactly this string. In
                    ' any case, the three header cells are overwritten by the next lines.
                    If msoffice = "Excel.Application.14" Then
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    End If
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary_Group"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                ' Freezing panes with row 2 selected keeps the header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select() : Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()

                Catch ex As Exception

                End Try
                Try
                    ' When the first five cells of row 2 are all empty, the query returned no data
                    ' rows. The whole sheet is then cleared and left with a single message in A1.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try

                ' RCnt is the last data row of the lookup table. For example, a header plus 100
                ' ledgers gives 101, and Add_ParentAndPrimaryGroup builds the range R2C1:R101C3
                ' from it.
                RCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select() : Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Only errors that escape the inner handlers reach this point, and then the progress
            ' bar is ended.
            EndProgressBar()
        End Try
    End Sub

    Private Sub Add_ParentAndPrimaryGroup()
        Dim r As Integer
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Must run first, because it creates the lookup sheet and sets the LedgersListName and
        ' RCnt values used in the formulas below.
        Call LedgersList()
        Try
            Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
            ' r is taken before the columns are inserted. Inserting columns does not change the
            ' row count, so r still marks the last row to fill.
            r = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
            ' Two inserts at column B push the original column B and everything after it two
            ' places right, leaving B and C empty for the new fields. Column A stays as the ledger
            ' name used as the lookup key.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            '*******************************New Col
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            ' RC[-1] in B and RC[-2] in C both point to column A of the same row. Column index 2
            ' returns Parent and 3 returns Primary Group, and the final 0 requires an exact match,
            ' so a missing ledger gives #N/A.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & LedgersListName & "!R2C1:R" & RCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & LedgersListName & "!R2C1:R" & RCnt & "C3,3,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
            Try
                ' AutoFill copies the two formulas down to row r, with each row's relative
                ' references pointing to its own ledger name.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & r & ""))
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & r & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            ' Pasting the cells onto themselves as values removes the dependency on the lookup
            ' sheet. Without this, deleting that sheet would turn every result into #REF!.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False _
        , Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False


            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' With alerts off, Sheet.Delete runs without a confirmation prompt that would
            ' otherwise stop the macro.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.Sheets(LedgersListName).Delete()
            Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
        Catch ex As Exception
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' On any failure above, the temporary sheet is still removed and the trend-line sheet
            ' is reselected, so the workbook is not left on the lookup sheet.
            Globals.ThisAddIn.Application.Sheets(LedgersListName).Delete()
            Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
        End Try

        Try
            ' Only the exact string "True" keeps the column. Any other value, including an empty
            ' one, deletes it.
            If DB_Trendline_PrimaryGroupStatus = "True" Then
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                ' The column is found by its header text rather than by a fixed position, so it is
                ' located correctly whatever the earlier steps did to the layout. If the header is
                ' absent, the call fails and the Catch below skips the deletion.
                Globals.ThisAddIn.Application.Selection.Find(What:="PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, _
                             LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False _
        , SearchFormat:=False).Select()

                ' The address of the found header cell is passed through REMOVEALPHA, and the
                ' result is used as the column key for the delete.
                Dim tmpField As String = Globals.ThisAddIn.Application.Selection.Address
                tmpField = REMOVEALPHA(tmpField)
                Globals.ThisAddIn.Application.ActiveSheet.Columns("" & tmpField & ":" & tmpField & "").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            End If
        Catch ex As Exception

        End Try

        Try
            If DB_Trendline_ParentStatus = "True" Then
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                ' The whole-cell match on "Parent" does not hit "PrimaryGroup", and this search
                ' runs after any earlier deletion has already shifted the columns, so it still
                ' finds the right one.
                Globals.ThisAddIn.Application.Selection.Find(What:="Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, _
                             LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False _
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
