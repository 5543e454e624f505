' Pulls ledger masters from Tally through an ODBC DSN into a new Excel worksheet, formats it, and
' then fills its GrandParent column by lookup. The method opens an ADODB connection, runs one
' SELECT on the Ledger table, and loads the recordset into a QueryTable at A1 of a newly added
' sheet, after which the recordset and connection are closed. The header row is then rewritten,
' and alignment, number style, freeze panes and autofilter are applied. Next it calls
' LM_GrandParent; if that leaves another sheet active, that sheet becomes a VLOOKUP source for
' column D, the formulas are turned into values, and the source sheet is deleted. Every step works
' through the shared Excel Application's ActiveSheet and Selection, so the order of selects and
' sheet switches matters.
Imports Microsoft.Office.Interop
Imports PRISAREX_PF

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

#Region "LM - Accounts - Ledgers By Using DSN"
    ''' <summary>
    ''' Only a failure to connect or to open the query shows a message and leaves early; later steps
    ''' sit in Try blocks with empty Catch parts, so a failure there stops that block without any
    ''' message.
    ''' </summary>
    Public Sub LM_Account()
        Dim LastRow As Integer = 0
        Dim Activesheetname As String = Nothing
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Alerts are off so that the later Sheets.Delete and Replace calls run without
        ' confirmation prompts.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Try
                Dim L_Fields As String = Nothing
                Dim R_Fields As String = Nothing
                Dim TableName As String = Nothing
                ' Each Tally field is given a bracketed alias, but the header row is overwritten
                ' after the load, so the aliases only shape the raw query columns.
                L_Fields = "$Name As [LedgerName], $_FirstAlias As [FirstAlias], $Parent As [Parent], $_GrantParent As [GrantParent], $_PrimaryGroup As [PrimaryGroup], $OpeningBalance As [OpeningBalance], $_ClosingBalance As [ClosingBalance]"
                TableName = "Ledger"
                processThread.Show("Extracting Ledger Masters - Accounts details...Please Wait")

                Dim V_Conn As Object = Nothing
                Dim V_Rst As Object = Nothing
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the DSN is
                    ' chosen to match the bitness of the running process.
                    If IntPtr.Size = 4 Then
                        V_Conn = CreateObject("ADODB.Connection")
                        V_Conn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        V_Conn = CreateObject("ADODB.Connection")
                        V_Conn.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception
                    ' Any exception from opening the connection is reported as Tally not running,
                    ' and the method returns before any sheet is added.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim cay As Integer = 1
                Try
                    V_Rst = CreateObject("ADODB.Recordset")
                    ' CursorLocation 3 is adUseClient, so all rows are fetched to the client; the
                    ' Open arguments 1 and 3 are adOpenKeyset and adLockOptimistic.
                    V_Rst.CursorLocation = 3
                    ' The resulting text is "Select <field list> From Ledger".
                    V_Rst.Open(("Select " & L_Fields & " From " & TableName) & "", V_Conn, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' The connection is closed here so that a failed query does not leave it open
                    ' when the method exits.
                    If V_Conn IsNot Nothing Then V_Conn.Close()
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
                GFName = "LM - Accounts"
                ' Sheets.Add makes the new sheet the active one, and every later ActiveSheet
                ' reference relies on that.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_LM_Accounts"
                Catch ex As Exception
                    ' The fixed name fails if the workbook already has such a sheet, so a suffix
                    ' of the current second (0-59) is added, counted on while that name is taken.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("Mst_LM_Accounts_" & Now.Second)
                End Try
                ' The ledger sheet's name is kept because LM_GrandParent may change the active
                ' sheet; it is used to detect that change and to switch back.
                Activesheetname = Globals.ThisAddIn.Application.ActiveSheet.Name
                Try
                    Call Delimiters()
                Catch ex As Exception
                End Try
                ' The QueryTable reads from the live recordset, so V_Rst and V_Conn must stay open
                ' until Refresh has copied the rows; only then are they closed.
                Dim oCon As Excel.QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=V_Rst, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                oCon.Refresh()

                V_Rst.Close()
                V_Conn.Close()
                V_Conn = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    ' This selects from A1 rightward to the last contiguous non-empty cell, which
                    ' is the loaded header row.
                    With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))
                        .select()
                    End With
                    ' Strips any "$" left in the header text before the headers are set
                    ' explicitly; column 4 becomes "GrandParent" even though the query alias reads
                    ' "GrantParent".
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).Value = "LedgerName"
                    Globals.ThisAddIn.Application.Cells(1, 2).Value = "FirstAlias"
                    Globals.ThisAddIn.Application.Cells(1, 3).Value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 4).Value = "GrandParent"
                    Globals.ThisAddIn.Application.Cells(1, 5).Value = "PrimaryGroup"
                    Globals.ThisAddIn.Application.Cells(1, 6).Value = "OpeningBalance"
                    Globals.ThisAddIn.Application.Cells(1, 7).Value = "ClosingBalance"
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    ' With row 2 selected, FreezePanes fixes the row above it, so the header stays
                    ' visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Try
                        ' Columns A to E hold text fields and are left-aligned, while F and G, the
                        ' opening and closing balances, are right-aligned and given the Comma
                        ' style.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:E2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' AutoFilter on A1 applies to the contiguous block of data around it.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception

                        End Try
                        Try
                            Call HormoniseColName()
                            Call HormoniseWorksheetName()
                        Catch ex As Exception
                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                    EndProgressBar()
                    ' This Catch turns alerts back on, but only when the formatting block fails.
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                End Try
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
            End Try
            ' The data starts at A1, so the used row count equals the last data row; for example,
            ' 150 ledgers plus the header give 151, and the fill range becomes D2:D151.
            LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Try

                Call LM_GrandParent()
                ' If LM_GrandParent left the ledger sheet active, there is no lookup source, and
                ' Exit Try skips the whole column D step.
                If Globals.ThisAddIn.Application.ActiveSheet.Name = Activesheetname Then Exit Try
                ' The sheet active after LM_GrandParent, unless it is still the ledger sheet, is
                ' used as the lookup source and is deleted below.
                Dim SheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' The source sheet's row count bounds the lookup table; for example, 40 gives
                ' R2C1:R40C2.
                Dim UsedRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.Sheets(Activesheetname & "").Select
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                ' RC[-1] is column C, the Parent, on the same row; the exact-match VLOOKUP returns
                ' the source sheet's second column for that Parent, for example
                ' =VLOOKUP(RC[-1],Src!R2C1:R40C2,2,0).
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & SheetName & "!R2C1:R" & UsedRow & "C2,2,0)"
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                ' AutoFill copies the relative formula down so that each row looks up its own
                ' Parent.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & LastRow & "" & ""))
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & LastRow & "" & "").Select
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                ' Pasting values replaces the formulas, so deleting the source sheet next cannot
                ' turn column D into reference errors.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = 0
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' The source sheet is deleted while alerts are off, so no confirmation dialog
                ' appears.
                Globals.ThisAddIn.Application.Sheets(SheetName & "").Delete
                Globals.ThisAddIn.Application.CutCopyMode = 0
                Globals.ThisAddIn.Application.Sheets(Activesheetname & "").Select
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select
                ' Parents that had no match in the source sheet leave #N/A in column D; this
                ' Replace blanks those cells.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class
