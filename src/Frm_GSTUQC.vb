' Defines part of a Windows Forms dialog whose controls include start and end date pickers,
' radio-button option groups, a results grid, an XML text box, and OK, Cancel, Help and quick-tip
' buttons. The load handler first picks a QuickTip key from GSTCAAT_SelectState. It then fills
' both date pickers with an April-to-March year range worked out from today's date. The controls
' are declared WithEvents so that Handles clauses in the class can attach to their events.
Imports System.Data.OleDb
Imports System.Security.AccessControl
Imports System.Threading.Thread

Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices
Imports System.Security
Imports System.Xml.XPath

Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Reflection.Emit


Partial Public Class Frm_GSTUQC
    Inherits System.Windows.Forms.Form

    Private StartDate1 As String = Nothing
    Private EndDate1 As String = Nothing

    Friend WithEvents DataGridViewTextBoxColumn8 As DataGridViewTextBoxColumn
    Friend WithEvents Rb_Custom As RadioButton
    Friend WithEvents Input As TabPage
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Rb_ShowAll As RadioButton
    Friend WithEvents Rb_ShowUnmapped As RadioButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Rb_Summary As RadioButton
    Friend WithEvents Rb_Details As RadioButton
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Rb_TallyGateway As RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Dtp_EndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Dtp_StartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DGV_Display As DataGridView
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdHelp As Button
    Friend WithEvents cmdOK As Button
    Friend WithEvents TabControl1 As CustomTabControl
    Friend WithEvents DataGridViewTextBoxColumn7 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn23 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn22 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn26 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn21 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As DataGridViewTextBoxColumn
    Friend WithEvents Column9 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents RTxt_XML As RichTextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button


    Private Sub Frm_GSTUQC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' QuickTip is set before the Try block, so it holds one of the two keys even if the date
        ' setup below throws.
        If GSTCAAT_SelectState = True Then
            QuickTip = "GST UQC"
        Else
            QuickTip = "TCAAT_GSTUQC"
        End If
        Try

            Dim CurrYear As Integer
            ' CurrYear is the year in which the default range ends. January to June give this year
            ' and July to December give next year, so from April to June the pickers still show
            ' the year that ended on 31 March. For example, in May of year N the range is 1 April
            ' N-1 to 31 March N, while in September of N it is 1 April N to 31 March N+1.
            If Date.Today.Month < 7 Then
                CurrYear = Date.Today.Year
            Else
                CurrYear = Date.Today.Year + 1
            End If


            ' Fixed 1 April and 31 March bounds give a full twelve-month span ending in CurrYear.
            Dim FromDate As Date = New Date(CurrYear - 1, 4, 1)
            Dim ToDate As Date = New Date(CurrYear, 3, 31)
            ' Setting Value outside a picker's MinDate to MaxDate range throws. Any exception here
            ' is caught, and the form still opens with the pickers' existing values.
            Dtp_StartDate.Value = FromDate
            Dtp_EndDate.Value = ToDate
        Catch ex As Exception

        End Try


    End Sub
End Class
