' When the form loads, it sets QuickTip to a ledger-list caption and empties TCAAT_DisplayFldList.
Option Strict Off
Imports Microsoft.Office.Interop
Imports CA = System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms.DataVisualization
Imports excel = Microsoft.Office.Interop.Excel
Imports WINEXCEL = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core

Partial Public Class Frm_Ledgers
    Inherits System.Windows.Forms.Form

    Private Sub Frm_Ledgers_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        QuickTip = "List of Ledgers"
        ' This is cleared on every load, so the list starts empty each time this form opens.
        TCAAT_DisplayFldList.Clear()

    End Sub

End Class
