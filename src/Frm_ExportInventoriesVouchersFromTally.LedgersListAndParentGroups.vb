' Reads Tally's ledger list (name, parent, primary group) through an ODBC DSN into a temporary
' worksheet, then uses it as a VLOOKUP table to add Parent and PrimaryGroup columns to the
' trend-line sheet. LedgersList fills the helper sheet and sets the shared fields LedgersListName
' and RCnt, which Add_ParentAndPrimaryGroup reads to build its lookup range, so LedgersList must
' run first. The looked-up values are frozen as plain values, the helper sheet is deleted, and
' either new column may then be dropped depending on DB_Trendline_PrimaryGroupStatus and
' DB_Trendline_ParentStatus. The remaining handlers copy checkbox states onto radio buttons and
' chart-type checkboxes.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.Odbc
Imports System.Management
Imports System.Drawing.Color
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32.TaskScheduler

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clause on Chk_ChartSelectAll_CheckedChanged can bind to
    ''' it.
    ''' </summary>
    Friend WithEvents Chk_ChartSelectAll As System.Windows.Forms.CheckBox

#Region "List of Required Functions and Sub Routines"

    ''' <summary>
    ''' Failures opening the connection or recordset are shown in a message box and rethrown, and
    ''' the outer Catch then ends the routine with EndProgressBar. The caller is never told that the
    ''' sheet was not built.
    ''' </summary>
    Private Sub LedgersList() 'This function will create Ledger List
        Try
            Dim TableName As String
            Dim Columns As String
            Dim cn As Object = Nothing
            Dim RecAct As Object = Nothing
            Dim qt As QueryTable
            TableName = Nothing
            ' Tally fields carry a $ prefix and are aliased to bracketed names, so the query
            ' becomes "Select $Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary
            ' Group] From ListofAllLedgers".
            Columns = "$Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group]"
            TableName = "ListofAllLedgers"
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. ODBC drivers must
                ' match the process bitness, so each case opens the DSN registered for that
                ' bitness.
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
                Throw
            End Try
            Try
                ' HttpReplace is called at three points, and any exception it raises is swallowed
                ' so that it cannot stop the export.
                HttpReplace()
            Catch ex As Exception
            End Try
            Dim i As Integer = 1
            Try
                RecAct = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, a client-side cursor, so the records are fetched locally
                ' before Excel reads them.
                RecAct.CursorLocation = 3
                ' 1 and 3 are adOpenKeyset and adLockOptimistic. Any failure here is reported and
                ' ends the routine.
                RecAct.Open("Select " & Columns & " From  " & TableName & " ", cn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                MsgBox(ex.Message)
                ' The connection is closed before rethrowing so it is not left open when the
                ' recordset cannot be opened.
                cn.Close()
                cn = Nothing
                Throw
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try


            With Globals.ThisAddIn.Application.ActiveWorkbook
                .Sheets.Add()
                ' Renaming throws if a sheet called All_ListofLedgers already exists. The fallback
                ' appends the current millisecond, for example All_ListofLedgers_437.
                ' LedgersListName keeps whichever name was actually used, because the VLOOKUP
                ' formulas and the later Delete depend on it.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "All_ListofLedgers"
                    LedgersListName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "All_ListofLedgers_" & [Now].Millisecond
                    LedgersListName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End Try

            End With

            Try
                Delimiters()
            Catch ex As Exception
            End Try

            Try
                ' The QueryTable is bound to the open recordset and writes its rows from A1 of the
                ' new sheet when Refresh runs. The Finally closes the connection whether or not
                ' Refresh succeeds, and an error still reaches the outer Catch.
                qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RecAct, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New System.Data.DataSet
                qt.Refresh()
            Finally
                cn.Close()
                cn = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                Try
                    ' The selection runs from A1 to the last contiguous filled cell on its right.
                    ' The $ characters are stripped there only when msoffice is exactly
                    ' "Excel.Application.14".
                    If msoffice = "Excel.Application.14" Then
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                                                                        SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                                                        ReplaceFormat:=False)
                    End If
                Catch ex As Exception

                End Try

                ' The three headers are written explicitly, whatever text the QueryTable put in
                ' row 1.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary_Group"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                ' Selecting row 2 before setting FreezePanes freezes the window above it, which
                ' keeps the header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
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
                    'No ledger rows below the header: clear the sheet and show a message
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try

                ' RCnt counts used rows including the header. With 120 ledgers RCnt is 121, so the
                ' lookup range built later is R2C1:R121C3. After "No Records Found" RCnt is 1.
                RCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception

            End Try
        Catch ex As Exception
            EndProgressBar()

        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Keeps Rb_InventoryVouchers in the same state as the checkbox after each click.
    ''' </summary>
    Private Sub Chk_InventoryVouchers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_InventoryVouchers.Click
        If Chk_InventoryVouchers.Checked = True Then
            Rb_InventoryVouchers.Checked = True
        ElseIf Chk_InventoryVouchers.Checked = False Then
            Rb_InventoryVouchers.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Keeps Rb_AllTransactions_Ext in the same state as the checkbox after each click.
    ''' </summary>
    Private Sub Chk_Ext_InventoryVouchers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_Ext_InventoryVouchers.Click
        If Chk_Ext_InventoryVouchers.Checked = True Then
            Rb_AllTransactions_Ext.Checked = True
        ElseIf Chk_Ext_InventoryVouchers.Checked = False Then
            Rb_AllTransactions_Ext.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Sets all six monthly chart-type checkboxes to match the select-all box. CheckedChanged also
    ''' fires when Checked is set from code.
    ''' </summary>
    Private Sub Chk_ChartSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ChartSelectAll.CheckedChanged
        If Chk_ChartSelectAll.Checked = True Then
            Chk_Monthly_ColumnCluster.Checked = True
            Chk_Monthly_Pie.Checked = True
            Chk_Monthly_Line.Checked = True
            Chk_Monthly_Statistics.Checked = True
            Chk_Monthly_Bar.Checked = True
            Chk_Monthly_Radar.Checked = True
        ElseIf Chk_ChartSelectAll.Checked = False Then
            Chk_Monthly_ColumnCluster.Checked = False
            Chk_Monthly_Pie.Checked = False
            Chk_Monthly_Line.Checked = False
            Chk_Monthly_Statistics.Checked = False
            Chk_Monthly_Bar.Checked = False
            Chk_Monthly_Radar.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Runs with alerts and screen updating off. It builds the ledger sheet, fills the lookup
    ''' columns on the sheet named by TrendLine_SheetName, and removes the helper sheet on both the
    ''' success path and the error path.
    ''' </summary>
    Private Sub Add_ParentAndPrimaryGroup()
        Dim r As Integer
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Call LedgersList()
        Try
            Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
            ' r is taken before the columns are inserted. Inserting columns does not change the
            ' row count, so r still bounds the fill range.
            r = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
            ' Each insert at column B shifts the existing columns right by one. After two inserts,
            ' B and C are empty, and column A still holds the ledger names used as the lookup key.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            '*******************************New Col
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            ' With LedgersListName All_ListofLedgers and RCnt 121 this gives
            ' =VLOOKUP(RC[-1],All_ListofLedgers!R2C1:R121C3,2,0). The final 0 forces an exact
            ' match on the name, and a name not found yields #N/A.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & LedgersListName & "!R2C1:R" & RCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            ' RC[-2] points back to column A from column C, and index 3 returns the primary group.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & LedgersListName & "!R2C1:R" & RCnt & "C3,3,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
            Try
                ' Copies the row-2 formulas down to row r. Any AutoFill error is ignored, and only
                ' row 2 keeps formulas in that case.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & r & ""))
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & r & "").Select()
            ' Pasting values over the formulas detaches them from the helper sheet. Otherwise
            ' deleting that sheet would turn every lookup into #REF!.
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False _
        , Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False


            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' DisplayAlerts is False so the sheet deletion does not stop for a confirmation
            ' prompt.
            Globals.ThisAddIn.Application.Sheets(LedgersListName).Delete()
            Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
        Catch ex As Exception
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' The error path repeats the deletion and reselection so the helper sheet does not
            ' remain after a failure in the lookup steps.
            Globals.ThisAddIn.Application.Sheets(LedgersListName).Delete()
            Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
        End Try

        Try
            ' Any status other than the exact string "True" removes the column. Find searches row
            ' 1 for a cell whose whole text is PrimaryGroup, ignoring case. If nothing is found,
            ' Select on Nothing throws and the empty Catch leaves the sheet unchanged.
            If DB_Trendline_PrimaryGroupStatus = "True" Then
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:="PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, _
                             LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False _
        , SearchFormat:=False).Select()

                Dim tmpField As String = Globals.ThisAddIn.Application.Selection.Address
                ' The selected cell's address, such as $C$1, is passed through REMOVEALPHA, and
                ' the result is used as both ends of the column range to delete.
                tmpField = REMOVEALPHA(tmpField)
                Globals.ThisAddIn.Application.ActiveSheet.Columns("" & tmpField & ":" & tmpField & "").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            End If
        Catch ex As Exception

        End Try

        Try
            ' The same removal is applied to the Parent column. The whole-cell match means the
            ' header PrimaryGroup is never taken for Parent.
            If DB_Trendline_ParentStatus = "True" Then
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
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
