' Imports two Tally tables into new worksheets of the active workbook when the Inventory Balances
' command is clicked. After the user confirms, the handler opens an ADO connection through an ODBC
' DSN that matches the process bitness. It runs a SELECT over the PriceList collection and binds
' the recordset to an Excel QueryTable on a newly added sheet, then rewrites and formats the
' header row. It then reconnects, runs a second SELECT for item configuration fields over the same
' collection, and builds a second sheet the same way. Screen updating and alerts are off for the
' run and are switched back on at each planned exit.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Windows.Forms

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    Private Sub Inven_Stock_Inven_Bal_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles Inven_Stock_Inven_Bal.Click
        ' Only the confirmation and the two settings changes lie outside the inner Try, so errors
        ' there land in this empty outer Catch and end the click silently.
        Try
            ' Only a Yes answer continues, and Chr(34) puts double quotes around the report name
            ' in the prompt. Any other answer restores the two Application settings and returns
            ' before any connection is made.
            If MessageBox.Show("Do you want to import " & Chr(34) & "Inventory Balances" & Chr(34) & " from Tally? ", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
            Else
                Application.DisplayAlerts = True
                Application.ScreenUpdating = True
                Exit Sub
            End If
            ' Both settings stay off so that the sheet insertions, renames and formatting below
            ' run without redraws or confirmation prompts. Each early exit further down turns both
            ' back on before returning.
            Application.ScreenUpdating = False
            Application.DisplayAlerts = False
            ' cn is declared outside the inner Try so that its Catch can close a connection that
            ' is still open when an unexpected error occurs.
            Dim cn As Object = Nothing
            Try
                Dim MQueryStr As String = ""
                Dim MQueryTrailBal As String = ""
                Dim MQueryStr1 As String = ""

                ' The order of these fields fixes the column order of the query result, which the
                ' header rewrite below relies on: Name lands in A and Previous Quarter Balance in
                ' O. $_Consumption has no alias, so its header arrives with a $ prefix.
                MQueryStr = "$Name,$Parent,$_BaseUnits as [Base Units],$_OpeningBalance as [Opening Balance],$_CreditTotals as [Credit Totals],$_ClosingBalance as [Closing Balance],$_OpeningValue as [Opening Value],$_InwardValue as [Inward Value],$_OutwardValue as [Outward Value],$_Consumption,$_ClosingValue as [Closing Value],$_ThisYearBalance as [This Year Balance],$_PrevYearBalance as [Previous Year Balance],$_ThisQuarterBalance as [This Quarter Balance],$_PrevQuarterBalance as [Previous Quarter Balance]"
                ' The nineteen fields for the second sheet map to columns A through S, in the same
                ' order as the headers written for that sheet later.
                MQueryTrailBal = "$Name,$Parent,$CostingMethod,$ValuationMethod,$BaseUnits,$AdditionalUnits,$IsBatchWiseOn,$IsPerishableOn,$IsAddable,$AsOriginal,$IgnorePhysicalDifference,$IgnoreNegativeStock,$TreatSalesasManufactured,$TreatPurchasesasConsumed,$TreatRejectsasScrap,$HasMfgDate,$AllowUseofExpiredItems,$IgnoreBatches,$IgnoreGodowns"
                ' Both queries read from this collection.
                MQueryStr1 = "PriceList"

                STartProgressBar()

                Dim rs As Object = Nothing
                Dim addRowAt As Integer
                Dim qt As Excel.QueryTable

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. An ODBC DSN is
                    ' only usable by a driver of matching bitness, so each case opens its own DSN.
                    If IntPtr.Size = 4 Then
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Any failure to connect is reported as Tally not being open. The progress bar
                    ' is ended, both settings are restored, and the handler returns before any
                    ' sheet is added.
                    HttpReplace()
                    EndProgressBar()
                    Application.ScreenUpdating = True
                    Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                addRowAt = 1
                Try
                    rs = CreateObject("ADODB.Recordset")
                    ' CursorLocation 3 requests a client-side cursor. The Open arguments 1 and 3
                    ' request a keyset cursor with optimistic locking.
                    rs.CursorLocation = 3
                    ' With MQueryStr1 set to PriceList, the statement becomes Select
                    ' $Name,$Parent,...,$_PrevQuarterBalance as [Previous Quarter Balance] from
                    ' PriceList.
                    rs.Open("Select " & MQueryStr & " from  " & MQueryStr1 & " ", cn, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' A failed query closes the connection opened above before reporting the same
                    ' message and returning.
                    HttpReplace()
                    EndProgressBar()
                    Application.ScreenUpdating = True
                    Application.DisplayAlerts = True
                    If cn IsNot Nothing Then cn.Close()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                gFName = "Inventory_Balances"

                Try
                    ' On a rerun the activity log step is skipped. Otherwise the company name and
                    ' the current workbook, sheet and path are captured, each in its own Try, and
                    ' then logged by TCAAT_AddTo_Table(1). This runs before Sheets.Add, so the
                    ' logged sheet is the one active before the import adds its own.
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else
                        Try
                            GetCompanyName()
                        Catch ex As Exception

                        End Try
                        ALgReActualFuncName = "Inventory_Balances"
                        ' Copies the shared gReFirstFld and gReSecFld values into the activity-log
                        ' fields.
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        Try
                            ActivityLogWrkBkName = Application.ActiveWorkbook.Name
                        Catch ex As Exception

                        End Try
                        Try
                            ActivityLogWrkShtName = Application.ActiveSheet.Name
                        Catch ex As Exception

                        End Try
                        Try
                            ActivityLogFilePath = Application.ActiveWorkbook.FullName
                        Catch ex As Exception

                        End Try
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception

                End Try

                ' Sheets.Add with no arguments inserts a sheet before the active one and activates
                ' it, so every later ActiveSheet reference in this block targets the new sheet.
                Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' Renaming throws when a sheet with this name already exists. The fallback
                    ' then appends the current millisecond, giving a name such as
                    ' Inventory_Balances_472.
                    Application.ActiveSheet.Name = "Inventory_Balances"
                Catch ex As Exception
                    Application.ActiveSheet.Name = "Inventory_Balances_" & DateAndTime.Now.Millisecond
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                ' The QueryTable uses the open recordset as its source and writes from A1 on the
                ' new sheet. Refresh copies the field names into row 1 and the rows below it, and
                ' cn is closed only after that has happened.
                qt = Application.Worksheets(Application.ActiveSheet.index).QueryTables.Add(Connection:=rs,
                     Destination:=Application.Worksheets(Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                qt.Refresh()

                cn.Close()
                cn = Nothing
                Try
                    Application.DisplayAlerts = False
                    Application.Cells(1, 1).select()
                    ' Selects row 1 from A1 rightward to the last contiguous filled cell and
                    ' strips every $ from those header names. The fifteen labels written next then
                    ' overwrite columns A to O.
                    Application.ActiveSheet.Range(Application.Selection, Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    ' These labels follow the MQueryStr field order. Adding, removing or
                    ' reordering a field there needs the same change here and in the G:P number
                    ' formatting.
                    Application.Cells(1, 1).value = "Name"
                    Application.Cells(1, 2).value = "Parent"
                    Application.Cells(1, 3).value = "Base Units"
                    Application.Cells(1, 4).value = "Opening Balance"
                    Application.Cells(1, 5).value = "Credit Totals"
                    Application.Cells(1, 6).value = "Closing Balance"
                    Application.Cells(1, 7).value = "Opening Value"
                    Application.Cells(1, 8).value = "Inward Value"
                    Application.Cells(1, 9).value = "Outward Value"
                    Application.Cells(1, 10).value = "Consumption"
                    Application.Cells(1, 11).value = "Closing Value"
                    Application.Cells(1, 12).value = "This Year Balance"
                    Application.Cells(1, 13).value = "Previous Year Balance"
                    Application.Cells(1, 14).value = "This Quarter Balance"
                    Application.Cells(1, 15).value = "Previous Quarter Balance"
                    addRowAt = Application.ActiveSheet.usedrange.rows.count
                    Application.ActiveSheet.Tab.ColorIndex = 33
                    Application.ActiveSheet.columns.autofit()
                    Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes freezes the rows above it, so the
                    ' header row stays visible while scrolling.
                    Application.ActiveSheet.Rows(2).Select()
                    Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Application.ActiveSheet.cells(1, 1).select()
                    ' The header row is centred and bolded after the body alignment, which
                    ' overrides the top and left alignment just applied to it. The columns are
                    ' autofitted again so the bold labels fit.
                    Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Application.ActiveSheet.columns.autofit()

                    Try
                        Try
                            ' Columns G onward hold the figures from Opening Value to Previous
                            ' Quarter Balance.
                            Application.ActiveSheet.Columns("G:P").EntireColumn.Select()
                            Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try
                        Try
                            ' Widens the selection from G2:P2 to whole columns G to P and
                            ' right-aligns the figures, overriding the left alignment set earlier
                            ' on the used range.
                            Application.ActiveSheet.Range("G2:P2").Select()
                            Application.Selection.entirecolumn.select()
                            Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Catch ex As Exception

                        End Try
                        Try
                            Application.Range("A1").Select()
                            ' With A1 selected, AutoFilter takes the surrounding data region and
                            ' adds filter buttons to the header row.
                            Application.Selection.AutoFilter()
                        Catch ex As Exception
                        End Try
                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception
                        End Try
                        Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception
                    End Try
                    Application.DisplayAlerts = True
                Catch ex As Exception
                    ' A formatting failure ends the progress bar but does not return, so the
                    ' second import still runs.
                    EndProgressBar()
                    Application.DisplayAlerts = True
                End Try

                Try
                    ' The first connection was closed after its refresh, so a new one is opened
                    ' here. In this check, any size other than 8 uses the 32-bit DSN.
                    cn = CreateObject("ADODB.Connection")
                    If IntPtr.Size = 8 Then
                        cn.Open("DSN=TallyODBC64_9000;")
                    Else
                        cn.Open("DSN=TallyODBC_9000;")
                    End If

                Catch ex As Exception
                    ' Returning here leaves the finished Inventory_Balances sheet in the workbook.
                    EndProgressBar()
                    Application.ScreenUpdating = True
                    Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    rs = CreateObject("ADODB.Recordset")
                    rs.CursorLocation = 3
                    ' Queries the same PriceList collection again, this time with the
                    ' configuration field list.
                    rs.Open("Select " & MQueryTrailBal & " from  " & MQueryStr1 & " ", cn, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    EndProgressBar()
                    Application.ScreenUpdating = True
                    Application.DisplayAlerts = True
                    If cn IsNot Nothing Then cn.Close()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                ' The second sheet is inserted before the Inventory_Balances sheet, which is
                ' active at this point. It uses the same millisecond fallback when the name is
                ' already taken.
                Application.ActiveWorkbook.Sheets.Add()
                Try
                    Application.ActiveSheet.Name = "Pricing_Configuration"
                Catch ex As Exception
                    Application.ActiveSheet.Name = "Pricing_Configuration_" & DateAndTime.Now.Millisecond
                End Try

                Try
                    Delimiters()
                Catch ex As Exception
                End Try

                ' Same QueryTable pattern as the first sheet, again closing cn only after Refresh.
                qt = Application.Worksheets(Application.ActiveSheet.index).QueryTables.Add(Connection:=rs,
                     Destination:=Application.Worksheets(Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                qt.Refresh()

                cn.Close()
                cn = Nothing
                Try
                    Application.DisplayAlerts = False
                    Application.Cells(1, 1).select()
                    Application.ActiveSheet.Range(Application.Selection, Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    ' These nineteen labels follow the MQueryTrailBal order, A through S. This
                    ' sheet gets no Comma style or right alignment.
                    Application.Cells(1, 1).value = "Name"
                    Application.Cells(1, 2).value = "Parent"
                    Application.Cells(1, 3).value = "Costing Method"
                    Application.Cells(1, 4).value = "Valuation Method"
                    Application.Cells(1, 5).value = "Base Units"
                    Application.Cells(1, 6).value = "Additional Units"
                    Application.Cells(1, 7).value = "Is Batch wise On"
                    Application.Cells(1, 8).value = "Is Perishable On"
                    Application.Cells(1, 9).value = "Is Addable"
                    Application.Cells(1, 10).value = "As Original"
                    Application.Cells(1, 11).value = "Ignore Physical Difference"
                    Application.Cells(1, 12).value = "Ignore Negative Stock"
                    Application.Cells(1, 13).value = "Treat Sales as Manufactured"
                    Application.Cells(1, 14).value = "Treat Purchase Consumed"
                    Application.Cells(1, 15).value = "Treat Reject as Scrap"
                    Application.Cells(1, 16).value = "Has Mfg Date"
                    Application.Cells(1, 17).value = "Allow Use of Expired Items"
                    Application.Cells(1, 18).value = "Ignore Batches"
                    Application.Cells(1, 19).value = "Ignore Godowns"

                    Application.ActiveSheet.Tab.ColorIndex = 33
                    Application.ActiveSheet.columns.autofit()
                    Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Application.ActiveSheet.Rows(2).Select()
                    Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Application.ActiveSheet.cells(1, 1).select()
                    Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Application.ActiveSheet.columns.autofit()
                    Try
                        Application.Range("A1").Select()
                        Application.Selection.AutoFilter()
                    Catch ex As Exception
                    End Try
                    Try
                        ' Only the column names are harmonised on this sheet, and
                        ' HormoniseWorksheetName is not called here.
                        HormoniseColName()
                    Catch ex As Exception
                    End Try
                    Application.ActiveSheet.cells(1, 1).select()
                    Application.DisplayAlerts = True
                Catch ex As Exception
                    EndProgressBar()
                    Application.DisplayAlerts = True
                End Try

                ' Reached after both sheets are built. When the formatting Catch above has already
                ' ended the progress bar, it is ended a second time here.
                EndProgressBar()
            Catch ex As Exception
                ' Handles anything the inner Try blocks let through. It closes a connection that
                ' is still open and shows the exception's own message instead of the Tally prompt.
                If cn IsNot Nothing Then cn.Close()
                EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            ' Runs after both normal completion and the Catch above, restoring the settings turned
            ' off at the start.
            Application.ScreenUpdating = True
            Application.DisplayAlerts = True
        Catch ex As Exception
        End Try
    End Sub

End Class
