' Part of a form that drives Excel through the add-in's Application object. It writes an XML reply
' to a fixed file under pfFolderPath, tidies the active sheet and switches the extraction-period
' controls. EmpCol and EmpRow walk columns and rows from the last index down, so a deletion never
' shifts an index still to be visited. EmpRow then saves the workbook.
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Partial Public Class Frm_JournalType1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Screen updating and alerts are turned back on after Close so Excel is left interactive.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

    ''' <summary>
    ''' Turns a two-digit month code into its short name, e.g. "03" gives "Mar". Any other input,
    ''' such as "3" or "13", comes back unchanged.
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String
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

    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                If System.IO.File.Exists(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' vbCrLf comes before vbLf and vbCr, so a Windows line break counts as one separator
            ' rather than leaving an empty entry between its two characters.
            Dim separatingStrings As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)

            Dim lines As List(Of String) = New List(Of String)(separatingStrings)
            ' Walking backwards lets RemoveAt drop a line without skipping the next one. The first
            ' CLASSNAME test already matches closing tags too.
            For i As Integer = lines.Count - 1 To 0 Step -1
                If lines(i).Contains("<UDF:") Or lines(i).Contains("</UDF:") Then
                    lines.RemoveAt(i)
                ElseIf lines(i).Contains("CLASSNAME") Or lines(i).Contains("/CLASSNAME") Then
                    lines.RemoveAt(i)
                End If
            Next
            ' A failed write is passed on to the caller, so a missing or stale file is not read
            ' as this reply.
            System.IO.File.WriteAllLines(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML", lines)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' A garbage collection is forced in every case, even when the release throws.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub


    ''' <summary>
    ''' Only backspace (code 8) and the digits 0 to 9 (codes 48 to 57) get through. Setting Handled
    ''' discards any other key.
    ''' </summary>
    Private Sub Txt_YearBegin_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub


    Private Sub EmpCol()
        Try
            ' A column is deleted only when CountA finds exactly one filled cell and row 1 is not
            ' empty, that is, when the header is its only value. Any error ends the pass silently.
            For i As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub EmpRow()
        Try
            StartPrB()
            ' The loop starts at the last used row: a used range beginning at row 3 with 10 rows
            ' starts at 12.
            For i As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1 To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete()
                End If
            Next
            ' Alerts are off only around the save, so no prompt stops it. The catch turns them
            ' back on and ends the progress bar before showing the error.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndPrb()
        Catch ex As Exception
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndPrb()
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway_Ext.CheckedChanged
        If Rb_TallyGateway_Ext.Checked Then
            Grp_Ext_Period.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' The two financial-year methods run before the period group is shown.
    ''' </summary>
    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom_Ext.CheckedChanged
        If Rb_Custom_Ext.Checked = True Then
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            Grp_Ext_Period.Visible = True
        End If
    End Sub

End Class
