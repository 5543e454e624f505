''' <summary>Hidden form whose ComboBox1 collects sheet and table names while a workbook is read.</summary>
Public Class DumyComboForm
    Inherits System.Windows.Forms.Form
    Friend WithEvents ComboBox1 As New System.Windows.Forms.ComboBox With {.Name = "ComboBox1"}

    Public Sub New()
        Me.Controls.Add(ComboBox1)
    End Sub
End Class
