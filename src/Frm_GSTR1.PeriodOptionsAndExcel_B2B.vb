' Builds Excel output for a GSTR1 form hosted in an Excel add-in: it handles period option
' toggles, cancel and help, and writes the Dgv_B2B grid to a new worksheet. Excel_B2B adds a sheet
' right after the active one, which then becomes the active sheet, so every later ActiveSheet call
' targets it. The grid is moved by copying its cell text to the clipboard and pasting it below a
' header row written cell by cell. GetNewXMLFile and releaseObject1 are standalone helpers, and
' their failures are silently swallowed.
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Xml
Imports System.Data.OleDb
Imports PRISAREX_Tab

Partial Public Class Frm_GSTR1
    Inherits System.Windows.Forms.Form

    Friend WithEvents Dgv_B2B As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Closes the form, then switches Excel's alert prompts and screen redrawing back on.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Try
            ' A missing or unreadable help file is ignored rather than reported.
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "GSTR1.html")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only hides GroupBox4; unchecking this button does not show it again, that happens only when
    ''' Rb_Custom becomes checked.
    ''' </summary>
    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        If Rb_TallyGateway.Checked = True Then
            GroupBox4.Visible = False
        End If
    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            ' Both financial-year helpers run before GroupBox4 is shown.
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            GroupBox4.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Maps a two-digit month string to a three-letter name. For example, "03" gives "Mar", while
    ''' "3" or "13" match no branch and are returned unchanged.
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
                ' Any earlier output file is removed first, and a failed delete does not stop the
                ' rewrite.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try


            ' Because vbCrLf is listed first, a CRLF pair is split as one break rather than
            ' leaving an empty line between CR and LF.
            Dim NewArr As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim listStr As List(Of String) = New List(Of String)(NewArr)
            ' Walking backwards lets RemoveAt drop lines without shifting indexes that are still
            ' to be checked.
            For index = listStr.Count - 1 To 0 Step -1
                ' Every line containing an opening or closing UDF-prefixed tag is dropped, so such
                ' elements disappear only when their tags sit on lines of their own.
                If listStr(index).Contains("<UDF:") = True Or listStr(index).Contains("</UDF:") = True Then
                    listStr.RemoveAt(index)
                End If
            Next
            System.IO.File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", listStr)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            ' GC.Collect in Finally runs whether or not the release throws.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception

            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    Private Sub Excel_B2B()
        Try
            ' An empty grid still produces a sheet, holding a bold "No Record Found" note in A1.
            If Dgv_B2B.RowCount = 0 Then
                Dim oWSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Wsheet As String = "B2B"
                ' If a sheet named B2B already exists, the rename fails silently and the new sheet
                ' keeps its default name.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Wsheet
                Catch ex As Exception
                End Try
                oWSheet.Select()
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Else
                Dim oWSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Wsheet As String = "B2B"
                Try
                    Dim sheetname As String = ListOfSheetNames(Wsheet)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
                Catch ex As Exception
                    ' If the chosen name is rejected, the current millisecond is appended to try
                    ' for a distinct name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(Wsheet) & Now.Millisecond
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                Dim bColumn As Integer
                For bColumn = 0 To Dgv_B2B.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, bColumn + 1) = Dgv_B2B.Columns(bColumn).HeaderText.ToString
                Next
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.Font.Bold = True
                ' Header text is left out of the copy because row 1 is filled from HeaderText
                ' above, and the data is pasted from A2.
                Dgv_B2B.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_B2B.SelectAll()
                Dim dataObj As DataObject = Dgv_B2B.GetClipboardContent()
                If dataObj IsNot Nothing Then
                    Dim tab As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(tab, TextDataFormat.UnicodeText)
                End If
                ' The target block starts at A2 and spans one row per grid row. For example, 5
                ' columns and 10 rows give A2 up to the ConvertToLetter(5) column on row 11.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & ConvertToLetter(Dgv_B2B.ColumnCount) & Dgv_B2B.RowCount + 1).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                ' The clipboard is cleared after pasting so the grid text does not stay on it.
                Clipboard.Clear()
                releaseObject1(oWSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes keeps the header row fixed while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Columns wider than 80 after autofit are capped at 80 and switched to wrapped
                ' text, so long values grow downward instead of sideways.
                For col = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select()
                Next
            End If
        Catch ex As Exception
            ' Any Excel or clipboard failure ends the export with only a message box, and the
            ' sheet stays as far as it got.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
