' Pulls ledger names and their parent groups from Tally over ODBC into a new Excel worksheet and
' lays them out as a two-column list. ListOfLedgers opens an ADODB connection, then reads the
' query into a client-side recordset. It adds and names a sheet, binds the recordset to an Excel
' QueryTable and refreshes it, and then closes the recordset and connection before formatting the
' headers and layout. Along the way it sets the shared fields GFName, Deleted_ShtName1, cDS and
' LedgersCnt. Chk_Sparklines_Click opens the trendline options dialog only when the box becomes
' checked.
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic

Partial Public Class Frm_RepeatedTrans
    Inherits System.Windows.Forms.Form

    Private Sub ListOfLedgers()
        Try
            Dim rcdset As Object = Nothing, tallybooks As Object

            Dim oldQs As Excel.QueryTable

            Dim i As Integer
            Try

                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the ODBC driver
                ' must match the process bitness, so a separate DSN is chosen for each.
                If IntPtr.Size = 4 Then
                    tallybooks = CreateObject("ADODB.Connection")
                    tallybooks.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then
                    tallybooks = CreateObject("ADODB.Connection")
                    tallybooks.Open("DSN=TallyODBC64_9000;")


                End If

            Catch ex As Exception
                ' If the connection cannot be opened, the progress bar is ended and screen
                ' updating is restored before the method leaves, so Excel is not left frozen.
                Call EndProgressBar()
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
                rcdset = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, which holds the rows locally. The Open arguments 1 and 3 are
                ' adOpenKeyset and adLockOptimistic.
                rcdset.CursorLocation = 3
                rcdset.Open("Select $Name as [Name], $Parent as [Parent] From  ListofAllLedgers", tallybooks, 1, 3)

            Catch ex As Exception
                ' The connection did open by this point, so it is closed before bailing out.
                tallybooks.Close()
                Call EndProgressBar()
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
                ' Renaming fails if a sheet with this name already exists. The fallback appends
                ' the current millisecond (0 to 999), giving a name such as ListofLedgers_437.
                ' Deleted_ShtName1 records whichever name was applied.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofLedgers" & ""
                Deleted_ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofLedgers" & "_" & Now.Millisecond
                Deleted_ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try

            Try
                ' The QueryTable uses the open recordset as its source and writes from A1 of the
                ' new sheet. Refresh copies the rows in.
                oldQs = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables _
                            .Add(Connection:=rcdset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                cDS = New DataSet()
                oldQs.Refresh()
            Finally
                ' This runs whether or not the refresh succeeded. State 0 is adStateClosed, so
                ' only an open recordset is closed.
                If rcdset.State <> 0 Then rcdset.Close()
                tallybooks.Close()
            End Try

            tallybooks = Nothing

            Try


                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select


                ' This selects the header row from A1 to the last contiguous filled cell. The
                ' selection limits the "$" removal to the headings.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Selecting row 2 before freezing panes keeps row 1 visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' The count includes the header row, so 150 ledgers give 151.
                LedgersCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_Sparklines_Click(sender As Object, e As EventArgs) Handles Chk_Sparklines.Click
        ' Unchecking the box does nothing. When checked, the dialog is modal and blocks until it
        ' is closed.
        If Chk_Sparklines.Checked = True Then
            Dim frm_trendline = New Frm_TrendlinesOption()
            frm_trendline.ShowDialog()

        End If
    End Sub

End Class
