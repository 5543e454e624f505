' Holds the table-formatting, XML-rewrite, COM-release and button-handler helpers for the Schedule
' III form inside the Excel add-in. TableFormat draws a thin grid over columns A to J of the
' active sheet. GetNewXMLFile rewrites a fixed XML file without its UDF tag lines. The buttons
' close the form and restore Excel's alerts and screen updating, show the tip or help, or open the
' template workbook picked in the combo box.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms.ListViewItem
Imports System.Xml
Imports System.Xml.XPath
Imports Microsoft.Win32.TaskScheduler
Imports Excel = Microsoft.Office.Interop.Excel
Imports oWin = System.Windows

Partial Public Class Frm_ScheduleIIIReports
    Inherits System.Windows.Forms.Form

  Private Sub TableFormat()
    ' The row count is used as the last row, so the grid reaches the true last row only when the
    ' used range starts at row 1; 25 used rows gives A1:J25.
    Dim usedRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
    ' The steps below act on Application.Selection, so the block must be selected first.
    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:J" & usedRows & "").Select
    Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Excel.Constants.xlNone
    Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Excel.Constants.xlNone

    ' The four edges plus the inside vertical and horizontal lines, each thin, continuous and
    ' automatic colour, give every cell a full box.
    With Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeLeft)
      .LineStyle = Excel.XlLineStyle.xlContinuous
      .ColorIndex = 0
      .TintAndShade = 0
      .Weight = Excel.XlBorderWeight.xlThin
    End With
    With Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeTop)
      .LineStyle = Excel.XlLineStyle.xlContinuous
      .ColorIndex = 0
      .TintAndShade = 0
      .Weight = Excel.XlBorderWeight.xlThin
    End With
    With Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeBottom)
      .LineStyle = Excel.XlLineStyle.xlContinuous
      .ColorIndex = 0
      .TintAndShade = 0
      .Weight = Excel.XlBorderWeight.xlThin
    End With
    With Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeRight)
      .LineStyle = Excel.XlLineStyle.xlContinuous
      .ColorIndex = 0
      .TintAndShade = 0
      .Weight = Excel.XlBorderWeight.xlThin
    End With
    With Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideVertical)
      .LineStyle = Excel.XlLineStyle.xlContinuous
      .ColorIndex = 0
      .TintAndShade = 0
      .Weight = Excel.XlBorderWeight.xlThin
    End With
    With Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
      .LineStyle = Excel.XlLineStyle.xlContinuous
      .ColorIndex = 0
      .TintAndShade = 0
      .Weight = Excel.XlBorderWeight.xlThin
    End With
    ' Selecting A1 leaves the sheet with a single cell selected instead of the whole bordered
    ' block.
    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
  End Sub
  Private Sub GetNewXMLFile(ByVal XmlStr As String)
    Try
      Try
        ' A failed delete is swallowed here, so the write below still runs; if the file is locked,
        ' that write throws instead.
        If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
          File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
        End If
      Catch ex As Exception

      End Try

      ' At each position the separators are tried in order, so CRLF matches before LF or CR and no
      ' empty line appears between them.
      Dim rawStr() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
      Dim lineList As List(Of String) = New List(Of String)(rawStr)
      ' Walking backwards keeps RemoveAt from shifting items not yet checked; forwards, removing
      ' index 3 would move index 4 into 3 and skip it.
      For i As Integer = lineList.Count - 1 To 0 Step -1
        ' A matching line is dropped whole, along with any other text on it.
        If lineList(i).Contains("<UDF:") Or lineList(i).Contains("</UDF:") Then
          lineList.RemoveAt(i)
        End If
      Next
      ' Any error here goes on to the caller, which shows it.
      File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", lineList)
    Catch ex As Exception
      ' A bare Throw passes the original exception and stack trace to the caller.
      Throw
    End Try
  End Sub
  Private Sub releaseObject1(ByVal obj As Object)
    Try
      ' Setting obj to Nothing clears only this ByVal copy, not the caller's variable; GC.Collect
      ' in Finally runs whether or not the release succeeded.
      System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
      obj = Nothing
    Catch ex As Exception
      obj = Nothing
    Finally
      GC.Collect()
    End Try
  End Sub

  Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
    Me.Close()
    ' These lines still run after Close, since the handler carries on to its end.
    Globals.ThisAddIn.Application.DisplayAlerts = True
    Globals.ThisAddIn.Application.ScreenUpdating = True
  End Sub

  Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
    Dim obj As New Frm_TCAAT_TipOftheDay
    obj.ShowDialog()
  End Sub

  Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
    Try
      Dim stringf As String = "ScheduleIII.html"
      ' Any failure to show help is ignored without a message.
      Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, stringf)

    Catch ex As Exception

    End Try
  End Sub

  Private Sub Btn_Preview_Click(sender As Object, e As EventArgs) Handles Btn_Preview.Click
    Try
      ' With nothing selected, or the workbook missing, this throws and the error is shown; any
      ' other text opens nothing.
      If Cbo_SelectTemplates.SelectedItem.ToString = "Format 1" Then
        Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\Schedule3Reports.xlsx")
      ElseIf Cbo_SelectTemplates.SelectedItem.ToString = "Format 2" Then
        Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\ScheduleIII_LatestTemplates.xlsx")
      ElseIf Cbo_SelectTemplates.SelectedItem.ToString = "Format 3" Then
        Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\ScheduleIII_LatestTemplates1.xlsx")
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Try
  End Sub

End Class
