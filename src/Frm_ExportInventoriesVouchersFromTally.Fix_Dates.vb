' Converts the first column of the active Excel worksheet into real date values, and keeps the
' export options on the form consistent with the chosen report layout. Fix_Dates turns dots into
' slashes in column 1 and applies an m/d/yyyy format. It then replaces each cell from row 2 down
' with the result of a DATEVALUE formula, pasted back as a plain value. The three CheckedChanged
' handlers keep the separate-ledger option apart from the two monthly columnar options. They
' enable sparkline and chart options only while their matching columnar option is selected.
Imports System.Reflection.Emit
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports T_CAAT.Extensions
Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    Friend WithEvents Rb_MonthlyColumnarCBQty As RadioButton

    Private Sub Fix_Dates()
        Dim dateSeparator As String = ""

        Dim j As Integer
        dateSeparator = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern

        ''=================================================================================================
        ''====================== FIX THE BEGIN AND END DATE ==============================================
        ''=================================================================================================

        Dim irow, icol As Integer

        ' The used-range row count sets the last row the loop visits. Row 1 is treated as the
        ' header and skipped.
        irow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Dim cell1 = "Date"
        icol = 1
        Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns(icol).Select()
                ' Replacing every dot with a slash gives DATEVALUE below slash-separated text to
                ' read. Any failure here is swallowed so the conversion still runs.
                Globals.ThisAddIn.Application.Selection.Replace(What:=".", Replacement:="/", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart,
                        SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch Excel_Date_Input_Default_Has_Not_Been_Changed As Exception
            End Try

            Globals.ThisAddIn.Application.Columns(icol).entirecolumn.select
            ' The format is set first so the serial numbers produced by DATEVALUE show as dates
            ' rather than plain numbers.
            Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"

            For j = 2 To irow
                Try
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(j, icol).Value.ToString Is Nothing Or
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(j, icol).Value.ToString Is System.DBNull.Value Then
                    Else
                        ' The formula is built from the cell's own current text, so Excel computes
                        ' the date serial from what the cell already shows.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(j, icol).FormulaR1C1 = "=DATEVALUE(""" & Globals.ThisAddIn.Application.ActiveSheet.Cells(j, icol).Value & """)"
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(j, icol).Select()
                        ' Copying the cell and pasting it onto itself as values replaces the
                        ' formula with its computed serial. This leaves a constant date in the
                        ' cell.
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(j, icol).Select()
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                                SkipBlanks:=False, Transpose:=False)

                        ' Clears the copy marquee before the next row is processed.
                        Globals.ThisAddIn.Application.CutCopyMode = False
                    End If

                Catch ex As Exception
                    Try
                        ' When the formula route throws, writing the value back onto itself makes
                        ' Excel re-read the entry. A second failure leaves the cell untouched.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(j, icol).value = Globals.ThisAddIn.Application.ActiveSheet.Cells(j, icol).Value
                    Catch ex1 As Exception
                    End Try
                End Try
            Next

            Try
                ' The format is applied again after conversion so every converted cell in the
                ' column shows the same date format.
                Globals.ThisAddIn.Application.Columns(icol, System.Reflection.Missing.Value).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
            Catch ex As Exception
            End Try
            '=================================================================================================
            '====================== FIX THE BEGIN AND END DATE -- OVER =======================================
            '=================================================================================================

        Catch ex As Exception
            ' These settings are restored only when the outer block fails. The normal path leaves
            ' them as they are.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

    End Sub

    Private Sub Rb_MonthlyColumnarCBQty_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_MonthlyColumnarCBQty.CheckedChanged
        ' Selecting the quantity layout clears the separate-ledger option and forces both inward
        ' and outward movements on. Its sparkline and net-transaction chart options become
        ' available.
        If Rb_MonthlyColumnarCBQty.Checked Then
            Chk_EM_SepLedger.Checked = False
            Chk_Inwards.Checked = True
            Chk_Outwards.Checked = True
            Chk_AddSparkline_CBQty.Enabled = True
            Chk_Chart4NettTrans.Enabled = True
        Else
            ' Deselecting unticks the sparkline before disabling it, so a hidden selection cannot
            ' carry over into the export.
            Chk_AddSparkline_CBQty.Checked = False
            Chk_AddSparkline_CBQty.Enabled = False
            Chk_Chart4NettTrans.Enabled = False
        End If
    End Sub

    Private Sub Rb_MonthlyColumnarCBValue_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_MonthlyColumnarCBValue.CheckedChanged
        ' The value layout follows the same pattern, but it governs its own sparkline and
        ' percentage chart options.
        If Rb_MonthlyColumnarCBValue.Checked Then
            Chk_EM_SepLedger.Checked = False
            Chk_Inwards.Checked = True
            Chk_Outwards.Checked = True
            Chk_AddSparkline_CBValue.Enabled = True
            Chk_Chart4PercTrans.Enabled = True
        Else
            Chk_AddSparkline_CBValue.Checked = False
            Chk_AddSparkline_CBValue.Enabled = False
            Chk_Chart4PercTrans.Enabled = False
        End If
    End Sub

    Private Sub Chk_EM_SepLedger_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_EM_SepLedger.CheckedChanged
        ' Ticking the separate-ledger option clears both monthly columnar layouts. This is the
        ' reverse of what their handlers do.
        If Chk_EM_SepLedger.Checked Then
            Rb_MonthlyColumnarCBQty.Checked = False
            Rb_MonthlyColumnarCBValue.Checked = False
        End If
    End Sub

End Class
