' Builds an Excel worksheet of opening and closing stock figures for one selected stock item, read
' over ODBC through ADO. The steps run in a fixed order: connect, query the single item named in
' Selected_StockItem, write an audit-log entry unless this is a rerun, add a sheet and load the
' recordset into it through a QueryTable, then rename the headers and format the sheet. Shared
' state links it to the rest of the form. CurrentSheetName records the sheet produced, and GFName
' and the ALg/ActivityLog fields feed the audit table. Most failures end the progress display and
' return quietly, but a failed connection or query also shows a message box.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.Devices


Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    Sub Inventory_StackItems()
        ' Cleared first so that it stays Nothing if the method fails before a sheet is added.
        CurrentSheetName = Nothing
        Try
            Try
                Dim mFields As String
                Dim mCollection As String

                Dim MyQueryTable As QueryTable 'Parameters
                ' The nine fields map one-to-one and in order to the nine headers written later
                ' into columns A to I.
                mFields = "$Name,$Parent,$Category,$OpeningBalance,$OpeningRate,$OpeningValue,$_ClosingBalance,$_ClosingRate,$_ClosingValue"
                mCollection = "StockItem"

                WINCER_PF.processThread.Show("Loading Stock Item List Results...Please Wait")

                Dim cn As Object
                Dim rs As Object
                cn = Nothing
                rs = Nothing

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' chosen matches the bitness of the host Excel process, which the ODBC driver
                    ' must share.
                    If IntPtr.Size = 4 Then
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Any exception while opening is reported as the source application not being
                    ' open.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Exit Sub

                End Try

                Try
                    ' Exceptions from HttpReplace are swallowed here and at each later call, so it
                    ' can never stop the export.
                    HttpReplace()

                Catch ex As Exception

                End Try

                Dim I As Integer


                I = 1

                'Setting the Record types 
                Try
                    rs = CreateObject("ADODB.Recordset")
                    ' In ADO, 3 selects a client-side cursor, so the whole result is fetched
                    ' before the QueryTable reads it.
                    rs.CursorLocation = 3
                    ' Single quotes are doubled, so Men's Shirt becomes 'Men''s Shirt' and stays
                    ' one string literal. Only rows whose $Name equals it exactly come back.
                    rs.Open("Select " & mFields & " from  " & mCollection & " Where $Name = '" & Replace(Selected_StockItem, "'", "''") & "'", cn, 1, 3)

                    Try
                        HttpReplace()

                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)

                    ' The connection opened above is closed before leaving, because the Finally
                    ' further down does not cover this early exit.
                    cn.Close()
                    Exit Sub
                End Try

                Try
                    HttpReplace()

                Catch ex As Exception

                End Try
                ' Set before the audit block, and also on reruns when that block is skipped.
                GFName = "Stock Item List"


                'Writing Data To Audit Actions log
                Try


                    ' When the run is a rerun, no audit entry is written.
                    If TCAAT_Rerun_Status = "Yes" Then

                    Else

                        Try
                            GetCompanyName()
                        Catch ex As Exception

                        End Try

                        ALgReActualFuncName = "Stock Item List"

                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld

                        ' Each workbook property is read in its own Try, so a missing active
                        ' workbook leaves that field at its previous value instead of aborting the
                        ' log entry.
                        Try
                            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                        Catch ex As Exception

                        End Try

                        Try
                            ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex As Exception

                        End Try


                        Try
                            ActivityLogFilePath = Globals.ThisAddIn _
                                                                       .Application.ActiveWorkbook.FullName
                        Catch ex As Exception

                        End Try

                        ALgReintFld = "Audit-Exceptions"

                        ' Reads the ALg and ActivityLog fields assigned just above, so those
                        ' assignments must come first.
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception

                End Try

                Try
                ' Sheets.Add inserts and activates a new sheet, so every later ActiveSheet
                ' reference means this sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    ' Renaming fails if a sheet called StockItem already exists. The fallback
                    ' appends the current millisecond, for example StockItem_437. If that name is
                    ' also taken, Excel's default name stays and CurrentSheetName records it.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "StockItem"
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "StockItem_" & Now.Millisecond
                    Catch ex2 As Exception
                    End Try
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' Refresh below writes the field names into row 1 from A1 and one row per returned
                ' record beneath them.
                MyQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables _
                        .Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                With MyQueryTable
                    cDs = New DataSet
                    .Refresh()
                End With

                Finally
                    'Closing Connection
                    rs.Close()
                    ' Runs whether or not the sheet load succeeded. Any exception then passes on
                    ' to the outer handler.
                    cn.Close()
                End Try
                cn = Nothing

                Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()

                    ' Selects from A1 to the last contiguous filled cell of row 1, which is the
                    ' header row, and strips "$" from the field names there.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection,
                                                                   Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="",
                                        LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows,
                                        MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                    ' Friendly headers in the same order as mFields.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Category"


                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Opening Rate"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Opening Value"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Closing Rate"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Closing Value"

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                    ' Selecting row 2 before FreezePanes freezes row 1, so the headers stay
                    ' visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                    ' A second autofit after the headers turn bold, because bold text is wider.
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Try

                        ' Selecting D2:I2 and then the entire columns right-aligns columns D to I.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:I2").Select()

                        ' Widens the D2:I2 selection to whole columns D to I, so the right
                        ' alignment applies to every row.
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()

                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:I").EntireColumn.Select()
                            ' Comma number style for the six balance, rate and value columns, D to
                            ' I.
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try

                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' AutoFilter from A1 adds filter dropdowns over the contiguous data
                            ' block around it.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception

                        End Try

                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try

                        Try
                            ' With no matching item the QueryTable writes only headers, so blank
                            ' cells in A2 to E2 are taken to mean no data.
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                                   Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                                   Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                                   Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                                   Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                                ' A1:XFD1048576 spans every cell of a worksheet, so the headers
                                ' are cleared too. ClearContents removes values only, so the
                                ' formatting applied above remains.
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                Globals.ThisAddIn.Application.Selection.ClearContents()
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                            End If
                        Catch ex As Exception

                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False


                Catch ex As Exception
                    ' Ends the progress display and turns alerts back on when formatting fails
                    ' part way.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
            Catch ex As Exception
                ' Exceptions raised while adding the sheet or loading the QueryTable pass through
                ' the Finally above and end up here.
                GlobalVariable1.EndProgressBar()
            End Try
        Catch ex As Exception

        End Try


    End Sub
End Class
