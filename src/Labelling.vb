' Sets up a ribbon with three of its controls disabled on load, and shows FrmFont_Dlg modally from
' a button.
Imports Microsoft.VisualBasic
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports System.Management 'Used to get the Boot Base HDD Serial Number
Partial Public Class Labelling
    Private Sub Labelling_Load(ByVal sender As System.Object, ByVal e As RibbonUIEventArgs) Handles MyBase.Load
        CmdTbalFSGridFont.Enabled = False
        ComboBoxZoom.Enabled = False
        ComboBoxNoDecimal.Enabled = False
    End Sub

    Private Sub CmdTbalFSGridFont_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles CmdTbalFSGridFont.Click
        Dim DialogLarg As FrmFont_Dlg
        ' The dialog opens only while g_WindowCount is non-zero. It is disposed as soon as
        ' ShowDialog returns, because a modal form is not disposed when it closes.
        If g_WindowCount <> 0 Then
            DialogLarg = New FrmFont_Dlg()
            DialogLarg.ShowDialog()
            DialogLarg.Dispose()
        End If
    End Sub

End Class
