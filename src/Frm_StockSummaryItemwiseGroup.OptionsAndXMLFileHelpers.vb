' Handles the option controls of the stock summary form and provides small helpers for the Excel
' sheet and an XML file. The select-all box copies its state into five option boxes, and the two
' source radio buttons decide whether GroupBox5 is shown. GetNewXMLFile rewrites test_Db.XML under
' pfFolderPath without any lines that hold UDF tags. EmpCol deletes columns of the active sheet
' whose only filled cell is in row one. Cancel closes the form and switches Excel's screen
' updating and alerts back on.
Imports System.Data.Odbc
Imports System.IO
Imports WINCER_PF
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices

Partial Public Class Frm_StockSummaryItemwiseGroup
    Inherits System.Windows.Forms.Form

    Private Sub Rb_Grouped_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_Grouped.CheckedChanged

    End Sub
    ''' <summary>
    ''' Runs on Click, so the five option boxes take the select-all box's new state each time the
    ''' user toggles it.
    ''' </summary>
    Private Sub Chk_SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectAll.Click
        If Chk_SelectAll.Checked = True Then

            Chk_ShowAllAcs.Checked = True
            Chk_ShowOpBal.Checked = True
            Chk_ShowInward.Checked = True
            Chk_ShowProfit.Checked = True
            Chk_ShowOutwards.Checked = True
        Else
            Chk_ShowAllAcs.Checked = False
            Chk_ShowOpBal.Checked = False
            Chk_ShowInward.Checked = False
            Chk_ShowProfit.Checked = False
            Chk_ShowOutwards.Checked = False

        End If
    End Sub
    Private Sub Rb_ItemWise_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_ItemWise.CheckedChanged

    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            ' Any failure to open the help file is ignored, so the form stays usable.
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "StockSummary.html")
        Catch ex As Exception
        End Try


    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Maps two-digit month strings to three-letter names, for example "03" to "Mar". Any other
    ''' input, such as "3" or "13", comes back unchanged.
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
    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try

                ' Errors while deleting the old file are ignored, because WriteAllLines below
                ' creates or overwrites the file anyway.
                If System.IO.File.Exists(pfFolderPath & "\" & "WINCER" & "\" & "T_CAAT" & "\" & "test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\" & "WINCER" & "\" & "T_CAAT" & "\" & "test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' vbCrLf is listed first so that a Windows line break counts as one separator and does
            ' not leave an empty line between CR and LF.
            Dim lines = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim sublist As New List(Of String)(lines)
            ' Walking backwards keeps the indexes of unvisited lines valid while RemoveAt shifts
            ' later items. Each whole line that holds an opening or closing UDF tag is dropped,
            ' along with any other text on it.
            For i As Integer = sublist.Count - 1 To 0 Step -1
                If sublist(i).Contains("<UDF:") Or sublist(i).Contains("</UDF:") Then
                    sublist.RemoveAt(i)
                End If

            Next
            ' Any error in the split or the write is passed on to the caller, so later steps
            ' do not run on a missing or stale file.
            System.IO.File.WriteAllLines(pfFolderPath & "\" & "WINCER" & "\" & "T_CAAT" & "\" & "test_Db.XML", sublist)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            ' Even when the release throws, for example for an object that is not a COM object,
            ' the exception is absorbed and the garbage collection in Finally still runs.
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
            Dim i As Long
            ' Counts down from the last used column to 1, so deleting a column does not shift
            ' columns that are still to be checked.
            For i = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count To 1 Step -1

                ' A column is deleted only when CountA finds exactly one filled cell and that cell
                ' is in row one, so a column with just a heading is removed. Any error stops the
                ' scan silently.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 1 Then

                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value IsNot Nothing Then


                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()

                    End If

                End If
            Next i
        Catch ex As Exception

        End Try


    End Sub
    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        If Rb_TallyGateway.Checked Then
            ' Only hides the box; it is shown again by the Custom handler.
            GroupBox5.Visible = False
        End If
    End Sub
    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked Then
            ' Both financial-year helpers run before GroupBox5 is made visible.
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            GroupBox5.Visible = True
        End If
    End Sub
End Class
