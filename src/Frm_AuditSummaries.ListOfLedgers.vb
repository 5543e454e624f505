' Reads the ledger list from an ODBC data source into a new Excel worksheet, and also holds a few
' helpers. ListOfLedgers opens an ADODB connection for the process's bitness and queries three
' ledger fields. It pours the rows into a fresh sheet through a QueryTable, then renames the
' headers and formats the sheet. Along the way it sets the shared fields GFName, Deleted_ShtName1,
' cDs and LedgersCnt. GetNewXMLFile writes an XML string, minus its UDF-tag lines, to a fixed path
' under pfFolderPath, and getMonthName and releaseObject1 are small standalone utilities.
Imports System.IO
Imports System.Xml
Imports System.Threading
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports System.Drawing.Drawing2D
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports System.Management
Imports Microsoft.Win32

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form


    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim Openform = New Frm_TCAAT_TipOftheDay
        Openform.ShowDialog()
    End Sub

    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' Any old copy is deleted first, and a failed delete is ignored, so the write
                ' below is still attempted.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try


            ' vbCrLf is listed first so each CRLF pair is taken as one break and does not leave an
            ' empty line between the CR and the LF.
            Dim words As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            ' Blocks the calling thread for three seconds before the list is filtered and written.
            System.Threading.Thread.Sleep(3000)

            Try
                Dim lst As New List(Of String)(words)
                For i As Integer = lst.Count - 1 To 0 Step -1
                    ' Or evaluates both tests, and the whole line is dropped whenever either tag
                    ' text appears anywhere in it, along with any other content on that line.
                    If lst.Item(i).Contains("<UDF:") Or lst.Item(i).Contains("</UDF:") Then    'remove the item from lst at position i
                        lst.RemoveAt(i)
                    End If
                Next
                ' WriteAllLines replaces the file and ends every kept line with a newline.
                File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", lst)
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Only an exact two-digit string matches. "07" gives "Jul", while "7", "13" or "" fall through
    ''' and come back unchanged.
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
    ''' ReleaseComObject lowers the COM wrapper's reference count. Clearing obj only clears this
    ''' ByVal copy and leaves the caller's variable as it was. The Finally runs GC.Collect whether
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
            Dim Conn As Object = Nothing
            Dim Rs As Object = Nothing
            Dim qry As Excel.QueryTable

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, which picks the DSN
                ' whose driver bitness matches.
                If IntPtr.Size = 4 Then
                    Conn = CreateObject("ADODB.Connection")
                    Conn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    Conn = CreateObject("ADODB.Connection")
                    Conn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A connection failure ends the progress bar, restores screen updating and leaves
                ' before any sheet is created.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            Dim intx As Integer = 1
            Try
                Rs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient. In Open, 1 is adOpenKeyset and 3 is adLockOptimistic. The
                ' query aliases its fields to bracketed column names.
                Rs.CursorLocation = 3
                Rs.Open("Select $Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group] From  ListofAllLedgers", Conn, 1, 3)

            Catch ex As Exception
                Conn.Close()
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
            ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference depends
            ' on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofLedgers"

                Deleted_ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' A name clash falls back to the current millisecond as a suffix, for example
                ' ListofLedgers_457. Deleted_ShtName1 records whichever name was finally applied.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofLedgers" & "_" & Now.Millisecond
                Deleted_ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            Try
                ' The QueryTable is bound to the open recordset at A1, and Refresh copies its rows
                ' into the sheet. The Finally closes the recordset and connection even if the
                ' refresh fails.
                qry = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                qry.Refresh()
            Finally
                Rs.Close()
                Rs = Nothing
                Conn.Close()
                Conn = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Selects from A1 to the last filled cell to its right, which is the header row
                ' that the query wrote.
                Dim lr As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                lr.Select()
                Try
                    ' Only when msoffice holds this exact value are "$" characters stripped from
                    ' the header row.
                    If msoffice = "Excel.Application.14" Then
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart _
                                                                          , SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False _
                                                                          , SearchFormat:=False, ReplaceFormat:=False)
                    End If
                Catch ex As Exception

                End Try
                ' The headers are then overwritten with fixed text whatever the query produced.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"


                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' FreezePanes freezes above the selected row, so selecting row 2 keeps the header
                ' row in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


                Try
                    ' If columns A to E of row 2 are all empty, the query returned no data. The
                    ' whole grid is then cleared and a single notice is left in A1.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception

                End Try


                ' The count includes the header row, so 50 ledgers give 51 and the no-records case
                ' gives 1.
                LedgersCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Any other failure in the method ends up here, and the exception's own message is
            ' shown.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub


End Class
