' Loads customer ledgers (parent 'Sundry Debtors', bill-wise tracking off) from an ODBC data
' source into a new formatted worksheet of the active Excel workbook. CustomerWithBillWiseNo opens
' an ADODB connection and runs one query into a recordset. It then hands that recordset to an
' Excel QueryTable, which writes the rows at A1. Afterwards it cleans and renames the header row,
' styles and freezes the sheet, adds an AutoFilter and calls shared GlobalVariable1 helpers. The
' progress window opened at the start is closed only when no handler exits early; every early exit
' calls EndProgressBar instead.
Imports WINCER_PF.LicensingValidations
Imports Microsoft.Office.Interop
Imports i = Microsoft.Office.Interop


Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The connection, recordset and query table live only inside this method and are released
    ''' before any sheet formatting starts.
    ''' </summary>
    Private Sub CustomerWithBillWiseNo()
        Try
            WINCER_PF.processThread.Show("Loading Customer Where Bill Wise No Results...Please Wait")
            Dim ObjCon As New Object
            Dim ObjRecordset As New Object
            Dim ObjQueryTable As Excel.QueryTable
            Dim TRowCount As Integer
            Try

                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN is chosen
                ' to match the bitness of the running process.
                If IntPtr.Size = 4 Then
                    ObjCon = CreateObject("ADODB.Connection")
                    ObjCon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    ObjCon = CreateObject("ADODB.Connection")
                    ObjCon.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception
                ' Any failure to open the connection gets the same message, whatever the real
                ' cause, and screen updating is switched back on before leaving.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                Call GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            TRowCount = 1
            Try
                ObjRecordset = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is ADO's client-side cursor; the Open arguments 1 and 3 request
                ' a keyset cursor with optimistic locking. The query returns two columns, Name and
                ' Parent.
                ObjRecordset.CursorLocation = 3
                ObjRecordset.Open("Select $Name As [Name],$Parent As [Parent] From ListofAllLedgers Where $Parent = 'Sundry Debtors' And $IsBillWiseOn = 'No'", ObjCon, 1, 3)
                Try
                    Call GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' The connection is already open at this point, so it is closed before the early
                ' exit.
                ObjCon.Close()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                Call GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add inserts and activates a new sheet, so every later ActiveSheet reference
            ' in this method targets it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "CustomerWithBillWiseNo"
            Catch ex As Exception
                ' Renaming throws if the name is taken, so the fallback appends the current
                ' millisecond (0 to 999), for example "CustomerWithBillWiseNo_417".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "CustomerWithBillWiseNo" & "_" & Now.Millisecond
            End Try
            Try
                Call GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            Try
                ' The query table is anchored at A1 of the sheet found through the active sheet's
                ' index. With BackgroundQuery set to False, Refresh blocks until the rows are
                ' written, so the Finally block closes the recordset only after the copy is done.
                ObjQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(ObjRecordset, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                GlobalVariable1.cDs = New System.Data.DataSet
                ObjQueryTable.Refresh(BackgroundQuery:=False)
            Finally
                ' The Finally block runs even if Refresh throws; that exception then reaches the
                ' outermost Catch.
                ObjRecordset.Close()
                ObjCon.Close()
            End Try
            ObjCon = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' This selects the header cells from A1 rightward to the last contiguous filled
                ' cell. Field names can carry a "$" prefix, so it is stripped before both headers
                ' are overwritten explicitly.
                Dim rg1 = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                rg1.Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Freezing panes with row 2 selected keeps row 1 visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try
                Try
                    CType(Globals.ThisAddIn.Application, Microsoft.Office.Interop.Excel._Application).Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try
                Try
                    Call GlobalVariable1.HormoniseColName()
                    Call GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' The result counts as empty when the first five cells of row 2 are all blank;
                    ' the whole sheet is then cleared and left with a single message in A1.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' On this path DisplayAlerts stays False; only the Catch below sets it back to
                ' True.
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' A formatting failure ends the progress bar silently and leaves the sheet as far
                ' as it was formatted.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            ' Errors not caught by the inner handlers, such as a failing Sheets.Add, are shown
            ' with their own message.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Exit Sub
        End Try
        ' Reached only when no handler has exited early.
        WINCER_PF.processThread.Close()
    End Sub
End Class
