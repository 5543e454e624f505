' Wires the ratio-analysis form's buttons, year boxes and breakup list, and holds helpers that
' tidy the active Excel sheet and prepare an XML file. OK sends control either to the yearly sheet
' builder or to the per-period builder, depending on the breakup choice. Cancel closes the form
' and turns Excel screen updating and alerts back on. The sheet helpers delete header-only columns
' and blank rows from the bottom or right edge inwards. Other helpers map month numbers to short
' names, strip UDF-tagged lines from XML text into a fixed file path, and release COM objects.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Xml
Imports System.Linq
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports System.Data.OleDb

Partial Public Class Frm_RatioAnalysis
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pairs each key with its position and groups by position \ chunkSize, keeping input order;
    ''' with chunkSize 3, seven keys give chunks of 3, 3 and 1. A chunkSize of zero throws on the
    ''' integer division.
    ''' </summary>
    Private Function SplitIntoChunks(ByVal keys As List(Of String), ByVal chunkSize As Integer) As List(Of List(Of String))
        Return keys.
            Select(Function(x, i) New With {.Index = i, .Value = x}).
            GroupBy(Function(x) x.Index \ chunkSize).
            Select(Function(x) x.Select(Function(v) v.Value).ToList()).
            ToList()
    End Function

    ''' <summary>
    ''' "Yearly" builds the one-year ratio sheet; any other breakup builds one column per period.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' An empty selection is treated as Yearly, so the list needs no default item.
        If Cbo_Breakup.SelectedItem Is Nothing OrElse Cbo_Breakup.SelectedItem.ToString() = "Yearly" Then
            RatioAnalysis_Yearly()
        Else
            BreakUps()
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
        ' Screen updating and alerts are set back on as the form closes, leaving Excel redrawing
        ' and prompting normally.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            ' Any error from opening help is swallowed so the form stays usable.
            Help.ShowHelp(Me, GlobalVariable1.TCAAT_gReHelpFile, HelpNavigator.Topic, "Ratios.html")
        Catch ex As Exception

        End Try
    End Sub
    Private Sub EmpCol()
        Try
            Dim eRow As Long
            ' Last used column index is the first used column plus the count minus one; a used
            ' range starting at column 2 with 5 columns gives 6.
            eRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1
            ' Walks right to left so a deletion never shifts a column that is still to be checked.
            For i As Long = eRow To 1 Step -1

                ' A count of exactly one with row 1 filled means the column holds only its header,
                ' so the whole column goes.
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
            Call GlobalVariable1.StartPrB()
            Dim erow As Long
            ' Last used row is found the same way as the last column in EmpCol.
            erow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            For i As Long = erow To 1 Step -1
                ' Only rows with no values at all are deleted, bottom-up for the same index-shift
                ' reason.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete()
                End If
            Next
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Call GlobalVariable1.EndPrb()

        Catch ex As Exception
            ' The progress bar is closed on failure too, so it never stays open.
            Call GlobalVariable1.EndPrb()
        End Try
    End Sub

    ''' <summary>
    ''' Only the exact strings "01" to "12" are mapped; anything else, such as "1", comes back
    ''' unchanged.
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
                ' Failure to delete the old file is ignored, since WriteAllLines overwrites it
                ' anyway.
                If File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Dim Str() As String
            ' CrLf is listed first so a Windows line ending splits once rather than leaving an
            ' empty line.
            Str = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim lstStr As List(Of String)
            lstStr = New List(Of String)(Str)

            ' Removing from the end keeps the remaining indices valid.
            For i = lstStr.Count - 1 To 0 Step -1
                ' The whole line goes, along with any other text sharing a line with a UDF tag.
                If lstStr.Item(i).Contains("<UDF:") = True Or lstStr.Item(i).Contains("</UDF:") = True Then
                    lstStr.RemoveAt(i)
                End If
            Next

            System.IO.File.WriteAllLines(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", lstStr)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            ' Because obj is passed ByVal, setting it to Nothing clears only this method's copy;
            ' GC.Collect then runs on every call, success or not.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    Private Sub Txt_YearBegin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Code 8 is backspace and 48 to 57 are the digits; marking any other key handled discards
        ' it.
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub Txt_StartYear_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Txt_StartYear.KeyPress
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub Txt_EndYear_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' Every period breakup shows the trendline box but keeps it disabled, and Yearly hides it. An
    ''' empty selection throws, and the error is swallowed.
    ''' </summary>
    Private Sub Cbo_Breakup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cbo_Breakup.SelectedIndexChanged
        Try
            If Cbo_Breakup.SelectedItem.ToString() = "Half Yearly" Then
                Chk_Trendlines.Visible = True
                Chk_Trendlines.Enabled = False
            ElseIf Cbo_Breakup.SelectedItem.ToString() = "Quarterly" Then
                Chk_Trendlines.Visible = True
                Chk_Trendlines.Enabled = False
            ElseIf Cbo_Breakup.SelectedItem.ToString() = "Monthly" Then
                Chk_Trendlines.Visible = True
                Chk_Trendlines.Enabled = False
            ElseIf Cbo_Breakup.SelectedItem.ToString() = "Yearly" Then
                Chk_Trendlines.Visible = False
                Chk_Trendlines.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
