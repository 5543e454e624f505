' On load, the form sets its quick-tip text, defaults the start and end date pickers to an
' April-to-March financial year, and then calls the two active-financial-year helpers, each in its
' own Try so that one failing does not skip the other. A month helper maps two-digit month strings
' to short names. An XML helper removes every line holding a UDF element tag and writes the
' remaining lines to a fixed file under PRISAREX\T_CAAT, deleting any earlier copy first.
Imports System.Data.OleDb
Imports System.IO
Partial Class Frm_TCAATRSF
    Inherits System.Windows.Forms.Form

    Private Sub Frm_TCAATRSF_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If GlobalVariable1.GSTCAAT_SelectState = True Then
            GlobalVariable1.QuickTip = "Relative Size Factor"
        Else 'For Extract
            GlobalVariable1.QuickTip = "Relative Size Factor"
        End If

        '----Now sending default date as on first load of form.
        'If On Date Range
        Try
            Dim FinYear As Integer
            ' Months before July belong to the year that ends in this year's March, so a May 2024
            ' load gives 1 Apr 2023 to 31 Mar 2024, while a September 2024 load gives 1 Apr 2024
            ' to 31 Mar 2025.
            If Date.Today.Month < 7 Then
                FinYear = Date.Today.Year
            Else
                'For next year
                FinYear = Date.Today.Year + 1
            End If
            Dim DtFrom As New Date(FinYear - 1, 4, 1)
            Dim DtTo As New Date(FinYear, 3, 31)

            Dtp_StartDate.Value = DtFrom
            Dtp_EndDate.Value = DtTo

            'On On Active Financial Year ()
            Try
                GettingActiveFinYearStart()
            Catch ex As Exception

            End Try
            Try
                GettingActiveFinYearEnd()
            Catch ex As Exception

            End Try

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Only zero-padded two-digit strings match, so "1" or "13" is returned unchanged.
    ''' </summary>
    Private Function getMonthName(Num As String) As String
        Try
            If Num = "01" Then
                Return "Jan"
            ElseIf Num = "02" Then
                Return "Feb"
            ElseIf Num = "03" Then
                Return "Mar"
            ElseIf Num = "04" Then
                Return "Apr"
            ElseIf Num = "05" Then
                Return "May"
            ElseIf Num = "06" Then
                Return "Jun"
            ElseIf Num = "07" Then
                Return "Jul"
            ElseIf Num = "08" Then
                Return "Aug"
            ElseIf Num = "09" Then
                Return "Sep"
            ElseIf Num = "10" Then
                Return "Oct"
            ElseIf Num = "11" Then
                Return "Nov"
            ElseIf Num = "12" Then
                Return "Dec"
            End If
        Catch ex As Exception
        End Try
        Return Num
    End Function

    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                If File.Exists(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\" & "test_Db.XML") = True Then
                    File.Delete(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' vbCrLf is listed first so that a CR LF pair is taken as one break rather than
            ' splitting into an extra empty line.
            Dim lines() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim Ls As New List(Of String)(lines)


            Dim Ef As Integer = Ls.Count - 1
            ' Walking backwards keeps the indexes still to visit valid after RemoveAt shifts later
            ' items.
            For i = Ef To 0 Step -1
                If (Ls(i).Contains("<UDF:") = True Or Ls(i).Contains("</UDF:") = True) Then
                    Ls.RemoveAt(i)
                End If
            Next i
            File.WriteAllLines(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\" & "test_Db.XML", Ls)

        Catch ex As Exception
        End Try
    End Sub

End Class
