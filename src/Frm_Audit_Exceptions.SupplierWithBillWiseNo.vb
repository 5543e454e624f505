' Lists creditor ledgers whose bill-wise flag is No and whose closing balance is not zero, reading
' them over ODBC through late-bound ADODB objects and writing them to a new Excel worksheet. The
' single method opens a connection, runs the query and binds the recordset to a QueryTable on a
' freshly added sheet. It then renames and formats the headers, freezes the top row, adds a filter
' and shows a message when no rows came back. A progress dialog is shown first and closed at the
' end; on the early exits, the progress bar is ended and a message box is shown instead.
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports TallyIntegration.Tally
Imports T_CAAT.GlobalVariable1
Imports WINCER_GRD
Imports WINCER_PF
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Math

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    Private Sub SupplierWithBillWiseNo()
        Try
            processThread.Show("Loading Suppliers Where Bill Wise No Results...Please Wait")
            Dim MsAccCon As Object, RsMsAccDataset As Object, RsCount As Integer
            Dim PivExcelQt As Excel.QueryTable
            Try
                ' The DSN is picked by process bitness: a 4-byte pointer means a 32-bit process
                ' and uses the plain DSN, an 8-byte pointer uses the 64-bit DSN.
                If IntPtr.Size = 4 Then
                    MsAccCon = CreateObject("ADODB.Connection")
                    MsAccCon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    MsAccCon = CreateObject("ADODB.Connection")
                    MsAccCon.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection ends the progress bar, restores screen updating and leaves
                ' before any sheet is created.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            RsCount = 1
            Try
                RsMsAccDataset = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, so the recordset is buffered on the client; the 1 and 3 passed
                ' to Open are adOpenKeyset and adLockOptimistic.
                RsMsAccDataset.CursorLocation = 3
                ' The Contains filter matches any primary group whose name includes 'Creditors'.
                ' The four columns are aliased Name, Parent, PrimaryGroup and Amount, matching the
                ' headers written later.
                RsMsAccDataset.Open("Select $Name As [Name],$Parent As [Parent],$_PrimaryGroup As [PrimaryGroup],$_Closingbalance As [Amount] From ListofAllLedgers Where $_PrimaryGroup Contains 'Creditors' And $IsBillWiseOn = 'No' And $_ClosingBalance <> 0", MsAccCon, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The connection is already open here, so it is closed before exiting.
                MsAccCon.Close()
                MsAccCon = Nothing
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(, , , )
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_SuppliersWithBillWiseNo"
            Catch ex As Exception
                ' The name is taken when the sheet name already exists, so the current millisecond
                ' is appended, e.g. "LL_SuppliersWithBillWiseNo_437". A repeat clash in the same
                ' millisecond throws to the outer handler, which only ends the progress bar.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_SuppliersWithBillWiseNo" & "_" & Now.Millisecond
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            ' The QueryTable takes the open recordset as its connection and writes starting at A1
            ' of the sheet just added, which is the active sheet.
            PivExcelQt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RsMsAccDataset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet()
            PivExcelQt.Refresh()
            ' Refresh has already copied the rows into cells, so the connection is no longer
            ' needed and is closed here.
            MsAccCon.Close()
            MsAccCon = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects from A1 rightward to the last contiguous header cell so that the replace
                ' below touches only the header row, e.g. turning "$Name" into "Name".
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.[End](Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "PrimaryGroup"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Amount"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before FreezePanes freezes everything above it, keeping the
                ' header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Name and Parent are left-aligned; Amount in column D is right-aligned with
                    ' the Comma style. Any failure here is ignored, leaving the rest of the
                    ' formatting in place.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try
                Try
                    ' AutoFilter on A1 applies to the current region around it, i.e. the header
                    ' and data block.
                    Globals.ThisAddIn.Application.Range("A1", Reflection.Missing.Value).Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' Row 2 being blank in its first five cells means the query returned no data
                    ' rows. The query yields four columns, so the fifth cell is always blank from
                    ' the query.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' A1:XFD1048576 is the full grid of an .xlsx sheet, so this clears the
                        ' headers too before writing the message.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' DisplayAlerts stays False after a normal run; only the catch below sets it back
                ' to True.
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        End Try
        ' Reached after a normal run and after any error caught by the outer handler, but not
        ' after the early Exit Sub paths.
        processThread.Close()
    End Sub
End Class
