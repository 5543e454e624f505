' Loads cost centre records from Tally into a new Excel worksheet and then tidies that sheet for
' reading. CostBreakup picks a field list from the radio buttons and opens an ADODB connection
' through an ODBC DSN matched to the process bitness. It opens a recordset with a SELECT on
' CostCentreBreakup and binds it to a QueryTable at A1 of a newly added sheet. After the refresh
' it closes the connection and reworks the sheet: it cleans and renames the headers, turns flag
' values into Yes/No, and sets alignment, a filter and frozen panes. It also sets the shared
' GFName, CurrentSheetName and cDs fields.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Management
Imports Microsoft.Office.Interop
Imports System.Dynamic
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Sub CostBreakup()
        ' These are late-bound COM objects declared outside the Try, so the outer Catch can still
        ' close the connection.
        Dim Tally_CN, Recordset
        Try
            Dim TallyFieldNames As String = Nothing
            Dim TallySourceName As String = Nothing
            Dim queryTable As Excel.QueryTable
            Dim i As Integer
            If Rb_Default.Checked = True Then
                ' The default field list has eleven fields, and their order must match the header
                ' cells written by position further down in this method.
                TallyFieldNames = "$Name,$Parent,$Category,$EmpDisplayName,$IdentityNumber,$AffectsStock,$ForPayroll,$ForJobCosting,$IsEmployeeGroup,$Alterid,$$Alias "
            ElseIf Rb_Display_Flds.Checked = True Then
                ' Builds a comma-separated list from TCAAT_DisplayFldList12, so items "$Name" and
                ' "$Parent" give "$Name,$Parent," and the TrimEnd then drops the trailing comma.
                For j = 0 To TCAAT_DisplayFldList12.Count - 1
                    TallyFieldNames = TallyFieldNames & TCAAT_DisplayFldList12.Item(j).ToString & ","
                Next
                TallyFieldNames = TallyFieldNames.TrimEnd(",")
            End If

            TallySourceName = "CostCentreBreakup"
            PRISAREX_PF.processThread.Show("Loading Cost Centre Breakup Results...Please Wait")

            'CN
            Tally_CN = Nothing
            Recordset = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the DSN is
                ' chosen to match because an ODBC driver must have the same bitness as its caller.
                If IntPtr.Size = 4 Then
                    Tally_CN = CreateObject("ADODB.Connection")
                    Tally_CN.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then
                    Tally_CN = CreateObject("ADODB.Connection")
                    Tally_CN.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any failure to open the connection is reported as Tally not being open, and
                ' ScreenUpdating is turned back on before leaving.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            'RS
            i = 1
            Try
                Recordset = CreateObject("ADODB.Recordset")
                ' In ADO, CursorLocation 3 is a client-side cursor and the Open arguments 1 and 3
                ' are a keyset cursor with optimistic locking.
                Recordset.CursorLocation = 3
                Recordset.Open("Select " & TallyFieldNames & " from  " & TallySourceName & " ", Tally_CN, 1, 3)

                ' Errors from HttpReplace are swallowed so they cannot abort the load, and the
                ' call runs again once the recordset is known to be open.
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                EndProgressBar()
                ' The connection is closed here because Exit Sub skips the close that follows the
                ' refresh.
                If Tally_CN IsNot Nothing Then Tally_CN.Close()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            GFName = "Cost Centre Breakup"
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            ' Excel rejects a duplicate sheet name, so a rerun falls back to a name with the
            ' current millisecond (0 to 999) appended.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_CostCentreBreakup"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_CostCentreBreakup_" & DateAndTime.Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' The QueryTable reads straight from the open recordset, so the connection is closed
            ' only after Refresh has pulled the rows, with the field names in row 1.
            queryTable = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Recordset, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' cDs is reset to an empty DataSet and this method does not fill it.
            cDs = New DataSet
            queryTable.Refresh()
            Tally_CN.Close()
            Tally_CN = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False


                ' Selects row 1 from A1 to the last contiguous filled cell on the right and
                ' removes every "$" from it, so "$Name" becomes "Name" and "$$Alias" becomes
                ' "Alias", because xlPart replaces every occurrence.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Only the default list has a known column order, so only then are headers
                ' overwritten by position; a custom list keeps its cleaned field names.
                If Rb_Default.Checked = True Then
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Cost Category"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Employee Name"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Identity Number"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Affects Stock"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Impacts Payroll"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Impacts JobCosting"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Is Employee Group"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Altered By"
                    Globals.ThisAddIn.Application.Cells(1, 11).value = "Alias"
                End If

                If Rb_Default.Checked = True Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("F2:I2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select

                ' xlWhole matches only cells that equal the text exactly, so "1" and "-1" become
                ' Yes and "0" becomes No, while a value such as "10" is left alone.
                Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                End If
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' ColorIndex 4 in the default palette colours the sheet tab green.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
                ' header row stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' Column J holds Alterid in the default layout and is right-aligned like a
                    ' number.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Try
                        Globals.ThisAddIn.Application.range("A1").Select()
                        ' AutoFilter on A1 applies to the contiguous region around it, which puts
                        ' filter buttons on the header row.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception
                    End Try
                    Try
                        HormoniseColName()
                        HormoniseWorksheetName()
                    Catch ex As Exception
                    End Try
                    Try
                        ' If row 2 is empty, the query returned no rows. The whole sheet is then
                        ' cleared and replaced by a single message.
                        If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Rows(2)) = 0 Then
                            ' A1:XFD1048576 covers the whole worksheet grid, so nothing, not even
                            ' the header, remains beside the message.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents()
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                        End If
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

        Catch ex As Exception
            ' The outer Catch handles errors outside the inner handlers, and the connection is
            ' closed only if it has not yet been released after the refresh.
            EndProgressBar()
            If Tally_CN IsNot Nothing Then Tally_CN.Close()
            MessageBox.Show("Unable to load Cost Centre Breakup. " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub


End Class
