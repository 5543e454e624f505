' Compliances_ServiceTaxTypes imports service tax type rows from an ODBC data source into a new
' Excel worksheet and formats them for review. It opens an ADODB connection using a DSN that
' matches the process bitness, then opens a recordset over a fixed field list. It adds a sheet,
' binds a QueryTable to that recordset at A1 and refreshes it, and closes the connection once the
' refresh has run. Next it strips "$" from the headers, formats and freezes the header row, and
' adds a filter. If no data rows came back, it replaces the sheet with "No Records Found"; error
' paths end the progress bar started at the outset.
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Sub Compliances_ServiceTaxTypes()
        Try
            Dim strfield As String = Nothing
            Dim strfield1 As String = Nothing
            ' Each field name carries a "$" prefix, which appears in the sheet headers and is
            ' removed later by the replace on row 1.
            strfield = "$Date,$ServiceTaxLiabilityType,$Category,$TaxType,$NatureofService,$PartyLedger,$Expenses"
            strfield1 = "STXCatTrTemp"
            STartProgressBar()
            Dim queryTable1 As Microsoft.Office.Interop.Excel.QueryTable
            Dim cn As Object = Nothing
            Dim Rs As Object = Nothing
            Dim Irow As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN is chosen
                ' to match; for any other size cn stays Nothing and the recordset open below fails
                ' into its catch.
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Irow = 1
            Try
                Rs = CreateObject("ADODB.Recordset")
                ' These are the standard ADO values: 3 is adUseClient, and the Open arguments 1
                ' and 3 are adOpenKeyset and adLockOptimistic.
                Rs.CursorLocation = 3
                ' The query is built from the two fixed strings, giving "Select
                ' $Date,$ServiceTaxLiabilityType,... from  STXCatTrTemp ".
                Rs.Open("Select " & strfield & " from  " & strfield1 & " ", cn, 1, 3)
            Catch ex As Exception
                ' cn can be Nothing here when neither DSN branch ran, so it is checked before
                ' Close.
                If cn IsNot Nothing Then cn.Close()
                cn = Nothing
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            ' Any error from HttpReplace is ignored and the import carries on.
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            GFName = "Service Tax Types"

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            ' Renaming fails if the workbook already has a sheet with this name; the fallback
            ' appends the current millisecond (0 to 999), as in "Mst_ServiceTaxTypes_457".
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_ServiceTaxTypes"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = ("Mst_ServiceTaxTypes_" & Now().Millisecond)
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            Try
                ' The active sheet is located by its index, and the QueryTable is anchored at A1
                ' so that Refresh writes the header row first and the records below it.
                queryTable1 = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                queryTable1.Refresh()
            Finally
                ' The connection is closed whether or not the refresh succeeds; once the rows are
                ' on the sheet it is no longer needed.
                cn.Close()
                cn = Nothing
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells.Item(1, 1).select()

                ' This selects from A1 rightward to the last contiguous non-empty header cell, so
                ' the "$" replace touches only the header row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select

                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                ' Selecting row 2 before setting FreezePanes freezes row 1, which keeps the
                ' headers visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' An AutoFilter failure is ignored so that formatting still completes.
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' Only the first five cells of row 2 are tested; when all are empty, the query
                    ' is treated as having returned no rows. The full sheet grid A1:XFD1048576 is
                    ' then cleared and a single message is written.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"

                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                ' DisplayAlerts was switched off at the start of this block, so it is restored
                ' both here and in the catch.
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try

            EndProgressBar()

        Catch ex As Exception
            ' Exceptions that no inner block handles end the progress bar and show their message.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
