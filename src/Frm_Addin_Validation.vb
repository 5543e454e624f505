' Turns date strings and the current time into Date values by passing them through the form's date
' pickers. One function parses a free-form date string, one returns Now, and one reads a string
' packed as ddMMyyyy.
Imports System.Windows.Forms
Imports System

Partial Public Class Frm_Addin_Validation

    Private Structure CurrentDate
        Dim Day As String
        Dim Month As String
        Dim Year As String
    End Structure

    Private Sub Frm_Addin_Validation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    Shared Sub AddIns_CurrentDate_Load()

    End Sub
    Public Function ConvertDate_For_Date_format(ByVal VchDate As String) As Date ' As Datetime
        DateTimePicker1.CustomFormat = SystemDateFormat
        ' CDate parses with the current culture. CustomFormat changes only how the picker shows
        ' the value, not what is returned.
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
        Lang_Stored_Date = Lang_Stored_Date.TrimEnd("~")
        Dim dd, mm, yyyy As String
        ' After trailing tildes are trimmed, the first eight characters are read as ddMMyyyy, so
        ' "05032031~" gives 5 March 2031. Shorter input makes Substring throw.
        dd = Lang_Stored_Date.Substring(0, 2)
        mm = Lang_Stored_Date.Substring(2, 2)
        yyyy = Lang_Stored_Date.Substring(4, 4)
        DateTimePicker2.CustomFormat = "dd-MM-yyyy"

        DateTimePicker2.Value = CDate(New Date(yyyy, mm, dd))
        Selected_date = Me.DateTimePicker2.Value
        Return Selected_date

    End Function

End Class
