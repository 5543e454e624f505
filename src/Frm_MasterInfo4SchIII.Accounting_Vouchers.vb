' Pulls the voucher-type master list from the Tally ODBC source through ADO and writes it to a new
' sheet in the active Excel workbook as a formatted report. Accounting_Vouchers opens a connection
' whose DSN matches the process bitness, opens a recordset, records activity-log details unless
' this is a rerun, then adds a sheet and binds the recordset to a QueryTable whose refresh fills
' it. After the connection is closed, the sheet is reshaped: fixed header text, Yes/No flags,
' alignment, frozen header, filter, an empty-result check and sorting. If the connection or query
' fails, the user sees a message and the routine exits; a failure while loading the sheet closes
' the ADO objects and rethrows to the outermost handler, which only ends the progress bar.
Imports System.Data.OleDb
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.IO.Compression
Imports Microsoft.Office.Interop
Imports System.Net.Mail
Imports Microsoft.Office.Interop.Excel.XlPageOrientation
Imports System.Math
Imports System.Reflection.Emit
Imports System.Security.Cryptography.X509Certificates
Imports Microsoft.Office.Interop.Excel
Imports ms2 = Microsoft.Office.Interop.Word

Partial Public Class Frm_MasterInfo4SchIII
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing; its results are the new worksheet plus the shared
    ''' fields GFName, CurrentSheetName and the ActivityLog* and ALg* values it assigns.
    ''' </summary>
    Public Sub Accounting_Vouchers()
        Try
            Dim sHead As String = Nothing
            Dim sMaster As String = Nothing

            ' Each $-prefixed Tally field is aliased to a bracketed display name, and these
            ' aliases become the column headers the QueryTable writes into row 1. Column order
            ' here fixes the sheet layout that every later column-letter and column-index step
            ' relies on: F to J are flags, E and K to M are numbers, N is Alias.
            sHead = "$Name as [Name],$Parent as [Parent],$MailingName as [Mailing Name],$NumberingMethod as [Numbering Method],$LastNumber as [Last Number],$AffectsStock as [Affects Stock],$AsMfgJrnl as [As Mfg Journal],$IsTaxInvoice as [Is Tax Invoice],$UseForExciseTraderInvoice as [UseForExciseTraderInvoice],$UseForExcise as [Use For Excise],$BeginningNumber as [Beginning Number],$_TotalVouchers as [Total Vouchers],$_CancelledVouchers as [Cancelled Vouchers],$$Alias as [Alias]"

            sMaster = "VoucherType"

            ' Shows the wait message before the slow ODBC work starts; every exit path below calls
            ' EndProgressBar to close it again.
            WINCER_PF.processThread.Show("Loading Voucher Type Results...Please Wait")
            Dim qt As QueryTable
            Dim cn As Object = Nothing
            Dim rs As Object = Nothing
            Dim i As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the bitness of the ODBC driver the process can load.
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                ' Errors from this helper are ignored here and at each later call, so it never
                ' stops the import.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try


            i = 1

            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, a client-side cursor that keeps the rows in memory so Excel
                ' can read the recordset after it is handed to the QueryTable.
                rs.CursorLocation = 3

                ' 1 and 3 are adOpenKeyset and adLockOptimistic; the resulting SQL reads like
                ' "Select $Name as [Name], ... from  VoucherType".
                rs.Open("Select " + sHead + " from  " + sMaster + " ", cn, 1, 3)

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                If cn IsNot Nothing Then cn.Close()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try


            ' GFName is set before the rerun check, so it is assigned on both first runs and
            ' reruns.
            GFName = "Voucher Type"
            Try
                ' On a rerun, Exit Try jumps past the End Try of this block, so the company-name
                ' lookup and the activity-log entry are skipped.
                If TCAAT_Rerun_Status = "Yes" Then
                    Exit Try
                Else
                    Try
                        GetCompanyName()
                    Catch ex As Exception
                    End Try

                    ALgReActualFuncName = "Voucher Type"
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld


                    ' Each workbook and sheet lookup has its own Try, so a missing workbook leaves
                    ' that field unchanged without stopping the log entry.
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
                    ' Runs only after the activity-log fields above are filled, because that is
                    ' the order this block sets them in.
                    TCAAT_AddTo_Table(1)

                End If
            Catch ex As Exception
            End Try

            ' With no workbook open this throws, and control goes through the Catch below, which
            ' closes the recordset and connection, to the outermost Catch.
            Try
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' Sheet names must be unique within a workbook, so a second run fails here and
                    ' falls into the Catch.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "All_VoucherTypes"
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                    ' Appends the current millisecond to get a name such as
                    ' "All_VoucherTypes_437"; two runs in the same millisecond would still collide
                    ' and throw to the outer Catch.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "All_VoucherTypes_" & "" & Now.Millisecond
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End Try

                Try
                    Delimiters()
                Catch ex As Exception
                End Try

                ' The recordset itself serves as the QueryTable connection, and the output is
                ' anchored at A1 of the sheet just added and activated.
                qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.
                 Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                cDs = New DataSet

                ' Refresh pulls the rows into the sheet; it must finish before the connection is
                ' closed on the next line.
                qt.Refresh()

                cn.Close()
                cn = Nothing
            Catch ex As Exception
                ' Each close has its own Try so that a failure closing the recordset still lets
                ' the connection close; Throw then passes the original error to the outermost
                ' handler.
                Try
                    rs.Close()
                Catch
                End Try
                Try
                    If cn IsNot Nothing Then cn.Close()
                Catch
                End Try
                Throw
            End Try

            Try
                ' Alerts are suppressed so the Replace and ClearContents calls below do not stop
                ' for Excel prompts; both exits from this block turn them back on.
                Globals.ThisAddIn.Application.DisplayAlerts = False


                ' Strips the $ markers from the header row, from A1 across to the last contiguous
                ' filled cell on the right.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                With Globals.ThisAddIn.Application.ActiveSheet

                    With .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))


                        .Select()
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    End With
                End With

                sHead = "$Name as [Name],$Parent as [Parent],$MailingName as [Mailing Name],$NumberingMethod as [Numbering Method],$LastNumber as [Last Number],$AffectsStock as [Affects Stock],$AsMfgJrnl as [As Mfg Journal],$IsTaxInvoice as [Is Tax Invoice],$UseForExciseTraderInvoice as [UseForExciseTraderInvoice],$UseForExcise as [Use For Excise],$BeginningNumber as [Beginning Number],$_TotalVouchers as [Total Vouchers],$_CancelledVouchers as [Cancelled Vouchers]"

                ' The headers are then overwritten with fixed text, so row 1 reads the same
                ' whatever names the driver gave the fields, including column 9 and Alias in
                ' column 14.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Mailing Name"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Numbering Method"
                Globals.ThisAddIn.Application.Cells(1, 5).value = "Last Number"
                Globals.ThisAddIn.Application.Cells(1, 6).value = "Affects Stock"
                Globals.ThisAddIn.Application.Cells(1, 7).value = "As Mfg Journal"
                Globals.ThisAddIn.Application.Cells(1, 8).value = "Is Tax Invoice"
                Globals.ThisAddIn.Application.Cells(1, 9).value = "Use For Excise Trader Invoice"
                Globals.ThisAddIn.Application.Cells(1, 10).value = "Use For Excise"
                Globals.ThisAddIn.Application.Cells(1, 11).value = "Beginning Number"
                Globals.ThisAddIn.Application.Cells(1, 12).value = "Total Vouchers"
                Globals.ThisAddIn.Application.Cells(1, 13).value = "Cancelled Vouchers"
                Globals.ThisAddIn.Application.Cells(1, 14).value = "Alias"


                ' Columns 6 to 10 hold Tally logical flags, turned into Yes/No text from row 2
                ' down to the last contiguous filled cell. If row 2 of a column is empty,
                ' End(xlDown) runs to the next filled cell or the bottom of the sheet.
                Globals.ThisAddIn.Application.Cells(2, 6).select
                With Globals.ThisAddIn.Application.ActiveSheet

                    With .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown))

                        .Select()


                        ' "-1" is replaced before "1"; in the reverse order a "-1" cell would
                        ' become "-Yes". "0" is replaced last, and neither "Yes" nor "No" contains
                        ' a digit, so earlier results are not changed again.
                        Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                        Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    End With
                End With

                ' Same Yes/No conversion for column 7.
                Globals.ThisAddIn.Application.Cells(2, 7).select
                With Globals.ThisAddIn.Application.ActiveSheet

                    With .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown))

                        .Select()


                        Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                        Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    End With
                End With

                ' Same Yes/No conversion for column 8.
                Globals.ThisAddIn.Application.Cells(2, 8).select
                With Globals.ThisAddIn.Application.ActiveSheet

                    With .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown))

                        .Select()


                        Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                        Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    End With
                End With

                ' Same Yes/No conversion for column 9.
                Globals.ThisAddIn.Application.Cells(2, 9).select
                With Globals.ThisAddIn.Application.ActiveSheet

                    With .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown))

                        .Select()


                        Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                        Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    End With
                End With

                ' Same Yes/No conversion for column 10, the last flag column.
                Globals.ThisAddIn.Application.Cells(2, 10).select
                With Globals.ThisAddIn.Application.ActiveSheet

                    With .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown))

                        .Select()


                        Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                        Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    End With
                End With

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Whole data is top- and left-aligned first; the header row and numeric columns
                ' get their own alignment after this.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' With row 2 selected, FreezePanes fixes row 1 in place so the header stays
                ' visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' The header row is centred and bolded after the general left alignment, so these
                ' settings win for row 1.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' Widths are fitted again because bold, centred headers can need more room than
                ' the first autofit allowed.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Column E (Last Number) and columns K to M (Beginning Number, Total Vouchers,
                    ' Cancelled Vouchers) are right-aligned as numbers.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("K2:M2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try

                Try
                    ' Resets E to M to General format, which covers the numeric columns and the
                    ' converted flag columns in between.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:M").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "General"
                Catch ex As Exception

                End Try

                Try
                    ' AutoFilter on A1 applies to the contiguous block around it, giving each
                    ' header a filter drop-down.
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try
                Try
                    ' Both helpers run after the headers and sheet name are final; any error from
                    ' them is ignored.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' The result counts as empty when cells A2 to E2 all have no value. In that
                    ' case the entire sheet is cleared and A1 shows "No Records Found", which also
                    ' removes the headers and Yes/No columns.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try
                Try
                    ' Sorting runs last, on whatever the sheet holds, including the cleared "No
                    ' Records Found" case.
                    Sorting_Data()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = True


            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try

        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub

End Class
