' Handlers for add-in command bar buttons that either rework the active sheet in place or open a
' modal form. Most handlers first call TallyCrush and go on only when CrushTally is not "Yes";
' GST_JsonFormat_Click and GST_forCrossTab_Click skip that gate. The ledger-name handler saves an
' unsaved workbook to a per-user folder, calls ListOfLedgers, then rewrites the sheet with Excel
' formulas and filters. It keeps only rows whose names change, with column A holding the original
' and column B the trimmed and cleaned form. Most handlers end by switching ScreenUpdating and
' DisplayAlerts back on, even after a swallowed error.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.Drawing.Bitmap
Imports System.Drawing.Drawing2D
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools.Excel.Extensions
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualStudio.Tools.Applications
Imports Microsoft.Win32.TaskScheduler
Imports Mixpanel
Imports Newtonsoft.Json
Imports T_CAAT.Frm_ExportFromTally
Imports T_CAAT.LicenseProtection
Imports PRISAREX_GRD.GRD
Imports PRISAREX_PF.Admin_GlobalVariables
Imports PRISAREX_PF.AppTitle
Imports PRISAREX_PF.FTP_Files
Imports PRISAREX_PF.Module_PF
Imports PRISAREX_PF.processThread

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Alerts and screen updating stay off for the whole run so the many Select and Delete calls
    ''' neither prompt nor repaint. The last lines turn them back on whatever happens, because the
    ''' outer Catch shows the error instead of passing it on.
    ''' </summary>
    Private Sub Analyse_Validate_IdentifyMasters2Trim_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Analyse_Validate_IdentifyMasters2Trim.Click
        Application.DisplayAlerts = False
        Application.ScreenUpdating = False
        Try
            TallyCrush()
            ' When CrushTally is "Yes" after TallyCrush, this branch is empty, so the handler only
            ' restores Excel's settings.
            If CrushTally = "Yes" Then
            Else

                Try
                    Dim nFullWbName As String
                    Dim nWbName As String
                    nFullWbName = Application.ActiveWorkbook.FullName
                    ' An unsaved workbook's FullName is just its name with no folder, so only such
                    ' a workbook is saved as .xlsx under the user's TemporaryFiles folder. Any
                    ' error here is swallowed and the run goes on.
                    If (nFullWbName.Contains("\") Or nFullWbName.Contains("/")) = True Then
                    Else
                        nWbName = Application.ActiveWorkbook.Name
                        ' The date and time are added to cut name clashes, e.g. Book1 saved on 5 Jan 2024
                        ' at 10:42:05.317 becomes "Book1_20240105_104205_317.xlsx".
                        Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & nWbName & "_" & Now.ToString("yyyyMMdd_HHmmss_fff") & ".xlsx", Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook)

                    End If
                Catch ex As Exception
                End Try


                ' The steps below work on whichever sheet is active after this call, taking column
                ' A as the ledger names with a header in row 1.
                Call ListOfLedgers()


                Try
                    Call PRISAREX_PF.processThread.Show("Harmonising LedgerNames...Please Wait")

                    Dim nAbsRowCount As Integer

                    ' The used range's row count is taken as the last data row, so with 120 used
                    ' rows every fill below runs from row 2 to row 120.
                    nAbsRowCount = Application.ActiveSheet.UsedRange.Rows.Count
                    Application.ActiveSheet.Range("A1").Select()
                    Application.Selection.AutoFilter()
                    Application.ActiveSheet.Range("B1").Select()
                    Application.ActiveCell.FormulaR1C1 = "Trim_LedgerNames"
                    Application.ActiveSheet.Range("C1").Select()
                    Application.ActiveCell.FormulaR1C1 = "Clean_LedgerNames"
                    Application.ActiveSheet.Range("D1").Select()
                    Application.ActiveCell.FormulaR1C1 = "Difference"

                    Application.ActiveSheet.Range("B2").Select()
                    ' TRIM drops leading and trailing spaces and collapses inner runs of spaces,
                    ' so "  Cash   in Hand " becomes "Cash in Hand".
                    Application.ActiveCell.FormulaR1C1 = "=TRIM(RC[-1])"
                    Application.ActiveSheet.Range("B2").Select()
                    Application.Selection.AutoFill(Destination:=Application.ActiveSheet.Range("B2:B" & nAbsRowCount))
                    Application.ActiveSheet.Range("B2:B" & nAbsRowCount).Select()
                    Application.Selection.Copy()
                    Application.ActiveSheet.Range("B2").Select()
                    Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                    Application.CutCopyMode = False
                    Application.ActiveSheet.Columns("B:B").EntireColumn.AutoFit
                    Application.ActiveSheet.Range("C2").Select()
                    ' CLEAN strips non-printing characters from the trimmed text, so column C ends
                    ' up holding CLEAN(TRIM(A)).
                    Application.ActiveCell.FormulaR1C1 = "=CLEAN(RC[-1])"
                    Application.ActiveSheet.Range("C2").Select()
                    Application.Selection.AutoFill(Destination:=Application.ActiveSheet.Range("C2:C" & nAbsRowCount))
                    Application.ActiveSheet.Range("C2:C" & nAbsRowCount).Select()

                    ' Column C is frozen to values before column B is deleted; otherwise its
                    ' formulas would point at the deleted column.
                    Application.Selection.Copy()
                    Application.ActiveSheet.Range("C2").Select()
                    Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                    Application.CutCopyMode = False
                    Application.ActiveSheet.Columns("C:C").EntireColumn.AutoFit
                    ' Deleting B shifts the cleaned names into B and the "Difference" header into
                    ' C, which is why B1 is renamed next.
                    Application.ActiveSheet.Columns("B:B").Delete()

                    Application.ActiveSheet.Range("B1").Select()
                    Application.ActiveCell.FormulaR1C1 = "Harmonise_LedgerNames"
                    Application.ActiveSheet.Range("C2").Select()
                    ' Column C compares the original name with the harmonised one: " Cash" gives
                    ' "Cash" and FALSE, while "Cash" gives TRUE.
                    Application.ActiveCell.FormulaR1C1 = "=RC[-2]=RC[-1]"
                    Application.ActiveSheet.Range("C2").Select()
                    Application.Selection.AutoFill(Destination:=Application.ActiveSheet.Range("C2:C" & nAbsRowCount))
                    Application.ActiveSheet.Range("C2:C" & nAbsRowCount).Select()

                    Application.ActiveSheet.Range("A1").Select()
                    ' This call toggles off the filter turned on at the start, before a new one is
                    ' applied on column C.
                    Application.Selection.AutoFilter()
                    Application.ActiveSheet.Rows("2:2").Select()
                    Application.ActiveSheet.Range(Application.Selection, Application.Selection.End(XlDirection.xlDown)).Select()
                    ' Filtering column C on TRUE leaves visible only the rows whose names came
                    ' through unchanged. Deleting the selected rows then removes them, so the rows
                    ' kept are those where trimming or cleaning altered the name.
                    Application.ActiveSheet.Range("$A$1:$C$" & nAbsRowCount).AutoFilter(Field:=3, Criteria1:="TRUE")
                    Application.Selection.Delete(Shift:=XlDirection.xlUp)
                    Application.ActiveSheet.Range("B1").Select()
                    ' Toggling AutoFilter off and on again clears the TRUE criterion and leaves
                    ' filter buttons on the headers; the comparison column is then dropped.
                    Application.Selection.AutoFilter()
                    Application.Selection.AutoFilter()
                    Application.ActiveSheet.Columns("C:C").Delete()

                    Application.ActiveSheet.Range("A2").Select()
                    ' The progress window is closed on both success and failure. Throw hands the
                    ' error to the outer Catch, which skips the Save and shows the message.
                    PRISAREX_PF.processThread.Close()

                Catch ex As Exception
                    PRISAREX_PF.processThread.Close()
                    Throw
                End Try

                ' The workbook is saved only after every harmonising step ran without error.
                Application.ActiveWorkbook.Save()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Application.DisplayAlerts = True
        Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Opens the bill-wise form modally behind the same CrushTally gate, swallows any exception and
    ''' restores Excel's settings afterwards.
    ''' </summary>
    Private Sub TCP_BillWise_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles TCP_BillWise.Click
        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            Else
                Dim FrmBIllWise As New Frm_BillWiseTrans
                FrmBIllWise.ShowDialog()
            End If
        Catch ex As Exception
        End Try
        Application.ScreenUpdating = True
        Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Follows the same gate-and-show pattern for the inventory voucher export form.
    ''' </summary>
    Private Sub TCP_InvTrans_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles TCP_InvTrans.Click
        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            Else
                Dim Frm_ExpInvTrans As New Frm_ExportInventoriesVouchersFromTally
                Frm_ExpInvTrans.ShowDialog()
            End If
        Catch ex As Exception
        End Try
        Application.ScreenUpdating = True
        Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause, so it runs only for a button it is attached to with
    ''' AddHandler. Otherwise it follows the same gate-and-show pattern.
    ''' </summary>
    Private Sub GST_GSTRelLedgers_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            Else
                Dim Frmgstledg As New Frm_GSTRelatedLedgers
                Frmgstledg.ShowDialog()
            End If
        Catch ex As Exception
        End Try
        Application.ScreenUpdating = True
        Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Opens the JSON form without calling TallyCrush first.
    ''' </summary>
    Private Sub GST_JsonFormat_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        Try
            Dim Frmjsn As New Frm_JSON_Format
            Frmjsn.ShowDialog()
        Catch ex As Exception
        End Try
        Application.ScreenUpdating = True
        Application.DisplayAlerts = True

    End Sub

    Private Sub GST_XMLFormat_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        Try
        Catch ex As Exception
        End Try
        Application.ScreenUpdating = True
        Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' A CheckVal of 1 after LoadGlobalVariables means the sheet name was rejected, so the progress
    ''' bar is ended before the message; any other value is reset to 0. The transpose form opens
    ''' only when gCFNum holds at least one numeric field. Unlike the handlers above, this one does
    ''' not reset ScreenUpdating and DisplayAlerts.
    ''' </summary>
    Private Sub GST_forCrossTab_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        Try
            LoadGlobalVariables()
            If CheckVal = 1 Then
                EndProgressBar()
                MessageBox.Show("Please rename Worksheet with valid name (without special characters).", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                Exit Sub
            Else
                CheckVal = 0
                If gCFNum.Count = 0 Then
                    MessageBox.Show("No Numeric Field available.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub
                Else
                    Dim ObjTranspose As New Frm_TransposeSpecial
                    ObjTranspose.ShowDialog()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
