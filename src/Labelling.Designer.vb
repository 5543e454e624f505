<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Labelling
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Tab1 = Me.Factory.CreateRibbonTab
        Me.Group4 = Me.Factory.CreateRibbonGroup
        Me.CmdTbalFSGridFont = Me.Factory.CreateRibbonButton
        Me.ComboBoxZoom = Me.Factory.CreateRibbonComboBox
        Me.ComboBoxNoDecimal = Me.Factory.CreateRibbonComboBox
        Me.Tab1.Groups.Add(Me.Group4)
        Me.Tab1.Name = "Tab1"
        Me.Group4.Items.Add(Me.CmdTbalFSGridFont)
        Me.Group4.Items.Add(Me.ComboBoxZoom)
        Me.Group4.Items.Add(Me.ComboBoxNoDecimal)
        Me.Group4.Name = "Group4"
        Me.CmdTbalFSGridFont.Name = "CmdTbalFSGridFont"
        Me.ComboBoxZoom.Name = "ComboBoxZoom"
        Me.ComboBoxNoDecimal.Name = "ComboBoxNoDecimal"
        Me.Name = "Labelling"
        Me.RibbonType = "Microsoft.Excel.Workbook"
        Me.Tabs.Add(Me.Tab1)
    End Sub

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
