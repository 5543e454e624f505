' LedgersList opens an ADO connection through an ODBC data source chosen by process bitness and
' queries the ListofAllLedgers collection for each ledger's name, parent and primary group. It
' lands the recordset on a newly added worksheet through a QueryTable, then relabels and formats
' that sheet. It leaves the sheet's name in LedgersListName and its used row count in RCnt.
' Add_ParentAndPrimaryGroup calls LedgersList first and then relies on both values. It fills
' Parent and PrimaryGroup columns on the TrendLine_SheetName sheet by VLOOKUP, turns them into
' values and deletes the list sheet. It then drops either column whose status flag is not "True".
Imports System.Drawing.Drawing2D
Imports System.Linq.Expressions
Imports System.Management
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.CompilerServices
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32.TaskScheduler
Imports Mixpanel
Imports Newtonsoft.Json
Imports T_CAAT.GlobalVariable1
Imports WINCER_GRD.LicenseProvider


Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pulls every ledger from the ListofAllLedgers collection onto a new sheet and formats it.
    ''' Most steps swallow their own errors; only an error escaping them reaches EndProgressBar.
    ''' </summary>
    Private Sub LedgersList()
        Try
            Dim simpleGroupName As String = Nothing 'Variable to store the User given Group name
            Dim str_M2 As String
            ' The three aliased fields land in columns A, B and C in this order, which the VLOOKUP
            ' column indexes 2 and 3 in Add_ParentAndPrimaryGroup depend on.
            Dim str_M3 As String = "$Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group]"
            Dim collectionTableName As String = Nothing
            simpleGroupName = "ListofAllLedgers"
            Dim CN As Object = Nothing
            Dim RS As Object = Nothing
            Dim RowCnt As Integer
            Dim qt As Microsoft.Office.Interop.Excel.QueryTable
            'Opens the connection to Tally ODBC
            Try
                ' The DSN has to match the process bitness: 4-byte pointers mean a 32-bit process,
                ' 8-byte a 64-bit one. A failed open is reported to the user and ends the list.
                If (IntPtr.Size = 4) Then
                    CN = CreateObject("ADODB.Connection")
                    CN.Open("DSN=TallyODBC_9000;")
                ElseIf (IntPtr.Size = 8) Then
                    CN = CreateObject("ADODB.Connection")
                    CN.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' The rethrow skips sheet creation and reaches the outermost Catch, which only
                ' calls EndProgressBar.
                Throw
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' The Finally below closes the recordset and connection whether the query, the sheet
            ' creation or the refresh succeeds or throws.
            Try
            RowCnt = 1
            Try
                RS = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient. In the Open below, 1 is adOpenKeyset and 3 is
                ' adLockOptimistic.
                RS.CursorLocation = 3
                ' With the values above, the text sent is "Select $Name as [Name], $Parent as
                ' [Parent],$_PrimaryGroup as [Primary Group] From  ListofAllLedgers ".
                RS.Open("Select " & str_M3 & " From  " & simpleGroupName & " ", CN, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' The Finally still runs first and closes the connection before the error reaches
                ' the outermost Catch.
                Throw
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Every step below works on ActiveSheet, which is the sheet just added.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_ListofLedgers"
                ' The name is read back from the sheet rather than assumed, because
                ' Add_ParentAndPrimaryGroup builds its VLOOKUP range and its delete from
                ' LedgersListName.
                LedgersListName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' A sheet named All_ListofLedgers already exists, so a 0–999 millisecond suffix is
                ' added, for example All_ListofLedgers_427. A clash here is not retried.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_ListofLedgers" & "_" & Now.Millisecond
                ' If this rename also throws, LedgersListName keeps its earlier value and the
                ' error leaves through the Finally to the outermost Catch.
                LedgersListName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' Sheets.Add made the new sheet active, so the QueryTable targets its A1.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet()
            ' Row 1 of the result is treated as the header row by every formatting step below.
            qt.Refresh()
            Finally
            ' Closed only after Refresh, because the QueryTable reads the recordset through this
            ' connection.
            If RS IsNot Nothing AndAlso RS.State <> 0 Then RS.Close()
            If CN IsNot Nothing AndAlso CN.State <> 0 Then CN.Close()
            RS = Nothing
            CN = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' A1 through the last filled cell to its right is the header row, and it is the
                ' range the Replace below acts on.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Try
                    ' The "$" is stripped from the header row only for this msoffice value.
                    If msoffice = "Excel.Application.14" Then
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart,
                     SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    End If
                Catch ex As Exception

                End Try

                ' The fixed headers are written after the Replace, so they overwrite whatever the
                ' query produced.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"

                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary_Group"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                ' Column widths are fitted again after the header is bolded, so the widths also
                ' account for the bold font.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Row 2 must be selected first, so the freeze keeps row 1 visible as the header.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' This second fit follows the bold header, whose text can be wider than in the
                ' first fit.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select
                    ' Filtering from A1 covers the contiguous block around it. A failure leaves
                    ' the sheet unfiltered and does not stop the rest.
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception

                End Try

                Try
                    ' Both calls share one Try, so an error in the first one also skips the
                    ' second.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' All five cells of row 2 empty is taken to mean the query returned no rows.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                       Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                       Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' This is the whole grid of a 1,048,576 × 16,384 sheet.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        ' After the clear, only A1 is used, so RCnt below becomes 1.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception

                End Try
                ' Counts the header too, so an empty result gives 1.
                RCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                ' DisplayAlerts stays False here. Btn_OK_Click sets it back to True once the
                ' chosen report routine returns.
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' This Catch sees only the rethrows from the connection and query steps and errors
            ' outside the inner blocks that swallow their own.
            EndProgressBar()
        End Try
    End Sub


    ''' <summary>
    ''' LedgersList must run first, because the formulas and the sheet delete use the
    ''' LedgersListName and RCnt it sets.
    ''' </summary>
    Private Sub Add_ParentAndPrimaryGroup()
        Dim r As Integer
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Both settings are restored by Btn_OK_Click, not by this method.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Call LedgersList()
        Try
            Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
            ' r counts the header row too, so the formulas are filled down to row r, the last used
            ' row.
            r = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
            ' Each insert at column B pushes the old column B one place right, so after two
            ' inserts B and C are empty.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            ' With LedgersListName All_ListofLedgers and RCnt 251 this gives
            ' =VLOOKUP(RC[-1],All_ListofLedgers!R2C1:R251C3,2,0): an exact match of column A
            ' against the list's names returns its parent. A name not in the list gives #N/A.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & LedgersListName & "!R2C1:R" & RCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            ' From column C, RC[-2] also points at column A. Index 3 returns the primary group.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & LedgersListName & "!R2C1:R" & RCnt & "C3,3,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
            Try
                ' An AutoFill error is ignored, and the copy and paste below still run on B2:C of
                ' row r.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & r & ""))
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & r & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            ' Pasting values replaces the formulas with their results, so deleting the list sheet
            ' below leaves the results in place.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False _
        , Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False


            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' DisplayAlerts is False, so the sheet is deleted without a confirmation prompt.
            Globals.ThisAddIn.Application.Sheets(LedgersListName).Delete()
            Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
        Catch ex As Exception
            ' An error in the main steps still removes the list sheet and returns to the trend
            ' sheet. An error raised inside this Catch leaves the method.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.Sheets(LedgersListName).Delete()
            Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
        End Try

        Try
            ' Any value other than the exact string "True", including an empty one, removes the
            ' PrimaryGroup column.
            If DB_Trendline_PrimaryGroupStatus = "True" Then
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                ' Find matches the whole cell text, ignoring case, in row 1. If no cell matches,
                ' Find returns Nothing, the Select throws, and the Catch below skips the delete.
                Globals.ThisAddIn.Application.Selection.Find(What:="PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, _
                             LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False _
        , SearchFormat:=False).Select()

                ' The found cell's address goes through REMOVEALPHA, and the result is used as
                ' both ends of a Columns range, so one column is deleted.
                Dim tmpField As String = Globals.ThisAddIn.Application.Selection.Address
                tmpField = REMOVEALPHA(tmpField)
                Globals.ThisAddIn.Application.ActiveSheet.Columns("" & tmpField & ":" & tmpField & "").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            End If
        Catch ex As Exception

        End Try

        Try
            ' Find locates the column afresh, so it still works after an earlier delete has
            ' shifted the columns. A whole-cell "Parent" search does not match "PrimaryGroup".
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
