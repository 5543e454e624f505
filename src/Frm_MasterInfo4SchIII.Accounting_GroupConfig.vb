' Pulls the accounting group configuration from an ODBC data source through late-bound ADO and
' writes it into a new worksheet of the active Excel workbook. Accounting_GroupConfig opens the
' connection, runs one SELECT on the Groups table, and optionally logs the run in form-level
' fields. It then loads the recordset through an Excel QueryTable and rewrites the raw flag values
' and headers for reading. Each failure before the load ends the progress display, restores screen
' updating, shows a message and exits. Helper routines such as HttpReplace, Delimiters and
' Sorting_Data run inside their own empty catches, so their failures never stop the export.
Imports System.Data.OleDb
Imports System.Threading.Thread
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.Text.RegularExpressions

Partial Public Class Frm_MasterInfo4SchIII
    Inherits System.Windows.Forms.Form

#Region "Accounting Group - Group Config"
    Sub Accounting_GroupConfig()
        Try
            '-Variable to help in releasing the COM objects
            Dim oCnn, oRs As Object
            Dim oQt As Microsoft.Office.Interop.Excel.QueryTable

            Dim SSQL As String = Nothing
            Dim STable As String = Nothing

            ' The fourteen $-prefixed fields come back in this order, and the headers written at
            ' cell row 1 later rely on that same column order.
            SSQL = "$Name,$Parent,$_PrimaryGroup,$IsBillWiseOn,$IsCostCentresOn,$IsSubLedger,$IsRevenue,$AffectsGrossProfit,$IsDeemedPositive,$TrackNegativeBalances,$_IsReserved,$_HasBillwise,$_HasCostCentres,$$Alias"
            STable = "Groups"

            ' The progress display shown here is closed by EndProgressBar on each early exit
            ' below.
            WINCER_PF.processThread.Show("Loading Group Config Results...Please Wait")

            Try
                ' The process pointer size picks the DSN that matches its bitness: 4 bytes selects
                ' the 32-bit data source and 8 bytes selects the 64-bit one.
                If IntPtr.Size = 4 Then
                    ' 32-bit operating system
                    oCnn = CreateObject("ADODB.Connection")
                    oCnn.open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    ' 64-bit operating system
                    oCnn = CreateObject("ADODB.Connection")
                    oCnn.open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed open is treated as the source application not running, so the user gets
                ' a message instead of an exception.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim ConnectionEstablished As Integer = 1

            Try
                oRs = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is the ADO client-side cursor, and Open's 1 and 3 are keyset
                ' cursor and optimistic locking, so Excel can read the recordset after the query.
                oRs.CursorLocation = 3
                oRs.Open("Select " & SSQL & " from  " & STable & " ", oCnn, 1, 3)
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' The connection is already open at this point, so it is closed before leaving.
                If oCnn IsNot Nothing Then oCnn.Close()
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            GFName = "Group Config"
            Try
                ' When a rerun is flagged as "Yes", the activity log is skipped. Otherwise the
                ' workbook and sheet names are captured into fields before TCAAT_AddTo_Table(1).
                ' Each capture sits in its own Try, so a missing workbook leaves that field's
                ' previous value in place.
                If TCAAT_Rerun_Status = "Yes" Then

                Else

                    'Begin: Log Table Code
                    Try

                        GetCompanyName()

                    Catch ex As Exception

                    End Try

                    ALgReActualFuncName = "Group Config"
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld

                    Try
                        ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception
                    End Try

                    Try
                        ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception
                    End Try

                    Try
                        ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception
                    End Try

                    TCAAT_AddTo_Table(1)
                    'End: Log Table Code

                End If
            Catch ex As Exception

            End Try

            '-Add a new sheet at the specified position
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            ' If "All_GroupConfig" already exists the rename throws, and the sheet gets a
            ' millisecond suffix instead, for example "All_GroupConfig_437".
            Try
                '-Rename the sheet
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_GroupConfig"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

            Catch
                '-Rename the sheet
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_GroupConfig" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

            End Try

            Try
                Delimiters()

            Catch ex As Exception

            End Try

            Try
                ' The QueryTable takes the open recordset as its connection and places the field
                ' names in row 1 and the data from A2. The Finally block closes the recordset and
                ' connection even when Refresh throws, and that exception then reaches the outer
                ' catch, which ends the progress bar.
                oQt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet()
                oQt.Refresh()
            Finally
                oRs.Close()
                oCnn.Close()
                oCnn = Nothing
            End Try

            Try


                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Selecting from A1 to the last contiguous cell on the right limits the "$"
                ' removal to the header row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                '-Replace
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                Dim ScFinalAddress As String
                ScFinalAddress = Globals.ThisAddIn.Application.ActiveSheet.usedrange.address
                ' For a used range such as "$A$1:$N$40", the address becomes "$A$2:$N$40", so the
                ' flag replacements below skip the header row.
                ScFinalAddress = ScFinalAddress.Replace("$A$1", "$A$2")

                Globals.ThisAddIn.Application.ActiveSheet.Range(ScFinalAddress).Select()

                '-Replace
                Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' These labels replace the field names in the same column order as SSQL, with
                ' column 14 holding Alias.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Is Bill-Wise On"
                Globals.ThisAddIn.Application.Cells(1, 5).value = "Is Cost Centres On"
                Globals.ThisAddIn.Application.Cells(1, 6).value = "Is Sub-Ledger"
                Globals.ThisAddIn.Application.Cells(1, 7).value = "Is Revenue"
                Globals.ThisAddIn.Application.Cells(1, 8).value = "Affects Gross Profit"
                Globals.ThisAddIn.Application.Cells(1, 9).value = "Is Deemed Positive"
                Globals.ThisAddIn.Application.Cells(1, 10).value = "Track Negative Balances"
                Globals.ThisAddIn.Application.Cells(1, 11).value = "Is Reserved"
                Globals.ThisAddIn.Application.Cells(1, 12).value = "Has Bill-wise"
                Globals.ThisAddIn.Application.Cells(1, 13).value = "Has Cost Centres"
                Globals.ThisAddIn.Application.Cells(1, 14).value = "Alias"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes row 1 only, so the headers
                ' stay visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                ' The header row is centred here, which overrides the left alignment applied to
                ' the whole used range above.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter  '''' For Center Alignment
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter  '''' For Center Alignment
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter on A1 adds filter buttons across the contiguous header row; a
                    ' failure here is ignored.
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception

                End Try

                'Added Code - 02 Oct 2015
                Try
                    HormoniseColName()
                Catch ex As Exception
                End Try

                'Jan 16, 2020
                Try
                    ' If the first five cells of row 2 are all empty, the query returned no rows.
                    ' The whole sheet is then cleared and only "No Records Found" is left in A1.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try

                'Sorting Of Data using Macro
                Try
                    ' Sorting runs after the empty check, so a cleared sheet holding only the
                    ' message is passed to Sorting_Data as it is.
                    Sorting_Data()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' A formatting failure ends the progress display and turns alerts back on, leaving
                ' whatever was already written on the sheet.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try

        Catch ex As Exception
            ' Errors not caught by the inner blocks, including a failed QueryTable refresh, end up
            ' here and only close the progress display.
            EndProgressBar()

        End Try
    End Sub
#End Region

End Class
