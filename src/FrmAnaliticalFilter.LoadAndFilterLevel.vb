' The form opens by styling itself, taking the shared filter level, building a distinct top-1000
' query on the shared table name and splitting the comma-separated filter strings into arrays. It
' then fills the field combo boxes by display condition and function name. The add and remove
' buttons keep the level between 3 and 11 and call RefreshMe after each change.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.FileIO
Partial Public Class FrmAnaliticalFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Layout is suspended and a wait cursor shown while the combo boxes fill; both are restored at
    ''' the end of the handler.
    ''' </summary>
    Private Sub FrmAnaliticalFilter_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.SuspendLayout()
        Me.Cursor = Cursors.WaitCursor

        GlobalVariable1.Stylize(Me)

        pAnalyticalFilterLvl = GlobalVariable1.gpAnalytiCalFilterLevel
        RefreshMe()

        ' The table name is wrapped in square brackets, and the query returns at most 1000
        ' distinct rows.
        pzStrSQL = "SELECT distinct top 1000 * FROM [" & GlobalVariable1.tabname & "]"

        pNumList = Split(pNumFilterArray, ",")
        pCurList = Split(pCurFilterArray, ",")
        pDateFil = Split(pDateValFilterArray, ",")
        pDateList = Split(pDateValFilterArray, ",")
        pStrList = Split(pStringFilterArray, ",")

        ' "Default" and any other unlisted condition fill the fields the same way, but a
        ' "ResultForm" whose FunName matches no branch fills nothing.
        If GlobalVariable1.Display_Condition = "Default" Then
            FillComboBoxesFields()
        ElseIf GlobalVariable1.Display_Condition = "ResultForm" Then
            If GlobalVariable1.FunName = "Classify" Then
                FillComboBoxesFields_ResultForm()
            ElseIf GlobalVariable1.FunName = "QuickSummarise" Then
                FillCbFld_Quick()
            ElseIf GlobalVariable1.FunName = "IdentifyFormat" Then
                FillCbFld_IdentifyFormat()
            ElseIf GlobalVariable1.FunName = "ByMask" Then
                FillCbFld_ByMask()
            End If
        Else
            FillComboBoxesFields()
        End If
        ' DropDown lets the user type a value that is not in the list.
        CboValue1.DropDownStyle = ComboBoxStyle.DropDown
        CboValue2.DropDownStyle = ComboBoxStyle.DropDown
        CboValue3.DropDownStyle = ComboBoxStyle.DropDown
        CboValue4.DropDownStyle = ComboBoxStyle.DropDown
        CboValue5.DropDownStyle = ComboBoxStyle.DropDown
        CboValue6.DropDownStyle = ComboBoxStyle.DropDown
        CboValue7.DropDownStyle = ComboBoxStyle.DropDown
        CboValue8.DropDownStyle = ComboBoxStyle.DropDown
        CboValue9.DropDownStyle = ComboBoxStyle.DropDown
        CboValue10.DropDownStyle = ComboBoxStyle.DropDown
        CboValue11.DropDownStyle = ComboBoxStyle.DropDown

        pzconn.Close()
        Me.ResumeLayout()
        Me.Cursor = Cursors.Default
        Me.FormBorderStyle = FormBorderStyle.Sizable
    End Sub
    Private Sub RefreshMe()


    End Sub

    Private Sub CmdAdd_Click(sender As Object, e As EventArgs) Handles CmdAdd.Click
        ' The level rises only from 3 through 10, so 11 is the ceiling: a click at 11 does
        ' nothing.
        If pAnalyticalFilterLvl >= 3 And pAnalyticalFilterLvl < 11 Then
            pAnalyticalFilterLvl += 1
            RefreshMe()
        End If
    End Sub

    Private Sub Cmdremove_Click(sender As Object, e As EventArgs) Handles Cmdremove.Click
        ' The level falls only from 4 through 11, so 3 is the floor.
        If pAnalyticalFilterLvl > 3 And pAnalyticalFilterLvl <= 11 Then
            pAnalyticalFilterLvl -= 1
            RefreshMe()
        End If
    End Sub
    ''' <summary>
    ''' Searches depth-first, recursing into a child before its next sibling, and returns the first
    ''' match by name or Nothing.
    ''' </summary>
    Private Function FindControl(ByVal parent As Control, ByVal ident As String) As Control
        For i As Integer = 0 To parent.Controls.Count - 1
            Dim child As Control = parent.Controls(i)
            If child.Name = ident Then
                Return parent.Controls(i)
            End If
            If child.Controls.Count > 0 Then
                Dim ctl As Control = FindControl(child, ident)
                If Not IsNothing(ctl) Then
                    Return ctl
                End If
            End If
        Next
        Return Nothing
    End Function

    Private Sub FrmAnalyticalFilter_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
    End Sub
End Class
