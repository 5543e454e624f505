' Declares the fields behind a form: seven grid text columns, a round-off text box, check box and
' label, plus a directory name string.
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports WINCER_GRD
Imports WINCER_PF
Imports Microsoft.VisualStudio.Tools.Applications.Runtime

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Frm_ConvertSalariesData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds non-visual components for the form and is Nothing until assigned.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to each column, and reassigning the field moves those
    ''' bindings to the new instance.
    ''' </summary>
    Friend WithEvents StateName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PlaceofSupply As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BillType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BillRefName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BWDebit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BWCredit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BillCreditPeriod As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Txt_RoundOff As TextBox
    Friend WithEvents Chk_RoundOff As CheckBox
    Friend WithEvents Label84 As Label

    ''' <summary>
    ''' Dim at class level is Private, and the string starts as Nothing rather than empty.
    ''' </summary>
    Dim dirName As String

End Class
