' Holds the filter form's default size, the operator names offered for each kind of data, and
' twelve pairs of OleDb connection and DataSet fields, all created with the form instance. The
' constructor builds the designer controls, and Dispose releases the designer component container
' before handing off to the base form.
Imports System.Data.OleDb


Partial Public Class FrmAnaliticalFilter
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private pFormWidth As Integer = 805
    Private pFormHeight As Integer = 375

    ''' <summary>
    ''' Each operator list is one comma-separated string; the numeric and currency lists hold the
    ''' same six comparison names.
    ''' </summary>
    Private pNumFilterArray As String = "equals,does not equals,less than,less than or equals,greater than,greater than or equals"
    Private pCurFilterArray As String = "equals,does not equals,less than,less than or equals,greater than,greater than or equals"
    ''' <summary>
    ''' After the six comparisons come relative periods, quarters, months, days 1 to 31 and
    ''' weekdays.
    ''' </summary>
    Private pDateValFilterArray As String = "equals,does not equals,less than,less than or equals,greater than,greater than or equals,tomorrow,today,yesterday,next week,this week,last week,next month,this month,last month,next quarter,this quarter,last quarter,next year,this year,last year,quarter 1,quarter 2,quarter 3,quarter 4,january,february,march,april,may,june,july,august,september,october,november,december,on day 1,on day 2,on day 3,on day 4,on day 5,on day 6,on day 7,on day 8,on day 9,on day 10,on day 11,on day 12,on day 13,on day 14,on day 15,on day 16,on day 17,on day 18,on day 19,on day 20,on day 21,on day 22,on day 23,on day 24,on day 25,on day 26,on day 27,on day 28,on day 29,on day 30,on day 31,on sunday,on monday,on tuesday,on wednesday,on thursday,on friday,on saturday"
    ''' <summary>
    ''' Each text match appears alongside its "does not" form.
    ''' </summary>
    Private pStringFilterArray As String = "equals,does not equals,contains,does not contains,begins with,does not begins with,ends with,does not ends with"

    ''' <summary>
    ''' The numbered pairs run from the unnumbered first pair through 11; each connection starts
    ''' with no connection string.
    ''' </summary>
    Private pzconn As New OleDbConnection
    Private pzdt As New DataSet

    Private pzconn1 As New OleDbConnection
    Private pzdt1 As New DataSet

    Private pzconn2 As New OleDbConnection
    Private pzdt2 As New DataSet


    Private pzconn3 As New OleDbConnection
    Private pzdt3 As New DataSet


    Private pzconn4 As New OleDbConnection
    Private pzdt4 As New DataSet

    Private pzconn5 As New OleDbConnection
    Private pzdt5 As New DataSet


    Private pzconn6 As New OleDbConnection
    Private pzdt6 As New DataSet


    Private pzconn7 As New OleDbConnection
    Private pzdt7 As New DataSet


    Private pzconn8 As New OleDbConnection
    Private pzdt8 As New DataSet


    Private pzconn9 As New OleDbConnection
    Private pzdt9 As New DataSet


    Private pzconn10 As New OleDbConnection
    Private pzdt10 As New DataSet


    Private pzconn11 As New OleDbConnection
    Private pzdt11 As New DataSet

    ''' <summary>
    ''' Field initializers above have already run by the time InitializeComponent builds the
    ''' controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form's Dispose run even if disposing the components
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
