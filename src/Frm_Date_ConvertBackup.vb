' Creates its own pair of date pickers for each instance and uses them to turn strings and the
' current time into Date values. It also maps French or English month names to two-digit month
' numbers.
Imports System.Windows.Forms
Imports System

Partial Public Class Frm_Date_ConvertBackup
    ''' <summary>
    ''' Each picker is created with the instance and is used only as a date holder by the functions
    ''' below.
    ''' </summary>
    Private DateTimePicker1 As New DateTimePicker
    Private DateTimePicker2 As New DateTimePicker

    Private Structure CurrentDate
        Dim Day As String
        Dim Month As String
        Dim Year As String
    End Structure
    ''' <summary>
    ''' Matching is exact and case-sensitive. Only the first four months of each language are
    ''' listed, so any other name returns Nothing.
    ''' </summary>
    Public Function Convert_StringMonth_To_NumberMonth(ByVal Month As String) As String
        Dim my_Month As String
        Select Case Month
            Case "Janvier"
                my_Month = "01"
            Case "Fevrier"
                my_Month = "02"
            Case "Mars"
                my_Month = "03"
            Case "Avril"
                my_Month = "04"
            Case "January"
                my_Month = "01"
            Case "February"
                my_Month = "02"
            Case "March"
                my_Month = "03"
            Case "April"
                my_Month = "04"
            Case Else
        End Select
        Return my_Month
    End Function
    Public Function ConvertDate_For_Date_format(ByVal VchDate As String) As Date ' As Datetime
        DateTimePicker1.CustomFormat = SystemDateFormat
        ' CDate uses the current culture to read VchDate. The custom format affects display only.
        DateTimePicker1.Value = CDate(VchDate)
        Return Me.DateTimePicker1.Value
    End Function

    Public Function CurrentDate_Offline_Check_For_Date_format_License() As Date
        Dim LStr_currentDate As CurrentDate
        DateTimePicker1.CustomFormat = "dd-MM-yyyy"
        DateTimePicker1.Value = Now()
        Return DateTimePicker1.Value
    End Function


    Public Function Expiry_Offline_Check_For_Date_format_License(ByVal Lang_Stored_Date As String) As Date
        Dim LStr_Lang_Stored_format As String
        LStr_Lang_Stored_format = System.Globalization.CultureInfo.CurrentUICulture.DateTimeFormat.ShortDatePattern
        Dim Selected_date As Date
        ' Trailing tildes are removed and the string is read as ddMMyyyy, so "05032031~" yields
        ' day 5, month 3, year 2031. Input shorter than eight characters makes Substring throw.
        Lang_Stored_Date = Lang_Stored_Date.TrimEnd("~")
        Dim dd, mm, yyyy As String
        dd = Lang_Stored_Date.Substring(0, 2)
        mm = Lang_Stored_Date.Substring(2, 2)
        yyyy = Lang_Stored_Date.Substring(4, 4)

        DateTimePicker2.CustomFormat = "dd-MM-yyyy"
        ' The three strings are converted to integers for the Date constructor, so an impossible
        ' day or month, such as 31 in month 02, throws here.
        DateTimePicker2.Value = CDate(New Date(yyyy, mm, dd))
        Selected_date = Me.DateTimePicker2.Value
        Return Selected_date

    End Function


End Class
