' Designer-generated partial form that only declares fields: public query, rotation, inclination,
' sum, slope, intercept, tag and column values other code can read or set, plus private chart,
' record count, row, header, date format and printer holders.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmNavigate
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public QryStr As String
    Dim Chart1 As DataVisualization.Charting.Chart
    Public Rot, Incl As Integer
    Private m_ChildFormNumber As Integer
    Dim QryString As String


    Dim TotalRec As Integer
    Public xAxsisSum As Double
    Public yAxsisSum As Double
    Public xxSum As Double
    Public xySum As Double
    Public SlopeVal As Double
    Public Intercept As Double

    Dim selRowNum As Integer

    Public Tag4Navigate As String
    Public ColumnIndex As Integer

    ''' <summary>
    ''' Declared without a type, so it is Object and starts as Nothing.
    ''' </summary>
    Dim headers

    Dim DateFormat As String


    Dim MyDataGridViewPrinter As Report_DataGridViewPrinter

End Class
