' Pulls every ledger's name, parent, primary group and closing balance from an ODBC data source
' through ADODB and writes them into a new Excel worksheet, then relabels and formats that sheet.
' ListOfLedgers runs in a fixed order: open the connection, open the recordset, add and name a
' sheet, fill it through a QueryTable, close the recordset and connection, then format. It leaves
' its results in the form-level fields GFName, Deleted_ShtName1 and LedgersCnt. The other members
' are helpers: one writes an XML string to a fixed file without its UDF tag lines, one turns a
' two-digit month into an abbreviation, one releases COM objects, and one opens the tip dialog.
Imports System.Xml
Imports System.IO
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Linq
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports Newtonsoft
Imports System.Web
Imports System
Imports System.Threading
Imports System.Data

Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the tip window modally, so the handler does not return until the user closes it.
    ''' </summary>
    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim Frm_TCAAT_TipOftheDay As New Frm_TCAAT_TipOftheDay
        Frm_TCAAT_TipOftheDay.ShowDialog()
    End Sub

#Region "Print Value Format Functions"

    ''' <summary>
    ''' Any earlier copy of the output file is deleted first, and every failure is swallowed, so the
    ''' caller gets no sign of whether the file was written.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' The CRLF pair is listed before LF and CR, so it is matched as one break and adds no
            ' empty line: "a\r\nb" splits into "a" and "b".
            Dim arr As [String]() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Thread.Sleep(3000)
            Try
                Dim sourceLines As New List(Of String)(arr)
                For i = sourceLines.Count - 1 To 0 Step -1
                    ' A whole line is dropped if it contains an opening or a closing UDF-prefixed
                    ' tag, together with anything else on that line.
                    If sourceLines(i).Contains("<UDF:") Or sourceLines(i).Contains("</UDF:") Then
                        sourceLines.RemoveAt(i)
                    End If
                Next
                File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", sourceLines)
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only the exact strings "01" through "12" are mapped. Any other input is returned unchanged,
    ''' so "07" gives "Jul" but "7" or "13" comes back as is.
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
    ''' The COM reference is released and GC.Collect runs in Finally, whether or not the release
    ''' threw. Clearing the ByVal parameter does not clear the caller's variable.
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

#End Region
    ''' <summary>
    ''' Any failure not caught by an inner block reaches the outer Catch, which closes the
    ''' connection if it is still open, ends the progress bar and shows the exception message.
    ''' </summary>
    Private Sub ListOfLedgers()
        Dim Tally_Conn As Object = Nothing
        Try
            Dim ReqQT As Excel.QueryTable
            Dim Tally_data As Object = Nothing
            Try
                ' The process bitness picks the DSN: a 4-byte pointer means a 32-bit process and
                ' the 32-bit DSN, while 8 bytes selects the 64-bit one.
                If IntPtr.Size = 4 Then
                    Tally_Conn = CreateObject("ADODB.Connection")
                    Tally_Conn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then 'if its 64bit your pointer will be 8 bytes
                    Tally_Conn = CreateObject("ADODB.Connection")
                    Tally_Conn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' When the connection cannot be opened, the method ends the progress bar, restores
                ' screen updating and returns before any sheet is added.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim i As Integer
            i = 1
            Try
                Tally_data = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, and the Open arguments 1 and 3 are adOpenKeyset and
                ' adLockOptimistic, so the rows are held on the client for the QueryTable to read.
                Tally_data.CursorLocation = 3
                Tally_data.Open("Select $Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group], $_ClosingBalance as [ClosingBalance] From  ListofAllLedgers", Tally_Conn, 1, 3)
            Catch ex As Exception
                ' If the query fails, the connection opened above is closed before the same
                ' message is shown and the method returns.
                Tally_Conn.Close()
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

                ' Excel throws if a sheet of this name already exists. The Catch then appends the
                ' current millisecond, for example "ListofLedgers_427", and Deleted_ShtName1
                ' records whichever name was actually applied.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofLedgers"
                Deleted_ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofLedgers" & "_" & Now.Millisecond
                Deleted_ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' The QueryTable is bound to the open recordset and anchored at A1 of the sheet just
            ' added, so Refresh writes the header row followed by the data rows.
            Dim NewQT As Object = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Tally_data, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ReqQT = NewQT

            cDs = New DataSet
            ReqQT.Refresh()
            ' The recordset and connection are closed only after Refresh has copied the rows into
            ' the sheet.
            Tally_data.Close()
            Tally_Conn.Close()
            Tally_Conn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                ' Strips "$" from the header cells, from A1 right to the last contiguous filled
                ' cell. The four fixed labels written next then overwrite those headers.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                  SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                  ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before FreezePanes freezes exactly the header row, so it stays
                ' visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Entirerow.font.bold = True
                'Formating
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' If the first five cells of row 2 are all empty, the query returned no rows.
                    ' The sheet is then cleared and left with a single "No Records Found" cell.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try
                ' The count includes the header row: 250 ledgers give 251, and the no-records case
                ' gives 1.
                LedgersCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch Ex As Exception

            End Try
        Catch ex As Exception
            ' State 0 means the connection is closed, so Close is called only on a connection that
            ' exists and is still open.
            If Tally_Conn IsNot Nothing AndAlso Tally_Conn.State <> 0 Then Tally_Conn.Close()
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
