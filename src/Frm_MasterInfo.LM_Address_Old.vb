' Copies each Tally ledger's mailing name, address, country and pin code into a new Excel
' worksheet and formats it as a filterable table. The method opens an ADO connection over ODBC and
' a client-side recordset with a Select on the Ledger table. It then adds a sheet, binds a
' QueryTable to that recordset and refreshes it, and closes the recordset and connection in a
' Finally block. The header row, alignment, frozen pane and AutoFilter are set last. Screen
' updating and alerts are switched off first, and the error handlers switch screen updating back
' on before showing a message.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Windows.Forms.DataVisualization.Charting
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Sub LM_Address_Old()

        ' These are turned off so that adding and renaming the sheet and the header Replace run
        ' without redraws or prompts.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' The outer Try ends in an empty Catch, so an exception that escapes the inner handlers is
        ' dropped with no message.
        Try
        Try

            Dim Fieldname As String = Nothing
            Dim Criteria As String = Nothing
            Dim SheetTreatment As String = Nothing


            ' These are Tally's $-prefixed fields with bracketed aliases. Their order must match
            ' the four header writes after the refresh, which name columns 1 to 4.
            Fieldname = "$MailingName As [MailingName], $ADDRESS As [Address], $COUNTRYNAME As [CountryName], $PinCode As [PinCode]"
            ' This is the table in the From clause, giving "Select $MailingName As [MailingName],
            ' ... From Ledger".
            SheetTreatment = "Ledger"


            WINCER_PF.processThread.Show("Extracting Ledger Masters - Address details...Please Wait")

            Dim Cn As Object = Nothing
            Dim Rs As Object = Nothing
            Dim strQuery As String
            Dim txtFile As String
            Dim mWbk As Microsoft.Office.Interop.Excel.Workbook
            Dim mSheet As Microsoft.Office.Interop.Excel.Worksheet
            Dim qryTable As Microsoft.Office.Interop.Excel.QueryTable
            Dim objRange As Microsoft.Office.Interop.Excel.Range
            Dim i As Integer

            Dim Rw As Integer

            'open ODBC connection

            'TLy open for 32 bit and 64 bit versions
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each bitness has
                ' its own DSN. A driver of the wrong bitness cannot be used.
                If IntPtr.Size = 4 Then
                    'for 32 bit
                    Cn = CreateObject("ADODB.Connection")
                    Cn.Open("DSN=TallyODBC_9000;") 'Not Startup
                ElseIf IntPtr.Size = 8 Then
                    'for 64 bit 
                    Cn = CreateObject("ADODB.Connection")
                    Cn.Open("DSN=TallyODBC64_9000;") 'Not Startup
                End If
            Catch ec As Exception
                ' If the connection cannot be opened, the method shows a message and exits before
                ' any sheet is added.
                HttpReplace()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            i = 1
            Try
                'creating a record set 
                Rs = CreateObject("ADODB.Recordset")

                ' adUseClient fetches the whole result set to the client. In the Open call, 1 is
                ' adOpenKeyset and 3 is adLockOptimistic.
                Rs.CursorLocation = 3 '(3=adUseClient; 2=adUseServer)

                Rs.Open("Select " & Fieldname & " From " & SheetTreatment & "" & "", Cn, 1, 3)

                Try
                    HttpReplace()
                Catch
                End Try

            Catch es As Exception
                ' A failed query closes the open connection before exiting, so nothing is added to
                ' the workbook.
                If Cn IsNot Nothing Then Cn.Close()
                HttpReplace()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try


            Try
                HttpReplace()
            Catch
            End Try

            Try
            GFName = "LM - Address"
            ' Sheets.Add makes the new sheet active, so every ActiveSheet reference below points
            ' to it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' Renaming fails if a sheet already has this name. The fallback passes
                ' ListOfSheetNames the name plus the current second (0 to 59).
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_LM_Address"
            Catch esd As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("Mst_LM_Address" & "_" & Now.Second)
            End Try

            Try
                Delimiters()
            Catch
            End Try

            'set the destination of the query table to cell A1
            qryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))


            cDs = New DataSet
            ' The refresh writes the recordset into the sheet from A1, with the field names in row
            ' 1 and the rows below.
            qryTable.Refresh()

            Finally
            'Close the connection
            Rs.Close()
            ' This runs in the Finally block, so both objects are closed even if adding the sheet
            ' or the refresh throws. That exception then reaches the handler at the end of the
            ' method.
            Cn.Close()

            Cn = Nothing
            End Try


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' Selects A1 through the last filled cell to its right and removes every "$" from
                ' those header cells. Because xlPart is used, a "$" inside a name is removed too.
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' The headers are written out explicitly, so row 1 reads these four names whatever
                ' the refresh produced.
                Globals.ThisAddIn.Application.Cells(1, 1).Value = "MailingName"
                Globals.ThisAddIn.Application.Cells(1, 2).Value = "Address"
                Globals.ThisAddIn.Application.Cells(1, 3).Value = "CountryName"
                Globals.ThisAddIn.Application.Cells(1, 4).Value = "PinCode"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                ' With row 2 selected, FreezePanes keeps the header row in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.Activesheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Columns A to C hold text and are left-aligned. Column D, the pin code, is
                    ' right-aligned below.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' AutoFilter on A1 adds filter arrows to the contiguous table around it.
                        ' An error here is ignored.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception

                    End Try
                    Try
                        ' Errors from these two helpers are ignored, so the sheet stays as built.
                        HormoniseColName()
                        HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try

            Catch Ex As Exception
                ' Formatting errors end up here, and the sheet and its data are kept.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(Ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            ' On success only the progress window is closed. Screen updating and alerts are left
            ' as set earlier.
            EndProgressBar()
        Catch ex As Exception
            ' Errors from the refresh stage end up here.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Catch ex As Exception
        End Try
    End Sub

End Class
