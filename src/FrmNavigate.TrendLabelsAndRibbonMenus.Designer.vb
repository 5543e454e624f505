Partial Class FrmNavigate
    Inherits System.Windows.Forms.Form

    Friend WithEvents Chart As Windows.Forms.TabPage
    Friend WithEvents cbogrpBy As Windows.Forms.ComboBox
    Friend WithEvents LblGrpBy As Windows.Forms.Label
    Friend WithEvents grpTrendLabels As Windows.Forms.GroupBox
    Friend WithEvents lblMapVal As Windows.Forms.Label
    Friend WithEvents lblMape As Windows.Forms.Label
    Friend WithEvents Label9 As Windows.Forms.Label
    Friend WithEvents lblRefField As Windows.Forms.Label
    Friend WithEvents Label7 As Windows.Forms.Label
    Friend WithEvents lblTrendModel As Windows.Forms.Label
    Friend WithEvents Label6 As Windows.Forms.Label
    Friend WithEvents lblTrendFiles As Windows.Forms.Label
    Friend WithEvents Chart2 As Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents TableLayoutPanel1 As Windows.Forms.TableLayoutPanel
    Friend WithEvents DataGridView1 As MyDataGridViewResults.MyDataGridViewResults
    Protected WithEvents Ribbon1 As System.Windows.Forms.Ribbon
    Friend WithEvents Mnu_FilterCondition As System.Windows.Forms.RibbonButton
    Friend WithEvents Mnu_AndOptions As Windows.Forms.RibbonButton
    Friend WithEvents Mnu_OROptions As Windows.Forms.RibbonButton
    Friend WithEvents MyPrintDocument As System.Drawing.Printing.PrintDocument
    Friend WithEvents RP_Sampling As Windows.Forms.RibbonPanel
    Friend WithEvents MenuSampling As Windows.Forms.RibbonButton
    Friend WithEvents RP_EDIT As Windows.Forms.RibbonPanel
    Friend WithEvents RP_Reports As Windows.Forms.RibbonPanel
    Friend WithEvents Mnu_Print As System.Windows.Forms.RibbonButton
    Friend WithEvents MenuExcel As System.Windows.Forms.RibbonButton
    Friend WithEvents MenuCopy As System.Windows.Forms.RibbonButton
    Friend WithEvents MenuSelectAll As System.Windows.Forms.RibbonButton
    Friend WithEvents StatusStrip1 As Windows.Forms.StatusStrip
    Friend WithEvents lblRecords As Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblStat As Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Mnu_Extract As Windows.Forms.RibbonButton
    Friend WithEvents Mnu_Excel_Chart As Windows.Forms.RibbonButton
    Friend WithEvents RibbonButton1 As Windows.Forms.RibbonButton
    Friend WithEvents RibbonButton2 As Windows.Forms.RibbonButton
    Friend WithEvents ClearFilter As Windows.Forms.RibbonButton
End Class
