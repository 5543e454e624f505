' Summarises the active sheet's day book rows per ledger (row count, debit and credit totals,
' averages, minimums, maximums and a max-variation percentage) and writes the result to a new
' sheet named Transaction_Summary. A grouped query over the source sheet is placed in shared form
' state (gREQryStr, with the workbook path in s) for FrmResultsEarlyBinding to run into cDs.
' FrmNavigate then loads and exports that result, which leaves the new sheet active. Every later
' step works on that active sheet by fixed column letters, so they depend on the query's column
' order.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms

Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Management
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp
Imports System.Net.Http
Imports Newtonsoft.Json
Imports System.Linq
Imports System.Security.Cryptography
Imports System.Globalization.CultureInfo
Imports WINCER_GRD.WincerGrid
Imports T_CAAT.E_CAATSSTRICT_CONTROL_ENUM

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    Private Sub Extract_TransactionSummaryWithMVF()
        Try
            Dim Br_Org_SN As String
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            STartProgressBar()
            ' The source sheet name serves both as the query's table ([Name$]) and, later, to tell
            ' whether the export created a new sheet.
            Br_Org_SN = Globals.ThisAddIn.Application.ActiveSheet.Name

            GFName = "DayBook_Extract"

            Dim gRQr As String = Nothing
            ' MVF is (Max - Min) * 100 / Max, so Max 200 and Min 50 give 75. A Max of 0 turns the
            ' divisor into Null, giving Null instead of a division error. IsNull yields True or
            ' False, never Null, so the Count includes every row of the group.
            gRQr = "Select [" & "LedgerName" & "],Count(isnull([" & "LedgerName" & "])) as CountOfLedgerName,Round(Sum([" & "Debit" & "]),2) as [" & "SumOfDebit" & "],Avg([" & "Debit" & "]) as [" & "AvgOfDebit" & "],Min([" & "Debit" & "]) as [" & "MinOfDebit" & "],Max([" & "Debit" & "]) as [" & "MaxOfDebit" & "],((Max([" & "Debit" & "]) - Min([" & "Debit" & "])) * 100 / IIf(Max([" & "Debit" & "]) = 0, Null, Max([" & "Debit" & "]))) as [" & "MVF_Debit" & "],Round(Sum([" & "Credit" & "]),2) as [" & "SumOfCredit" & "],Avg([" & "Credit" & "]) as [" & "AvgOfCredit" & "],Min([" & "Credit" & "]) as [" & "MinOfCredit" & "],Max([" & "Credit" & "]) as [" & "MaxOfCredit" & "],((Max([" & "Credit" & "]) - Min([" & "Credit" & "])) * 100 / IIf(Max([" & "Credit" & "]) = 0, Null, Max([" & "Credit" & "]))) as [" & "MVF_Credit" & "] From [" & Br_Org_SN & "$" & "] Group By [" & "LedgerName" & "] Order By [" & "LedgerName" & "] Asc"

            ' These shared fields are how the query and workbook path reach
            ' FrmResultsEarlyBinding, so they must be set before it is called.
            gREQryStr = gRQr
            Dim FFg As String = ""
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim Frm As FrmNavigate = New FrmNavigate()
            With Frm

                ' A failed run or an empty result ends the progress bar and leaves before anything
                ' is exported.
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
                    FFg = Globals.ThisAddIn.Application.ActiveSheet.Name
                Else
                    EndProgressBar()
                    Exit Sub
                End If
            End With
            ' An export that made no sheet leaves the source sheet active; it is left as it was.
            If FFg = Br_Org_SN Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                ' If this select fails, the inner Catch stops before the renaming and
                ' formatting.
                Globals.ThisAddIn.Application.Sheets(FFg).Select()
                Try
                    ' If the name is already taken, the current second (0 to 59) is appended; if
                    ' that also collides, the sheet keeps the name the export gave it.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Transaction_Summary"
                Catch ex As Exception
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Transaction_Summary" & Now.Second
                    Catch ex1 As Exception

                    End Try
                End Try
                ' Org_SheetName keeps whichever name the rename settled on.
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' Columns C to L hold the ten debit and credit figures, SumOfDebit through
                ' MaxOfCredit. B1 replaces the CountOfLedgerName header with "Count".
                Globals.ThisAddIn.Application.Columns("C:L").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        ' Failures while formatting the header row are ignored, so the NetAmount step still runs.
        Try


            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' This extends the selection from A1 to the last contiguous filled header cell on the
            ' right.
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
        Try
            ' The used-range row count is taken as the last data row, assuming the export starts
            ' at row 1. For example, a header plus 5 ledgers gives 6, so the formula fills M2:M6.
            Dim Rws_Cnt_D As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("M1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("M2").Select()
            ' From column M, RC[-10] is C (SumOfDebit) and RC[-5] is H (SumOfCredit), so debits
            ' 1500 and credits 400 give 1100.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-10]-RC[-5]"
            Globals.ThisAddIn.Application.ActiveSheet.Range("M2").Select()
            ' With a single ledger the count is 2, and the formula already in M2 covers it, so
            ' AutoFill is skipped.
            If Rws_Cnt_D > 2 Then Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("M2:" & "M" & Rws_Cnt_D & ""))
            Globals.ThisAddIn.Application.ActiveSheet.Range("M2:" & "M" & Rws_Cnt_D & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("M2").Select()
            ' Pasting values over the formulas leaves fixed numbers that no longer depend on
            ' columns C and H.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("M:M").EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try


    End Sub
End Class
