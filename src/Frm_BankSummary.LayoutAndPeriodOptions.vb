' Keeps the bank summary form's layout, period and display options consistent with one another,
' and provides helpers for month abbreviations, writing an XML string to a fixed file without its
' UDF lines, releasing COM objects and removing header-only columns from the active Excel sheet.
' The show-transactions and net-transactions checkboxes update each other, so checking either one
' checks both. Choosing the custom period runs the financial-year start and end routines before
' its group box is shown.
Imports System.IO
Imports System.Xml
Imports System.Data.OleDb
Partial Public Class Frm_BankSummary
    Inherits System.Windows.Forms.Form

    Private Sub Rb_Grouped_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Rb_Grouped.CheckedChanged
        If Rb_Grouped.Checked = True Then
            Rb_Details.Visible = True
            Rb_Summary.Visible = True
            ' The grouped layout always starts on the details sub-option.
            Rb_Details.Checked = True
            Rb_Summary.Checked = False
            Label4.Visible = True
        End If
    End Sub

    Private Sub Rb_LedgerWise_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Rb_LedgerWise.CheckedChanged
        If Rb_LedgerWise.Checked = True Then
            ' Ledger-wise clears both sub-options as well as hiding them, so neither stays
            ' checked.
            Rb_Details.Visible = False
            Rb_Summary.Visible = False
            Rb_Details.Checked = False
            Rb_Summary.Checked = False
            Label4.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Unchecking this also unchecks net transactions, but unchecking net transactions leaves this
    ''' one as it is. The two handlers do not loop, because CheckedChanged fires only when the value
    ''' actually changes.
    ''' </summary>
    Private Sub Chk_ShowTrans_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Chk_ShowTrans.CheckedChanged
        If Chk_ShowTrans.Checked = True Then
            Chk_ShowNetTrans.Checked = True
        ElseIf Chk_ShowTrans.Checked = False Then
            Chk_ShowNetTrans.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' This uses Click rather than CheckedChanged, so setting Chk_SelectAll from code does not
    ''' cascade to the other boxes.
    ''' </summary>
    Private Sub Chk_SelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Chk_SelectAll.Click
        If Chk_SelectAll.Checked = True Then
            Chk_ShowOpBal.Checked = True
            Chk_ShowClBal.Checked = True
            Chk_ShowTrans.Checked = True
            Chk_ShowAllAcs.Checked = True
            Chk_ShowNetTrans.Checked = True
        Else
            Chk_ShowOpBal.Checked = False
            Chk_ShowClBal.Checked = False
            Chk_ShowTrans.Checked = False
            Chk_ShowAllAcs.Checked = False
            Chk_ShowNetTrans.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' The input must be a zero-padded two-digit month. For example, "07" gives "Jul", while "7" or
    ''' "13" is returned unchanged.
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

    ''' <summary>
    ''' A failure to write the file is passed on to the caller.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' A failed delete is ignored here. If the file is still locked, the write below
                ' throws instead.
                If IO.File.Exists(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try


            ' vbCrLf is listed first, so a CR LF pair counts as one break rather than two.
            Dim content As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim contentList As List(Of String) = New List(Of String)(content)
            ' The loop walks backwards so that RemoveAt does not shift entries that have not yet
            ' been checked.
            For i As Integer = contentList.Count - 1 To 0 Step -1
                ' The whole line is dropped, including any other markup on the same line as a UDF
                ' tag.
                If contentList(i).Contains("<UDF:") Or contentList(i).Contains("</UDF:") Then
                    contentList.RemoveAt(i)
                End If
            Next
            ' WriteAllLines joins the remaining lines using the system newline.
            IO.File.WriteAllLines(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML", contentList)


        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Because obj is passed ByVal, setting it to Nothing clears only the local copy. GC.Collect
    ''' runs whether the release succeeds or fails.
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

    Private Sub EmpCol()
        Try
            Dim Col_Count As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            Dim Counter2 As Long
            ' Counting down keeps column indexes stable while columns are deleted.
            For Counter2 = Col_Count To 1 Step -1
                ' A column is removed when its only non-empty cell is in row 1, meaning it holds a
                ' header with no data. Any Excel error stops the loop silently.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(Counter2)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, Counter2).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Counter2).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Rb_TallyGateway_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        If Rb_TallyGateway.Checked = True Then
            ' The custom date group is hidden, but its contents are left untouched.
            GroupBox5.Visible = False
        End If
    End Sub

    Private Sub Rb_Custom_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            GroupBox5.Visible = True
        End If
    End Sub

    Private Sub Chk_ShowNetTrans_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Chk_ShowNetTrans.CheckedChanged
        If Chk_ShowNetTrans.Checked = True Then
            Chk_ShowTrans.Checked = True
        End If
    End Sub
End Class
