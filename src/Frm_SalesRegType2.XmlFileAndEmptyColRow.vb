' Helper routines for a Windows form that drives Excel through the add-in's Application object.
' Closing the form turns Excel's screen updating and alerts back on. getMonthName and
' ConvertToLetter turn numbers into text. GetNewXMLFile writes an XML string to a fixed file under
' the folder path, leaving out UDF and CLASSNAME lines, while EmpCol and EmpRow prune columns and
' blank rows of the active sheet. The custom radio button fills the year start and end before it
' shows its date group.
Partial Public Class Frm_SalesRegType2
    Inherits System.Windows.Forms.Form


    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        ' Alerts and screen updating are turned back on after the form closes, so Excel is left
        ' showing changes and prompts again.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub


    '========================================Method to get the Month Name by passing Month Number==============================
    Private Function getMonthName(ByVal Num As String) As String
        Try
            ' Only exact two-digit strings match, so "1" or "13" fall through and come back
            ' unchanged from the final Return.
            If Num = "01" Then Return "Jan"
            If Num = "02" Then Return "Feb"
            If Num = "03" Then Return "Mar"
            If Num = "04" Then Return "Apr"
            If Num = "05" Then Return "May"
            If Num = "06" Then Return "Jun"
            If Num = "07" Then Return "Jul"
            If Num = "08" Then Return "Aug"
            If Num = "09" Then Return "Sep"
            If Num = "10" Then Return "Oct"
            If Num = "11" Then Return "Nov"
            If Num = "12" Then Return "Dec"
        Catch ex As Exception

        End Try
        Return Num
    End Function

    ' ============================================************************====================================
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' If deleting the old file fails, the error is swallowed, and WriteAllLines below
                ' overwrites the file anyway.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try


            ' vbCrLf comes first because Split takes the first matching separator, so a CRLF pair
            ' counts as one break and yields no empty line.
            Dim Lines() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim LineList As List(Of String) = New List(Of String)(Lines)

            ' The loop walks backward so that RemoveAt never shifts items that are still to be
            ' checked.
            For i As Integer = LineList.Count - 1 To 0 Step -1
                If LineList(i).Contains("<UDF:") Or LineList(i).Contains("</UDF:") Then
                    LineList.RemoveAt(i)
                ElseIf LineList(i).Contains("CLASSNAME") Or LineList(i).Contains("/CLASSNAME") Then
                    LineList.RemoveAt(i)

                End If

            Next
            System.IO.File.WriteAllLines(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", LineList)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Function ConvertToLetter(iCol As Integer) As String
        ' This shifts to a zero-based index. For 28, 27\26=1 gives "A" and 27 Mod 26=1 gives "B",
        ' so the result is "AB". 702 is 26+26·26, the count of one- and two-letter names, so
        ' anything outside that range returns "-".
        iCol = iCol - 1
        If iCol < 0 Or iCol >= 702 Then
            ConvertToLetter = "-"
            Exit Function
        ElseIf iCol < 26 Then
            ConvertToLetter = Chr(iCol + 65)
        Else
            ConvertToLetter = Chr(iCol \ 26 + 64) & Chr(iCol Mod 26 + 65)
        End If
    End Function

    ' Function to release object.
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' obj is passed ByVal, so this only clears the local copy, not the caller's reference.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    Private Sub Txt_YearBegin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Backspace (code 8) always passes, while any key outside the digit codes 48–57 is marked
        ' handled and never reaches the box.
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway_Ext.CheckedChanged
        If Rb_TallyGateway_Ext.Checked = True Then
            Grp_Custom_Ext.Visible = False
        End If
    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom_Ext.CheckedChanged
        If Rb_Custom_Ext.Checked = True Then
            ' The year start and end are filled in before the group becomes visible.
            Call GettingActiveFinYearStart()
            Call GettingActiveFinYearEnd()
            Grp_Custom_Ext.Visible = True
        End If
    End Sub


    Private Sub EmpCol()
        Dim c As Long
        Dim MaxCol As Long
        Try
            MaxCol = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            For c = MaxCol To 1 Step -1
                ' A column with exactly one non-empty cell, where that cell's row 1 value is set,
                ' is a header-only column and gets deleted.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(c)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, c).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(c).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub EmpRow()
        Dim r As Long
        Dim MaxCol As Long
        Try
            GlobalVariable1.StartPrB()
            ' The last used row is the first used row plus the row count minus one. For example, a
            ' range starting at row 3 with 10 rows ends at row 12.
            MaxCol = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1

            For r = MaxCol To 1 Step -1
                ' Rows with no non-empty cells are deleted from the bottom up, so row numbers
                ' still to be visited stay valid.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(r)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(r).entirerow.delete()
                End If
            Next

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndPrb()
        Catch ex As Exception
            ' The progress bar is ended on the failure path too.
            GlobalVariable1.EndPrb()
        End Try
    End Sub

End Class
