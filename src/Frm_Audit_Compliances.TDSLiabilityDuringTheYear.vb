' Builds a worksheet report of Tally ledgers whose name contains "TDS" and whose closing balance
' is non-zero. It opens an ADODB connection through the ODBC data source that matches the process
' bitness and runs the query into a recordset. It then adds a worksheet, binds a QueryTable to the
' recordset and refreshes it, and closes the connection. After that it formats the header row, the
' balance column and the filter, and drops optional columns the user left unchecked. The name of
' the new sheet is stored in the shared CurrentSheetName field, and errors from the helper
' routines are swallowed so that the report continues.
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

#Region "*************** Risk Register ***************"
    Private Sub TDSLiabilityDuringTheYear()
        ' Declared outside the inner Try so that the outermost Catch can still close the
        ' connection. An ADO State of 0 means closed.
        Dim caatcon As Object = Nothing
        Try
            Dim QT As Microsoft.Office.Interop.Excel.QueryTable
            Dim cmd As Object = Nothing
            Dim TBJFailed As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the DSN must
                ' match the bitness of the driver that the process can load.
                If IntPtr.Size = 4 Then
                    caatcon = CreateObject("ADODB.Connection")
                    caatcon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    caatcon = CreateObject("ADODB.Connection")
                    caatcon.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection leaves the workbook untouched, because no sheet has been
                ' added yet.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            TBJFailed = 1
            Try
                cmd = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is the ADO client-side cursor, and the Open arguments 1 and 3
                ' are a keyset cursor and optimistic locking.
                cmd.CursorLocation = 3
                cmd.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $Name Contains 'TDS' And $_ClosingBalance <> 0", caatcon, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The connection opened but the query failed, so the connection is released before
                ' leaving.
                caatcon.Close()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' Sheets.Add makes the new sheet the active one, and every later ActiveSheet reference
            ' depends on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' Renaming throws if a sheet with this name already exists. The fallback appends
                ' the current millisecond (0 to 999), giving a name such as
                ' LL_TDSAccountDuringYear_427.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_TDSAccountDuringYear"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_TDSAccountDuringYear" & "_" & Now().Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try


            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' The QueryTable is created on the active sheet and anchored at A1, so the field names
            ' land in row 1 and the data starts at row 2.
            QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=cmd, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet
            ' Refresh copies the recordset into the sheet, and only after that is the connection
            ' closed.
            QT.Refresh()
            caatcon.Close()
            caatcon = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' The header range runs from A1 to the last contiguous filled cell on the right,
                ' and any "$" left in the field names is stripped there. The four headers are then
                ' rewritten explicitly anyway.
                Dim headerRange As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                headerRange.Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = (XlHAlign.xlHAlignLeft)
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                ' Selecting row 2 before setting FreezePanes keeps row 1 fixed while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment =
                Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment =
                     XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' Column D still holds Closing Balance at this point, so the Comma style has
                    ' to be applied before any column is deleted.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select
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
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Primary Group (C) is deleted before Parent (B). Deleting B first would shift
                    ' Primary Group into B, and "C:C" would then remove Closing Balance.
                    If Chk_PrimaryGroup.Checked <> True Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    End If
                    If Chk_Parent.Checked <> True Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try

                Try
                    ' Empty cells in row 2 across the first five columns mean the query returned
                    ' no ledgers, so the whole sheet is cleared and replaced by a single message.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' A formatting failure stops the progress bar and restores alerts without telling
                ' the user, and the data already written stays on the sheet.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' Any other failure, for example while adding or refreshing the QueryTable, is
            ' reported with its message, and the connection is closed only if it is still open.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            If caatcon IsNot Nothing AndAlso caatcon.State <> 0 Then caatcon.Close()
        End Try
    End Sub
#End Region
End Class
