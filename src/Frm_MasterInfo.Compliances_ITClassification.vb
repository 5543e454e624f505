' Pulls the income tax classification master from a Tally company over ODBC into a new Excel
' worksheet and formats it as a report. A field list is built either from a fixed set or from a
' user-chosen list and joined into a SELECT on IncomeTaxClassificationList. The resulting ADO
' recordset is handed to an Excel QueryTable, which writes it from A1. After the refresh, headers
' are cleaned and renamed, the exempted flag becomes Yes/No, and layout, filter and shared naming
' and sorting helpers are applied. The handlers for connecting, querying, formatting and the whole
' routine each call EndProgressBar.
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports PRISAREX_PF.processThread
Imports System.ComponentModel
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads Rb_Default and Rb_Display_Flds when it runs, so the layout choice must already be set;
    ''' it writes the shared GFName, CurrentSheetName and cDs fields.
    ''' </summary>
    Sub Compliances_ITClassification()
        Try
            Dim GFields As String = Nothing
            Dim Gfrom As String = Nothing
            Dim qt As Excel.QueryTable
            If Rb_Default.Checked = True Then
                ' Each Tally field carries a $ prefix, and several get bracketed aliases so the
                ' recordset column names read as words; the $ signs left in the header row are
                ' stripped after the refresh.
                GFields = "$Name,$Category,$TaxType as [Tax Type],$Section,$ExemptionSection as [Exemption Section],$DeductionSection as [Deduction Section],$IsITExempted as [IS IT Exempted],$$Alias as [Alias]"
            ElseIf Rb_Display_Flds.Checked = True Then
                ' GFields starts as Nothing. If the list is empty, or neither option is checked,
                ' it stays Nothing, TrimEnd throws, and the outer handler ends the progress bar and
                ' shows the error.
                For i As Integer = 0 To TCAAT_DisplayFldList16.Count - 1
                    ' Each selected field is appended with a trailing comma, e.g. items "$Name"
                    ' and "$Category" give "$Name,$Category,", which TrimEnd then reduces to
                    ' "$Name,$Category".
                    GFields += TCAAT_DisplayFldList16.Item(i).ToString & ","
                Next
                GFields = GFields.TrimEnd(CChar(","))
            End If
            Gfrom = "IncomeTaxClassificationList"
            PRISAREX_PF.processThread.Show("Loading IT Classification List Results...Please Wait")
            Dim TallyCon As Object = Nothing
            Dim objRS As Object = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching
                ' the running process's bitness is opened.
                If IntPtr.Size = 4 Then
                    TallyCon = CreateObject("ADODB.Connection")
                    TallyCon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    TallyCon = CreateObject("ADODB.Connection")
                    TallyCon.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any failure creating or opening the connection closes the progress window, turns
                ' screen updating back on and reports Tally as not open.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim rslt As Integer = 1
            Try
                objRS = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is the ADO client-side cursor, and Open uses cursor type 1
                ' (keyset) with lock type 3 (optimistic), so the whole result is fetched into the
                ' recordset.
                objRS.CursorLocation = 3
                ' With the default layout the text sent is "Select $Name,$Category,... from
                ' IncomeTaxClassificationList ".
                objRS.Open("Select " & GFields & " from  " & Gfrom & " ", TallyCon, 1, 3)
                Try
                    HttpReplace()
                Catch ex1 As Exception
                End Try
            Catch ex As Exception
                ' Any failure of the query itself is reported with the same Tally message, after
                ' the connection is closed.
                If TallyCon IsNot Nothing Then TallyCon.Close()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                ' HttpReplace is called again here, whatever happened on the first call; errors
                ' from either call are ignored.
                HttpReplace()
            Catch ex As Exception
            End Try

            GFName = "IncomeTaxClassificationList"
            ' Sheets.Add inserts a sheet and makes it active, and every later ActiveSheet
            ' reference depends on it staying active.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_IncomeTaxClassificationList"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Renaming fails when a sheet with that name already exists, so the current
                ' millisecond (0 to 999) is appended, e.g. "Mst_IncomeTaxClassificationList_417".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_IncomeTaxClassificationList" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' The QueryTable is bound to the open recordset and anchored at A1 of the active
            ' sheet; Refresh writes field names to row 1 and data below, which is why the
            ' connection is closed only after it.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            qt.Refresh()
            TallyCon.Close()
            TallyCon = Nothing
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                ' Removes every $ from the header cells, from A1 to the last contiguous filled
                ' cell on the right, so "$Name" becomes "Name".
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                If Rb_Default.Checked = True Then
                    ' Headers are overwritten with fixed names in the same order as the default
                    ' field list.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Category"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Tax Type"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Section"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Exemption Section"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Deduction Section"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Is IT Exempted"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Alias"
                End If
                ' Column 7 holds the exempted flag only in the default field layout, so it is
                ' rewritten only for that layout. The range
                ' stops at the first blank cell below G2.
                If Rb_Default.Checked = True Then
                Globals.ThisAddIn.Application.Cells(2, 7).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                ' "-1" must be replaced before "1": with partial matching, doing "1" first would
                ' turn "-1" into "-Yes". Then 1 becomes Yes and 0 becomes No.
                Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                End If
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes the rows above it, keeping
                ' the header visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter is applied from A1 over the contiguous block around it; a failure
                    ' here is ignored.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try
                Try
                    ' Both helpers share one Try, so an error in HormoniseColName also skips
                    ' HormoniseWorksheetName, and neither error is reported.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' A blank row 2 means no data rows. The whole sheet is
                    ' cleared and replaced by a single message.
                    If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Rows(2)) = 0 Then
                        ' A1:XFD1048576 spans the full grid of a current-format worksheet;
                        ' ClearContents removes values but keeps formatting.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' Sorting errors are swallowed, leaving the sheet unsorted but otherwise
                    ' complete.
                    Sorting_Data()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' A formatting failure closes the progress window and restores alerts without any
                ' message, leaving the sheet partly formatted.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' Unexpected errors from anywhere else in the routine are shown with the raw exception
            ' text.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
