' Builds a per-ledger summary of the active worksheet's journal rows and writes it to a new,
' formatted sheet. A grouped SQL query over the active sheet is stored in the shared fields
' gREQryStr and gfName before FrmResultsEarlyBinding runs, and its rows are then read back through
' cDs. FrmNavigate classifies and exports those rows to a sheet that becomes active. That sheet is
' then renamed, formatted and extended by Add_ParentAndPrimaryGroup. Its columns are rearranged, a
' NetAmount column of fixed values is added, a filter is applied and an empty first data row is
' dropped.
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop

Partial Public Class Frm_AuditSummaries
    Inherits Form

#Region "Extract_OnlyJournal"

    Private Sub Extract_OnlyJournal()
        Try

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            STartProgressBar()
            Dim activesheetname As String
            ' The sheet name is placed in the FROM clause as [name$], the OLE DB form that
            ' addresses a whole worksheet, so the query reads whichever sheet is active when the
            ' command starts.
            activesheetname = Globals.ThisAddIn.Application.ActiveSheet.Name
            gfName = "DayBook_Extract"
            Dim qryStr As String = Nothing
            ' Rows are grouped by Particulars, so each ledger gets one row: debits of 100, 50.25
            ' and 0 give SumOfDebit 150.25, Min_Debit 0 and Max_Debit 100. Count(isnull(...))
            ' counts every row in the group, because IsNull always yields True or False and never
            ' Null.
            qryStr = "Select [Particulars] as LedgerName,Count(isnull([Particulars])) as CountOfLedgerName,Round(Sum([DebitAmount]),2) as [SumOfDebit], Round(Sum([CreditAmount]),2) as [SumOfCredit]," + _
                "Min([DebitAmount]) As [Min_Debit], Max([DebitAmount]) As [Max_Debit], Min([CreditAmount]) As [Min_Credit], Max([CreditAmount]) As [Max_Credit] " & _
                "FROM [" + activesheetname + "$] " & _
                " Group By [Particulars] Order By [Particulars] Asc"
            gREQryStr = qryStr


            Dim sheetname As String = ""
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim frm As New FrmNavigate
            With frm
                Dim resultsOpen As Boolean = FrmResultsEarlyBinding()
                If resultsOpen Then
                    ' An empty result stops here with a message, so no summary sheet is written.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ' LoadClassify runs before ExportToExcel. The export leaves its new sheet
                    ' active, and the next line captures that sheet by name.
                    frm.LoadClassify()
                    frm.ExportToExcel()
                    sheetname = Globals.ThisAddIn.Application.ActiveSheet.Name
                Else
                    EndProgressBar()
                    Exit Sub
                End If
            End With
            Try
                Globals.ThisAddIn.Application.Sheets(sheetname).Select()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "JournalReg_Summary"
                Catch ex As Exception
                    ' If the first rename fails, for example because the name is taken, the
                    ' current second (0–59) is appended, as in JournalReg_Summary37. If this
                    ' rename also fails, the empty Catch below skips the rest of this block's
                    ' formatting.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "JournalReg_Summary" & Now.Second
                End Try
                ' The final sheet name, whichever form it took, is kept in the shared field
                ' Org_SheetName.
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' This replaces the CountOfLedgerName header with the shorter "Count".
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"

                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' The selection runs from A1 to the last contiguous header cell on the right, so only
            ' the header row is centred.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlCenter
                .VerticalAlignment = Excel.Constants.xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception

        End Try

        ' This call sits outside any Try in this method, so an exception it raises reaches the
        ' caller.
        Add_ParentAndPrimaryGroup()

        Try
            ' Columns E and F are moved in front of column B, which shifts the former B:D to D:F.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
            Globals.ThisAddIn.Application.Selection.Cut()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:C").Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try

        Try
            ' UsedRange.Rows.Count equals the last row number only because the used range starts
            ' at row 1 with the headers.
            Dim lastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            ' In R1C1 notation this is column E minus column F on the same row, so E2 = 1500 and
            ' F2 = 400 give 1100.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & lastRow))
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & lastRow).Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            ' Pasting values over the filled formulas turns NetAmount into fixed numbers that no
            ' longer depend on columns E and F.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)

            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        ' AutoFilter is applied starting from the header row in A1.
        Globals.ThisAddIn.Application.Selection.AutoFilter()

        Try
            ' When A2, B2 and C2 are all empty, row 2 is deleted, so the table starts with a named
            ' ledger.
            If Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Value = "" Then
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
