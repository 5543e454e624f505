' Loads the TDS rate master from the local Tally ODBC source into a new Excel worksheet and
' formats it as a report. Compliances_TDSRates picks the column list from the radio buttons and
' opens an ADODB connection whose DSN depends on process bitness. It runs a SELECT into a
' client-side recordset and hands that recordset to a QueryTable on a freshly added sheet. Once
' the refresh has run and the recordset and connection are closed, the sheet is reshaped: header
' dollar signs are stripped, flag values become Yes/No, default headers get readable names, and
' layout, filter and frozen panes are applied. Connection and query failures show a message and
' stop, while most later formatting failures are ignored.
Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Security
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net.Http
Imports Microsoft.Win32
Imports WinForms = System.Windows.Forms
Imports System.Data.OleDb
Imports Word = Microsoft.Office.Interop.Word
Imports System.Data.SqlClient
Imports iTextSharp.text
Imports iTextSharp
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser
Imports System.Linq
Imports System.Management
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The inner handler reports unexpected errors with ex.Message; the outer Try silently swallows
    ''' anything that still escapes.
    ''' </summary>
    Public Sub Compliances_TDSRates()
        Try
            Try
                Dim sColsDef As String = Nothing
                Dim sTblName As String = Nothing
                ' The eleven default fields are listed in the same order as the eleven header
                ' cells written later in default mode, so adding, removing or reordering a field
                ' here means changing those header cells too.
                If Rb_Default.Checked = True Then
                    sColsDef = "$TdsRateChallanCode,$TDSRateSection,$Notes,$SectionName,$AsOriginal,$IsActive,$MarkforDeletion,$IsForTCS,$Alterid,$SingleBillLimit,$$Alias"
                ElseIf Rb_Display_Flds.Checked = True Then
                    ' In display-field mode the user's list is joined with commas. If the list is
                    ' empty, sColsDef stays Nothing, TrimEnd throws, and the error message is
                    ' shown.
                    Dim z As Integer
                    For z = 0 To GlobalVariable1.TCAAT_DisplayFldList17.Count - 1
                        sColsDef &= GlobalVariable1.TCAAT_DisplayFldList17.Item(z).ToString & ","
                    Next
                    ' For a list of A and B the loop builds "A,B," and trimming gives "A,B".
                    sColsDef = sColsDef.TrimEnd(",")
                End If
                sTblName = "TDSRate"
                WINCER_PF.processThread.Show("Loading TDS Rate Results...Please Wait")
                Dim cCon As Object = Nothing
                Dim cRS As Object = Nothing
                ''''''''*****Create Connection
                Try
                    ' A 4-byte pointer means a 32-bit process and an 8-byte pointer means a 64-bit
                    ' one; each needs the DSN registered for its own driver bitness.
                    If IntPtr.Size = 4 Then
                        cCon = CreateObject("ADODB.Connection")
                        cCon.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        cCon = CreateObject("ADODB.Connection")
                        cCon.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Any failure to open the connection is reported as Tally not being open. The
                    ' progress bar is ended and screen updating is restored before the message is
                    ' shown.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Dim cnum As Integer = 1
                Try
                    cRS = CreateObject("ADODB.Recordset")
                    cRS.CursorLocation = 3 ' adUseClient
                    cRS.Open("Select " & sColsDef & " from  " & sTblName & " ", cCon, 1, 3) ' adOpenKeyset, adLockOptimistic
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A failed query closes the already opened connection before giving up, so no
                    ' connection is left open on this path.
                    If cCon IsNot Nothing Then cCon.Close()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                ' Records the table name in shared GlobalVariable1 state before the sheet is
                ' built.
                GlobalVariable1.GFName = "TDSRate"
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' Excel rejects a duplicate sheet name, so a second run throws here. The
                    ' fallback appends the current millisecond (0 to 999), e.g. Mst_TDSRate_457.
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Mst_TDSRate"
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Mst_TDSRate" & "_" & Now.Millisecond
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End Try
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try
                ' The open recordset itself serves as the QueryTable connection. Field names land
                ' in row 1 and records fill the rows below, starting at A1.
                Dim q As Excel.QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=cRS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                GlobalVariable1.cDs = New DataSet
                Try
                    ' Refresh copies the rows onto the sheet, so the recordset and connection are
                    ' no longer needed afterwards.
                    q.Refresh()
                Finally
                    ' The recordset and connection are closed once Refresh has finished, whether
                    ' or not it succeeded.
                    cRS.Close()
                    cCon.Close()
                    cCon = Nothing
                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Selects row 1 from A1 to the last contiguous filled header and removes every
                    ' "$" by part matching. For example, "$IsActive" becomes "IsActive" and
                    ' "$$Alias" becomes "Alias".
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Dim rng = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    rng.Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="",
                    LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    ' A used range such as "$A$1:$K$20" becomes "$A$2:$K$20", so the flag
                    ' replacement below skips the header row.
                    Dim m As String = Globals.ThisAddIn.Application.ActiveSheet.usedrange.address
                    m = m.Replace("$A$1", "$A$2")
                    Dim rng2 = Globals.ThisAddIn.Application.ActiveSheet.Range(m)
                    ' Whole-cell matching turns every data cell that holds exactly 1, -1 or 0 into
                    ' Yes or No, in every column except Alter Id and Single Bill Limit. "1" does
                    ' not match "-1" because the match is whole-cell.
                    For Each col As Excel.Range In rng2.Columns
                        ' Spaces are removed before comparing, so a header of either "Alterid" or
                        ' "Alter Id" is skipped. Those two columns keep their numbers.
                        Dim hdr As String = Replace(CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, col.Column).Value), " ", "")
                        If String.Equals(hdr, "Alterid", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(hdr, "SingleBillLimit", StringComparison.OrdinalIgnoreCase) Then Continue For
                        col.Replace(What:="1", Replacement:="Yes",
            LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows,
            MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        col.Replace(What:="-1", Replacement:="Yes",
            LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows,
            MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        col.Replace(What:="0", Replacement:="No",
            LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows,
            MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Next
                    ' Only default mode is renamed, because only there are the column positions
                    ' known. Display-field mode keeps the field names as returned.
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    If Rb_Default.Checked = True Then
                        Globals.ThisAddIn.Application.Cells(1, 1).value = "TDS Rate Challan Code"
                        Globals.ThisAddIn.Application.Cells(1, 2).value = "TDS Rate Section"
                        Globals.ThisAddIn.Application.Cells(1, 3).value = "Payment Type"
                        Globals.ThisAddIn.Application.Cells(1, 4).value = "Section Name"
                        Globals.ThisAddIn.Application.Cells(1, 5).value = "As Original"
                        Globals.ThisAddIn.Application.Cells(1, 6).value = "Is Active"
                        Globals.ThisAddIn.Application.Cells(1, 7).value = "Marked for Deletion"
                        Globals.ThisAddIn.Application.Cells(1, 8).value = "Is For TCS"
                        Globals.ThisAddIn.Application.Cells(1, 9).value = "Alter Id"
                        Globals.ThisAddIn.Application.Cells(1, 10).value = "Single Bill Limit"
                        Globals.ThisAddIn.Application.Cells(1, 11).value = "Alias"
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before freezing pins everything above it, keeping the header
                    ' row visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    ' Header-row formatting follows the general alignment above and overrides it
                    ' for row 1 only.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Try
                        ' In the default layout column J is Single Bill Limit, which gets Comma
                        ' number style. In display-field mode, J is whatever field happens to sit
                        ' there.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("J:J").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("I2:J2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Catch ex As Exception
                    End Try
                    Try
                        ' Turns on AutoFilter starting from A1 so each header gets a filter
                        ' dropdown.
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception
                    End Try
                    Try
                        ' Errors from these shared renaming helpers are ignored, leaving the sheet
                        ' as already formatted.
                        GlobalVariable1.HormoniseColName()
                        GlobalVariable1.HormoniseWorksheetName()
                    Catch ex As Exception
                    End Try
                    Try
                        ' The result counts as empty only when row 2 is blank. The whole sheet
                        ' is then cleared and replaced by one message.
                        If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Rows(2)) = 0 Then
                            ' Clears every cell of the full worksheet grid, including headers,
                            ' before writing the single message in A1.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                        End If
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    ' On success DisplayAlerts is left off; it is turned back on only by the
                    ' formatting error handler below.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                Catch ex As Exception
                    ' A formatting failure ends the progress bar and restores alerts without
                    ' showing any message, leaving the sheet partly formatted.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
            Catch ex As Exception
                ' Errors from earlier steps, such as an empty display-field list, end the progress
                ' bar and show the raw exception text.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Catch ex As Exception
        End Try
    End Sub
End Class
