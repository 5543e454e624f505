' Reads Tally ledgers whose primary group is Duties & Taxes, whose name contains GST and whose
' closing balance is non-zero, and lays them out as a formatted table on a new Excel worksheet. An
' ADO connection and recordset are opened first. The recordset then feeds an Excel QueryTable on
' the new sheet, and both are closed as soon as the refresh ends. Header text, number style,
' filters and frozen panes are applied next, and the Chk_PrimaryGroup and Chk_Parent checkboxes
' decide which columns stay. The final sheet name goes into the shared CurrentSheetName. The
' form-level cDs is replaced with an empty DataSet.
Imports T_CAAT.GlobalVariable1
Imports System.Xml
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D

Imports WINCER_GRD.GRD
Imports Newtonsoft.Json
Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.Office.Core

Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form


#Region "Company Law"

    Private Sub GSTLiabilityDuringYear()
        Try

            Dim xlQueryTable1 As Microsoft.Office.Interop.Excel.QueryTable ' Query table
            Dim conn As Object = Nothing
            Dim rs As Object = Nothing
            Dim i As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching
                ' the process bitness is chosen. A failed Open ends the method here with nothing
                ' created.
                If IntPtr.Size = 4 Then
                    conn = CreateObject("ADODB.Connection")
                    conn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    conn = CreateObject("ADODB.Connection")
                    conn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try
            i = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' Arguments 1 and 3 in the Open call below are the ADO keyset cursor and
                ' optimistic lock. The column aliases become the sheet headers after the refresh.
                rs.CursorLocation = 3 ' adUseClient
                rs.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers " &
                    "Where $_PrimaryGroup = 'Duties & Taxes' And $Name Contains 'GST' And $_ClosingBalance <> 0", conn, 1, 3)
                Try
                    Call HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' Only the recordset failed at this point, so the already open connection is
                ' closed before exiting.
                conn.Close()
                Exit Sub
            End Try
            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' Renaming throws if a sheet with this name already exists. The fallback then adds
                ' the current millisecond, for example "LL_GSTAcctDuringYear_417".
                ' CurrentSheetName records whichever name was applied.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_GSTAcctDuringYear"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_GSTAcctDuringYear_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Call Delimiters()
            Catch ex As Exception

            End Try


            'Q1 Query Table
            Try
                ' The query table writes headers and rows from A1 of the active sheet. A Refresh
                ' error skips all formatting below and reaches the outer Catch.
                xlQueryTable1 = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                xlQueryTable1.Refresh()
            Finally
                ' The Finally closes the recordset and connection whether or not Refresh
                ' succeeded, because the rows are already in the sheet.
                rs.Close()
                conn.Close()
            End Try
            conn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects the contiguous header cells from A1 rightward and strips any "$". The
                ' next four lines then overwrite the first four headers with fixed titles anyway.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"

                ' Provide the color code for tab colour Formatting.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes keeps row 1, the header, fixed while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True  'to freeze rows.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Column D is still Closing Balance here because no column has been deleted
                    ' yet.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()

                Catch ex As Exception

                End Try

                Try
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' C is deleted before B on purpose. If B were removed first, Primary Group
                    ' would shift into B and deleting C would then remove Closing Balance.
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
                    ' Cells in columns 1 to 5 of row 2 are all empty only when the query returned
                    ' no ledger rows. In that case the whole grid is cleared and a single message
                    ' is written in A1.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

                    End If

                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' The success path leaves DisplayAlerts off. Only the Catch below turns it back
                ' on.
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' Any formatting error that the smaller Try blocks did not absorb lands here. The
                ' rows already fetched stay on the sheet.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try


        Catch ex As Exception
            ' This catches failures outside the inner handlers, including a failed Refresh. The
            ' recordset and connection were already closed by the Finally.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

#End Region


End Class
