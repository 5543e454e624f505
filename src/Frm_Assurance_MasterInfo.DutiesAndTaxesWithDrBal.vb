' Pulls every ledger in the 'Duties & Taxes' primary group whose closing balance is below zero
' from an ODBC ledger source into a new Excel worksheet, then formats, prunes and trims that
' sheet. Control runs in a fixed order: open the connection, open an ADO recordset, add and name a
' sheet, bind a QueryTable to the recordset, refresh it, format the headers, remove rows by
' closing balance, drop optional columns, and finally replace an empty result with a message.
' Every step after the sheet is added works on the active sheet. The method writes the form fields
' CurrentSheetName and cDs and reads the Chk_Parent and Chk_PrimaryGroup checkboxes.
Imports WINCER_Tab
Imports WINCER_Tab.CustomTabControl
Imports WINCER_PF_Project.DGV_PF
Imports WINCER_GRD
Imports WINCER_PF
Imports System.Drawing.Color
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports System.Security.Cryptography
Imports System.Threading
Imports Mixpanel
Imports Newtonsoft.Json

Imports System.Net.Http
Imports Newtonsoft.Json.Linq
Imports Microsoft.Win32.TaskScheduler
Imports Task = System.Threading.Tasks.Task
Imports System.Management

Imports System.Text.RegularExpressions


Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

