' Pulls every ledger's name, parent and primary group from an ODBC source into a new worksheet,
' then copies the parent and primary group next to each row of the trend-line sheet.
' Add_ParentAndPrimaryGroup calls LedgersList first, because LedgersList sets the shared
' LedgersListName and RCnt that the lookup formulas depend on. The lookups are frozen to plain
' values, and only then is the ledger sheet deleted. Afterwards each added column is kept only if
' its DB_Trendline status flag is the string "True".
Imports System.Resources
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic

Partial Public Class Frm_JournalReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the ledger query into a new sheet and sets LedgersListName and RCnt. When row 2 is
    ''' empty, the sheet is left holding only "No Records Found".
    ''' </summary>
    Private Sub LedgersList()
        Try
            Dim TDLReportName As String = Nothing
            Dim FetchValues As String = "$Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group]"
            TDLReportName = "ListofAllLedgers"
            Dim qt As Excel.QueryTable

            ' Late-bound Object variables, so the COM ADODB objects can be created by ProgID
            ' without a typed reference.
            Dim cn = Nothing
            Dim rs = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. ODBC drivers must
                ' match the process's bitness, so each case opens its own DSN. If the connection
                ' fails, the error is passed on to the outer handler.
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                Throw
            End Try
            Try
                ' Any error from HttpReplace is ignored so the load goes on, here and at the other
                ' bare calls below.
                HttpReplace()
            Catch ex As Exception
            End Try
            ' 3 is ADO's adUseClient, a client-side cursor.
            Const adUseClient As Integer = 3
            Dim firstRow As Integer = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                rs.CursorLocation = adUseClient ' Set the CursorLocation property of the Recordset object to adUseClient.
                ' The literals are ADO's adOpenKeyset (1) and adLockOptimistic (3). Failures here
                ' are swallowed, so rs may reach the QueryTable step unopened; any resulting error
                ' then surfaces in the outer handler.
                rs.Open("Select " & FetchValues & " From  " & TDLReportName & " ", cn, &H1, &H3) ' Open method of the Recordset object to execute an SQL statement and returns records into it.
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
            ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference in this
            ' method relies on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_ListofLedgers"
                LedgersListName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Naming fails if the sheet name is already taken, so a suffix from
                ' Now.Millisecond (0 to 999) is added, e.g. "All_ListofLedgers_417". A second
                ' clash throws to the outer handler.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_ListofLedgers_" & Now.Millisecond
                LedgersListName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            Try
                ' The recordset itself is the QueryTable's connection, with the results written
                ' from A1 of the new sheet.
                qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet()
                qt.Refresh()
            Finally
                ' State 0 is adStateClosed, so only an open recordset is closed. The Finally
                ' releases both objects even if the refresh throws.
                If rs IsNot Nothing AndAlso rs.State <> 0 Then rs.Close()
                rs = Nothing
                If cn IsNot Nothing Then cn.Close()
                cn = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects row 1 from A1 to the last filled cell to its right, which is the header
                ' range.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                Try
                    ' The "$" strip runs only when msoffice holds exactly "Excel.Application.14".
                    If msoffice = "Excel.Application.14" Then
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    End If
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary_Group"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' With row 2 selected, FreezePanes locks everything above it, so the header row
                ' stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try
                    ' The check covers columns A to E even though the query returns three fields.
                    ' It counts as empty only when all five row-2 cells are blank.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' A1:XFD1048576 is the whole grid of a modern worksheet, so every cell is
                        ' cleared before the message is written.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception
                End Try
                ' RCnt includes the header. For example, 1 header + 250 ledgers gives 251, which
                ' becomes the R251 bound of the lookup range.
                RCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Any error not caught inside ends the progress bar here and is reported.
            EndProgressBar()
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Must run after TrendLine_SheetName names an existing sheet whose column A holds ledger
    ''' names. Screen updating is switched off here and is not switched back on in this method.
    ''' </summary>
    Private Sub Add_ParentAndPrimaryGroup()
        Dim r As Integer
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Call LedgersList()
        Try
            Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
            ' Row count is taken before inserting columns. Inserting columns does not change it,
            ' and it sets how far the formulas are filled.
            r = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
            ' Two inserts at column B push the old column B to D, leaving B and C empty for the
            ' two lookups.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            '*******************************New Col
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            ' From B, RC[-1] is column A. The exact-match VLOOKUP (last argument 0) returns column
            ' 2 of the ledger table, the parent. With RCnt = 251 the table is R2C1:R251C3. A name
            ' missing from the table yields #N/A.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & LedgersListName & "!R2C1:R" & RCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            ' From C, RC[-2] is again column A. Index 3 returns the primary group.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & LedgersListName & "!R2C1:R" & RCnt & "C3,3,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
            Try
                ' An AutoFill failure is ignored, which leaves only row 2 filled with formulas.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & r & ""))
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & r & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            ' Pasting values replaces the formulas. This must happen before the ledger sheet is
            ' deleted, or every lookup would turn into #REF!.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False _
        , Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False


            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' DisplayAlerts is False, so the delete runs without Excel's confirmation prompt.
            Globals.ThisAddIn.Application.Sheets(LedgersListName).Delete()
            Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
        Catch ex As Exception
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' On any failure above, the temporary ledger sheet is still removed and the trend-line
            ' sheet reselected.
            Globals.ThisAddIn.Application.Sheets(LedgersListName).Delete()
            Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
        End Try

        Try
            ' Only the exact string "True" keeps the column. Any other value, including empty,
            ' deletes it.
            If DB_Trendline_PrimaryGroupStatus = "True" Then
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                ' Whole-cell matching finds the header wherever it now sits in row 1. If the
                ' header is missing, Find returns Nothing, .Select throws, the Catch swallows the
                ' error, and no column is deleted.
                Globals.ThisAddIn.Application.Selection.Find(What:="PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, _
                             LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False _
        , SearchFormat:=False).Select()

                ' The header cell's address is passed through REMOVEALPHA, and the result is used
                ' as both ends of a Columns range.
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
                ' The whole-cell match means "Parent" cannot hit the "PrimaryGroup" header. The
                ' lookup by name also keeps this step correct after the primary group column has
                ' been removed.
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
