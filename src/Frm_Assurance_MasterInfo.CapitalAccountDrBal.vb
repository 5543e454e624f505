' Builds a worksheet listing ledgers in the Capital Account primary group whose closing balance is
' negative, pulled over ODBC through ADO. CapitalAccountDrBal opens the connection, runs the query
' into a new sheet through a QueryTable, then formats the sheet and drops rows whose balance does
' not test negative. It writes CurrentSheetName, reads the Chk_PrimaryGroup and Chk_Parent
' checkboxes to decide which columns stay, and calls EndProgressBar on each failure exit.
Imports Microsoft.Office.Interop
Imports System
Imports System.Drawing

Imports System.Data.OleDb
Imports System.Data
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic
Imports Microsoft.Office.Interop.Excel
Imports System.Management.ManagementClass
Imports System.Management.ManagementObject
Imports System.Management
Imports Microsoft.Win32
Imports System.Reflection.Missing
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Microsoft.Office.Interop.Excel.Range
Imports Newtonsoft
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Win32.TaskScheduler
Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every failure ends the progress bar. The early exits also turn screen updating back on, so
    ''' the spreadsheet is not left frozen.
    ''' </summary>
    Private Sub CapitalAccountDrBal()
        Try
            Dim conn As Object = Nothing
            Dim rs As Object = Nothing
            Dim i As Integer
            Dim QT As QueryTable


            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the data source
                ' name matching the process bitness is opened. An ODBC driver is only visible to
                ' processes of its own bitness.
                If IntPtr.Size = 4 Then
                    conn = CreateObject("ADODB.Connection")
                    conn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    conn = CreateObject("ADODB.Connection")
                    conn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection means no data source is reachable, so the method stops
                ' before any sheet is created.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' Failures from HttpReplace are deliberately ignored here and after each later call,
            ' so they never stop the export.
            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try

            i = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, and the 1, 3 passed to Open are adOpenKeyset and
                ' adLockOptimistic. A client-side cursor holds the rows locally for the QueryTable
                ' to read.
                rs.CursorLocation = 3
                ' The filter returns only ledgers whose primary group is Capital Account and whose
                ' closing balance is below zero. The aliases fix the four column titles in this
                ' order.
                rs.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Capital Account' And $_ClosingBalance < 0", conn, 1, 3)
                Try
                    Call HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failed query closes the connection it opened before reporting, so no ADO
                ' connection is left open.
                conn.Close()
                conn = Nothing
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try


            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Excel rejects a duplicate sheet name, for example when the report is run twice.
                ' The fallback appends the current millisecond (0 to 999), giving a name such as
                ' LL_CapitalAcsWithDrBal_437.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_CapitalAcsWithDrBal"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_CapitalAcsWithDrBal_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                Call Delimiters()
            Catch ex As Exception

            End Try

            ' The QueryTable is bound to the open recordset and anchored at A1 of the sheet just
            ' added. Refresh copies the rows in, after which the recordset and connection are no
            ' longer needed and are closed.
            QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New System.Data.DataSet
            QT.Refresh()
            rs.Close()
            conn.Close()
            conn = Nothing

            Try


                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select



                ' Strips any "$" left in the header row, from A1 to the last filled cell on its
                ' right. The four titles are then written explicitly, so the headers always read
                ' the same.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                ' Selecting row 2 before freezing panes locks row 1, so the headers stay visible
                ' while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True



                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select


                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter


                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True


                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try

                    ' Column D holds the closing balance. The Comma style and right alignment
                    ' format it as an amount, and a failure here only skips the formatting.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception

                End Try

                Try
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex As Exception

                End Try


                Dim userrows As Integer
                ' UsedRange row count includes the header. A value of 2 means exactly one data
                ' row, which is handled by reading D2 directly instead of by a helper column.
                userrows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count


                Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    If userrows = 2 Then
                        Dim conditionstext As String
                        conditionstext = Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Value

                        ' A single row is kept only if its balance text contains a minus sign. For
                        ' example "-1500" stays, while "1500" deletes row 2.
                        If conditionstext.Contains("-") Then

                        Else

                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & userrows & "").Select
                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)


                        End If
                    Else
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                            ' Builds a temporary TRUE/FALSE test of column D against zero in
                            ' column E, filled down to the last row and pasted as values, so the
                            ' Find below searches plain text.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(RC[-1]:R[" & userrows - 2 & "]C[-1]<0,TRUE,FALSE)"
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & userrows))
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & userrows & "").Select
                            Globals.ThisAddIn.Application.Selection.Copy
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = False
                            Try
                                ' If no "False" exists, Find returns Nothing and Select throws.
                                ' The catch then removes the helper column and jumps to over4,
                                ' leaving every row in place.
                                Globals.ThisAddIn.Application.Selection.Find(What:="False", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                            Catch ex As Exception
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                                GoTo over4
                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & userrows & "").Select
                        ' The filter on column D (balance above zero) runs while rows 2 to
                        ' userrows are still selected, so the Delete that follows acts on those
                        ' rows under the filter.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & userrows & "").AutoFilter(Field:=4, Criteria1:=">0", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)

                    End If
over4:
                    ' All branches, including the jump from the Find failure, arrive here.
                    ' ShowAllData clears the filter, and an error when no filter is active is
                    ' swallowed by the surrounding catch.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Column C is removed before B on purpose. Deleting B first would shift
                    ' Primary Group into B, and the C delete would then remove Closing Balance.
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
                    ' An empty row 2, in every column that could still hold data, means nothing
                    ' survived. The whole sheet is cleared and replaced by a bold "No Records
                    ' Found" note in A1.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                         Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                         Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                         Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                         Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                        Globals.ThisAddIn.Application.Selection.Font.Bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' Formatting errors end the progress bar and restore alerts, but stay silent. The
                ' sheet keeps whatever was already written to it.
                EndProgressBar()

                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' Any error not caught by an inner block is shown to the user by its message text.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub


End Class