#Region "Masters"

    'Ledger
    Private Sub DutiesAndTaxesWithDrBal()
        ' Declared outside the outer Try so the final Catch can still close a connection left open
        ' by any later failure.
        Dim Conn As Object = Nothing
        Try

            Dim rs As Object = Nothing

            Try

                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching
                ' the process bitness is chosen.
                If IntPtr.Size = 4 Then
                    Conn = CreateObject("ADODB.Connection")
                    Conn.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then
                    Conn = CreateObject("ADODB.Connection")
                    Conn.Open("DSN=TallyODBC64_9000;")
                End If


            Catch ex As Exception

                EndProgressBar()

                ' A failed Open ends the progress bar, tells the user, sets ScreenUpdating back to
                ' True and leaves before any sheet is created.
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub

            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Dim connStatus As Integer = 1
            ' The body runs at most once: a successful Open leaves through Exit Do, and a failure
            ' leaves the whole method.
            Do While (connStatus <> 0)

                Try

                    rs = CreateObject("ADODB.Recordset")

                    ' 3 is the ADO client-side cursor, which keeps the recordset readable by Excel
                    ' once it is handed to the QueryTable.
                    rs.CursorLocation = 3

                    ' Only Duties & Taxes ledgers with a closing balance below zero are fetched.
                    ' The column order here fixes the A to D layout that the rest of the method
                    ' relies on.
                    rs.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Duties & Taxes' And $_ClosingBalance < 0", Conn, 1, 3)

                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                    Exit Do
                Catch ex As Exception

                    EndProgressBar()

                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    ' State 0 means closed, so only an opened connection is closed before
                    ' returning.
                    If Conn IsNot Nothing AndAlso Conn.State <> 0 Then Conn.Close()
                    Exit Sub

                End Try
            Loop

            Try
                HttpReplace()
            Catch ex As Exception

            End Try


            ' Adding a sheet makes it the active sheet, and every later step addresses
            ' ActiveSheet, so nothing in between may switch sheets.
            With Globals.ThisAddIn.Application.ActiveWorkbook
                .Sheets.Add()
            End With

            Try

                With Globals.ThisAddIn.Application.ActiveSheet
                    ' Excel rejects a duplicate sheet name, so the Catch retries with the current
                    ' millisecond appended, for example LL_DutiesTaxesWithDrBal_437, and stores
                    ' whichever name succeeded in CurrentSheetName.
                    .Name = "LL_DutiesTaxesWithDrBal"
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End With


            Catch ex As Exception
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Name = "LL_DutiesTaxesWithDrBal_" & Now.Millisecond
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End With
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try


            Dim QueryT As Microsoft.Office.Interop.Excel.QueryTable

            ' The QueryTable reads from the recordset and writes its field names and rows starting
            ' at A1 of the new sheet.
            QueryT = CType(Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1")), Microsoft.Office.Interop.Excel.QueryTable)

            ' cDs is replaced with a new, empty DataSet each time this runs.
            cDs = New DataSet

            ' Refresh must run before the connection is closed, because the recordset depends on
            ' it for its data.
            QueryT.Refresh()
            Conn.Close()
            Conn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))
                    .Select()
                End With
                ' Strips "$" from the header cells, from A1 through the last filled cell to its
                ' right.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Fixed captions are written over A1:D1 in the same order as the SELECT list, so
                ' the headers do not depend on the field names returned.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                With Globals.ThisAddIn.Application.ActiveSheet.UsedRange
                    .VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.Columns("A")
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                End With

                ' Freezing panes with row 2 selected keeps the header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                    .VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                End With
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    ' Column D holds the closing balance, shown in Comma style and right-aligned.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception
                End Try


                Try

                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()


                Catch ex As Exception

                End Try

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                ' Counts the header as well, so a header and three ledgers give 4.
                Dim TotalRowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' A count of 2 means one data row, which is kept only when the text of its
                    ' closing balance in D2 contains a minus sign and is deleted otherwise.
                    If TotalRowCount = 2 Then
                        Dim CountVal As String = Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Value

                        If CountVal.Contains("-") = True Then
                        Else

                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & TotalRowCount & "").Select()
                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)

                        End If

                    Else
                        Try

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()

                            ' The formula's range begins at column D on its own row and reaches
                            ' TotalRowCount - 2 rows further down; with TotalRowCount 5, E2 reads
                            ' D2:D5.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(RC[-1]:R[" & TotalRowCount - 2 & "]C[-1]<0,TRUE,FALSE)"

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            ' Filling down shifts the relative references, so each row's E cell
                            ' tests from its own D cell onward.
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & TotalRowCount))

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & TotalRowCount & "").Select()
                            Globals.ThisAddIn.Application.Selection.Copy()

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            ' Pasting the values over the formulas freezes the TRUE and FALSE
                            ' results before column E is later deleted.
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = Nothing

                            Try
                                ' When no cell in the pasted selection reads False, Find returns
                                ' Nothing and Select throws, so the Catch deletes column E and
                                ' jumps past the row deletion, leaving every row in place.
                                Globals.ThisAddIn.Application.Selection.Find(What:="False", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()

                            Catch ex As Exception
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                                GoTo SelectFirstCell
                            End Try

                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()

                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                        End Try

                        ' Rows 2 to the last row are selected before the filter is applied, and
                        ' the Delete below acts on that selection while column D is filtered to
                        ' values above zero.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & TotalRowCount & "").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & TotalRowCount & "").AutoFilter(Field:=4, Criteria1:=">0", Operator:=Microsoft.Office.Interop.Excel.XlAutoFilterOperator.xlAnd)

                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)

                    End If

' Reached both by falling through and by the GoTo above; ShowAllData clears any remaining filter
' so the kept rows are visible.
SelectFirstCell:
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' Column C is removed before column B, because deleting B first would shift
                    ' Primary Group into C and the wrong column would be dropped.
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
                    ' And evaluates all five cells; when row 2 is blank from A to E, no ledger
                    ' rows remain.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' A1:XFD1048576 covers the whole worksheet grid, so every cell is cleared
                        ' before the message is written.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").select()

                        Globals.ThisAddIn.Application.Selection.ClearContents()

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If

                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' A failure in the formatting block ends the progress bar, turns alerts back on
                ' and leaves without a message, keeping whatever the sheet holds at that point.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
        Catch ex As Exception
            EndProgressBar()
            ' Closes the connection only when it was opened and not yet closed, then reports the
            ' error text to the user.
            If Conn IsNot Nothing AndAlso Conn.State <> 0 Then Conn.Close()
            MessageBox.Show("Unable to generate the report: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

#End Region

#Region "Transactions"

#End Region

End Class
