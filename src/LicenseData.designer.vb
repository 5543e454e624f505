<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class LicenseData
    Inherits Microsoft.Office.Tools.Excel.WorksheetBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal hostContainer As Microsoft.Office.Tools.Excel.ExcelLocale1033, ByVal hostItemRawObject As Object)
        MyBase.New(New Microsoft.Office.Tools.Excel.ExcelLocale1033, CType(hostItemRawObject, Global.Microsoft.Office.Interop.Excel.Worksheet))

        Me.HostContainer.Controls.Add(Me)
    End Sub

    Friend WithEvents MaskedTextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents MaskedTextBox2 As System.Windows.Forms.TextBox
End Class
