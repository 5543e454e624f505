' Loads cost category master records from an ODBC data source into a new Excel worksheet and
' formats them as a report. CostCategory builds a column list, either a fixed default set or the
' fields in TCAAT_DisplayFldList14, and opens an ADODB connection whose DSN depends on process
' bitness. It runs a select into a client-side recordset. That recordset feeds an Excel QueryTable
' on a freshly added sheet, after which the recordset and connection are closed. The sheet is then
' relabelled, value-converted, aligned, filtered and frozen. If the connection or the query fails,
' the progress display ends and a message is shown before returning.
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient
Imports PRISAREX_PF.processThread
Imports System.Math
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports System.Net.Http
Imports System.Management
Imports System.ServiceProcess
Imports Newtonsoft.Json
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the Mst_CostCategory sheet end to end; GFName and CurrentSheetName are set before the
    ''' helper routines at the end run.
    ''' </summary>
    Sub CostCategory()
        Dim adoRS2 As Object, adoCon2 As Object, colname2 As String
        Try
            Dim testint1 As Integer
            Dim qt4 As Excel.QueryTable
            Dim TableName2 As String

            ' Starting from Nothing lets the &= loop build from an empty string; if neither option
            ' is checked, the select list stays empty.
            colname2 = Nothing
            TableName2 = Nothing
            If Rb_Default.Checked = True Then
                ' The ten fields map in order onto the ten readable headers written after the
                ' refresh, and their $ prefixes are stripped from the header row later.
                colname2 = "$Name,$AffectsStock,$AllocateRevenue,$AllocateNonRevenue,$Alterid,$_OpeningBalance,$_ClosingBalance,$_CreditTotals,$_DebitTotals,$$Alias "
            ElseIf Rb_Display_Flds.Checked = True Then
                ' Each field is appended with a trailing comma; for example, $Name and $Parent
                ' give "$Name,$Parent," and TrimEnd then leaves "$Name,$Parent".
                For i = 0 To TCAAT_DisplayFldList14.Count - 1
                    colname2 &= TCAAT_DisplayFldList14(i).ToString & ","
                Next
                colname2 = colname2.TrimEnd(",")
            End If
            TableName2 = "CostCategory"
            PRISAREX_PF.processThread.Show("Loading Cost Category Results...Please Wait")
            adoCon2 = Nothing : adoRS2 = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the bitness of the running host.
                If IntPtr.Size = 4 Then
                    adoCon2 = CreateObject("ADODB.Connection")
                    adoCon2.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    adoCon2 = CreateObject("ADODB.Connection")
                    adoCon2.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any failure to open the connection is reported as the source not being open, and
                ' screen updating is restored before leaving.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            testint1 = 1
            Try
                adoRS2 = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is a client-side cursor; Open uses cursor type 1 (keyset) and
                ' lock type 3 (optimistic).
                adoRS2.CursorLocation = 3
                Call adoRS2.Open("Select " & colname2 & " from  " & TableName2 & " ", adoCon2, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failed query closes the already opened connection before reporting and
                ' returning.
                EndProgressBar()
                If adoCon2 IsNot Nothing Then adoCon2.Close()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            GFName = "Cost Category"
            ' Sheets.Add makes the new sheet active, so every ActiveSheet reference below targets
            ' it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_CostCategory"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Renaming fails if a sheet named Mst_CostCategory already exists. The millisecond
                ' suffix then gives a different name, such as Mst_CostCategory_347.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_CostCategory" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' With the recordset as its connection, the QueryTable writes field names into row 1
            ' and records from row 2 when refreshed. This is why the recordset and connection are
            ' closed only after Refresh.
            qt4 = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=adoRS2, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            qt4.Refresh()
            adoRS2.Close
            ' Clearing both references keeps the outer handler's IsNot Nothing checks from closing
            ' objects that are already closed.
            adoRS2 = Nothing
            adoCon2.Close
            adoCon2 = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Extends from A1 to the last contiguous filled cell in row 1, so the $ removal
                ' touches only headers; a partial match strips every $, turning $$Alias into
                ' Alias.
                Dim xlrange5 = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                xlrange5.Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Default headers overwrite row 1 by column position, so they rely on the fixed
                ' field order above.
                If Rb_Default.Checked = True Then
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Affects Stock"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Allocated to Revenue"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Allocated to NonRevenue"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Altered By"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Credit Totals"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Debit Totals"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Alias"
                End If

                If Rb_Default.Checked = True Then
                ' B2:D2 extended down to the last contiguous value covers the three allocation and
                ' stock flag columns of the default layout. Whole-cell matching means the "1" pass
                ' leaves "-1" untouched, so both 1 and -1 become Yes and 0 becomes No.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select
                Dim xlrange6 = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown))
                xlrange6.Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                End If
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes everything above it, keeping
                ' the header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' Row 1 is centred and bolded after the sheet-wide left alignment, so headers
                ' differ from data.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' Selecting E2:J2 and widening it to whole columns right-aligns columns E to J
                    ' in full.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2:J2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:I").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    ' AutoFilter applied from A1 covers the contiguous block around it, so the
                    ' header row receives filter buttons.
                    Globals.ThisAddIn.Application.Range("A1").Select
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception

                End Try
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' If row 2 is empty, the query returned only headers. The whole sheet is
                    ' then cleared and replaced by a single message.
                    If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Rows(2)) = 0 Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' A formatting failure after the data has loaded ends the progress display without
                ' a message, leaving the loaded sheet in place.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' Any other error closes whichever ADO objects are still referenced, then shows the
            ' exception text.
            EndProgressBar()
            If adoRS2 IsNot Nothing Then adoRS2.Close()
            If adoCon2 IsNot Nothing Then adoCon2.Close()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
