' Builds an Excel worksheet of Sundry Debtors ledgers fetched from Tally over ODBC, for an audit
' report. AdvanceFromCustomers opens an ADO connection that matches the process bitness and runs a
' query through an ADO recordset. It loads the rows into a new sheet with a QueryTable, then
' closes the connection. It then formats the sheet, removes rows whose balance is below zero, and
' drops the columns the form's checkboxes leave unticked. It writes a placeholder message when no
' rows are left.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each connection or query failure stops the progress bar, shows the same message, restores
    ''' screen updating and exits. Later formatting steps each swallow their own errors, so one
    ''' failed step does not stop the rest.
    ''' </summary>
    Private Sub AdvanceFromCustomers()
        Try
            Dim lco_ConnectTally As Object = Nothing
            Dim QT_Tally As QueryTable
            Dim lco_recordset As Object = Nothing
            Dim lin_SNo As Integer

            Try
                ' A 4-byte IntPtr means a 32-bit process, which needs the 32-bit DSN; an 8-byte
                ' IntPtr uses the 64-bit DSN.
                If (IntPtr.Size = 4) Then
                    lco_ConnectTally = CreateObject("ADODB.Connection")
                    lco_ConnectTally.Open("DSN=TallyODBC_9000;")
                ElseIf (IntPtr.Size = 8) Then
                    lco_ConnectTally = CreateObject("ADODB.Connection")
                    lco_ConnectTally.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()

                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            lin_SNo = 1
            Try
                lco_recordset = CreateObject("ADODB.Recordset")
                ' Cursor location 3 is the ADO client-side cursor, so the whole result is fetched
                ' into the recordset before Excel reads it.
                lco_recordset.CursorLocation = 3
                ' Only ledgers whose primary group is Sundry Debtors and whose closing balance is
                ' non-zero are fetched. The aliases fix the four column headings in this order,
                ' which the column letters used later depend on.
                lco_recordset.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Sundry Debtors' And $_ClosingBalance <> 0", lco_ConnectTally, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                lco_ConnectTally.Close()
                lco_ConnectTally = Nothing
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            ' Sheets.Add makes the new sheet active, and every later step works on ActiveSheet, so
            ' no other sheet may be activated before formatting ends.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_AdvanceFromCustomer"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' A name already taken in the workbook makes the first rename throw. The fallback
                ' adds the current millisecond, for example LL_AdvanceFromCustomer_417.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_AdvanceFromCustomer" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            ' The QueryTable writes the recordset, with headers, starting at A1 of the new sheet.
            QT_Tally = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=lco_recordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            GlobalVariable1.cDs = New DataSet
            Try
                QT_Tally.Refresh()
            Finally
                lco_ConnectTally.Close()
                lco_ConnectTally = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' The range runs from A1 rightward to the last contiguous filled cell, which
                ' covers the header row written by the query.
                Dim Tally_Range As System.Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))
                Tally_Range.Select()

                With Globals.ThisAddIn.Application.Selection
                    .Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                End With
                ' The headers are written again explicitly, so the row-1 text no longer depends on
                ' how the query returned its column names.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                'Format Cell
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' With row 2 selected, FreezePanes locks row 1, so the headers stay visible while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                'Format Cell
                Try
                    ' Column D still holds Closing Balance at this point, because no column has
                    ' been deleted yet.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()

                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception
                End Try


                Try
                    ' The data starts at A1, so the used-range row count equals the last data row.
                    ' For example, 51 rows means a header plus 50 ledgers.
                    Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & LastRow & "").Select()
                    ' Filtering column D for values below zero leaves only negative balances
                    ' visible. Deleting the selected rows then removes those visible rows, and
                    ' ShowAllData brings back the rows that remain.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & LastRow & "").AutoFilter(Field:=4, Criteria1:="<0", Operator:=XlAutoFilterOperator.xlAnd)
                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()


                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Column C is deleted before column B. If B went first, Closing Balance would
                    ' shift into C and be deleted instead of Primary Group.
                    If Not Chk_PrimaryGroup.Checked Then Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete
                    If Not Chk_Parent.Checked Then Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try

                Try
                    ' Blank values in row 2 across columns A to E mean no ledger survived the
                    ' filter. The whole sheet is then cleared and replaced with a single message
                    ' in A1.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' Failures in the formatting block end the progress bar and turn Excel alerts back
                ' on. The sheet already created is left in place.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' Any error outside the inner handlers is reported with its own message text.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
