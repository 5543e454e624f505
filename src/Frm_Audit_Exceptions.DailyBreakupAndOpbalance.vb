' Relabels a set of exception checkboxes from three radio buttons, reads one stock item's opening
' quantity, rate and value from a local Tally ODBC source, and turns column A of the active Excel
' sheet into real date values. GettingOpbalance needs Selected_StockItem set first and leaves its
' results in the shared OB_Qty, OB_Rate and OB_Value fields. Fix_Dates works only through the
' add-in's Application object on whichever sheet is active, using select, copy and paste-special
' steps.
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Because this handles CheckedChanged of Rb_DailyBreakup, it runs both when that button is
    ''' checked and when it is cleared. When it is cleared, the ElseIf branches take the caption
    ''' from whichever of Rb_Vouchers or Rb_Ledgers is checked. If none is checked, the captions
    ''' stay as they were.
    ''' </summary>
    Private Sub Rb_DailyBreakup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_DailyBreakup.CheckedChanged
        ' All twelve checkboxes get the same one-word caption, and Chk_SelectAll4Vchrs gets the
        ' matching longer caption.
        If Rb_DailyBreakup.Checked = True Then
            Chk_TransInCapitalWIP_Vch.Text = "Breakup"
            Chk_DebtorsLedgersBalancesLT1000_Vch.Text = "Breakup"
            Chk_CreditorsLedgersBalancesLT1000_Vch.Text = "Breakup"
            Chk_FixedAssetsPurchasedLT5000_Vch.Text = "Breakup"
            Chk_VouchersWithNoNarrations_Vch.Text = "Breakup"
            Chk_VouchersDebtorsLedgersJVs_Vch.Text = "Breakup"
            Chk_VouchersCreditorsLedgersJVs_Vch.Text = "Breakup"
            Chk_TransactionsonHolidays_Vch.Text = "Breakup"
            Chk_AcsSquaredOffDuringYear_Vch.Text = "Breakup"
            Chk_AcsOnlyCurrentYear_Vch.Text = "Breakup"
            Chk_StockItemsUsedOnlyCurrentYear_Vch.Text = "Breakup"
            Chk_SalesTransAccountedJVs_Vch.Text = "Breakup"
            Chk_SelectAll4Vchrs.Text = "Select All for Breakup"
        ElseIf Rb_Vouchers.Checked = True Then
            Chk_TransInCapitalWIP_Vch.Text = "Vouchers"
            Chk_DebtorsLedgersBalancesLT1000_Vch.Text = "Vouchers"
            Chk_CreditorsLedgersBalancesLT1000_Vch.Text = "Vouchers"
            Chk_FixedAssetsPurchasedLT5000_Vch.Text = "Vouchers"
            Chk_VouchersWithNoNarrations_Vch.Text = "Vouchers"
            Chk_VouchersDebtorsLedgersJVs_Vch.Text = "Vouchers"
            Chk_VouchersCreditorsLedgersJVs_Vch.Text = "Vouchers"
            Chk_TransactionsonHolidays_Vch.Text = "Vouchers"
            Chk_AcsSquaredOffDuringYear_Vch.Text = "Vouchers"
            Chk_AcsOnlyCurrentYear_Vch.Text = "Vouchers"
            Chk_StockItemsUsedOnlyCurrentYear_Vch.Text = "Vouchers"
            Chk_SalesTransAccountedJVs_Vch.Text = "Vouchers"
            Chk_SelectAll4Vchrs.Text = "Select All for Vouchers"
        ElseIf Rb_Ledgers.Checked = True Then
            Chk_TransInCapitalWIP_Vch.Text = "Ledgers"
            Chk_DebtorsLedgersBalancesLT1000_Vch.Text = "Ledgers"
            Chk_CreditorsLedgersBalancesLT1000_Vch.Text = "Ledgers"
            Chk_FixedAssetsPurchasedLT5000_Vch.Text = "Ledgers"
            Chk_VouchersWithNoNarrations_Vch.Text = "Ledgers"
            Chk_VouchersDebtorsLedgersJVs_Vch.Text = "Ledgers"
            Chk_VouchersCreditorsLedgersJVs_Vch.Text = "Ledgers"
            Chk_TransactionsonHolidays_Vch.Text = "Ledgers"
            Chk_AcsSquaredOffDuringYear_Vch.Text = "Ledgers"
            Chk_AcsOnlyCurrentYear_Vch.Text = "Ledgers"
            Chk_StockItemsUsedOnlyCurrentYear_Vch.Text = "Ledgers"
            Chk_SalesTransAccountedJVs_Vch.Text = "Ledgers"
            Chk_SelectAll4Vchrs.Text = "Select All for Ledgers"
        End If
    End Sub
    'Also copy it to FRM_Stock_Analysis
    Private Sub GettingOpbalance()

        Globals.ThisAddIn.Application.ScreenUpdating = False '02-May-2024
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Dim MDF_Tally As New OdbcConnection
            Dim OB_dt = New DataTable

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN follows
                ' the process's bitness.
                If IntPtr.Size = 4 Then  'Windows 32 bit
                    MDF_Tally = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then 'Windows 64 bit
                    MDF_Tally = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            Dim Qry_Str As String = ""
            ' Single quotes in the item name are doubled, so O'Ring is sent as 'O''Ring'. The
            ' columns come back as name, opening balance, rate and value, which is why indexes 1
            ' to 3 are used below.
            Qry_Str = "Select $Name,$OpeningBalance,$OpeningRate,$OpeningValue From StockItem Where $Name = '" & Replace(Selected_StockItem, "'", "''") & "'"
            ' Open sits outside the inner Try, so a failure here goes to the outer Catch, which
            ' blanks all three fields.
            MDF_Tally.Open()
            Try
                Dim OB_da As New OdbcDataAdapter(Qry_Str, MDF_Tally)
                OB_da.Fill(OB_dt)
            Finally
                ' The Finally closes and disposes the connection whether or not Fill throws.
                MDF_Tally.Close()
                MDF_Tally.Dispose()
            End Try

            ' If several rows match, the last row's values are the ones kept. If no row matches,
            ' the three fields keep whatever they held before.
            For Each dr As DataRow In OB_dt.Rows
                OB_Qty = dr(1) 'Qty
                OB_Rate = dr(2) 'Rate
                OB_Value = dr(3) 'Value
            Next
        Catch ex As Exception
            ' Any failure while connecting, querying or converting a column value leaves all three
            ' fields as empty strings.
            OB_Qty = ""
            OB_Rate = ""
            OB_Value = ""
        End Try

    End Sub
    Private Sub Fix_Dates()
        Dim xDate As String
        xDate = ""
        xDate = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
        'LAST (ROW &, COLUMN)
        Dim r, c As Integer
        Dim LastRow As Integer
        ' LastRow is the row count of the used range, which the loop below treats as the last row
        ' number.
        LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count ' Find last row
        Dim DateCol As String
        DateCol = "Date" 'The column header
        c = 1 ' We AssuME to start from Column A but this can be changed
        Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns(c).Select()
                ' Every dot in column A becomes a slash, because LookAt is xlPart, so
                ' dot-separated date text turns slash-separated before DATEVALUE reads it.
                Globals.ThisAddIn.Application.Selection.Replace(What:=".", Replacement:="/", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception
            End Try

            ' Convert the column format to a DATE format
            Globals.ThisAddIn.Application.Columns(c).entirecolumn.select()  ' This is the column I'm working with
            Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"

            ' The loop starts at row 2, leaving the header in row 1 untouched.
            For r = 2 To LastRow
                Try
                    ' An empty cell's Value is Nothing, so ToString raises an exception and
                    ' control moves to the Catch below instead of the skip branch.
                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(r, c).Value.ToString Is Nothing) Or (Globals.ThisAddIn.Application.ActiveSheet.Cells(r, c).Value.ToString Is DBNull.Value) Then
                        'Skip this cell
                    Else
                        ' The cell's own text is wrapped in a DATEVALUE formula. The copy and
                        ' paste-values steps then replace the formula with its result, so the cell
                        ' keeps a date serial number and not a formula.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(r, c).FormulaR1C1 = "=DATEVALUE(""" & Globals.ThisAddIn.Application.ActiveSheet.Cells(r, c).Value & """)"
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(r, c).Select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(r, c).Select()
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
                        Globals.ThisAddIn.Application.CutCopyMode = False
                    End If
                Catch ex As Exception
                    Try
                        ' Writing the value back to itself makes Excel re-enter it under the
                        ' column's date format. This is the fallback for cells where the formula
                        ' step failed.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(r, c).value = Globals.ThisAddIn.Application.ActiveSheet.Cells(r, c).Value
                    Catch ex1 As Exception
                    End Try
                End Try
            Next
            Try
                Globals.ThisAddIn.Application.Columns(c).EntireColumn.Select()
                ' The date format is applied again after the loop, covering the cells that were
                ' rewritten.
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Screen updating and alerts are switched back on here, only when the outer block
            ' fails.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

End Class
