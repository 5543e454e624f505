' Pulls the ledger list from Tally into a new Excel worksheet and formats it there, alongside
' small helpers for XML line filtering, month-number conversion and COM release. ListOfLedgers
' opens an ADODB connection through an ODBC DSN that matches the process bitness, then opens a
' recordset on that connection. It binds the recordset to a QueryTable on a freshly added sheet,
' refreshes it, closes both objects, and then rewrites and styles the sheet. It sets the shared
' fields GFName, Deleted_ShtName1, cDs and LedgersCnt along the way. GetNewXMLFile writes its
' filtered output to a fixed path under pfFolderPath.
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Linq
Imports System.Threading
Imports System.Xml
Imports System.Drawing
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Math
Imports System.Net.Mail
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Tab
Imports Microsoft.VisualBasic
Imports System.Data.DataTable

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ShowDialog is modal, so this handler returns only after the tip form is closed.
    ''' </summary>
    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim tipoftheDay As New Frm_TCAAT_TipOftheDay
        tipoftheDay.ShowDialog()
    End Sub
    ''' <summary>
    ''' Drops every line that contains a UDF opening or closing tag and writes the remaining lines
    ''' to test_Db.XML. Failures at any step are caught and ignored, so the method returns normally
    ''' whether or not the file was written.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try

            'This logic is used to remove UDF tag lines from the XML before importing the data
            'Delete the Existing file

            Try
                ' Any earlier output is removed first, and a failed delete is ignored.
                If System.IO.File.Exists(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' vbCrLf is listed first so that a CRLF pair counts as one break rather than two,
            ' which would leave an empty line between them; for example, "a" & vbCrLf & "b" splits
            ' into {"a", "b"}.
            Dim strs() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            ' Blocks the calling thread for three seconds before the filtering starts.
            System.Threading.Thread.Sleep(3000)
            Try
                Dim l As New List(Of String)(strs)

                ' Walking from the end means RemoveAt only shifts lines that were already checked;
                ' with lines {x, UDF, UDF}, index 2 is removed and then index 1, and none are
                ' skipped.
                For i As Integer = l.Count - 1 To 0 Step -1
                    ' The match is by substring, so a line that holds a UDF tag together with
                    ' other content is dropped as a whole.
                    If l(i).Contains("<UDF:") Or l(i).Contains("</UDF:") Then
                        l.RemoveAt(i)
                    End If
                Next
                ' WriteAllLines ends each line with the platform newline, so the file's original
                ' line endings are not kept.
                System.IO.File.WriteAllLines(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML", l)
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Maps only the exact two-digit strings "01" to "12" to their abbreviations; for example, "07"
    ''' gives "Jul". Any other input, such as "7" or "13", leaves the result unassigned, so the
    ''' function returns Nothing.
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String
        Try

            If Num = "01" Then
                getMonthName = "Jan"
            ElseIf Num = "02" Then
                getMonthName = "Feb"
            ElseIf Num = "03" Then
                getMonthName = "Mar"
            ElseIf Num = "04" Then
                getMonthName = "Apr"
            ElseIf Num = "05" Then
                getMonthName = "May"
            ElseIf Num = "06" Then
                getMonthName = "Jun"
            ElseIf Num = "07" Then
                getMonthName = "Jul"
            ElseIf Num = "08" Then
                getMonthName = "Aug"
            ElseIf Num = "09" Then
                getMonthName = "Sep"
            ElseIf Num = "10" Then
                getMonthName = "Oct"
            ElseIf Num = "11" Then
                getMonthName = "Nov"
            ElseIf Num = "12" Then
                getMonthName = "Dec"
            End If
        Catch ex As Exception

        End Try
    End Function
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            ' ReleaseComObject decrements the runtime callable wrapper's reference count on the
            ' COM object.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' obj is passed ByVal, so this clears only the local copy and not the caller's
            ' variable.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Runs whether or not the release succeeded.
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Shows a message and exits early if the connection or the query fails. Otherwise the result
    ''' is left on the active sheet, and LedgersCnt is set from that sheet.
    ''' </summary>
    Private Sub ListOfLedgers()
        Dim objConnection8 As Object = Nothing, RS As Object = Nothing
        Try
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' here matches the process bitness.
                If IntPtr.Size = 4 Then
                    objConnection8 = CreateObject("ADODB.Connection")
                    objConnection8.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    objConnection8 = CreateObject("ADODB.Connection")
                    objConnection8.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Dim i As Integer
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            i = 1
            Try
                RS = CreateObject("ADODB.Recordset")
                ' The values 3, 1 and 3 are the ADO constants for a client-side cursor, a keyset
                ' cursor and optimistic locking.
                RS.CursorLocation = 3
                RS.Open("Select $Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group] From  ListofAllLedgers", objConnection8, 1, 3)
            Catch ex As Exception
                ' The connection is closed here before the early exit, because the outer handler
                ' is not reached from this point.
                objConnection8.Close()
                objConnection8 = Nothing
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
            ' Renaming fails if a sheet called ListofLedgers already exists. The fallback appends
            ' the current millisecond, between 0 and 999, giving for example ListofLedgers_347.
            ' Deleted_ShtName1 records whichever name was applied.
            Try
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
            ' The QueryTable reads from the open recordset, so Refresh has to run before RS and
            ' the connection are closed.
            Dim Query1 As QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' Replaces cDs with a new, empty DataSet.
            cDs = New System.Data.DataSet
            Query1.Refresh()
            ' The recordset and connection are closed only after Refresh, once the rows are on the
            ' sheet.
            RS.Close()
            objConnection8.Close()
            objConnection8 = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Selects row 1 from A1 to the last contiguous filled cell to its right, and the
                ' next line strips "$" from those header cells. The three headers are then written
                ' explicitly.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' With row 2 selected, FreezePanes freezes the rows above it, so the header row
                ' stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' A blank row 2 means the query returned no ledgers, so the whole sheet is
                    ' cleared and only the message is left in A1. And is not short-circuiting, so
                    ' all five cells are read.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = vbNullString And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = vbNullString And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = vbNullString And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = vbNullString And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = vbNullString Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try
                ' The count includes the header row; for example, 250 ledgers give 251, and the
                ' empty case gives 1.
                LedgersCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' State 0 is ADO's closed state. The checks prevent a second Close on objects that are
            ' already closed, or a call on a connection that was already set to Nothing.
            If RS IsNot Nothing AndAlso RS.State <> 0 Then RS.Close()
            If objConnection8 IsNot Nothing AndAlso objConnection8.State <> 0 Then objConnection8.Close()

        End Try

    End Sub

End Class
