' Pulls customer ledgers from Tally over ODBC and writes them to a new Excel worksheet. An ADODB
' connection is opened first. A recordset then queries ledgers under the Sundry Debtors primary
' group with a non-zero closing balance, and an Excel QueryTable copies those rows onto the new
' sheet. The recordset and connection are closed straight after the refresh, so every later step
' works only on the sheet's cells: headers, alignment, number style, frozen header row and filter.
' If no data row arrives, the sheet is cleared and shows a single message instead.
Imports WINCER_PF
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

#Region "Ledger Scrutiny-3"
    'CARO945
    Private Sub AdvanceFromCustomers_New()
        Try
            ' The progress window opened here is closed by the Close call at the end of the
            ' method.
            processThread.Show("Loading Advance from Customers Results...Please Wait")
            Dim objtq As Excel.QueryTable
            Dim objCon = Nothing
            Dim objRs = Nothing
            Dim msg As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the data source
                ' name chosen matches the bitness of the running process.
                If IntPtr.Size = 4 Then
                    objCon = CreateObject("ADODB.Connection")
                    objCon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    objCon = CreateObject("ADODB.Connection")
                    objCon.Open("DSN=TallyODBC64_9000;")
                End If
            Catch Exp As Exception
                ' Any failure while opening the connection ends the progress bar, tells the user
                ' and restores screen updating. The method then leaves before any worksheet is
                ' added.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information) : Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            msg = 1
            Try
                objRs = CreateObject("ADODB.Recordset")
                ' 3 is the ADO client-side cursor location. The Open arguments 1 and 3 are a
                ' keyset cursor and optimistic locking.
                objRs.CursorLocation = 3
                ' Tally fields carry a "$" prefix, and the bracketed aliases name the result
                ' columns. Only ledgers whose primary group is Sundry Debtors and whose closing
                ' balance is not zero are returned.
                objRs.Open("Select $Name As [Name],$Parent As [Parent],$_PrimaryGroup As [PrimaryGroup],$_ClosingBalance As [Amount] From ListofAllLedgers Where $_PrimaryGroup = 'Sundry Debtors' And $_ClosingBalance <> 0", objCon, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' The connection is already open at this point, so it is closed before leaving.
                If objCon IsNot Nothing Then objCon.Close()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information) : Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming throws if a sheet with this name already exists. The fallback appends
                ' the current millisecond, from 0 to 999, giving a name such as
                ' "Advance4Customers_417".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Advance4Customers"
            Catch
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Advance4Customers_" & Now.Millisecond
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            ' The QueryTable reads straight from the open recordset and starts writing at A1 of
            ' the newly added sheet, which is reached through the active sheet's index.
            objtq = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New DataSet
            Try
                ' The Finally block closes the recordset and connection whether or not the refresh
                ' throws. A refresh error then travels on to the outer Catch.
                objtq.Refresh()
            Finally
                objRs.Close()
                objCon.Close()
            End Try
            objCon = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' This selects the header cells from A1 rightward to the last filled cell and
                ' removes any "$" left in them. The next four lines then set the first four
                ' headers explicitly.
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "PrimaryGroup"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Amount"
                ' 33 is an index into the workbook colour palette.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                '----------------freez panels

                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Row 2 is selected first so that freezing panes locks row 1 above it as a fixed
                ' header.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Columns A to C hold text and are left aligned. Column D holds amounts and
                    ' gets right alignment plus the Comma number style.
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
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try
                    ' If A2 through E2 are all empty, the refresh wrote no data rows below the
                    ' header.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' A1:XFD1048576 covers the whole grid of a modern Excel worksheet, so the
                        ' header row is removed as well.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception
                End Try


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ex As Exception
                ' A formatting error here ends the progress bar and turns alerts back on without
                ' showing a message. The method then goes on to close the progress window.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

        Catch ex As Exception
            ' Errors after the connection and query steps end here, so the progress bar is always
            ' closed and the error is shown.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        ' This line runs on normal completion and also after the outer Catch has shown an error.
        processThread.Close()
    End Sub
#End Region
End Class
