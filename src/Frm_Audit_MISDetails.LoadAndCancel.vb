' Sets up the MIS details form when it loads and handles its cancel button: loading sets the
' QuickTip text and calls the financial-year start lookup before the end lookup, while cancelling
' closes the form and turns Excel screen updating and alerts back on.
Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Menu
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports Data = System.Data.DataTable
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub Frm_Audit_MISDetails_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        QuickTip = "MIS Details"

        ''This fetch current financial year start date
        GettingActiveFinYearStart()

        'This fetch current financial year end date
        GettingActiveFinYearEnd()

    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        ' These run after Close, so Excel redraws and shows its prompts again once the form is
        ' gone.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
