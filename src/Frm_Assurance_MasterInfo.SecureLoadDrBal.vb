' Builds a worksheet of ledgers from a Tally company whose primary group is 'Secured Loans' and
' whose closing balance is below zero, read over ODBC through late-bound ADO objects. An Excel
' QueryTable copies the recordset onto a newly added sheet, then the connection is closed and the
' sheet is formatted, filtered and trimmed. Rows with a positive balance are removed, and two form
' check boxes decide whether the Parent and Primary Group columns are dropped. An empty result
' becomes a "No Records Found" note, and connection failures end the progress bar and prompt the
' user to open Tally.
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.ApplicationServices
Imports Newtonsoft.Json

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works on the active sheet of the add-in's Excel application throughout, so every step relies
    ''' on the sheet added below staying active. Most formatting steps swallow their own errors so
    ''' one failure does not stop the rest.
    ''' </summary>
    Private Sub SecureLoadDrBal()
        Try
            Dim obj_Conn As Object = Nothing
            Dim Obj_Rs As Object = Nothing
            Dim Int_Cn, Int_Rd As Integer
            Dim qt As Excel.QueryTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching
                ' the bitness of the running Excel is opened.
                If IntPtr.Size = 4 Then
                    obj_Conn = CreateObject("ADODB.Connection")
                    obj_Conn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    obj_Conn = CreateObject("ADODB.Connection")
                    obj_Conn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any failure to open the connection lands here. The progress bar is closed and
                ' ScreenUpdating is restored before leaving, so Excel redraws again.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            Int_Cn = 1
            Try
                Obj_Rs = CreateObject("ADODB.Recordset")
                ' 3 is ADO's client-side cursor location, so the result set is fetched to the
                ' client before the QueryTable reads it.
                Obj_Rs.CursorLocation = 3
                ' Cursor type 1 and lock type 3 are ADO's keyset cursor and optimistic locking. A
                ' failure here closes the open connection and shows the same message as a failed
                ' open.
                Obj_Rs.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Secured Loans' And $_ClosingBalance < 0", obj_Conn, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                If obj_Conn IsNot Nothing Then obj_Conn.Close()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming throws if the workbook already has a sheet with this name. The handler
                ' then retries with the current millisecond appended, e.g.
                ' LL_SecuredLoansWithDrBal_437.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_SecuredLoansWithDrBal"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_SecuredLoansWithDrBal" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            ' The query table writes the recordset starting at A1. The recordset and connection are
            ' closed once Refresh has copied the data onto the sheet, or when an earlier step fails.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Obj_Rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New DataSet
            qt.Refresh()
            Finally
            ' After this cleanup, an exception from the sheet setup or Refresh still continues to
            ' the outermost handler, which reports it.
            Obj_Rs.Close()
            obj_Conn.Close()
            obj_Conn = Nothing
            End Try

            Try
                '  Cell A1 selection
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Strips any "$" left from the query's field names in the header cells, before the
                ' four headers are written explicitly over row 1.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"
                ' Sheet Tab Color
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                ' Columns Auto-Width
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                'Vertical Alignment 
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                ' Left Alignment 
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Freeze
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Row 2 is selected before FreezePanes is set, so row 1 stays frozen and the
                ' headers remain visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                ' 1st Row setings
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    ' Comma style shows the closing balances in column D with thousands
                    ' separators.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' The AutoFilter turned on here is what the later row deletion and ShowAllData
                    ' act on.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                ' The used-range row count includes the header, so Check_Row = 2 means exactly one
                ' data row.
                Dim Check_Row As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.count
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    If Check_Row = 2 Then
                        Dim CheckValue As String = Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Value
                        ' With one data row, the row is kept only if the D2 text contains a minus
                        ' sign. An empty D2 yields Nothing, so Contains throws and the handler
                        ' skips the rest of this block.
                        If CheckValue.Contains("-") Then

                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & Check_Row & "").Select()
                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)

                        End If
                    Else
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            ' Marks each data row TRUE when its column D balance is negative. For
                            ' Check_Row = 5, the formula in E2 is
                            ' =IF(RC[-1]:R[3]C[-1]<0,TRUE,FALSE), and AutoFill extends it to E5,
                            ' shifting the relative references down one row per cell.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(RC[-1]:R[" & Check_Row - 2 & "]C[-1]<0,TRUE,FALSE)"
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & Check_Row & ""))
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & Check_Row & "").Select()
                            Globals.ThisAddIn.Application.Selection.Copy()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            ' Pasting values over the helper column fixes the formulas as plain
                            ' TRUE/FALSE, so Find can search for them as text.
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = False
                            Try
                                ' Find returns Nothing when no row reads FALSE, so Select throws.
                                ' The handler then removes the helper column and jumps past the
                                ' deletion, because every balance is already negative.
                                Globals.ThisAddIn.Application.Selection.Find(What:="False", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                            Catch ex As Exception
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                                GoTo Skip_Delete
                            End Try

                            ' The helper column is removed on every path, whether or not a FALSE
                            ' was found.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & Check_Row & "").Select()
                        ' Filtering column D to values above zero leaves only positive rows
                        ' visible. Deleting the selected rows 2 to Check_Row then removes just
                        ' those visible rows; for balances -500 and 200, only the 200 row goes.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & Check_Row & "").AutoFilter(Field:=4, Criteria1:=">0", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)

                    End If
Skip_Delete:
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' Clears the filter so the remaining rows show again. Excel raises an error if
                    ' no filter is active, which the handler ignores.
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Column C is deleted before column B, so removing B cannot shift Primary
                    ' Group into C before its own check.
                    If Chk_PrimaryGroup.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()

                    End If
                    If Chk_Parent.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try

                Try
                    ' If the first five cells of row 2 are all empty, no ledger survived, so the
                    ' whole sheet is cleared and replaced with a single message in A1.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' Formatting failures not caught by the inner handlers end here. Alerts are
                ' switched back on, but the user sees no message.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try

        Catch ex As Exception
            ' Anything not caught above, including a failed new sheet, rename or Refresh, is shown
            ' to the user with the exception text.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
