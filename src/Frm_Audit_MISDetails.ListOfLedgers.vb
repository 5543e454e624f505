' Builds a "List of Ledgers" worksheet in the active Excel workbook and provides small helpers: a
' tip dialog, an XML file rewriter, a month-number mapper and a COM release routine. ListOfLedgers
' opens an ADODB connection through an ODBC DSN chosen by process bitness, runs a ledger query and
' loads the result into a new sheet with a QueryTable. It then rewrites the header row, formats
' the sheet and records the row count. Along the way it sets the shared members GFName,
' Deleted_ShtName1, cDs and LedgersCnt, and calls EndProgressBar, HttpReplace and Delimiters. Most
' failures are swallowed. Only connection or query failures, and errors reaching the outer
' handler, stop the progress bar and show a message.
Imports System.IO
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        ' ShowDialog blocks until the tip form is closed.
        Dim quickTip As New Frm_TCAAT_TipOftheDay()
        quickTip.ShowDialog()
    End Sub

    ''' <summary>
    ''' Replaces test_Db.XML under pfFolderPath\PRISAREX\T_CAAT with the given text, dropping every
    ''' line that contains "&lt;UDF:" or "&lt;/UDF:". The whole line is removed, so other content
    ''' sharing a line with such a tag is lost too. Delete and write errors are both swallowed, so
    ''' the caller never learns of a failure.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' vbCrLf is listed first so a Windows line ending counts as one break. For example,
            ' "a" & vbCrLf & "b" gives two entries, not three.
            Dim words() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Threading.Thread.Sleep(3000)
            Try
                Dim LstLines As New List(Of String)(words)
                Dim iCnt As Integer = LstLines.Count - 1
                For i As Integer = iCnt To 0 Step -1
                    If LstLines(i).Contains("<UDF:") Or LstLines(i).Contains("</UDF:") Then
                        LstLines.RemoveAt(i)
                    End If
                Next
                System.IO.File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", LstLines)

            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Maps "01" through "12" to three-letter English month names. Any other text is returned
    ''' unchanged, so "1" gives "1" and "13" gives "13".
    ''' </summary>
    Private Function getMonthName(Num As String) As String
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
    ''' obj is passed ByVal, so setting it to Nothing clears only the local copy. The caller's
    ''' variable still holds the released reference. GC.Collect runs whether or not the release
    ''' throws.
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

    'MIS Details

    Private Sub ListOfLedgers()
        Try
            Dim objConnection As Object = Nothing
            Dim objRecordSet As Object = Nothing
            Dim q As QueryTable
            Dim QTConn As Integer

            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. This selects
            ' TallyODBC_9000 or TallyODBC64_9000 to match the ODBC driver bitness.
            If IntPtr.Size = 4 Then
                Try
                    objConnection = CreateObject("ADODB.Connection")
                    ' If the open fails, the progress bar is ended, screen updating is restored
                    ' and the routine exits before any sheet is created.
                    objConnection.Open("DSN=TallyODBC_9000;")
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
            ElseIf IntPtr.Size = 8 Then
                Try
                    objConnection = CreateObject("ADODB.Connection")
                    objConnection.Open("DSN=TallyODBC64_9000;")
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
            End If

            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            'Row Numbers
            QTConn = 1
            Try
                objRecordSet = CreateObject("ADODB.Recordset")

                ' 3 is ADO's adUseClient, which gives a client-side cursor. In the Open call
                ' below, 1 and 3 are adOpenKeyset and adLockOptimistic.
                objRecordSet.CursorLocation = 3

                ' The $-prefixed fields are aliased to plain column names. The header cells are
                ' still rewritten after loading.
                objRecordSet.Open("Select $Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group] From  ListofAllLedgers", objConnection, 1, 3)
            Catch ex As Exception
                ' Query failures close the open connection, then are reported with the same
                ' message and cleanup as connection failures.
                objConnection.Close()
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

            ' Sheets.Add inserts a sheet and makes it active. All later steps reach it only
            ' through ActiveSheet, so nothing may activate another sheet in between.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            'Sheet Name
            Try
                ' Renaming fails if a sheet with this name already exists. The fallback appends
                ' the current millisecond (0–999), e.g. ListofLedgers_437. Deleted_ShtName1
                ' records whichever name was applied.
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
            ' The QueryTable is bound to the open recordset at A1. The recordset and connection
            ' are closed only after Refresh has pulled the rows into the sheet.
            q = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet()
            q.Refresh()
            objRecordSet.Close()
            objConnection.Close()

            objConnection = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects row 1 from A1 to the last contiguous filled cell on the right. The
                ' Replace below then strips any "$" from that selection before the three headers
                ' are written explicitly.
                With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    .Select()

                End With
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Row 2 is selected before FreezePanes so the freeze falls above it, keeping the
                ' header row visible.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' If cells A2 through E2 are all empty, the query returned no data rows. In
                    ' that case the entire sheet is cleared and only "No Records Found" remains in
                    ' A1.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If

                Catch ex As Exception
                End Try
                ' The used-row count includes the header. For example, 50 ledgers give 51, and the
                ' "No Records Found" case gives 1.
                LedgersCnt = (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Any error not caught by an inner handler ends the progress bar and shows the
            ' exception text.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
