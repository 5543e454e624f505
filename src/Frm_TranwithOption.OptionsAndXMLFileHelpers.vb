' Holds the option form's event handlers and helpers that work on the active Excel sheet through
' Globals.ThisAddIn.Application and on an XML file under pfFolderPath. The select-all box sets
' nine option boxes together, and two radio buttons show or hide GroupBox4. The sheet helper
' removes columns that hold only a heading. Other helpers release a COM object, rewrite an XML
' string to disk without its UDF lines, and turn a two-digit month into a three-letter name.
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel

Partial Public Class Frm_TranwithOption
    Inherits System.Windows.Forms.Form

    Friend WithEvents Chk_SelectAll As CheckBox
    Friend WithEvents Chk_ShowOpBal As CheckBox
    Friend WithEvents Chk_ShowClBal As CheckBox
    Friend WithEvents Chk_ShowTrans As CheckBox

    ''' <summary>
    ''' The form closes first, then Excel's screen redraw and alert prompts are switched back on.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' To display the help document
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ' Any failure to open the help topic is swallowed, so the form stays usable.
        Try
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "LedgerWithGroups.html")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' To Select All the Checkboxes at Time
    ''' </summary>
    Private Sub Chk_SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectAll.Click
        ' This runs only on Click, so ticking single boxes by hand never updates Chk_SelectAll
        ' itself.
        If Chk_SelectAll.Checked = True Then
            Chk_ShowOpBal.Checked = True
            Chk_ShowClBal.Checked = True
            Chk_ShowTrans.Checked = True
            Chk_Percentage.Checked = True
            Chk_Parent.Checked = True
            Chk_PriGroup.Checked = True
            Chk_ClosingBalanceGreaterZero.Checked = True
            Chk_OBGreaterthenZero.Checked = True
            Chk_TransGreaterThenZero.Checked = True
        Else
            Chk_ShowOpBal.Checked = False
            Chk_ShowClBal.Checked = False
            Chk_ShowTrans.Checked = False
            Chk_Percentage.Checked = False
            Chk_Parent.Checked = False
            Chk_PriGroup.Checked = False
            Chk_ClosingBalanceGreaterZero.Checked = False
            Chk_OBGreaterthenZero.Checked = False
            Chk_TransGreaterThenZero.Checked = False

        End If
    End Sub

    '**************************************************************
    '   Procedure Name : EmpCol
    '   Purpose        : Delete Blank Column from the Sheet
    '   Parameters     : 0
    '   Date Created   : 3-Feb-2012
    '***************************************************************
    Private Sub EmpCol()
        Try
            Dim i As Long
            ' Columns are walked from last to first so that deleting one does not shift the
            ' columns still to be checked. With 5 used columns, deleting column 4 moves column 5
            ' into slot 4, which has already been visited.
            For i = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count To 1 Step -1
                ' CountA of 1 means the column holds exactly one non-empty cell; it is deleted
                ' when that cell is the heading.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 1 Then
                    ' With CountA equal to 1 and row 1 filled, the heading is the column's only
                    ' value, so the column has no data.
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    '**************************************************************
    '   Procedure Name : releaseObject1
    '   Purpose        : To release the Object
    '   Parameters     : 1(obj As Object)
    '   Date Created   : 3-Feb-2012
    '***************************************************************
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            ' This lowers the wrapper's COM reference count. Because obj is passed ByVal, setting
            ' it to Nothing clears only this method's copy.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' GC.Collect runs whether or not the release succeeded.
            GC.Collect()
        End Try
    End Sub

    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                ' A failed delete is ignored, and WriteAllLines below creates or overwrites the
                ' file either way.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' CRLF is listed first, so a Windows line break splits once and leaves no empty entry
            ' between CR and LF.
            Dim str As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)

            Dim ItemList1 As New List(Of String)(str)
            ' The list is walked backwards so that RemoveAt does not skip the next line. Any line
            ' containing an opening or closing UDF tag is dropped whole, including other text on
            ' that line.
            For i As Integer = ItemList1.Count - 1 To 0 Step -1
                If ItemList1(i).Contains("<UDF:") = True Or ItemList1(i).Contains("</UDF:") = True Then
                    ItemList1.RemoveAt(i)
                End If
            Next
            System.IO.File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", ItemList1)


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only the exact strings "01" to "12" are mapped. Anything else is returned unchanged, so "7"
    ''' returns "7" and "13" returns "13".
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
    ''' Each handler acts only when its own button becomes checked. The other button's uncheck event
    ''' changes nothing, so GroupBox4's visibility follows the button selected last.
    ''' </summary>
    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        If Rb_TallyGateway.Checked = True Then
            GroupBox4.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Selecting Rb_Custom shows GroupBox4 so its extra settings can be used.
    ''' </summary>
    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            GroupBox4.Visible = True
        End If

    End Sub
End Class
