' Imports Tally's income tax classification list into a new Excel worksheet after the user
' confirms a prompt. The click handler opens an ADODB connection through an ODBC data source
' chosen by process bitness, runs a select over the list, and binds the recordset to a QueryTable
' on a newly added sheet. Unless a rerun is in progress, it first stores the activity context in
' shared fields and calls TCAAT_AddTo_Table. After the refresh it closes the connection, rewrites
' the headers, turns the exemption flags into Yes/No, and formats and filters the sheet.
Imports System.Data.OleDb
Imports System.Management
Imports WINCER_Tab.CustomTabControl
Imports WINCER_Tab.WINCER
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    Private Sub Compliances_ITClassification_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Compliances_ITClassification.Click

        Try

            ' Declining the prompt skips the import but still turns screen updating and alerts
            ' back on.
            If MessageBox.Show("Do you want to import ""Income Tax Classifications"" from Tally? ", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then

                Application.ScreenUpdating = False
                Application.DisplayAlerts = False

                Dim Conn As Object = Nothing
                Try
                    ' Tally field names carry a leading $. The seven headers set further down are
                    ' written by position, so this column order must match them.
                    Dim ColumnNames = "$Name,$Category,$TaxType as [Tax Type],$Section,$ExemptionSection as [Exemption Section],$DeductionSection as [Deduction Section],$IsITExempted as [IS IT Exempted]"
                    Dim ListName = "IncomeTaxClassificationList"
                    STartProgressBar()
                    Dim wksht As Excel.QueryTable
                    Dim rs As Object = Nothing
                    Dim count As Integer

                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the DSN
                        ' must match that bitness. With any other size Conn stays Nothing, so the
                        ' recordset open fails and is reported as Tally not being open.
                        If IntPtr.Size = 4 Then
                            Conn = CreateObject("ADODB.Connection")
                            Conn.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            Conn = CreateObject("ADODB.Connection")
                            Conn.Open("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As System.Exception
                        ' Any connection failure is reported as Tally not running, and the method
                        ' returns after restoring Excel's state.
                        HttpReplace()
                        EndProgressBar()
                        Application.ScreenUpdating = True
                        Application.DisplayAlerts = True
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End Try

                    count = 1
                    Try
                        rs = CreateObject("ADODB.Recordset")
                        ' CursorLocation 3 is a client-side cursor, and Open with 1 and 3 requests
                        ' a keyset cursor with optimistic locking.
                        rs.CursorLocation = 3
                        rs.Open("Select " & ColumnNames & " from  " & ListName & " ", Conn, 1, 3)
                        Try
                            ' An exception from HttpReplace is swallowed here so the import
                            ' continues.
                            HttpReplace()
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception
                        HttpReplace()
                        EndProgressBar()
                        Application.ScreenUpdating = True
                        Application.DisplayAlerts = True
                        If Conn IsNot Nothing Then Conn.Close()
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End Try

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                    GFName = "IT Classification"
                    Try

                        ' On a rerun no activity is logged. Otherwise the company, function name,
                        ' field names and active workbook, sheet and path are read before the new
                        ' sheet is added, so they describe the user's workbook. Each read is
                        ' guarded, so a failed read leaves the field's earlier value.
                        If TCAAT_Rerun_Status = "Yes" Then

                        Else
                            Try
                                GetCompanyName()
                            Catch ex As Exception

                            End Try
                            ALgReActualFuncName = "IT Classification"
                            ALgReFirstFld = gReFirstFld
                            ALgReSecFld = gReSecFld
                            Try
                                ActivityLogWrkBkName = Application.ActiveWorkbook.Name
                            Catch ex As Exception

                            End Try
                            Try
                                ActivityLogWrkShtName = Application.ActiveSheet.Name
                            Catch Exception As System.Exception

                            End Try
                            Try
                                ActivityLogFilePath = Application.ActiveWorkbook.FullName
                            Catch Exception As System.Exception

                            End Try
                            TCAAT_AddTo_Table(1)
                        End If
                    Catch Exception As System.Exception

                    End Try
                    Application.ActiveWorkbook.Sheets.Add()
                    Try
                        ' Sheet names must be unique, so a clash raises an error and a millisecond
                        ' suffix is tried instead. For example, "IncomeTaxClassificationList_437"
                        ' is 27 characters plus an underscore and three digits, which stays within
                        ' Excel's 31-character limit.
                        Application.ActiveSheet.Name = "IncomeTaxClassificationList"
                    Catch ex As Exception
                        Application.ActiveSheet.Name = "IncomeTaxClassificationList" & "_" & DateAndTime.Now.Millisecond
                    End Try
                    Try
                        Delimiters()
                    Catch
                    End Try

                    ' The QueryTable reads from the open recordset at A1, and Refresh pulls the
                    ' rows. The connection is closed only after Refresh. Conn is then set to
                    ' Nothing so the outer handler cannot close it a second time.
                    wksht = Application.Worksheets(Application.ActiveSheet.index).QueryTables.Add(rs, Application.Worksheets(Application.ActiveSheet.index).Range("A1"))
                    cDs = New DataSet
                    wksht.Refresh()
                    Conn.Close()
                    Conn = Nothing
                    Try

                        Application.DisplayAlerts = False
                        Application.Cells(1, 1).select()

                        ' Selects the header row from A1 to the last contiguous filled cell and
                        ' strips any remaining $ from the field names.
                        Application.ActiveSheet.Range(Application.Selection, Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                        Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                        Application.Cells(1, 1).value = "Name"
                        Application.Cells(1, 2).value = "Category"
                        Application.Cells(1, 3).value = "Tax Type"
                        Application.Cells(1, 4).value = "Section"
                        Application.Cells(1, 5).value = "Exemption Section"
                        Application.Cells(1, 6).value = "Deduction Section"
                        Application.Cells(1, 7).value = "Is IT Exempted"

                        ' Column G holds the exemption flag, and the selection runs from row 2
                        ' down to the last contiguous value. Because the replacement matches part
                        ' of a cell, "-1" is replaced before "1"; otherwise a -1 flag would become
                        ' "-Yes".
                        Application.Cells(2, 7).select()

                        Application.ActiveSheet.Range(Application.Selection, Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                        Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                        ' The tab colour, column widths and alignment are applied to the whole
                        ' used range, and the header row is restyled below.
                        Application.ActiveSheet.Tab.ColorIndex = 33
                        Application.ActiveSheet.columns.autofit
                        Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                        Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        ' Freezing panes with row 2 selected keeps the header row visible while
                        ' scrolling.
                        Application.ActiveSheet.Rows(2).Select()
                        Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Application.ActiveSheet.cells(1, 1).select()

                        ' The header row is centred and bolded, then the columns are autofitted
                        ' again because bold text can be wider.
                        Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Application.ActiveSheet.columns.autofit

                        Try
                            ' An AutoFilter is added on the block around A1, and a failure here is
                            ' ignored.
                            Application.Range("A1").Select
                            Application.Selection.AutoFilter
                        Catch ex As Exception
                        End Try

                        ' HormoniseColName and HormoniseWorksheetName run on the new sheet, and
                        ' their failures are ignored.
                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try

                        Application.ActiveSheet.cells(1, 1).select()

                        Application.DisplayAlerts = True

                    Catch ex As Exception
                        ' A formatting failure leaves the imported data in place. It only ends the
                        ' progress bar and restores alerts, and EndProgressBar is then called
                        ' again below.
                        EndProgressBar()
                        Application.DisplayAlerts = True
                    End Try
                    EndProgressBar()

                Catch ex As Exception
                    ' Any other failure closes a still-open connection and shows the exception
                    ' message.
                    EndProgressBar()
                    If Conn IsNot Nothing Then Conn.Close()
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try


                ' Restores Excel's display state after both success and handled failure.
                Application.ScreenUpdating = True
                Application.DisplayAlerts = True

            Else
                Application.DisplayAlerts = True
                Application.ScreenUpdating = True
            End If

        Catch ex As Exception

        End Try


    End Sub

End Class
