' Pulls every ledger whose primary group is Fixed Assets from an ODBC data source through
' late-bound ADO objects and lays them out as a formatted list on a new worksheet. The connection
' opens first, then a client-side recordset, which a QueryTable copies into the new sheet. Both
' are closed before the sheet is formatted, trimmed to the columns the form's checkboxes ask for,
' and replaced by a notice when no rows came back. Each failure point ends the progress bar and
' returns early.
Imports System.Security.Permissions
Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Management
Imports System.Data.SqlClient
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub FixedAssets_SoldDuringYear4Query()
        Dim Cn As Object = Nothing
        Dim Rs As Object = Nothing
        Try
            Dim MyList As Excel.QueryTable
            Try
                ' Picks the DSN that matches the process bitness, since a 32-bit process can only
                ' load 32-bit ODBC drivers and a 64-bit process only 64-bit ones.
                If IntPtr.Size = 4 Then
                    Cn = CreateObject("ADODB.Connection") ' For 32 Bit
                    Cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    Cn = CreateObject("ADODB.Connection") ' For 64 Bit
                    Cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            Try
                Rs = CreateObject("ADODB.Recordset")
                ' Cursor location 3 is the ADO client-side cursor, so all rows are fetched into
                ' the recordset before the QueryTable reads it.
                Rs.CursorLocation = 3
                ' The keyset cursor (1) and optimistic locking (3) are standard ADO constants. A
                ' failure here closes the already-open connection before reporting.
                Rs.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Fixed Assets'", Cn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                If Cn IsNot Nothing AndAlso Cn.State <> 0 Then Cn.Close()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_FixedAssetsSoldDuringYr"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Renaming throws if a sheet with that name already exists, so the name
                ' FreeSheetName builds from the prefix is used instead. Either way
                ' CurrentSheetName records the name actually applied.
                Globals.ThisAddIn.Application.ActiveSheet.Name = FreeSheetName("LL_FixedAssetsSoldDuringYr_")
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' The QueryTable is bound to the recordset and anchored at A1 of the active sheet.
            ' Refresh then writes the field names as row 1 and the ledger rows below them.
            MyList = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            MyList.Refresh()
            ' The rows are now in cells, so the recordset and connection are released before the
            ' slow formatting steps.
            Rs.Close()
            Rs = Nothing
            Cn.Close()
            Cn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects from A1 right to the last contiguous header cell, so the replace below
                ' only touches the header row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Fixed header texts are written so the later column deletions and checks rely on
                ' a known order: A Name, B Parent, C Primary Group, D Closing Balance.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' With row 2 selected, freezing panes keeps the header row visible while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    ' Column D still holds Closing Balance at this point. The style moves with the
                    ' data if B or C are deleted afterwards.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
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
                    ' C is deleted before B on purpose. If both boxes are unchecked, removing C
                    ' first leaves B as Parent, which is then removed, and Closing Balance ends in
                    ' column B. Deleting B first would shift Primary Group into B, and "C:C" would
                    ' then delete Closing Balance.
                    If Not Chk_PrimaryGroup.Checked Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    End If
                    If Not Chk_Parent.Checked Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try
                Try
                    ' Row 2 is checked across five columns, wide enough for any combination of
                    ' kept columns. If all are empty, the query returned only the header, so the
                    ' whole sheet is cleared and replaced with a notice.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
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
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
        Catch ex As Exception
            ' State 0 is the closed state in ADO, so only objects still open are closed before the
            ' error message is shown.
            If Rs IsNot Nothing AndAlso Rs.State <> 0 Then Rs.Close()
            If Cn IsNot Nothing AndAlso Cn.State <> 0 Then Cn.Close()
            EndProgressBar()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
    End Sub

End Class
