' On load, the form sets its tip text, empties the display field list and stores a condition that
' matches six income, expense, purchase and sales primary groups.
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports System.DBNull
Imports System.Data.OleDb

Partial Public Class Frm_RevenueLedgers
    Inherits System.Windows.Forms.Form

#Region "Reporting"

    Private Sub Frm_RevenueLedgers_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        QuickTip = "Revenue Ledgers"

        ' This is emptied on every load so that earlier entries don't persist.
        TCAAT_DisplayFldList.Clear()

        FinalCond4RevenueLedgers = "($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts')"

    End Sub

#End Region

End Class
