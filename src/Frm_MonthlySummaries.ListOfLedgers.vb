' Reads every ledger's name, parent and primary group from an ODBC data source through ADODB and
' loads them into a new Excel worksheet with a QueryTable. After loading, it tidies the headings,
' formats the sheet and records the sheet name and row count in shared fields. A connection
' failure ends the progress bar, shows a message and leaves before any sheet is added. The file
' also holds helpers that save XML text without its UDF lines, turn two-digit month codes into
' abbreviations and release COM objects.
Imports System.Threading
Imports System.IO
Imports System.Xml
Imports PRISAREX_PF.PF_Connection
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.IO.Compression
Partial Public Class Frm_MonthlySummaries
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shows the tip window modally, so this handler does not return until the user closes it.
    ''' </summary>
    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim Frm_TCAAT_TipOftheDay1 As New Frm_TCAAT_TipOftheDay
        Frm_TCAAT_TipOftheDay1.ShowDialog()
    End Sub
    ''' <summary>
    ''' Replaces the file test_Db.XML under pfFolderPath with the given text minus any UDF tag
    ''' lines. Errors from the delete and from the write are both swallowed, so the caller cannot
    ''' tell whether a file was written.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            ' Create a new file   
            Try

                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' vbCrLf is listed first so a CR+LF pair counts as one break rather than two;
            ' StringSplitOptions.None keeps empty lines, so blank lines survive into the written
            ' file.
            Dim lines As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            ' Blocks the calling thread for three seconds on every call, before any filtering
            ' starts.
            Thread.Sleep(3000)
            Try
                Dim filteredLines As New List(Of String)(lines)

                ' Walking backwards means RemoveAt only shifts lines that have already been
                ' checked. For example, removing index 3 of five lines leaves indexes 0 to 2 still
                ' to visit, and they are unchanged.
                For i As Integer = filteredLines.Count - 1 To 0 Step -1
                    ' The whole line is dropped, including any other markup on it, if it holds
                    ' either an opening or a closing UDF tag.
                    If filteredLines(i).Contains("<UDF:") = True Or filteredLines(i).Contains("</UDF:") = True Then
                        filteredLines.RemoveAt(i)
                    End If
                Next

                System.IO.File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML", filteredLines)
            Catch ex As Exception
            End Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only the exact strings "01" to "12" are mapped. Anything else, such as "1" or "13", comes
    ''' back unchanged.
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
    ''' Setting obj to Nothing only clears this ByVal parameter, not the caller's variable. The
    ''' Finally block forces a garbage collection whether or not the release succeeded.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing

        Finally
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Needs an open data source with a company selected. Adds a worksheet to the active workbook
    ''' and fills it from A1 downward.
    ''' </summary>
    Private Sub ListOfLedgers()
        Try

            Dim xsht12 As Microsoft.Office.Interop.Excel.QueryTable
            Dim oCon As Object = Nothing
            Dim oRs As Object = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, which picks the DSN
                ' of matching bitness. On any other size oCon stays Nothing, and the recordset
                ' open below then fails into its Catch.
                If IntPtr.Size = 4 Then
                    oCon = CreateObject("ADODB.Connection")
                    oCon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    oCon = CreateObject("ADODB.Connection")
                    oCon.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim oCmd As String
            Dim rowCnt As Integer
            rowCnt = 1
            Try
                oRs = CreateObject("ADODB.Recordset")
                ' 3 selects a client-side cursor. The Open arguments 1 and 3 request a keyset
                ' cursor with optimistic locking.
                oRs.CursorLocation = 3
                ' The aliases give the three columns readable names in the result.
                oCmd = "Select $Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group] From  ListofAllLedgers"
                oRs.Open(oCmd, oCon, 1, 3)
            Catch ex As Exception
                If oCon IsNot Nothing Then oCon.Close()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            GFName = "List of Ledgers"
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming fails if a sheet with this name already exists. The fallback adds the
                ' current millisecond (0 to 999), for example ListofLedgers_457. Deleted_ShtName1
                ' always stores the name that was actually applied.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofLedgers"
                Deleted_ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.Name

            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofLedgers_" & Now.Millisecond
                Deleted_ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.Name

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' The QueryTable is bound to the open recordset. The data is only pulled by Refresh,
            ' which is why the connection is closed only after that call.
            xsht12 = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet()
            xsht12.Refresh()
            oCon.Close()
            oCon = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                ' Selects from A1 to the last filled cell to its right, so the "$" removal only
                ' touches the header row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Sets the three headings explicitly, whatever text the "$" removal left behind.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Freezing panes with row 2 selected keeps the header row in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' An empty row 2 across A to E means the query returned no ledgers. The whole
                    ' sheet is then cleared and only a message is left in A1.
                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception
                End Try
                ' The count includes the header row. Headings plus 250 ledgers give 251, and the
                ' no-records case gives 1.
                LedgersCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Reached by unexpected failures, such as a failed sheet add or refresh. Inner steps
            ' that swallow their own errors never get here.
            EndProgressBar()
            MessageBox.Show("The list of ledgers could not be created. " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
