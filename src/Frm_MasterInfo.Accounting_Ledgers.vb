' Pulls the list of all ledgers from an ODBC data source through ADO and lays it out as a
' formatted, filterable worksheet in the active Excel workbook. Accounting_Ledgers first builds a
' column list, either a fixed default set or the fields held in
' GlobalVariable1.TCAAT_DisplayFldList. It then opens a connection and recordset and feeds the
' recordset into a QueryTable on a newly added sheet. After the refresh the header row is cleaned
' and, in default mode, relabeled and formatted column by column, before the shared
' GlobalVariable1 helpers and Sorting_Data run. The default field order, the hard-coded header
' labels and the column letters must stay in step.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Windows
Imports System.Data.DataTableExtensions
Imports WINCER_GRD
Imports System.ComponentModel.Design
Imports System.Data.OleDb
Imports System.Runtime.InteropServices.Marshal
Imports System.Text.RegularExpressions
Imports WINCER_PF
Imports System.Net.Http
Imports Newtonsoft
Imports Newtonsoft.Json
Imports WINCER_Tab.CustomTabControl
Imports System.Management
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Connection and query failures end the progress display, show a message and return. Most
    ''' later formatting steps swallow their own errors, so a partly formatted sheet is still kept.
    ''' </summary>
    Public Sub Accounting_Ledgers()
        Try
            Dim selQry As String = Nothing
            Dim SOURCE_TABLENAME As String = Nothing

            ' Default mode selects 29 fixed fields. Aliased ones get readable headers, while
            ' unaliased ones such as $AlteredBy rely on the header cleanup and relabeling further
            ' down.
            If Rb_Default.Checked = True Then
                selQry = "$Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group],$OpeningBalance as [Opening Balance], " & _
                         "$_ClosingBalance as [Closing Balance],$_OnAccountValue as [On Account Value], $_CashInFlow as [Cash InFlow], " & _
                         "$_CashOutFlow as [Cash OutFlow],$_ThisYearBalance as [This Year Balance], $_PrevYearBalance as [Previous Year Balance], " & _
                         "$_ThisQuarterBalance as [This Quarter Balance],$_PrevQuarterBalance as [Previous Quarter Balance], $AlteredOn as [Altered On],$AlteredBy," & _
                         "$CreditLimit as [Credit Limit],$CreatedDate,$CreatedOn,$$Alias,$_HSNDescription as [HSNDescription], $_HSNCode as [HSNCode], $_IntegratedTax as [IGST], $_CentralTax as [CGST], $_StateTax as [SGST], $_Cess as [Cess], $TypeOfUpdateActivity," & _
                         " $ObjectUpdateAction, $IsDeleted, $IsSecurityOnWhenEntered, $UpdatedDateTime"
            ElseIf Rb_Display_Flds.Checked = True Then

                ' Each field gets a trailing comma that is trimmed after the loop; for example
                ' {"$Name", "$Parent"} builds "$Name,$Parent," and then becomes "$Name,$Parent".
                For DisplayFldIter As Integer = 0 To GlobalVariable1.TCAAT_DisplayFldList.Count - 1
                    selQry &= GlobalVariable1.TCAAT_DisplayFldList.Item(DisplayFldIter).ToString() & ","
                Next
                ' An empty field list leaves selQry as Nothing because the loop never ran, so the
                ' user is told and no connection is opened.
                If selQry Is Nothing Then
                    MessageBox.Show("Please select at least one field to display.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                selQry = selQry.TrimEnd(",")
            End If
            SOURCE_TABLENAME = "ListofAllLedgers"

            ' Each early exit after this point ends the progress display through
            ' GlobalVariable1.EndProgressBar.
            Call WINCER_PF.processThread.Show("Loading List of Ledgers Results...Please Wait")

            Dim currentConnexion = Nothing
            Dim Resultset = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The data source name
                ' is chosen to match, because an ODBC DSN must be registered for the same bitness
                ' as the process that uses it.
                If (IntPtr.Size = 4) Then
                    currentConnexion = CreateObject("ADODB.Connection")
                    currentConnexion.Open("DSN=TallyODBC_9000;")
                ElseIf (IntPtr.Size = 8) Then
                    currentConnexion = CreateObject("ADODB.Connection")
                    currentConnexion.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any failure to open the connection is taken to mean the source application is
                ' not running. Screen updating is switched back on before leaving.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            Dim cnt As Integer = 1

            Try
                Resultset = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is adUseClient, and the Open arguments 1 and 3 are adOpenKeyset
                ' and adLockOptimistic, giving a client-side cursor over the ledger table.
                Resultset.CursorLocation = 3
                Resultset.Open("Select " & selQry & " from  " & SOURCE_TABLENAME & " ", currentConnexion, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' The connection is closed here because the Finally further down is never reached
                ' on this path.
                currentConnexion.Close()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            GlobalVariable1.GFName = "List of Ledgers"
            ' Sheets.Add makes the new sheet active, and every later step works on ActiveSheet, so
            ' no step may activate another sheet before the end.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_All_ListofLedgers"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Renaming fails when a sheet with that name already exists, so the current
                ' millisecond (0 to 999) is appended, as in Mst_All_ListofLedgers_457.
                ' CurrentSheetName records whichever name was applied.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_All_ListofLedgers" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            ' The QueryTable takes the open ADO recordset directly as its connection and writes
            ' headers and rows starting at A1 of the active sheet.
            Dim newCon As QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index). _
                                       QueryTables. _
                                       Add(Connection:=Resultset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index) _
                                       .Range("A1"))
            GlobalVariable1.cDs = New DataSet
            Try
                ' Refresh copies the recordset into the sheet, and the Finally closes the
                ' connection whether or not it succeeds. A failed refresh then falls through to
                ' the outer handler, which shows the error text.
                newCon.Refresh()
            Finally
                currentConnexion.Close()
                currentConnexion = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects from A1 to the last contiguous filled cell on the right, which is the
                ' header row written by the refresh.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Any header that still carries the '$' field prefix loses it. In display-field
                ' mode this is the only header cleanup, since no labels are rewritten there.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Labels are written by position, so column n must match the nth field of the
                ' default query; for example, column 27 relabels $IsDeleted as Deleted.
                If Rb_Default.Checked = True Then
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "On Account Value"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Cash InFlow"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Cash OutFlow"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "This Year Balance"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Previous Year Balance"
                    Globals.ThisAddIn.Application.Cells(1, 11).value = "This Quarter Balance"
                    Globals.ThisAddIn.Application.Cells(1, 12).value = "Previous Quarter Balance"
                    Globals.ThisAddIn.Application.Cells(1, 13).value = "Altered On"
                    Globals.ThisAddIn.Application.Cells(1, 14).value = "Altered By"
                    Globals.ThisAddIn.Application.Cells(1, 15).value = "Credit Limit"
                    Globals.ThisAddIn.Application.Cells(1, 16).value = "Created Date"
                    Globals.ThisAddIn.Application.Cells(1, 17).value = "Created On"
                    Globals.ThisAddIn.Application.Cells(1, 18).value = "Alias"
                    Globals.ThisAddIn.Application.Cells(1, 19).value = "HSNDescription"
                    Globals.ThisAddIn.Application.Cells(1, 20).value = "HSNCode"
                    Globals.ThisAddIn.Application.Cells(1, 21).value = "IGST"
                    Globals.ThisAddIn.Application.Cells(1, 22).value = "CGST"
                    Globals.ThisAddIn.Application.Cells(1, 23).value = "SGST"
                    Globals.ThisAddIn.Application.Cells(1, 24).value = "Cess"
                    Globals.ThisAddIn.Application.Cells(1, 25).value = "TypeOfUpdateActivity"
                    Globals.ThisAddIn.Application.Cells(1, 26).value = "ObjectUpdateAction"
                    Globals.ThisAddIn.Application.Cells(1, 27).value = "Deleted"
                    Globals.ThisAddIn.Application.Cells(1, 28).value = "SecurityOnWhenEntered"
                    Globals.ThisAddIn.Application.Cells(1, 29).value = "UpdatedDateTime"
                End If

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                ' Selecting row 2 before FreezePanes freezes everything above it, keeping the
                ' header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' Autofit runs again because the header row has just been made bold and centered,
                ' which can change the widths it needs.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                If Rb_Default.Checked = True Then
                Try
                    ' Column letters follow the default layout: D:M hold balances and Altered On,
                    ' and O holds Credit Limit. This runs only in default mode, where that
                    ' layout applies.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2:M2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("O2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Catch ex As Exception
                End Try

                ' Comma style covers D:L, Opening Balance through Previous Quarter Balance, but
                ' not M, which holds Altered On and is only right-aligned.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:L").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("O").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Catch ex As Exception
                End Try
                ' Column S is HSNDescription, kept left-aligned. T:X hold HSNCode, IGST, CGST,
                ' SGST and Cess and are right-aligned, but only U:X, the four tax columns, get
                ' Comma style.
                Globals.ThisAddIn.Application.ActiveSheet.Range("S2").Select
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("T2:X2").Select
                Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("U:X").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                End If

                Try
                    ' AutoFilter on A1 applies to the contiguous region around it, covering the
                    ' header row and every returned row.
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception

                End Try

                Try
                    ' Called once the layout is complete; any exception from either call is
                    ' ignored and processing continues.
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' Empty cells A2 through E2 are taken to mean the query returned no rows. All
                    ' five checks are evaluated, because And does not short-circuit.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value Is Nothing Then
                        ' Clears the whole grid, A1 through XFD1048576, so the sheet shows only
                        ' the message instead of headers with nothing under them.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"

                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' Sorting_Data is called last, after any empty-result message has been
                    ' written; errors from it are ignored.
                    Sorting_Data()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ex As Exception
                ' A failure in a formatting step without its own handler lands here. The progress
                ' display is ended and alerts are restored without a message, so the sheet stays
                ' as far as it got.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' Anything not caught by the inner handlers, including a failed QueryTable refresh,
            ' ends the progress display and shows the exception text.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
