' Pulls every Tally ledger whose $PartyGSTIN is not null over ODBC through ADO, loads the rows
' into a new worksheet with a QueryTable, and then formats that sheet. Control runs in a fixed
' order: open the connection, open the recordset, log the activity, add and name the sheet,
' refresh the QueryTable, close the connection, then fix the headers. The QueryTable reads from
' the live recordset, so Refresh must come before Connection.Close. Shared state lives in
' GlobalVariable1 fields and in Matching_ShtName, which other code can use to find the sheet.
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

#Region "First Level Functions"

#Region "GST Related Ledgers"

    ''' <summary>
    ''' Writes every ledger whose $PartyGSTIN is not null into a new formatted sheet. Any unhandled
    ''' error ends the progress bar and closes the connection and recordset.
    ''' </summary>
    Private Sub GST_Related_Ledgers()
        ' Both objects are declared outside the outer Try so its Catch can close whichever of them
        ' is still open.
        Dim Connection As Object = Nothing, Recordset As Object = Nothing
        Try
            Dim DataFields As String = Nothing
            Dim ViewFilt As String = Nothing
            Dim DsIndex As String = Nothing
            ' Tally fields carry a $ prefix and are aliased to readable column headers.
            DataFields = "$Name as [Ledger Name], $PartyGSTIN as [Party GSTIN]"
            DsIndex = "Ledger"
            GlobalVariable1.STartProgressBar()
            Dim QT As QueryTable
            Dim i As Integer
            Try
                ' The DSN must match the process bitness: a 4-byte pointer means a 32-bit process
                ' and the 32-bit driver, and 8 bytes means the 64-bit driver.
                If IntPtr.Size = 4 Then
                    Connection = CreateObject("ADODB.Connection")
                    Connection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    Connection = CreateObject("ADODB.Connection")
                    Connection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, _
                        MessageBoxIcon.Information)
                Exit Sub
            End Try

            i = 1
            Try
                Recordset = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, so the rows are fetched to the client before the QueryTable
                ' reads them; in the Open call, 1 is adOpenKeyset and 3 is adLockOptimistic.
                Recordset.CursorLocation = 3 '3 = adUseClient
                ViewFilt = "$PartyGSTIN Not NULL"
                ' The assembled text is "Select $Name as [Ledger Name], $PartyGSTIN as [Party
                ' GSTIN] from  Ledger where $PartyGSTIN Not NULL ".
                Recordset.Open("Select " & DataFields & " from  " & DsIndex & " where " & ViewFilt & " ", Connection, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The connection did open at this point, so it is closed before the early exit.
                Connection.Close()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, _
                        MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            GlobalVariable1.GFName = "GST Related Ledgers"
            Try
                ' On a rerun nothing is logged. Otherwise the company name and the active workbook
                ' name, sheet name and path are captured, each in its own Try so one failure does
                ' not stop the others, and then TCAAT_AddTo_Table(1) records the entry.
                If GlobalVariable1.TCAAT_Rerun_Status = "Yes" Then

                Else
                    Try
                        GlobalVariable1.GetCompanyName()
                    Catch ex As Exception
                    End Try
                    GlobalVariable1.ALgReActualFuncName = "GST Related Ledgers"
                    GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld
                    GlobalVariable1.ALgReSecFld = GlobalVariable1.gReSecFld
                    Try
                        GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception
                    End Try
                    GlobalVariable1.TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception
            End Try
            ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference depends
            ' on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "GST_Related_Ledgers"
                Matching_ShtName = "GST_Related_Ledgers"
            Catch ex As Exception
                ' Renaming fails if a sheet with that name already exists, so the current second
                ' is appended; at 10:15:37 the name becomes "GST_Related_Ledgers_37".
                ' Matching_ShtName always holds the name that was actually applied.
                Dim FallbackName As String = "GST_Related_Ledgers" & "_" & Now.Second
                Globals.ThisAddIn.Application.ActiveSheet.Name = FallbackName
                Matching_ShtName = FallbackName
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            ' The QueryTable is bound to the open recordset, with its output starting at A1 of the
            ' new sheet.
            QT = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Recordset, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New DataSet
            ' Refresh copies the recordset rows into the sheet, and only after that can the
            ' connection be closed.
            QT.Refresh()
            Connection.Close()
            Connection = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                ' Any "$" left in the header row is stripped, from A1 across to the last
                ' contiguous filled cell.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                 SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                 ReplaceFormat:=False)

                ' The headers are then set explicitly, so they stay correct whatever the driver
                ' returned.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Ledger Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Party GSTIN"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    Try
                        GlobalVariable1.HormoniseColName()
                        GlobalVariable1.HormoniseWorksheetName()
                    Catch ex As Exception
                    End Try
                    Try
                        ' Empty cells in row 2 across columns A to E mean the query returned no
                        ' data rows. In that case the whole sheet is cleared and a single "No
                        ' Records Found" message is left in A1.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing _
                            And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing _
                             And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing _
                              And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing _
                               And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                        End If
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception
                End Try
                ' Alerts are switched back on here on success, and in the Catch below if
                ' formatting fails.
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' On the normal path the progress bar ends here and screen updating is restored.
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
            ' For any unhandled error, the progress bar is ended, and the recordset and connection
            ' are closed only when they exist and their State is not 0 (adStateClosed). The
            ' Connection was set to Nothing after the refresh, so a late failure skips it.
            GlobalVariable1.EndProgressBar()
            Try
                If Recordset IsNot Nothing AndAlso Recordset.State <> 0 Then Recordset.Close()
                If Connection IsNot Nothing AndAlso Connection.State <> 0 Then Connection.Close()
            Catch
            End Try
        End Try
    End Sub

#End Region

#End Region

End Class
