<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Labelling
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    Friend WithEvents Tab1 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents Group4 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents CmdTbalFSGridFont As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ComboBoxZoom As Microsoft.Office.Tools.Ribbon.RibbonComboBox
    Friend WithEvents ComboBoxNoDecimal As Microsoft.Office.Tools.Ribbon.RibbonComboBox
End Class

Partial Class ThisRibbonCollection

    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend ReadOnly Property Labelling() As Labelling
        Get
            Return Me.GetRibbon(Of Labelling)()
        End Get
    End Property
End Class
