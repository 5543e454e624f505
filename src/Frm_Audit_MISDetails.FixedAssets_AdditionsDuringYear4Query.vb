' Reads the ledgers whose primary group is Fixed Assets from Tally through an ODBC data source and
' lays them out as a formatted list on a new Excel worksheet. The steps run in a fixed order: open
' an ADO connection, open a recordset with the query, add and name a sheet, and bind a QueryTable
' to the recordset. Refreshing that QueryTable writes the rows to the sheet, and then the
' connection is closed. The header row, number formats, filter and optional columns are then
' adjusted on the active sheet. The sheet name ends up in the shared CurrentSheetName, and
' GlobalVariable1.cDs is reset to an empty DataSet.
Imports System.Data
Imports System.Drawing
Imports System.Management
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports System.Data.SqlClient
Imports System.Drawing.Design
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Win32.TaskScheduler

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

#Region "FixedAssets_AdditionsDuringYear4"
    ''' <summary>
    ''' Nested Try blocks split the errors by stage. A connection or query failure shows the "Tally
    ''' is not opened" message. A formatting failure exits with no message. Anything else is shown
    ''' through the outer handler.
    ''' </summary>
    Private Sub FixedAssets_AdditionsDuringYear4Query()
        Dim objADO As Object = Nothing
        Try

            Dim RS As Object = Nothing
            Dim intcntr As Integer
            Dim oQuery_Table As Excel.QueryTable
            Try

                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each bitness
                ' opens its own DSN. ODBC drivers are registered per bitness.
                If IntPtr.Size = 4 Then

                    objADO = CreateObject("ADODB.Connection")
                    objADO.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then
                    objADO = CreateObject("ADODB.Connection")
                    objADO.Open("DSN=TallyODBC64_9000;")

                End If
            Catch ex As Exception
                ' If the connection fails, the progress bar is ended and screen updating is
                ' restored before leaving, so no sheet is ever created.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            intcntr = 1

            Try
                RS = CreateObject("ADODB.Recordset")
                ' The value 3 is ADO's client-side cursor location. The 1 and 3 passed to Open are
                ' the keyset cursor and optimistic lock constants.
                RS.CursorLocation = 3

                ' The filter keeps only ledgers whose primary group equals 'Fixed Assets' exactly.
                ' The four columns come out in the order Name, Parent, Primary Group, Closing
                ' Balance, and the steps further down depend on that order.
                RS.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Fixed Assets'", objADO, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                ' The connection is closed here because Exit Sub skips the outer handler.
                If objADO IsNot Nothing Then objADO.Close()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' Sheets.Add makes the new sheet the active one, so every later ActiveSheet reference
            ' points to it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' The rename throws if the name is already taken in the workbook. The fallback
                ' then takes a name from FreeSheetName using the suffixed prefix.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_FixedAssetsAddtDuringYr"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = FreeSheetName("LL_FixedAssetsAddtDuringYr_")
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' The QueryTable is fed from the ADO recordset and writes from A1 down. Refresh has to
            ' run before objADO is closed, because the recordset reads through that connection.
            oQuery_Table = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New DataSet
            oQuery_Table.Refresh()

            objADO.Close()
            objADO = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells.Item(1, 1).select()

                ' The range runs from A1 right to the last filled cell in row 1, so only the
                ' header cells lose any "$" characters.
                Dim end_col As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                end_col.Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' The headers are rewritten by position, which assumes the four query columns
                ' arrived in order A to D.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Row 2 is selected so that FreezePanes keeps row 1 fixed above the scrolling
                ' data.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Column D holds Closing Balance, which gets the Comma number style and right
                    ' alignment.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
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
                    ' Column C is deleted before column B because deleting B first would shift
                    ' Primary Group into B. For example, with both boxes unchecked, C goes first
                    ' and then B, which leaves Name in A and Closing Balance in B.
                    If Chk_PrimaryGroup.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    End If
                    If Chk_Parent.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try
                Try
                    ' If cells A2 to E2 are all empty, the query returned no rows. In that case
                    ' the whole sheet is cleared and A1 reads "No Records Found".
                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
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
                ' A formatting failure ends the progress bar and turns alerts back on, but the
                ' partly built sheet stays and no message is shown.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
        Catch ex As Exception
            ' The outer handler closes the connection only if it is still open, and shows the
            ' exception text.
            If objADO IsNot Nothing Then objADO.Close()
            EndProgressBar()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub
#End Region


End Class
