' Holds one form's working state, with every value starting as Nothing, zero or an empty table,
' plus a constructor that sets up its controls.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports Mixpanel
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Net.Http
Imports System.Net.Http.Headers

Partial Public Class Frm_RepeatedTrans
    Dim Org_ShtName As String = Nothing
    Dim Deleted_ShtName1 As String = Nothing
    Dim LedgersCnt As Integer = 0
    Dim filename As String = Nothing
    Dim FinalFile_Path As String = Nothing
    ''' <summary>
    ''' Created along with the form, so this table exists, with no rows, before any code uses it.
    ''' </summary>
    Dim XML_DataTable As DataTable = New DataTable
    Dim CrushTally As String = Nothing
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing
    Dim Mon_Year As String = Nothing

    ''' <summary>
    ''' InitializeComponent creates the form's controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
