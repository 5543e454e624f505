' Summarises the active worksheet's rows by Particulars with a grouped query, exports the result
' to a new sheet and reshapes it. The query goes into gREQryStr; once FrmResultsEarlyBinding
' returns True and cDs's first table has rows, an FrmNavigate instance loads and exports it. The
' exported sheet is then renamed, formatted, passed to Add_ParentAndPrimaryGroup, rearranged and
' given a NetAmount column. Each later formatting stage sits in its own Try with an empty handler,
' so a failure stops only the rest of that stage.
Imports Microsoft.Office.Interop

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    Private Sub Extract_CashBankTransactionSummary()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            StartProgressBar()
            Dim CSheetName As String
            Dim xQuery As String
            Dim ExportSheetName As String
            ' The source sheet name is captured before the export, because ExportToExcel changes
            ' which sheet is active.
            CSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            GFName = "DayBook_Extract"
            xQuery = Nothing
            ' Reads the sheet as the table "[Name$]" and makes one row per Particulars, in this
            ' column order: count, debit and credit sums rounded to 2 places, then debit and
            ' credit minimums and maximums. IsNull gives a boolean, which is never null, so Count
            ' counts every row in the group.
            xQuery = "Select [Particulars],Count(isnull([Particulars])) as CountOfParticulars,Round(Sum([Debit]),2) as [SumOfDebit],Round(Sum([Credit]),2) as [SumOfCredit], Min([Debit]) As [Min_Debit], Max([Debit]) As [Max_Debit],Min([Credit]) As [Min_Credit], Max([Credit]) As [Max_Credit] From [" & CSheetName & "$] Group By [Particulars] Order By [Particulars] Asc"
            gREQryStr = xQuery
            ExportSheetName = ""
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim frm As New FrmNavigate
            With frm
                ' A False result or an empty first table ends the run, and the progress bar is
                ' closed before exiting.
                If FrmResultsEarlyBinding() = True Then
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    .LoadClassify()
                    .ExportToExcel()
                    ' Whatever sheet is active straight after the export is taken as the exported
                    ' sheet.
                    ExportSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Else
                    EndProgressBar()
                    Exit Sub
                End If
            End With
            Try
                ' Selects the sheet the export made before formatting it.
                Globals.ThisAddIn.Application.Sheets(ExportSheetName).Select()
                Try
                    ' If the rename fails, for example because the name is taken, the current
                    ' second (0–59) is appended, giving names such as
                    ' "CashBankTransVch_Summary_37".
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "CashBankTransVch_Summary"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "CashBankTransVch_Summary_" & Now.Second
                End Try
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' Columns C and D hold SumOfDebit and SumOfCredit, so only the sums get the Comma
                ' style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Range("A1").Select
            Catch ex As Exception
            End Try
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            With Globals.ThisAddIn.Application
                ' The selection runs from A1 right to the last filled cell before a gap, so only
                ' the contiguous header cells are centred.
                With .ActiveSheet.Range(.Selection, .Selection.End(Excel.XlDirection.xlToRight))
                    .Select()
                End With
                With .Selection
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
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try

        ' This call is outside any Try here, so an error it raises is not caught in this method.
        Call Add_ParentAndPrimaryGroup()

        Try
            ' Moves columns E:F in front of column B, which pushes the existing columns from B
            ' onward to the right.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
            Globals.ThisAddIn.Application.Selection.Cut()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:C").Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception
        End Try

        Try
            Dim lastRowC As Integer
            ' The used range's row count is treated as the last row, with the header counted as
            ' row 1.
            lastRowC = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
            ' In R1C1 notation this is column E minus column F on the same row, so in G2 it reads
            ' =E2-F2.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & lastRowC & ""))
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & lastRowC & "").Select
            ' The filled formulas are pasted back over themselves as values, so NetAmount no
            ' longer depends on columns E and F.
            Globals.ThisAddIn.Application.Selection.Copy
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            ' Turning CutCopyMode off clears the copy marquee so that the later selections start
            ' clean.
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        ' AutoFilter on A1 switches the filter on for the header row.
        Globals.ThisAddIn.Application.Selection.AutoFilter()

        Try
            ' When A2, B2 and C2 are all empty, that empty first data row is deleted.
            If (Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Value = "") Then
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
