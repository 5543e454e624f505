' Defines a Windows Forms dialog class that is split across partial declarations; this part
' declares its controls, a set of per-instance state fields, the constructor and the disposal
' override. The constructor builds the controls through InitializeComponent, so the WithEvents
' control fields stay Nothing until that call has run. The state fields are plain instance fields
' with declared defaults: string status flags, counters, sheet-name lists and a dictionary, all
' reachable from every member of the class across its partial parts. Dispose releases the
' components container and then always hands off to the base form.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Deployment.Application
Imports System.Security.Permissions

Imports System.Collections.Generic
Imports T_CAAT.excelAddinFns
Imports T_CAAT.importMasterFns

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend lets other code in the assembly reach each control; WithEvents lets methods bind to
    ''' its events with Handles clauses, and assigning a new control to one of these fields moves
    ''' those handlers to the new control.
    ''' </summary>
    Friend WithEvents chk_CostCentres As System.Windows.Forms.CheckBox
    Friend WithEvents chk_BillWise As System.Windows.Forms.CheckBox
    Friend WithEvents btn_Help As System.Windows.Forms.Button
    Friend WithEvents grp_Import As System.Windows.Forms.GroupBox
    Friend WithEvents rb_XML As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Tally As System.Windows.Forms.RadioButton
    Friend WithEvents txt_FolderPath As System.Windows.Forms.TextBox
    Friend WithEvents btn_BrowseForFolder As System.Windows.Forms.Button
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents btn_Ok As System.Windows.Forms.Button
    Friend WithEvents chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents chkl_Masters As System.Windows.Forms.CheckedListBox
    Friend WithEvents chk_AllModuleMasters As System.Windows.Forms.CheckBox
    Friend WithEvents chkl_ModulesMasters As System.Windows.Forms.CheckedListBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents chk_indexSheets As System.Windows.Forms.CheckBox
    Friend WithEvents grp_Validate As System.Windows.Forms.GroupBox
    Friend WithEvents txt_FileName As System.Windows.Forms.TextBox
    Friend WithEvents lbl_fileNAme As System.Windows.Forms.Label
    Friend WithEvents txt_folderNewWb As System.Windows.Forms.TextBox
    Friend WithEvents btn_BrowseForNewWB As System.Windows.Forms.Button
    Friend WithEvents rb_NewWB As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Activeworkbook As System.Windows.Forms.RadioButton
    Friend WithEvents chk_MandatoryData As System.Windows.Forms.CheckBox
    Friend WithEvents grp_SelectType As System.Windows.Forms.GroupBox
    Friend WithEvents chk_withTallyData As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Attendance As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents Label4 As Label
    Friend WithEvents rb_Import As RadioButton
    Friend WithEvents rb_Alter As RadioButton
    Friend WithEvents Button1 As Button
    Friend WithEvents Rb_DeleteLedgers As RadioButton
    Friend WithEvents Rb_AlterParentsOfLedgers As RadioButton
    Friend WithEvents Rb_DeleteStockItems As RadioButton
    Friend WithEvents Rb_AlterStockGrp4StockItems As RadioButton

    ''' <summary>
    ''' The status flags below are Strings, not Booleans, and most start as Nothing, so any
    ''' comparison against a text value is False until something assigns one.
    ''' </summary>
    Dim CCShtName As String = Nothing
    Dim AlterParentAsPerLedgers_Status As String = Nothing
    Dim DeleteLedgers_Status As String = Nothing
    Dim DeleteStockItems_Status As String = Nothing
    Dim AlterStockGrpAsPerStockItems_Status As String = Nothing
    Dim CountOfDeletedLedgers As Integer = 0
    Dim CountOfDeletedStockItems As Integer = 0
    Dim CurrentShtName As String = Nothing
    Dim LedgerAlreadyExist_Status As String = Nothing
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, unlike the sheet-name and status fields
    ''' around it.
    ''' </summary>
    Dim ListOfLedgersShtName As String = ""
    ''' <summary>
    ''' These two flags start as the text "No" instead of Nothing.
    ''' </summary>
    Dim DirectImportStatus As String = "No"
    Dim ValidationStatus As String = "No"
    Dim DB_WorkBookName As String = Nothing
    Dim DB_WorkSheetName As String = Nothing
    Dim DB_WorkBookPath As String = Nothing
    Dim DB_SizeOfTheFile As String = Nothing
    Dim DB_ValidationStatus As String = Nothing

    Dim DB_WorkBookNameFromTable As String = Nothing
    Dim DB_WorkSheetNameFromTable As String = Nothing
    Dim DB_WorkBookPathFromTable As String = Nothing
    ''' <summary>
    ''' Date is a value type with no initializer here, so this holds the type's default value, never
    ''' Nothing, until something assigns it.
    ''' </summary>
    Dim DB_PerformedDateFromTable As Date
    Dim DB_SizeOfTheFileFromTable As String = Nothing
    Dim DB_ValidationStatusFromTable As String = Nothing

    ''' <summary>
    ''' Every list and the dictionary are created at declaration, so each starts empty rather than
    ''' Nothing; only this list is Public and so reachable from outside the class.
    ''' </summary>
    Public sheetNamescontainingMasters As New List(Of String)
    Dim sheetNamescontainingAccMasters As New List(Of String)
    Dim sheetNamescontainingInvMasters As New List(Of String)
    Dim SelCompanies As New List(Of String)

    Dim sheetNamescontainingAccMasters_Alter As New List(Of String)
    Dim sheetNamescontainingInvMasters_Alter As New List(Of String)
    Dim sheetNamescontainingMasters_Alter As New List(Of String)

    Dim sheetNamescontainingModules_CC_alter As New List(Of String)
    Dim sheetNamescontainingModules_BW_alter As New List(Of String)
    Dim sheetNamescontainingModules_Attendance_alter As New List(Of String)

    Dim DictToArrangeSheets As New Dictionary(Of String, String)
    Dim ListOfValidOrNot As New List(Of Boolean)

    Dim exitsub As Boolean = False
    Dim ExistingGroupsOfLedgers_Status As String = Nothing

    ''' <summary>
    ''' Starts at 1, while the counters above start at 0.
    ''' </summary>
    Dim NumRows As Integer = 1
    Dim LedgerName As String = Nothing

    Dim StockItemName As String = Nothing

    ''' <summary>
    ''' InitializeComponent must run first, because every control field above is Nothing until it
    ''' does.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the components container
        ' throws.
        Try
            ' When disposing is False the call comes from finalization, so the managed container
            ' is left alone; the Nothing check covers a container that was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
