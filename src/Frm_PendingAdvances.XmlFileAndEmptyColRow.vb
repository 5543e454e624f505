' These are Excel add-in helpers for a form. They turn two-digit month strings into short month
' names and write an XML string to a fixed file under GlobalVariable1.pfFolderPath with its UDF
' tag lines removed. They also release COM references and clean up the active worksheet through
' Globals.ThisAddIn.Application. Column and row cleanup both scan from the last used index down to
' 1 and delete as they go. Only row cleanup shows a progress bar and saves the workbook.
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.IO.Directory
Imports System.Xml
Imports System.Xml.XPath
Imports System.Security.Cryptography
Imports System.Math
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Globalization.CultureInfo
Imports Microsoft.Win32
Imports Mixpanel
Imports Microsoft.Win32.TaskScheduler
Imports System.Data.SqlClient
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports WINCER_GRD

Partial Public Class Frm_PendingAdvances
    Inherits System.Windows.Forms.Form

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
    End Sub

    ''' <summary>
    ''' Only the exact strings "01" to "12" match, so "07" gives "Jul", while "7" or "13" falls
    ''' through and comes back unchanged.
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String
        Try
            If Num = "01" Then
                Return "Jan"
            End If
            If Num = "02" Then
                Return "Feb"
            End If
            If Num = "03" Then
                Return "Mar"
            End If
            If Num = "04" Then
                Return "Apr"
            End If
            If Num = "05" Then
                Return "May"
            End If
            If Num = "06" Then
                Return "Jun"
            End If
            If Num = "07" Then
                Return "Jul"
            End If
            If Num = "08" Then
                Return "Aug"
            End If
            If Num = "09" Then
                Return "Sep"
            End If
            If Num = "10" Then
                Return "Oct"
            End If
            If Num = "11" Then
                Return "Nov"
            End If
            If Num = "12" Then
                Return "Dec"
            End If
        Catch ex As Exception

        End Try
        Return Num
    End Function

    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' Any old file is deleted first, and a failure here is swallowed, so WriteAllLines
                ' below still runs and overwrites or throws on its own.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT" & "\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT" & "\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' CRLF comes before LF and CR in the separator list, so a Windows line break splits
            ' once rather than leaving an empty line between the two characters.
            Dim XmlAr() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)

            Dim sList As List(Of String) = New List(Of String)(XmlAr)
            ' The loop runs backward, so RemoveAt never shifts an index that is still to be
            ' visited.
            For i As Integer = sList.Count - 1 To 0 Step -1
                ' The whole line is dropped if it holds a UDF open or close tag, including any
                ' other markup on that line.
                If sList(i).Contains("<UDF:") Or sList(i).Contains("</UDF:") Then
                    sList.RemoveAt(i)
                End If
            Next

            System.IO.File.WriteAllLines(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT" & "\test_Db.XML", sList)

        Catch ex As Exception
            ' The exception is rethrown so the caller sees file errors; only the delete above is
            ' swallowed.
            Throw
        End Try
    End Sub

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            ' obj is passed ByVal, so setting it to Nothing clears only this local copy and leaves
            ' the caller's variable as it was.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    Private Sub EmpCol()
        Try
            Dim ncol, totcol As Long
            ' The last used column is the first used column plus the width minus 1; a UsedRange
            ' starting at column 2 and 4 columns wide gives 5.
            totcol = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1

            For ncol = totcol To 1 Step -1
                ' A column is deleted only if it has exactly one filled cell and that cell is in
                ' row 1, meaning a header with no data; fully empty columns are kept.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(ncol)) = 1 Then
                    If Not Globals.ThisAddIn.Application.ActiveSheet.cells(1, ncol).value Is Nothing Then Globals.ThisAddIn.Application.ActiveSheet.Columns(ncol).EntireColumn.Delete()
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub

    Private Sub EmpRow()
        Try
            GlobalVariable1.StartPrB()
            Dim nrow, totrow As Long
            totrow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            For nrow = totrow To 1 Step -1
                ' Rows with no filled cells are deleted, and the bottom-up order keeps the rows
                ' still to be checked from shifting.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(nrow)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(nrow).entirerow.delete
                End If
            Next
            ' Alerts are turned off so Save shows no prompt, then turned back on.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndPrb()
        Catch ex As Exception
            ' On any error, alerts and the progress bar are restored and the exception is
            ' swallowed, so deletions already made stay in place unsaved.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndPrb()
        End Try
    End Sub


End Class
