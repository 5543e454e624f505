' Builds a "List of Ledgers" report by pulling ledger names, parents and primary groups from an
' ODBC data source into a new sheet of the active Excel workbook, then formats it. It also holds
' small helpers: one strips UDF tag lines from an XML string into a file, one maps month numbers
' to abbreviations, one releases COM objects, and one opens a tips dialog. ListOfLedgers must open
' the connection and recordset before it adds the sheet and query table, and it closes both right
' after the refresh. It also sets the class-level GFName, Deleted_ShtName1, cDs and LedgersCnt for
' other code in the class.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Windows.Forms.DataVisualization.Charting
Imports Newtonsoft.Json
Imports System.Collections.Generic

Partial Public Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the tips form modally, so this handler does not return until the user closes it.
    ''' </summary>
    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim Notif As New Frm_TCAAT_TipOftheDay()
        Notif.ShowDialog()
    End Sub

    ''' <summary>
    ''' Replaces test_Db.XML under pfFolderPath with the lines of XmlStr, minus any line that
    ''' contains a UDF opening or closing tag. Every failure is swallowed, so the caller never
    ''' learns whether the file was written.
    ''' </summary>
    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Dim strVoucher() As String
            ' vbCrLf is listed before the single-character breaks, so "a\r\nb" splits into
            ' {"a","b"} rather than leaving an empty line between them.
            strVoucher = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            System.Threading.Thread.Sleep(3000)
            ''Check and Remove all UDF in Strings
            Try
                Dim list = New List(Of String)(strVoucher)
                ' The loop walks backwards so that RemoveAt does not shift the lines still to be
                ' checked. A matched line is dropped whole, including any other text on it.
                For i As Integer = list.Count - 1 To 0 Step -1
                    If list(i).Contains("<UDF:") Or list(i).Contains("</UDF:") Then
                        list.RemoveAt(i)
                    End If
                Next
                File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", list)

            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Only the exact two-digit strings "01" to "12" are mapped; for example, "07" gives "Jul". Any
    ''' other input, such as "7" or "13", falls through and is returned unchanged.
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
    ''' ReleaseComObject drops the runtime wrapper's reference to the COM object. Because obj is
    ''' ByVal, setting it to Nothing clears only the local copy. GC.Collect runs in Finally, whether
    ''' or not the release throws.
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

    Private Sub ListOfLedgers()
        Try
            Dim qt As QueryTable
            Dim CONN = Nothing
            Dim RST = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the process bitness. If the connection fails, the method shows the
                ' message and exits before any sheet is added.
                If IntPtr.Size = 4 Then
                    CONN = CreateObject("ADODB.Connection")
                    CONN.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    CONN = CreateObject("ADODB.Connection")
                    CONN.Open("DSN=TallyODBC64_9000;")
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
            Dim RSCNt As Integer = 1

            Try
                RST = CreateObject("ADODB.Recordset")
                ' In ADO, cursor location 3 is a client-side cursor. The Open arguments 1 and 3
                ' request a keyset cursor with optimistic locking.
                RST.CursorLocation = 3

                RST.Open("Select $Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group] From  ListofAllLedgers", CONN, 1, 3)
            Catch ex As Exception
                ' If the recordset fails, the method closes the already-open connection before
                ' showing the message and leaving.
                CONN.Close()
                CONN = Nothing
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

            ' Naming fails if a sheet called "ListofLedgers" already exists. The fallback appends
            ' the current millisecond (0–999), for example "ListofLedgers_457", and
            ' Deleted_ShtName1 records whichever name was applied.
            Try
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

            Try
                ' The query table is bound to the recordset and placed at A1 of the active sheet,
                ' which is looked up through its index.
                qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RST, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                cDs = New DataSet


                ' Refresh writes the field names and rows into the sheet. The Finally block closes
                ' the recordset and connection even if the refresh throws, and that error then
                ' ends in the outer silent Catch.
                qt.Refresh()
            Finally
                RST.Close()
                RST = Nothing
                CONN.Close()
                CONN = Nothing
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select

                ' The selection runs from A1 to the last contiguous filled cell in row 1, which is
                ' the header row. The "$" field prefixes are stripped there, and then the three
                ' headers are overwritten with fixed names.
                Dim XLRange As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                XLRange.Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:=("$"), Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"


                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes keeps row 1 fixed as the header while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' If columns A to E of row 2 are all empty, the query returned no rows. The
                    ' whole sheet is then cleared, leaving only "No Records Found".
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try


                ' The count includes the header row: 150 ledgers give 151, and the empty case
                ' gives 1.
                LedgersCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub

End Class
