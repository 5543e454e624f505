' Copies Tally's stock group records from an ODBC data source into a new Excel worksheet, then
' renames the headers and formats the sheet. It opens an ADODB connection and a recordset over a
' fixed list of fields, adds a sheet after the active one, and fills it through a QueryTable
' refresh. It closes the recordset and connection in a Finally block before any formatting starts.
' Every step after the sheet is added works on ActiveSheet, so the new sheet must stay active
' throughout. Connection and query failures show a message and exit, while most formatting
' failures are silently ignored.
Imports System.Data.SqlClient
Imports System.Management
Imports WINCER_GRD
Imports System.Data.OleDb

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Public Sub StockGroupDetails()
        Try
            Try
                Dim colName As String = Nothing
                Dim TblName As String = Nothing
                ' The list holds 24 fields, and the header row written later sets cells 1 to 24 by
                ' position in this same order. Adding, removing or reordering a field here means
                ' changing those header cells to match.
                colName = "$Name,$Parent,$_BaseUnits,$_OpeningBalance,$_OpeningValue,$_InwardQuantity,$_InwardValue,$_OutwardQuantity,$_OutwardValue,$_ClosingBalance,$_ClosingValue,$_Consumption,$_ThisYearBalance,$_HSNDescription,$_HSNCode,$_IntegratedTax,$_CentralTax,$_StateTax,$_Cess," & "$TypeOfUpdateActivity, $ObjectUpdateAction, $IsDeleted, $IsSecurityOnWhenEntered, $UpdatedDateTime"
                TblName = "StockGroup"
                Dim cnt As Integer
                Dim myQT As Microsoft.Office.Interop.Excel.QueryTable
                Dim ODBCConfig As Object = Nothing
                Dim Rs As Object = Nothing

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' chosen matches the bitness of the running process. If neither test matched,
                    ' ODBCConfig would stay Nothing and the recordset open below would fail into
                    ' its handler.
                    If (IntPtr.Size = 4) Then
                        ODBCConfig = CreateObject("ADODB.Connection")
                        ODBCConfig.Open("DSN=TallyODBC_9000;")
                    ElseIf (IntPtr.Size = 8) Then
                        ODBCConfig = CreateObject("ADODB.Connection")
                        ODBCConfig.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Any failure to connect is reported as Tally not being open. ScreenUpdating
                    ' is turned back on, and the sub exits before a worksheet is created.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                cnt = 1

                Try
                    ' A CursorLocation of 3 is adUseClient. The Open arguments 1 and 3 are
                    ' adOpenKeyset and adLockOptimistic, which give the QueryTable below a
                    ' client-side recordset to read.
                    Rs = CreateObject("ADODB.Recordset")
                    Rs.CursorLocation = 3
                    Rs.Open("Select " & colName & " From " & TblName, ODBCConfig, 1, 3)

                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' The connection is closed before exiting so it is not left open when the
                    ' query fails, for example when a listed field is rejected.
                    If ODBCConfig IsNot Nothing Then ODBCConfig.Close()
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

                ' This Try has only a Finally, so the recordset and connection are closed even if
                ' adding the sheet or refreshing fails. The exception then reaches the outer
                ' handler, which shows its message.
                Try
                GFName = "StockGroupDetails"
                Try
                    ' The first argument, Before, is left out, so the new sheet goes After the
                    ' active sheet. If that call fails, the fallback adds the sheet before the
                    ' active one. In both cases the new sheet becomes active, which everything
                    ' below relies on.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_StockGroupDetails"
                Catch ex As Exception
                    ' The name clashes when an earlier run already made this sheet. The suffix is
                    ' the current second (0–59), e.g. "Mst_StockGroupDetails_37", which is 24
                    ' characters and within Excel's 31-character limit, counted on while that
                    ' name is taken too.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("Mst_StockGroupDetails" & "_" & Now.Second)
                End Try

                Try
                    Delimiters()
                Catch ex As Exception
                End Try

                ' With a recordset as the connection, Refresh writes the field names into row 1
                ' and the records from row 2 down, starting at A1.
                myQT = Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=Rs, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))
                cDs = New DataSet()
                myQT.Refresh()
                Finally
                    Rs.Close()
                    ODBCConfig.Close()
                    ODBCConfig = Nothing
                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.Cells(1, 1).select()

                    Dim rngData As Object
                    ' The range runs from A1 to the last filled cell before the first blank in row
                    ' 1, which covers the field names written by the refresh.
                    rngData = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))

                    rngData.Select()

                    ' This strips the "$" prefixes from the field names. Cells 1 to 24 are then
                    ' overwritten by position anyway.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, _
                    SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                    ReplaceFormat:=False)

                    ' Column 1 receives the $Name field and column 2 receives $Parent, following
                    ' the order of colName.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "StockItem"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "StockGroup"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "BaseUnits"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "OpeningBalance"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "OpeningValue"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "InwardQuantity"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "InwardValue"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "OutwardQuantity"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "OutwardValue"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "ClosingBalance"
                    Globals.ThisAddIn.Application.Cells(1, 11).value = "ClosingValue"
                    Globals.ThisAddIn.Application.Cells(1, 12).value = "Consumption"
                    Globals.ThisAddIn.Application.Cells(1, 13).value = "ThisYearBalance"
                    Globals.ThisAddIn.Application.Cells(1, 14).value = "HSNDescription"
                    Globals.ThisAddIn.Application.Cells(1, 15).value = "HSNCode"
                    Globals.ThisAddIn.Application.Cells(1, 16).value = "IntegratedTax"
                    Globals.ThisAddIn.Application.Cells(1, 17).value = "CentralTax"
                    Globals.ThisAddIn.Application.Cells(1, 18).value = "StateTax"
                    Globals.ThisAddIn.Application.Cells(1, 19).value = "Cess"
                    Globals.ThisAddIn.Application.Cells(1, 20).value = "TypeOfUpdateActivity"
                    Globals.ThisAddIn.Application.Cells(1, 21).value = "ObjectUpdateAction"
                    Globals.ThisAddIn.Application.Cells(1, 22).value = "Deleted"
                    Globals.ThisAddIn.Application.Cells(1, 23).value = "SecurityOnWhenEntered"
                    Globals.ThisAddIn.Application.Cells(1, 24).value = "UpdatedDateTime"
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes puts the split above that row, so
                    ' row 1 stays visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    ' Row 1 is centred and bolded after the sheet-wide left and top alignment, so
                    ' these settings override those values for the header row only.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Try
                        ' Columns A–C hold text and stay left-aligned. Columns D–M, from
                        ' OpeningBalance to ThisYearBalance, are right-aligned as numbers. N,
                        ' HSNDescription, goes back to left, and O–S, from HSNCode to Cess, are
                        ' right-aligned. Columns T–X keep the left alignment set earlier on
                        ' UsedRange.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:M2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.Range("N2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("O2:S2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                        ' The Comma style goes only on value columns: E OpeningValue, G
                        ' InwardValue, I OutwardValue and K–M ClosingValue to ThisYearBalance. The
                        ' quantity columns D, F, H and J keep their plain number format.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"

                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"

                        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"

                        Globals.ThisAddIn.Application.ActiveSheet.Range("K2:M2").Select()
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"

                        Try
                            ' AutoFilter called from A1 adds filter drop-downs to the header row
                            ' over the filled block around A1.
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception
                        End Try

                        Try
                            ' The column-name step runs before the worksheet-name step. An error
                            ' in either one is ignored and formatting carries on.
                            HormoniseColName()

                            HormoniseWorksheetName()
                        Catch ex As Exception
                        End Try

                        Try
                            ' A result is treated as empty when the first five cells of row 2 all
                            ' compare equal to Nothing. In that case only the header row came back
                            ' from the query.
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                ' A1:XFD1048576 spans the whole grid of a sheet in the current
                                ' Excel format. ClearContents removes values but keeps the
                                ' formatting already applied.
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                Globals.ThisAddIn.Application.Selection.ClearContents()

                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"

                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                            End If
                        Catch ex As Exception
                        End Try
                        ' Re-selecting A1 leaves the cursor at the top of the sheet whether or not
                        ' the no-records branch ran.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                Catch ex As Exception
                    ' A failure anywhere in formatting ends up here and restores alerts. The sheet
                    ' is kept with whatever formatting was done before the error.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = False

            Catch ex As Exception
                ' This handler catches failures from adding, naming or filling the sheet, or from
                ' closing the recordset and connection. It stops the progress display, restores
                ' screen updating and shows the exception text. Anything thrown by this handler
                ' itself is swallowed by the outermost Catch.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Catch ex As Exception
        End Try
    End Sub
End Class
