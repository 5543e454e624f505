' Pulls debtor ledgers from Tally over ODBC that have bill-wise tracking switched off and a
' non-zero closing balance, and lays them out on a new Excel worksheet. The ADO connection is
' opened first, then the recordset, and only then is the sheet added and bound to that recordset
' through a QueryTable, so the connection must stay open until the refresh finishes. After the
' refresh the connection is closed and the sheet gets headers, alignment, frozen panes and an
' autofilter. An empty result is replaced by a "No Records Found" notice.
Imports Microsoft.Office.Interop

Partial Public Class Frm_Audit_Exceptions

    ''' <summary>
    ''' Uses the active workbook of the host Excel application, and shows the shared progress window
    ''' while working.
    ''' </summary>
    Private Sub CustomerWithBillWiseNo()
        Dim qt As Excel.QueryTable
        Dim cnTally As Object
        Dim newSheet As Object = Nothing

        Try
            WINCER_PF.processThread.Show("Loading Customer Where Bill Wise No Results...Please Wait")
            Dim rst As Object

            Try
                'connect to tally
                If IntPtr.Size = 4 Then
                    ' A 4-byte IntPtr means a 32-bit process, so the 32-bit Tally DSN is used here
                    ' and the 64-bit DSN below. The ODBC driver must match the process bitness.
                    cnTally = CreateObject("ADODB.Connection")
                    cnTally.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cnTally = CreateObject("ADODB.Connection")
                    cnTally.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any failure to open is reported as Tally not running, and the method returns
                ' before a sheet exists.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try

            Try
                ' Errors from HttpReplace are ignored so that they never stop the export.
                HttpReplace()
            Catch ex As Exception

            End Try

            Dim start As Integer = 1
            Try
                rst = CreateObject("ADODB.Recordset")
                ' A client-side cursor (3) lets the recordset be read fully by the QueryTable. The
                ' arguments 1 and 3 below are the ADO keyset cursor and optimistic lock.
                rst.CursorLocation = 3  'Use client-side cursor
                ' All three filters must hold. For example, a Sundry Debtors ledger with bill-wise
                ' set to 'No' and a closing balance of 0 is left out.
                rst.Open("Select $Name As [Name],$Parent As [Parent],$_PrimaryGroup As [PrimaryGroup],$_Closingbalance As [Amount] From ListofAllLedgers Where $_PrimaryGroup Contains 'Debtors' And $IsBillWiseOn = 'No' And $_ClosingBalance <> 0", cnTally, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                ' Closes the already-open connection before returning, because a query failure
                ' still leaves it open.
                If cnTally IsNot Nothing Then cnTally.Close()
                cnTally = Nothing
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add makes the new sheet active, so every later ActiveSheet call targets it.
            ' The reference is kept so the outer handler can delete it.
            newSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' Renaming fails if the workbook already has a sheet of this name. The fallback
                ' adds the current millisecond (0–999), for example "_417". A second clash is not
                ' caught here and falls to the outer handler, which deletes the sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_CustomerWithBillWiseNo"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_CustomerWithBillWiseNo_" + CStr(Now.Millisecond)
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' Binds the open recordset to cell A1 of the new sheet. Rows only arrive on Refresh.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rst, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            qt.Refresh()
            ' The connection is closed only after Refresh, because the QueryTable reads through
            ' it.
            cnTally.Close()
            cnTally = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects the header row from A1 to the last contiguous cell and strips "$" from
                ' the Tally field names. The four fixed captions below then overwrite columns A–D.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "PrimaryGroup"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Amount"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' With row 2 selected, FreezePanes locks row 1 as the header.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Columns A–C hold text and are left-aligned. Column D holds the closing
                    ' balance and is right-aligned in Comma style.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try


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
                    ' Blank cells in row 2 from A to E mean the query returned only the header.
                    ' The whole grid, A1:XFD1048576, is then cleared and the notice is written.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' Formatting errors leave the populated sheet in place; only alerts are restored.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' Errors not handled above close the connection, if any, and delete the partly built
            ' sheet with alerts off so Excel shows no delete prompt.
            EndProgressBar()
            Try
                If cnTally IsNot Nothing Then cnTally.Close()
            Catch
            End Try
            cnTally = Nothing
            If newSheet IsNot Nothing Then
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    newSheet.Delete()
                Catch
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' This line is reached after success or after the outer handler. The two early Returns
        ' leave through EndProgressBar instead.
        WINCER_PF.processThread.Close()
    End Sub

End Class
