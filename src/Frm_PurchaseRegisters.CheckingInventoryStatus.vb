' Reads Tally's "inventory enabled" company flag over ODBC into a temporary Excel sheet, then
' reshapes it until the answer sits in cell B2 and stores it in InventoryEnabledStatus. The flow
' is: open an ADODB connection, query the Company table, pull the recordset into a QueryTable,
' relabel and transpose the result, read the value, and delete the sheet. The shared fields
' objAdCon, objAdRs and qt are set here and released after the refresh. Most steps swallow their
' own errors. Only a failed recordset open stops the routine early, with a message to the user.
Imports System.Data
Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Newtonsoft.Json
Imports System.Net.NetworkInformation
Imports Mixpanel
Imports T_CAAT.ExtensionMethods


Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

#Region "Check Inventory Status"
    ''' <summary>
    ''' Callers read InventoryEnabledStatus afterwards. If a step fails, that field keeps whatever
    ''' value it held before.
    ''' </summary>
    Private Sub CheckingInventoryStatus()
        Try
            WINCER_PF.processThread.Show("Verifying whether Inventory enabled or not...Please Wait")
            Dim WorksheetName As String = Nothing
            Try
                'check whether Inventory is enabled or not in the tally options
                Dim Is64 As Boolean

                ' The DSN is chosen by process pointer size: 4 bytes uses TallyODBC_9000, and 8
                ' bytes uses TallyODBC64_9000. If the open fails, the error is ignored here and
                ' shows up when the recordset is opened below.
                Is64 = IntPtr.Size = 4
                If Is64 Then
                    objAdCon = CreateObject("ADODB.Connection")
                    objAdCon.Open("DSN=TallyODBC_9000;")
                Else
                    Is64 = IntPtr.Size = 8
                    If Is64 Then
                        objAdCon = CreateObject("ADODB.Connection")
                        objAdCon.Open("DSN=TallyODBC64_9000;")
                    End If

                End If
            Catch ex As Exception
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            Try
                ' This uses a client-side cursor (3), opened keyset (1) with optimistic locking
                ' (3). A failure here is the signal that Tally or a company is not available.
                objAdRs = CreateObject("ADODB.Recordset")
                objAdRs.CursorLocation = 3
                objAdRs.Open("Select $IsInventoryOn From  Company", objAdCon, 1, 3)
                Try
                    HttpReplace()
                Catch ex1 As Exception
                End Try
            Catch ex As Exception
                Try
                    ' Closing can itself throw if the connection never opened, so it is wrapped
                    ' separately before the field is cleared.
                    objAdCon.Close()
                Catch ex1 As Exception
                End Try
                objAdCon = Nothing
                HttpReplace()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            WorksheetName = Nothing
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming fails if a sheet with this name already exists. The fallback appends
                ' the current millisecond (0–999), and WorksheetName records whichever name stuck
                ' so the sheet can be deleted at the end.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "InventortYesNo"
                WorksheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "InventortYesNo_" & Now.Millisecond
                WorksheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters() 'calling subroutine to change the decimal,delimiter & thousand separators
            Catch ex As Exception

            End Try
            ' The recordset is dumped into the new sheet at A1 with the field name as the header
            ' row. Refresh performs the actual fetch, and only after that are the recordset and
            ' connection closed.
            qt = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(connection:=objAdRs,
                                                                                                          Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New System.Data.DataSet
            qt.Refresh()
            objAdRs.Close()
            objAdRs = Nothing
            objAdCon.Close()
            objAdCon = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()                                         'select active cell before clearing contents and formats
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                ' This strips "$" from the header cells, so the field name loses its leading
                ' dollar sign.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", lookat:=XlLookAt.xlPart, searchorder:=XlSearchOrder.xlByRows, matchcase:=False, searchformat:=False, replaceformat:=False)
                Dim DirtyRange As String = Globals.ThisAddIn.Application.ActiveSheet.usedrange.address
                ' Starting the range at row 2 keeps the header out of the replacements. For
                ' example, a used range of "$A$1:$A$2" becomes "$A$2:$A$2".
                DirtyRange = DirtyRange.Replace("$A$1", "$A$2")
                Globals.ThisAddIn.Application.ActiveSheet.Range(DirtyRange).Select
                ' Whole-cell matching means only cells that are exactly 1, -1 or 0 change. 1 and
                ' -1 both become "Yes", and 0 becomes "No".
                Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", lookat:=XlLookAt.xlWhole, searchorder:=XlSearchOrder.xlByRows, matchcase:=False, searchformat:=False, replaceformat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", lookat:=XlLookAt.xlWhole, searchorder:=XlSearchOrder.xlByRows, matchcase:=False, searchformat:=False, replaceformat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", lookat:=XlLookAt.xlWhole, searchorder:=XlSearchOrder.xlByRows, matchcase:=False, searchformat:=False, replaceformat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Is Inventory Enabled?"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' MaxRows is one past the data so the transposed copy lands below it. For example,
                ' with a header plus one value row, MaxRows is 3 and the paste goes to A3.
                Dim MaxRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & MaxRows).Select
                ' Transposing turns the column into a row. In the example, A3 becomes "Is
                ' Inventory Enabled?" and B3 holds Yes/No.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Rows are deleted bottom-up so the earlier indices do not shift. Removing rows 2
                ' and 1 moves the transposed row up to row 1.
                For iDel = MaxRows - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(iDel, 1).Entirerow.delete()
                Next
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' Setting SplitColumn to 1 and SplitRow to 0 freezes only the first column.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                DataGridView1.DoubleBuffered(True)
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Rows("1:1").Select()
                ' Inserting a new row 1 for the " Feature"/"Status" headings pushes the transposed
                ' data down. That is why the status value ends up in B2.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Range("A1").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = " Feature"

                Globals.ThisAddIn.Application.Range("B1").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Status"

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.Range("A1").Select
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                ' This reads B2, which is where the Yes/No status ends up after the transpose and
                ' header insert. The value is taken before the sheet is removed.
                InventoryEnabledStatus = Globals.ThisAddIn.Application.Cells(2, 2).value
            Catch ex As Exception

            End Try
            Try
                ' Alerts are turned off so Excel deletes the temporary sheet without asking for
                ' confirmation.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Sheets(WorksheetName).Delete
            Catch ex As Exception

            End Try
            ' The progress bar is closed here only when the routine reaches the end. The early
            ' exit above closes it separately.
            EndProgressBar()
        Catch ex As Exception
        End Try
    End Sub
#End Region
End Class
