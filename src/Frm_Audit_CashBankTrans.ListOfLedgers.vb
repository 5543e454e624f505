' Pulls the list of ledgers from a Tally company over ODBC into a new, formatted Excel worksheet,
' alongside three small helpers: one rewrites an XML string to a fixed file without its UDF lines,
' one maps two-digit month strings to short names, and one releases COM objects. ListOfLedgers
' opens an ADODB connection, queries ListofAllLedgers and hands the recordset to an Excel
' QueryTable on a freshly added sheet, then rewrites the headers and counts the rows. It writes
' shared state: GlobalVariable1.GFName, GlobalVariable1.cDs, Deleted_ShtName1 and LedgersCnt.
' Failures are mostly swallowed by empty Catch blocks; only the connection and query steps show a
' message and stop.
Imports System.Runtime.InteropServices

Imports System.IO
Imports System.Threading
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic
Imports DAL

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Data
Imports System.Management
Imports System.Math
Imports System.Windows.Forms
Imports Microsoft.VisualStudio.Tools.Applications
Imports System.Drawing
Imports System.Net.Http
Imports System.Globalization.NumberStyles

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Shown modally, so the audit form waits until the tip form closes.
    ''' </summary>
    Private Sub Btn_QuickTip_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_QuickTip.Click
        Dim Frm As New Frm_TCAAT_TipOftheDay
        Frm.ShowDialog()
    End Sub


    ''' <summary>
    ''' Rebuilds test_Db.XML under pfFolderPath\PRISAREX\T_CAAT from XmlStr, dropping UDF lines. A
    ''' failed delete of the old file is ignored, and WriteAllLines overwrites it anyway.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try

            Try
                If IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Dim NewString() As String
            ' Split matches separators in array order at each position, so listing vbCrLf first
            ' makes "a" & vbCrLf & "b" give two lines rather than three with an empty one between.
            NewString = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            ' Blocks the calling thread for three seconds before the lines are filtered and
            ' written.
            System.Threading.Thread.Sleep(3000)

            Try
                Dim linestodelete As New List(Of String)(NewString)
                ' Walks backward so RemoveAt never shifts lines still to be checked; removing
                ' index 3 of 5 leaves indexes 0 to 2 untouched.
                For x = linestodelete.Count - 1 To 0 Step -1
                    ' Drops the whole line on a case-sensitive match, so "<A><UDF:X>1</UDF:X></A>"
                    ' loses its A element too.
                    If linestodelete(x).Contains("<UDF:") Or linestodelete(x).Contains("</UDF:") Then
                        linestodelete.RemoveAt(x)
                    End If
                Next
                System.IO.File.WriteAllLines(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", linestodelete)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Only the exact strings "01" to "12" are mapped; anything else falls through and comes back
    ''' unchanged, so "07" gives "Jul" but "7" gives "7".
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
    ''' Clearing obj only resets this ByVal copy; the caller keeps its reference. GC.Collect in
    ''' Finally runs whether the release succeeds or throws.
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

            Dim DBReesult As Excel.QueryTable
            Dim DBCon = Nothing
            Dim rs = Nothing

            Dim StartRow As Integer

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the process bitness.
                If IntPtr.Size = 4 Then 'for 32 bit platform
                    DBCon = CreateObject("ADODB.Connection")
                    DBCon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then     'for  64 bit operating system
                    DBCon = CreateObject("ADODB.Connection")
                    DBCon.Open("DSN=TallyODBC64_9000;")

                End If

            Catch ex As Exception
                ' A connection failure ends the progress bar and restores screen updating before
                ' returning, so no sheet has been added yet.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            StartRow = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is ADO's client-side cursor; the Open arguments 1 and 3 are a keyset cursor
                ' and optimistic locking.
                rs.CursorLocation = 3
                rs.Open("Select $Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group], $_ClosingBalance as [ClosingBalance] From  ListofAllLedgers", DBCon, 1, 3)
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                ' Only this failure path closes the already-open connection before returning.
                DBCon.Close()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            GlobalVariable1.GFName = "List of Ledgers"
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            ' If a ListofLedgers sheet already exists the rename throws and a millisecond suffix
            ' is used, e.g. ListofLedgers_457. The Catch's own rename is unguarded, so a failure
            ' there jumps to the outer Catch. Deleted_ShtName1 records whichever name stuck.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofLedgers"
                Deleted_ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofLedgers_" & Now.Millisecond
                Deleted_ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            ' The recordset is the QueryTable's data source with output at A1. Refresh copies the
            ' rows, and the Finally closes the recordset and connection even if Refresh throws.
            DBReesult = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New System.Data.DataSet

            Try
                DBReesult.Refresh()
            Finally
                rs.Close()
                DBCon.Close()
            End Try
            DBCon = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Selects the header row from A1 to the last contiguous filled cell and strips "$"
                ' from it; the four header cells are then overwritten explicitly.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' An empty row 2 in columns A to E means no ledgers came back, so the whole
                    ' sheet, header included, is cleared and A1 says "No Records Found".
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If

                Catch ex As Exception
                End Try
                ' Counts used rows including the header, so 120 ledgers give 121 and the empty
                ' case gives 1.
                LedgersCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

End Class
