' Partial form class holding grid text columns and per-month state fields; because it is marked
' designer-generated, the Windows Forms Designer may regenerate its column fields, so hand edits
' here can be lost.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_Statistics
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents so that methods with Handles clauses can receive these columns' events;
    ''' Friend lets other code in the same assembly reach them.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn27 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn28 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn29 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn30 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents Column6 As DataGridViewTextBoxColumn
    Friend WithEvents Column7 As DataGridViewTextBoxColumn
    Friend WithEvents Column8 As DataGridViewTextBoxColumn
    Friend WithEvents Column9 As DataGridViewTextBoxColumn
    Friend WithEvents Column10 As DataGridViewTextBoxColumn
    Friend WithEvents Column11 As DataGridViewTextBoxColumn
    Friend WithEvents Column12 As DataGridViewTextBoxColumn
    Friend WithEvents Column13 As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn

    'Monthly GRMs ALL FileName
    Dim MonthlyAll_FileName As String

    'Monthly Equal&Grater Count
    Dim MonthlyCount_Equal, MonthlyCount_Greater, MonthlyCount_All As Integer

    'Monthly Wise Find Data
    Dim Mon_Year, Month_StartDate, Month_EndDate, MonthName As String
    ''' <summary>
    ''' Dim at class level makes these Private instance fields, so values set by one method persist
    ''' for later calls on the same form; the dates are held as text, not Date values.
    ''' </summary>
    Dim StartDate1, EndDate1 As String
    ''' <summary>
    ''' Held as an Integer, unlike the String Mon_Year above.
    ''' </summary>
    Dim MonEndYear As Integer
End Class
