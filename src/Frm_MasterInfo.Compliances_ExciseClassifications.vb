' Imports excise duty classification master records from an ODBC source into a new Excel
' worksheet. It opens an ADODB connection through a DSN chosen by process bitness and runs a fixed
' SELECT. The resulting recordset is bound to an Excel QueryTable at A1. The sheet then gets fixed
' headers, layout and a filter, and its contents are replaced with "No Records Found" when row 2
' is blank. The form-level fields GFName, CurrentSheetName and cDs are set along the way, and each
' failure path shown ends the progress bar before leaving.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Microsoft.VisualBasic
Imports T_CAAT.GlobalVariable1
Imports System.Data
Imports System
Imports DGVPrinterHelper
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The outer Try catches any error not handled inside, ends the progress bar and returns
    ''' without a message.
    ''' </summary>
    Public Sub Compliances_ExciseClassifications()
        Try
            Dim strTemplate As String = Nothing
            Dim sTName As String = Nothing
            ' Columns are fetched in this order, and the fixed header labels written at the header
            ' step depend on it. Adding or reordering a column means changing both places.
            strTemplate = "$Name,$BasicTypeOfDuty as [Basic Type of Duty],$PreviousName as [Previous Name],$DisplayName as [Display Name],$MethodOfCalculation as [Method Of Calculation],$DutyCode as [Duty Code],$DutyCalculationMethod as [Duty Calculation Method],$DutyType as [Duty Type]"
            sTName = "ExciseDutyClassification"
            STartProgressBar()
            Dim qt As Excel.QueryTable
            Dim objConnection As Object = Nothing
            Dim rs As Object = Nothing
            Dim i As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each uses its
                ' own DSN because an ODBC driver must match the process bitness. With any other
                ' size no connection is opened, and the recordset Open below fails.
                If IntPtr.Size = 4 Then
                    objConnection = CreateObject("ADODB.Connection")
                    objConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    objConnection = CreateObject("ADODB.Connection")
                    objConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' ScreenUpdating is turned back on here so Excel is not left frozen after the
                ' early exit.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            i = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, and in Open, 1 and 3 are adOpenKeyset and adLockOptimistic, so
                ' the whole result is held on the client for the QueryTable.
                rs.CursorLocation = 3
                rs.Open("Select " & strTemplate & " from  " & sTName & " ", objConnection, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' The connection opened successfully, so it is closed before leaving.
                objConnection.Close()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' These form-level fields keep the source name and final sheet name after this call
            ' returns.
            GFName = "ExciseDutyClassification"
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming throws if a sheet with this name already exists. The fallback then
                ' appends the current millisecond, for example "Mst_ExciseDutyClassification_437".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_ExciseDutyClassification"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_ExciseDutyClassification_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' The active sheet's index locates the sheet just added, because Sheets.Add makes it
            ' active.
            Dim qt1 = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables
            ' The QueryTable reads the open recordset, and its rows land from A1 only when Refresh
            ' runs.
            qt = qt1.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet

            Try
                qt.Refresh()
            Finally
                ' The recordset and connection are closed once Refresh has finished, whether or not it succeeded.
                rs.Close()
                objConnection.Close()
            End Try
            objConnection = Nothing
            Try
                ' Alerts stay off during the replace and clear steps and are turned back on at the
                ' end of either branch.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' The selection runs from A1 to the last contiguous filled header cell, so only
                ' the header row is searched.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                ' Any "$" left from the column template in header text is removed before the
                ' labels are fixed.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' The header labels are overwritten in SELECT order, so they read the same however
                ' the driver names the fields.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Basic Type of Duty"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Previous Name"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Display Name"
                Globals.ThisAddIn.Application.Cells(1, 5).value = "Method Of Calculation"
                Globals.ThisAddIn.Application.Cells(1, 6).value = "Duty Code"
                Globals.ThisAddIn.Application.Cells(1, 7).value = "Duty Calculation Method"
                Globals.ThisAddIn.Application.Cells(1, 8).value = "Duty Type"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Row 2 must be selected before FreezePanes so that row 1 stays fixed above the
                ' data.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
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
                    ' A result is treated as empty when the first five cells of row 2 are all
                    ' blank. In that case the whole grid, A1:XFD1048576, is cleared and a single
                    ' message is left in A1.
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
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' This ends the progress bar on the normal path, and also after the formatting catch
            ' above.
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        End Try
    End Sub

End Class
