' Summarises the active sheet's ledger rows by ledger and its corresponding ledger, totalling and
' bounding debits and credits per pair. The query text goes into gREQryStr and the saved
' workbook's path into s before FrmResultsEarlyBinding is called. If that call returns True, the
' row count of cDs.Tables(0) decides between a "No Records Found" message and classifying and
' exporting through FrmNavigate.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Tools.Ribbon
Imports System.Math
Imports System.IO.IsolatedStorage
Imports System.Security.Cryptography

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

#Region "Ledger & Voucher Summary"

#Region "Ledger And Voucher Summary"
    Private Sub LedgerVoucherSummaryClassify()

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            Call STartProgressBar()

            ' The active sheet at entry becomes the query's table as [SheetName$], so the data
            ' sheet must be active when this runs.
            Dim EW_SheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            GFName = "DayBook_Extract"
            ' IsNull yields True or False and never Null, so Count here counts every row in each
            ' ledger pair.
            Dim EW_SQLStr As String = "Select [LedgerName],Round(Sum([Debit]),2) As [SumOfDebit],Round(Sum([Credit]),2) As [SumOfCredit], [CorrLedgerName],Count(IsNull(CorrLedgerName)) As [Count]," & _
                            "Min([Debit]) As [Min_Debit], Max([Debit]) As [Max_Debit], Min([Credit]) As [Min_Credit], Max([Credit]) As [Max_Credit]" & _
                            " From [" & EW_SheetName & "$] Group By [CorrLedgerName],[LedgerName] Order By [LedgerName] Asc"

            gREQryStr = EW_SQLStr
            ' The query reads the workbook's file, so the sheet just written is saved first.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim objNavigate As New FrmNavigate
            With objNavigate
                If FrmResultsEarlyBinding() = True Then
                    ' An empty result stops the progress bar and returns without exporting.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    Else
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False

                        objNavigate.LoadClassify()
                        objNavigate.ExportToExcel()
                        ' The active sheet after ExportToExcel is taken to be the exported
                        ' summary, and its name is kept in LedgerVchSummary.
                        LedgerVchSummary = Globals.ThisAddIn.Application.ActiveSheet.Name
                    End If
                End If
            End With
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
#End Region

#End Region

End Class
