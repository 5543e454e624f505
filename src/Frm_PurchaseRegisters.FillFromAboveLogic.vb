' Fills blank cells in the active sheet's Particulars column with the value above them, and sets
' purchase register options when the layout radio buttons change. FillFromAboveLogic works from
' row 3 down in three passes. It turns cells that read as empty into true blanks, finds the first
' blank row, then fills the blanks from there and converts the results to values. Every Excel step
' sits in a Try with an empty Catch, so a failure quietly ends that pass.
Imports System.Net.Http
Imports T_CAAT.ListItem
Imports System.ComponentModel
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions
Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    Private Sub FillFromAboveLogic()
        ' Holds the header names to look for; only "Particulars" is added, so the loop runs once.
        Dim Arr As New List(Of String)
        Dim sheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name  'active sheet name
        Dim des As String = Nothing
        Dim description As String = Nothing
        Arr.Clear()
        Arr.Add("Particulars")
        Dim m As Integer = 0
        ' The used range's row count is taken as the last row to process.
        Dim numRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Dim numCols As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
        For i As Integer = 0 To Arr.Count - 1
            des = Arr.Item(i).ToString
            ' Headers are compared with every character except letters, digits and underscore
            ' removed, so a row 1 header of "Particulars:" matches.
            description = Regex.Replace(des, "[^A-Za-z0-9_]", "")
            Try
                Dim ActSheetColumns As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                Dim value As String = Nothing
                For j As Integer = 1 To ActSheetColumns
                    value = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value
                    value = Regex.Replace(If(value, ""), "[^A-Za-z0-9_]", "")
                    If value = description Then
                        m = j
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try

            ' m stays 0 when no header in row 1 matches, and then the column is skipped.
            If m = 0 Then Continue For
            Globals.ThisAddIn.Application.Worksheets(sheet).Select
            Dim rng As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, m), Globals.ThisAddIn.Application.Cells(numRows, m))
            rng.Select()
            Dim Format As String = Nothing
            Dim value1 As String = Nothing
            ' After the range is selected, the active cell is its top cell in row 3. Its number
            ' format is kept so it can be reapplied to the filled cells.
            Format = Globals.ThisAddIn.Application.ActiveCell.NumberFormat
            Try
                For Each cell As Excel.Range In rng
                    value1 = cell.Value
                    ' In VB a Nothing string equals "", so both empty cells and cells holding an
                    ' empty string match. Clearing them makes both true blanks that SpecialCells
                    ' can find below.
                    If value1 = "" Then
                        cell.Clear()
                    End If
                Next

            Catch ex As Exception
            End Try
            Dim bb As Integer = 3
            rng.Select()
            Try
                For Each cell As Excel.Range In rng
                    value1 = cell.Value
                    If value1 = "" Then
                        ' A cell address reads like "$C$5", so index 2 of the split is the row
                        ' number. If no blank is found, bb stays 3.
                        bb = Split(cell.Address, "$")(2)
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.Worksheets(sheet).Select
            Dim rng2 As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(bb, m), Globals.ThisAddIn.Application.Cells(numRows, m))

            rng2.Select()
            Try
                ' SpecialCells raises an error when the range has no blanks; the Catch absorbs it
                ' and leaves the column unchanged.
                Globals.ThisAddIn.Application.Selection.SpecialCells(Excel.XlCellType.xlCellTypeBlanks).Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                ' Each blank gets a formula pointing one row up, so a run of blanks repeats the
                ' last value. For example, if row 5 holds "A" and rows 6 and 7 are blank, both
                ' become "A".
                Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                ' Assigning the range's values back to itself replaces the formulas with their
                ' results.
                rng2.Value = rng2.Value
                Globals.ThisAddIn.Application.Selection.NumberFormat = Format
                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception
            End Try
        Next

    End Sub
    ''' <summary>
    ''' Row-wise layout forces the details option and disables the quantity, rate and item value
    ''' options. Column-wise layout ticks and re-enables them.
    ''' </summary>
    Private Sub Rb_RowWise_CheckedChanged(sender As Object, e As EventArgs)
        If Rb_RowWise.Checked = True Then
            Rb_Details.Checked = True
            Chk_QuantityDetails.Checked = False
            Chk_QuantityDetails.Enabled = False
            Chk_RateDetails.Checked = False
            Chk_RateDetails.Enabled = False
            Chk_ItemValue.Checked = False
            Chk_ItemValue.Enabled = False
            Grp_AccountingInventory.Enabled = False
        ElseIf Rb_ColumnWise.Checked = True Then
            Chk_QuantityDetails.Checked = True
            Chk_QuantityDetails.Enabled = True
            Chk_RateDetails.Checked = True
            Chk_RateDetails.Enabled = True
            Chk_ItemValue.Checked = True
            Chk_ItemValue.Enabled = True
            Grp_AccountingInventory.Enabled = True
        ElseIf Rb_SelectedLedgers.Checked = True Then
            Rb_Details.Checked = False
            Grp_AccountingInventory.Enabled = False
        End If
    End Sub
    Private Sub Rb_SelectedLedgers_CheckedChanged(sender As Object, e As EventArgs)
        If Rb_SelectedLedgers.Checked = True Then
            ' This form is closed before the columnar form is shown modally.
            Me.Close()
            Dim Frm_PurchaseRegisters_Columnar As New Frm_PurchaseRegisters_Columnar
            Frm_PurchaseRegisters_Columnar.ShowDialog()
        End If
    End Sub
End Class
