' Runs a bill-wise reporting form inside an Excel add-in. On load it fills the financial-year box
' from two year lookups. On OK it either runs the checked bill-wise reports from the Input tab, or
' builds a month-wise report, optionally rebuilds its debit/credit columns as rounded values, and
' saves the workbook. Excel screen updating and alerts stay off during the work. They come back on
' at the end of the OK handler, or through ShowOkError when a step fails.
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Security.Cryptography
Partial Public Class Frm_BillWiseTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These three boxes choose which reports cmdOK_Click runs from the Input tab, in the order
    ''' transactions, vouchers, ledgers.
    ''' </summary>
    Friend WithEvents Chk_BillWiseTransactions As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_BillWiseVouchers As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_BillWiseLedgers As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' cmdOK_Click finds this page by its Name "MonthWise", so renaming the page in the designer
    ''' would stop the month-wise branch from running.
    ''' </summary>
    Friend WithEvents MonthWise As System.Windows.Forms.TabPage
    Friend WithEvents Column80 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column81 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column82 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column83 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column84 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column85 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column86 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column87 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column88 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column89 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column90 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column91 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column92 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column93 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column94 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column95 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column96 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Lbl_Note4ColumnWise As System.Windows.Forms.Label

    ''2020-07-09 ADD

    Private Sub Frm_BillWiseTrans_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The label text chosen here depends on the product state flag and is set before any other
        ' work.
        If TCAAT_Pro_SelectState = True Then
            QuickTip = "Bill-wise"
        Else
            QuickTip = "Bill-wise Transactions"

        End If

        ' Screen updating and alerts are off while the year is read. The two reads below turn
        ' them back on when they end.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The flag is stored as the string "False", not a Boolean, so any code reading it must
        ' compare text.
        DB_PriGrp_Status = "False"

        ' Failures in either year lookup are swallowed so the form still opens; Txt_FinYear then
        ' shows whatever Mon_Year already holds.
        Try
            GettingActiveFinYearStart()
        Catch ex As Exception

        End Try

        Try
            GettingActiveFinYearEnd()

        Catch ex As Exception

        End Try
        Txt_FinYear.Text = Mon_Year
        Lbl_Note4ColumnWise.Visible = False
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Only the selected tab decides the work done. If neither name matches, the form just
        ' closes and restores Excel's settings.
        If TabControl1.SelectedTab.Name = "Input" Then

            Try

                ' The first report that throws skips the later ones, shows the message and leaves
                ' the form open.
                If Chk_BillWiseTransactions.Checked = True Then
                    BillWise_Transactions()
                End If

                If Chk_BillWiseVouchers.Checked = True Then
                    BillWise_Vouchers()
                End If

                If Chk_BillWiseLedgers.Checked = True Then
                    BillWise_Ledgers()
                End If

            Catch ex As Exception
                ShowOkError(ex)
                Exit Sub
            End Try

        ElseIf TabControl1.SelectedTab.Name = "MonthWise" Then 'MonthWise tab
            ' With none of the group, ledger or contains filters chosen, the unfiltered
            ' all-transactions build runs instead of the filtered one.
            If Rb_Group1.Checked = False And Rb_Ledger1.Checked = False And Rb_Mon_Contains.Checked = False Then
                MonthlyTab_AllTrans()
            Else
                MonthlyTab_Code()
            End If

            Try
                If Mon_Consolidate = "Yes" Then ''To delete duplicate amount columns
                    ' This count equals the last row number only when the used range starts at row
                    ' 1, which this step assumes.
                    Dim lastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select()
                    ' Two blank columns are inserted at F:G, pushing the original amount columns
                    ' to H:I.
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)


                    Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Debit"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Credit"

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "General"

                    Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
                    ' RC[2] points two columns to the right, at the shifted original. For example,
                    ' if H5 holds 1234.5678, F5 becomes 1234.57.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=ROUND(RC[2],2)"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=ROUND(RC[2],2)"

                    Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & lastRow & ""))
                    Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & lastRow & "").Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                    Globals.ThisAddIn.Application.CutCopyMode = False

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:I").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                End If

                ''To delete the appended sheet.
                Try
                    ' An error from deleting the sheet is ignored, so a missing sheet name does
                    ' not stop the save.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    If Mon_AppendSht2Delete = "No" Then
                        Globals.ThisAddIn.Application.Sheets(DB_AppendFilesShtName).Delete()
                    End If
                Catch ex As Exception

                End Try

                If DB_Monthly_Consolidate = "Yes" Then
                    Globals.ThisAddIn.Application.Sheets(DB_ConsolidateShtName).Select()
                End If

            Catch ex As Exception
                ShowOkError(ex)
                Exit Sub
            End Try

            Try
                ' The workbook is found by its window caption plus ".xlsx". If that fails, the
                ' save below acts on whichever workbook is active.
                Globals.ThisAddIn.Application.Windows(DB_MonthWiseWBName & ".xlsx").Activate()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()

        End If 'MonthWise tab

        ' Closing happens before the progress bar ends and Excel's settings are restored. These
        ' last steps run only on paths that did not exit early.
        Me.Close()

        EndProgressBar()


        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Both failing branches of cmdOK_Click exit right after calling this. It is the only place
    ''' those paths end the progress bar and turn alerts and screen updating back on, before the
    ''' message box appears.
    ''' </summary>
    Private Sub ShowOkError(ex As Exception)
        EndProgressBar()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

End Class
