' Holds the designer-generated part of a Windows Forms form: control fields declared WithEvents so
' Handles clauses can attach to their events, plus form-level string and integer fields.
Imports System.ComponentModel
Imports WA_Base
Imports WINCER_PF.CLS_Validations
Imports WINCER_PF.PhaseII.Segragation
Imports WINCER_PF.println
Imports T_CAAT.MyFilterExtension
Imports WA_Base.DataGridViewComboBoxCell2
Imports WINCER_PF
Imports WINCER_GRD
Imports WinCER_PartialFunc

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Place_Of_Supply As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Chk_AddPartyDetails As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_DeleteRows As Button
    Friend WithEvents Txt_RoundOff As TextBox
    Friend WithEvents Chk_RoundOff As CheckBox
    Friend WithEvents Label84 As Label

    Private DeletedShtName As String
    ''' <summary>
    ''' Public, like fileNAme, so code outside the form can set it; every String field here is
    ''' Nothing until assigned.
    ''' </summary>
    Public savePAth As String
    Dim actWorksheet As String
    Public fileNAme As String
    Dim dirName As String
    Private PaymentVchNo As String
    Private ReceiptVchNo As String
    Private ContraVchNo As String
    Private ClassifyData As String

    ''' <summary>
    ''' An Integer field, so it reads 0 until first assigned.
    ''' </summary>
    Dim CC_OldValue As Integer

End Class
