' Designer-generated partial form declaring grid text columns for location, cost-centre and
' bill-wise entries, a round-off check box with a text box and label, and two private fields.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Frm_ConvertRcptAndPymtData
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods bind to these columns' events through Handles clauses.
    ''' </summary>
    Friend WithEvents Country As DataGridViewTextBoxColumn
    Friend WithEvents StateName As DataGridViewTextBoxColumn
    Friend WithEvents PlaceofSupply As DataGridViewTextBoxColumn
    Friend WithEvents CostCategory As DataGridViewTextBoxColumn
    Friend WithEvents CostCentre As DataGridViewTextBoxColumn
    Friend WithEvents CCDebit As DataGridViewTextBoxColumn
    Friend WithEvents CCCredit As DataGridViewTextBoxColumn
    Friend WithEvents BillType As DataGridViewTextBoxColumn
    Friend WithEvents BillRefName As DataGridViewTextBoxColumn
    Friend WithEvents BWDebit As DataGridViewTextBoxColumn
    Friend WithEvents BWCredit As DataGridViewTextBoxColumn
    Friend WithEvents BillCreditPeriod As DataGridViewTextBoxColumn
    Friend WithEvents Chk_RoundOff As CheckBox
    Friend WithEvents Txt_RoundOff As TextBox
    Friend WithEvents Label84 As Label

    ''' <summary>
    ''' Dim at class level makes this field Private, and it starts as Nothing.
    ''' </summary>
    Dim dirName As String

    ''' <summary>
    ''' Holds zero until some method assigns it.
    ''' </summary>
    Dim CC_OldValue As Integer

End Class
