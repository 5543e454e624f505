' Two form methods build an audit sheet of party ledgers that have no GSTIN but carry a closing
' balance. One covers Sundry Debtors and the other Sundry Creditors, and they differ only in that
' filter and the sheet name. Each opens an ADODB connection to a Tally ODBC DSN, runs the query
' into a client-side recordset, adds and names a new worksheet, and lets a QueryTable write the
' rows from A1 before closing both COM objects. The rest formats the active sheet, so that sheet
' must stay active throughout. CurrentSheetName records its name, and the Chk_Parent and
' Chk_PrimaryGroup boxes decide which columns remain.
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists Sundry Debtors ledgers with an empty GSTIN and a non-zero closing balance on a new
    ''' sheet; on any failure it only ends the progress bar.
    ''' </summary>
    Private Sub CustomerWithoutGSTNo()
        ' Any exception not handled by an inner block lands in the outer catch, which ends the
        ' progress bar but shows no message and leaves ScreenUpdating and DisplayAlerts as they
        ' were.
        Try
            Dim myAdaptor As Excel.QueryTable
            ' These are late-bound COM objects, so the calls on them compile only with Option
            ' Strict Off.
            Dim testconn, rs
            testconn = Nothing
            rs = Nothing

            Dim i As Integer
            ' A missing DSN, a failed CreateObject or a refused Open all land in the same catch
            ' and produce the same message.
            Try
                ' The DSN has to match the process bitness: IntPtr.Size is 4 in a 32-bit Excel and
                ' 8 in a 64-bit one.
                If (IntPtr.Size = 4) Then
                    testconn = CreateObject("ADODB.Connection")
                    testconn.Open("DSN=TallyODBC_9000;")
                ElseIf (IntPtr.Size = 8) Then
                    testconn = CreateObject("ADODB.Connection")
                    testconn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' The progress bar is ended before the modal message box, so it is not left
                ' running behind the dialog.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Screen updating is turned back on before the early exit.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' This exit comes before Sheets.Add, so a failed connection adds no empty
                ' worksheet.
                Exit Sub
            End Try
            Try
                ' Failures inside HttpReplace are ignored, so it can never stop the report. It is
                ' called again after the query and once more before the sheet is added.
                HttpReplace()
            Catch ex As Exception
            End Try
            i = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' The value 3 is adUseClient; the 1 and 3 passed to Open are adOpenKeyset and
                ' adLockOptimistic.
                rs.CursorLocation = 3
                ' Only rows whose PartyGSTIN equals the empty string and whose closing balance is
                ' not zero pass. The aliases fix the field order as Name, Parent, Primary Group,
                ' Closing Balance.
                rs.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Sundry Debtors' And $PartyGSTIN = '' And $_ClosingBalance <> 0", testconn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The connection opened above is closed here because this path never reaches the
                ' Finally that closes it after Refresh. The recordset needs no Close, since
                ' creating or opening it is what failed.
                testconn.Close()
                Exit Sub

            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add inserts the sheet before the current one and activates it, so every later
            ' ActiveSheet reference means this new sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' A duplicate sheet name raises an error, so the catch adds the milliseconds, e.g.
                ' "LL_CustWithOutGSTNo_437", which is 23 characters and within Excel's
                ' 31-character limit.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_CustWithOutGSTNo"
                ' CurrentSheetName holds the name actually given, which is the suffixed one
                ' whenever the catch below runs.
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' If the suffixed name is also taken, this line throws, the outer catch ends the
                ' progress bar, and the new sheet keeps Excel's default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_CustWithOutGSTNo" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                ' Errors from Delimiters are ignored, and it runs before any data reaches the
                ' sheet.
                Delimiters()
            Catch ex As Exception
            End Try
            ' The query table is fed from the recordset and writes its data starting at A1.
            myAdaptor = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet

            ' The connection is closed only after Refresh, because the recordset still reads
            ' through it until then.
            Try
                ' If Refresh throws, the Finally still closes the recordset and the connection,
                ' and the exception then goes on to the outer catch.
                myAdaptor.Refresh()
            Finally
                rs.Close()
                testconn.Close()
            End Try
            testconn = Nothing

            ' Any error in the formatting steps that no nested block catches reaches the catch at
            ' the end, which ends the progress bar and turns alerts back on.
            Try
                ' On the normal path DisplayAlerts is still False when the method returns. Only
                ' that catch sets it back to True.
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' The replace covers only the header row, from A1 to the last filled column on the
                ' right.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                ' The replace removes every $ character from the header cells and leaves cells
                ' without one unchanged. The four headers are then written over anyway.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                ReplaceFormat:=False)
                'Rename Columns

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                ' These headers follow the column order of the SELECT.
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' The used range is aligned top-left first, and the header row is re-aligned to
                ' centre further down, so that later step must stay after this one.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Row 2 is selected first, so the freeze keeps row 1 in view.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' The second AutoFit runs after the header row turns bold, so the widths allow for
                ' the wider bold text.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' Column D is Closing Balance only while columns B and C are still present.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    ' The built-in Comma style and the right alignment apply to the whole column,
                    ' so the Closing Balance header in D1 is right-aligned too, overriding the
                    ' centring set above.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch e3 As Exception
                End Try


                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' Called with no arguments, AutoFilter toggles filtering on the region around
                    ' A1. On this new sheet that turns the filter arrows on.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch e1 As Exception
                End Try
                Try
                    ' Both calls share one Try, so if HormoniseColName throws,
                    ' HormoniseWorksheetName is skipped.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch e1 As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' C is deleted before B, because deleting B first would shift Primary Group
                    ' into B and the later delete of C would remove Closing Balance.
                    If Chk_PrimaryGroup.Checked = False Then
                        ' Column formats move with their column, so after this delete Closing
                        ' Balance sits in C and keeps its Comma style.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    End If

                    If Chk_Parent.Checked = False Then
                        ' With both boxes unchecked, C goes first and then B, leaving Name in A
                        ' and Closing Balance in B.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch e1 As Exception

                End Try
                Try
                    ' Row 2 is checked over five columns, so the test holds whichever columns were
                    ' deleted.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' A1:XFD1048576 is the whole grid of 16384 columns by 1048576 rows.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        ' ClearContents removes values only, so the bold centred header format and
                        ' the Comma style stay on the emptied sheet.
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        ' The message lands in A1, which still carries the header row's bold,
                        ' centred format.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ex As Exception
                ' This catch is reached when a formatting step throws, and the sheet keeps
                ' whatever was done up to that point.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try


        Catch ex As Exception
            ' Errors from the sheet naming fallback or the QueryTable steps end up here.
            EndProgressBar()
        End Try
    End Sub

    ''' <summary>
    ''' Lists Sundry Creditors ledgers with an empty GSTIN and a non-zero closing balance on a new
    ''' sheet, as CustomerWithoutGSTNo does for Sundry Debtors.
    ''' </summary>
    Private Sub SellersWithoutGSTNo()
        ' Error handling follows the Debtors method. Connection and query failures show a message
        ' and exit, while later failures only end the progress bar.
        Try
            Dim myAdaptor As Excel.QueryTable
            Dim testconn, rs
            testconn = Nothing
            rs = Nothing
            Dim i As Integer
            Try
                If (IntPtr.Size = 4) Then
                    testconn = CreateObject("ADODB.Connection")
                    testconn.Open("DSN=TallyODBC_9000;")
                ElseIf (IntPtr.Size = 8) Then
                    testconn = CreateObject("ADODB.Connection")
                    testconn.Open("DSN=TallyODBC64_9000;")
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
            i = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                rs.CursorLocation = 3
                ' The only change from the Debtors query is the primary group, Sundry Creditors,
                ' so the same four fields come back in the same order.
                rs.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Sundry Creditors' And $PartyGSTIN = '' And $_ClosingBalance <> 0", testconn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                testconn.Close()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_SellerWithOutGSTNo"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Now.Millisecond runs from 0 to 999 without padding. At 5 ms the name is
                ' LL_SellerWithOutGSTNo_5, 23 characters, and at 999 it is 25 characters, both
                ' within the limit.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_SellerWithOutGSTNo" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' The worksheet is looked up by the active sheet's index, which points to the sheet
            ' just added and named.
            myAdaptor = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            Try
                myAdaptor.Refresh()
            Finally
                rs.Close()
                testconn.Close()
            End Try
            testconn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                ' D1 is set last, and column D keeps this header until a deletion below shifts it
                ' left.
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch e3 As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch e1 As Exception
                End Try
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch e1 As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    If Chk_PrimaryGroup.Checked = False Then
                        ' With only Parent unchecked, C stays and B is deleted, so the sheet ends
                        ' as Name, Primary Group and Closing Balance in A to C.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    End If
                    If Chk_Parent.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch e1 As Exception
                End Try
                Try
                    ' When both columns are gone only A and B hold data. C2 to E2 are then empty
                    ' anyway, and the test turns on A2 and B2 alone.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        ' The emptied sheet keeps its name, frozen header row and tab colour. Only
                        ' the cell values change.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' Alerts are turned back on only on this error path.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' Errors outside the inner handlers end here without any message to the user.
            EndProgressBar()
        End Try
    End Sub

End Class
