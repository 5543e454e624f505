' Builds and tears down the assurance master-info form, and declares the counters, string values
' and ArrayLists that any of the class's methods can read and change.
Imports System.Data.OleDb
Imports System
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Word
Imports System.Diagnostics
Imports Microsoft.VisualBasic

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim ActCnt As Int32 = 0
    Dim NoRecord_All As New ArrayList()
    Dim OB_Qty As String = ("")
    Dim OB_Rate As String = ("")
    Dim OB_Value As String = ("")
    Dim Ary_SelectedWorkSheetNames As New ArrayList
    Dim Ary_SelectedCells As New ArrayList()
    Dim EmptyStatus As New ArrayList()
    Dim CountOfStockItems As Integer = 0
    Dim Ary_ListOfLedgers As New ArrayList
    Dim ShtArrangement As New ArrayList
    Dim LedgersCnt As Int32 = 0

    ''' <summary>
    ''' InitializeComponent creates the designer's controls, so it has to run before any other code
    ''' touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False, the components container is left alone and only the base
            ' cleanup runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Because this call sits in the Finally block, the base form still releases its
            ' resources even if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
