' Checks from this Excel add-in that the accounting program behind the ODBC data source can be
' reached, and reads company details from it. TallyCrush first scans running processes and stops
' early in a 32-bit host. It then queries the starting period through ADO, writes it to a
' temporary sheet via a QueryTable, reshapes it and deletes that sheet. It records the outcome in
' the shared CrushTally: "Yes" when the check failed, "No" when the query succeeded.
' GetCompanyName reads the company name over ODBC into the shared gReFirstFld and, on failure,
' tells the user which situation it found.
Imports System.Drawing.Drawing2D
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports System.Management
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Data.Odbc
Imports WINCER_PF

Partial Public Class GlobalVariable1

    Public Shared Sub TallyCrush()

        ' Cleared first, so a run that ends in the outer catch before either outcome is set leaves
        ' it empty rather than holding the previous result.
        CrushTally = ""
        Dim x As Integer
        Try
            Dim p As Process() = Process.GetProcesses()
            For Each item As Process In p
                ' Reading MainModule throws for processes this one may not inspect; the inner
                ' catch skips such a process and the scan goes on to the next one.
                Try
                    If item.MainModule.FileVersionInfo.ProductName = "TallyPrime" Then
                        ' IntPtr.Size is 4 only in a 32-bit host process. When the named product
                        ' is running there, the method restores ScreenUpdating, sets CrushTally to
                        ' "Yes" and returns before any ODBC work.
                        If IntPtr.Size = 4 Then
                            MessageBox.Show("T-CAAT requires 64 bit MS Excel to run in Tally Prime. Please upgrade your Ms Excel version to 64 bit or use Tally.ERP9", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Globals.ThisAddIn.Application.ScreenUpdating = True

                            CrushTally = "Yes"
                            Exit Sub
                        ElseIf IntPtr.Size = 8 Then

                        End If
                        Dim strRegValue As String = Nothing
                        ' Opens HKEY_CLASSES_ROOT\Excel.Application\CurVer and reads its default
                        ' value. A missing key makes OpenSubKey return Nothing, and the chained
                        ' call then throws into the per-process catch.
                        Dim regKey = My.Computer.Registry.ClassesRoot.OpenSubKey("Excel.Application", False).OpenSubKey("CurVer", False)
                        strRegValue = regKey.GetValue("").ToString()
                        regKey.Close()
                        If strRegValue = "Excel.Application.14" Then

                        Else

                        End If
                    End If
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        x = 0
        ' Alerts and screen updating stay off for the sheet work below; the recordset failure path
        ' turns both back on before showing its message.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            processThread.Show("Verifying whether Tally is Open...Please Wait")
            Dim myOdbcDsn As String
            Dim conn As Object = Nothing
            Dim rs1 As Object = Nothing
            Dim i As Integer
            Dim adox As Object
            Dim qt As Excel.QueryTable
            Try
                ' ODBC data sources are registered per bitness, so the DSN is picked from the
                ' host's pointer size.
                If IntPtr.Size = 4 Then
                    x = 32
                    conn = CreateObject("ADODB.Connection") ' x-bit ODBC
                    conn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    x = 64
                    conn = CreateObject("ADODB.Connection") ' x-bit ODBC
                    conn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection leaves conn as Nothing and execution continues. The
                ' recordset Open below then throws, which yields the "not opened" outcome.
                HttpReplace()
                EndProgressBar()
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            i = 1

            Try
                rs1 = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient; the Open arguments 1 and 3 are adOpenKeyset and
                ' adLockOptimistic.
                rs1.CursorLocation = 3
                ' Success of this query is the only place CrushTally becomes "No"; any failure
                ' sets "Yes", ends the progress bar and exits.
                rs1.Open("Select $StartingFrom as [Starting From] From StatCompanyOperations", conn, 1, 3) ' i-time ODBC
                Try
                    HttpReplace()
                Catch ex1 As Exception

                End Try
                CrushTally = "No"
            Catch ex As Exception
                HttpReplace()

                CrushTally = "Yes"
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Tally/Company is not opened. Please Open Tally and Select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Renaming throws if a sheet named StartYear already exists; the fallback appends the
            ' current milliseconds, for example StartYear_417.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear" & "_" & DateTime.Now.Millisecond
            End Try
            ' Kept so the sheet can still be deleted at the end after other sheet changes alter
            ' which sheet is active.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet

            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' The QueryTable reads from the open recordset into A1 of the new sheet; conn is
            ' closed only after Refresh has pulled the rows.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs1, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet()
            qt.Refresh()

            conn.Close()
            conn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                ' Strips "$" from every header cell in row 1, then A1 is overwritten with the
                ' fixed label.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Starting From"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' st is the first row below the data. With a header and one value row, st is 3:
                ' the block A1 to its right edge is copied and pasted transposed at A3, giving the
                ' label in column A and the value in column B.
                Dim st As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & st & "").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Deleting from row st-1 up to row 1 means each deletion only shifts rows below
                ' it. Every index still names an original row, and the transposed block ends at
                ' row 1. In the example, rows 2 then 1 are removed.
                For i = st - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next


                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Splitting after column 1 and freezing keeps the label column visible while
                ' scrolling right.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' Copies B1, the value beside the label after transposing, to the clipboard,
                    ' which is then read back as text.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try
                Try
                    Dim ourGetText As String = Clipboard.GetText()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try
                    ' Deletes by the kept sheet's name, falling back to the object itself if the
                    ' name lookup fails; DisplayAlerts off suppresses Excel's delete confirmation.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' A failure in any reshaping step ends the progress bar and restores alerts but
                ' not screen updating.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()

        Catch ex As Exception
        End Try
        ' Reached by every path except the early Exit Sub returns, so the progress bar may be
        ' ended more than once.
        EndProgressBar() 'TPR32414 End progress bar

    End Sub
    ''' <summary>
    ''' Opens the ODBC source matching the host's bitness and reads the company name into
    ''' gReFirstFld. On failure it tells three cases apart: the named process not running, a
    ''' connection that opened but whose query failed, or neither, which it reports as an
    ''' architecture mismatch.
    ''' </summary>
    Public Shared Sub GetCompanyName()
        Try
            Dim st As String = Nothing
            Dim con As New OdbcConnection

            Try

                Dim str As String = Nothing
                If IntPtr.Size = 4 Then
                    con = New OdbcConnection("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    con = New OdbcConnection("DSN=TallyODBC64_9000;")
                End If

                con.Open()
                Dim cmd As New OdbcCommand("Select $Name from Company", con)
                Dim rder As OdbcDataReader
                rder = cmd.ExecuteReader()
                ' Each row overwrites st, so with several companies the last row wins. No rows
                ' leaves st as Nothing, and Nothing is stored in gReFirstFld.
                While rder.Read()
                    st = rder(0)
                End While
                rder.Close()
                gReFirstFld = st

            Catch ex As Exception
                HttpReplace()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The checks run in order: no running process gives the "not opened" message
                ' first, and only then is the connection state examined.
                Dim proc As Process() = Process.GetProcessesByName("tally")
                If proc.Length = 0 Then
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' An open connection means the data source answered but the query failed, which is
                ' reported as no company selected.
                If con.State = ConnectionState.Open Then
                    MessageBox.Show("Please Select atleast one Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                Try
                    Dim x As Integer
                    If IntPtr.Size = 4 Then
                        x = 32
                    ElseIf IntPtr.Size = 8 Then
                        x = 64
                    End If


                    ' Answering Yes asks a second time before killing every process found above;
                    ' declining the first prompt exits, and declining the second falls through to
                    ' the Exit Sub below.
                    If MessageBox.Show("Tally & Excel bit architecture mismatch detected. Click YES to resolve this issue or NO to do it later", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then

                        If proc.Length > 0 Then
                            If MessageBox.Show("To resolve this issue Tally needs to be closed, Would you like to continue.Click YES to resolve this issue or No to do it later", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                                For Each p As Process In proc
                                    p.Kill()
                                Next
                            End If
                        End If
                    Else
                        Exit Sub
                    End If
                Catch ex1 As Exception

                End Try

                ' Exit Sub inside the Catch still runs the Finally, so con is disposed on every
                ' path through the inner Try.
                Exit Sub
            Finally
                con.Dispose()
            End Try
        Catch ex As Exception
            ' Exceptions thrown outside any nested Try in the inner handler, or by the Finally,
            ' end here with the company-selection message.
            HttpReplace()
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Please Select atleast one Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
