' Declares a Windows Forms dialog's controls and its per-instance state, including status strings,
' counters, year bounds, lists and data tables. Constructing the form runs the field initializers
' first and then calls InitializeComponent. Dispose later releases the components container.
Imports System.Data.OleDb
Imports System.ComponentModel
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_ImportIntegratedVouchers
	Inherits System.Windows.Forms.Form

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	''' <summary>
	''' ValidationSummaryData stays Nothing until it is assigned, unlike the DataTable fields
	''' declared with New further down, which exist from construction onward.
	''' </summary>
	Private ValidationSummaryData As DataTable
	Private VouchersInvalidCount As Integer = 0

	''' <summary>
	''' WithEvents lets methods that use Handles on these controls attach automatically, and
	''' assigning a different control to one of these fields moves those handlers to the new object.
	''' </summary>
	Friend WithEvents chk_CostCentres As System.Windows.Forms.CheckBox
	Friend WithEvents chk_BillWise As System.Windows.Forms.CheckBox
	Friend WithEvents grp_Validate As System.Windows.Forms.GroupBox
	Friend WithEvents txt_FileName As System.Windows.Forms.TextBox
	Friend WithEvents lbl_fileNAme As System.Windows.Forms.Label
	Friend WithEvents txt_folderNewWb As System.Windows.Forms.TextBox
	Friend WithEvents btn_BrowseForNewWB As System.Windows.Forms.Button
	Friend WithEvents rb_NewWB As System.Windows.Forms.RadioButton
	Friend WithEvents rb_Activeworkbook As System.Windows.Forms.RadioButton
	Friend WithEvents chk_indexSheets As System.Windows.Forms.CheckBox
	Friend WithEvents grp_SelectType As System.Windows.Forms.GroupBox
	Friend WithEvents chk_withTallyData As System.Windows.Forms.CheckBox
	Friend WithEvents chk_MandatoryData As System.Windows.Forms.CheckBox
	Friend WithEvents chk_AutoNumberVchrs As System.Windows.Forms.CheckBox
	Friend WithEvents DGV_Display2 As System.Windows.Forms.DataGridView
	Friend WithEvents RTxt_XML As System.Windows.Forms.RichTextBox
	Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents BeforeImport As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents AfterImport As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents Difference As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents chk_Attendance As System.Windows.Forms.CheckBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents Chk_ISOptional As System.Windows.Forms.CheckBox

	''' <summary>
	''' Both statuses are strings starting as "No", so comparisons must match the exact text and
	''' case used when they are set.
	''' </summary>
	Private DirectImportStatus As String = "No"
	Private ValidationStatus As String = "No"

	Private DB_WorkBookName As String = Nothing
	Private DB_WorkSheetName As String = Nothing
	Private DB_WorkBookPath As String = Nothing
	Private DB_SizeOfTheFile As String = Nothing
	Private DB_ValidationStatus As String = Nothing

	Private DB_WorkBookNameFromTable As String = Nothing
	Private DB_WorkSheetNameFromTable As String = Nothing
	Private DB_WorkBookPathFromTable As String = Nothing
	''' <summary>
	''' This Date cannot be Nothing; until it is assigned it holds DateTime.MinValue.
	''' </summary>
	Private DB_PerformedDateFromTable As Date
	Private DB_SizeOfTheFileFromTable As String = Nothing
	Private DB_ValidationStatusFromTable As String = Nothing

	''' <summary>
	''' At class level, Dim makes these fields Private, and their New initializers run during
	''' construction, before InitializeComponent.
	''' </summary>
	Dim selectedMod As New List(Of String)
	Dim typeofModule As String = Nothing
	Dim SelCompanies As New List(Of String)
	Dim errorCnt As Integer = 0
	Dim Vchsdt As New DataTable
	Dim vchNo As New DataTable
	Dim TransId As New DataTable
	Dim MinYear As Integer = 1
	Dim MaxYear As Integer = 1
	Dim transAvailable As Boolean = False
	Dim vchNumberAvailable As Boolean = False
	Dim exitStatus As Boolean = False

	''' <summary>
	''' These three fields are Public, so code outside the form can set or read them.
	''' </summary>
	Public vchType As String = Nothing
	Dim all As Boolean = False
	Public asxmldata As Boolean = False
	Public savepath As String = Nothing

	Dim statsdt As New DataTable
	Dim Message As String = Nothing

	Public Sub New()
		InitializeComponent()
	End Sub

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' Finally ensures MyBase.Dispose still runs if disposing the container throws.
		Try
			' The container is disposed only on an explicit Dispose, not during finalization, and
			' the Nothing check covers a form with no container.
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub
End Class
