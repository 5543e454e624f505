' Loads Tally ledgers whose primary group is Sundry Creditors and whose closing balance is
' strictly between 1 and 1000 into a new Excel worksheet. It opens an ADODB connection, picking
' the ODBC DSN by process bitness, then opens a client-side recordset with the query. It adds and
' names a sheet, feeds the recordset to a QueryTable at A1, refreshes it, and closes the
' connection. It then rewrites the headers, formats and filters the sheet, and replaces an empty
' result with a "No Records Found" note. A failure to connect or to query shows a Tally-not-open
' message and exits, while formatting errors are mostly swallowed step by step.
Imports Excel = Microsoft.Office.Interop.Excel
Imports WINCER_PF

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    Private Sub CreditorLedgersHavingSmallBalances()
        'Conditions:   (1) Creditor Ledgers Having Balances greater than 1 And less than 1000

        Dim odw As Excel.QueryTable
        ' Declared outside the outer Try so that the outer Catch can still close an open
        ' connection.
        Dim cn As Object = Nothing

        Try
            Call processThread.Show("Loading Creditor Ledgers having Small balances Results...Please Wait")
            Dim rsTmp As Object

            'Connection to TallyODBC
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the bitness of the host process.
                If (IntPtr.Size = 4) Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf (IntPtr.Size = 8) Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Every exception from creating or opening the connection gets this same
                ' Tally-not-open message, whatever its actual cause.
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                Call GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            Try
                rsTmp = CreateObject("ADODB.Recordset")

                rsTmp.CursorLocation = 3 'Client Side Cursor 
                ' Both bounds are strict: a balance of 1 or 1000 is left out, while 999.5 is kept.
                ' The trailing 1 and 3 are the ADO keyset cursor and optimistic lock constants.
                rsTmp.Open("Select $Name As [Name],$Parent As [Parent],$_PrimaryGroup As [Primary Group],$_ClosingBalance As [Amount] From ListofAllLedgers Where $_PrimaryGroup = '" + "Sundry Creditors" + "' And ($_ClosingBalance > 1 And $_ClosingBalance < 1000)", cn, 1, 3)
                Try
                    Call GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' A failed query closes the connection before leaving, so no ODBC session stays
                ' open.
                If cn IsNot Nothing Then cn.Close()
                cn = Nothing
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                Call GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            'TO ADD NEW WORKSHEET
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            'Set Worksheet Name
            Try
                ' Renaming throws if a sheet of that name already exists. The fallback then
                ' appends the current millisecond (0 to 999), giving for example
                ' LL_CredtLedgersBal1000_437.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_CredtLedgersBal1000"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_CredtLedgersBal1000" & "_" & Now.Millisecond
            End Try

            'activesheet delimiter
            Try
                Call GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            ' The QueryTable reads from the still-open recordset, so the connection must stay open
            ' until Refresh has copied the rows into the sheet.
            odw = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rsTmp, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' Resets the shared cDs to an empty DataSet before the refresh.
            GlobalVariable1.cDs = New DataSet()
            odw.Refresh()

            'Close the Connection
            cn.Close()
            cn = Nothing

            Try
                'Name the Header Column
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects from A1 rightward to the last contiguous header cell, so the "$"
                ' prefixes of the Tally field names are stripped from every column the query
                ' returned.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                                                        SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' The four headers are then overwritten with fixed names, in the same order as the
                ' SELECT list.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "PrimaryGroup"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Amount"

                'put color to worksheet
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                ' This first autofit sizes the columns to the raw data; the later one runs again
                ' after the header row is bolded.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Selecting row 2 before setting FreezePanes freezes only row 1, so the header
                ' stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Columns A to C hold text and are left-aligned. Column D holds the amount and
                    ' gets right alignment with the Comma number style.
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

                'Apply Autofilter
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' Calling AutoFilter with A1 selected applies a filter to the contiguous
                    ' region that starts at the header row.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try

                Try
                    Call GlobalVariable1.HormoniseColName()
                    Call GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try
                    ' If row 2 is blank in columns A to E, the query returned no rows. The whole
                    ' sheet is then cleared and a single message is left in A1.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' Alerts are switched back on here on success and in the Catch below on failure,
                ' so Excel is not left with its prompts suppressed.
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                Call GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' Any exception not handled above ends the progress bar and closes the connection if
            ' it is still held. Errors raised by Close itself are ignored so that the message is
            ' still shown.
            Call GlobalVariable1.EndProgressBar()
            If cn IsNot Nothing Then
                Try
                    cn.Close()
                Catch
                End Try
                cn = Nothing
            End If
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' This line is reached after normal completion and after the outer Catch. The earlier Exit
        ' Sub branches return before it.
        Call processThread.Close()
    End Sub
End Class
