' Handles a ribbon button click that, after a Yes/No prompt, pulls the TDS rate table from Tally
' over ODBC and lays it out as a formatted worksheet. The steps run in order: open an ADO
' connection through a DSN chosen by process bitness, open a client-side recordset on a fixed
' SELECT, and fill shared activity-log globals unless a rerun flag is set. It then adds a new
' sheet, binds the recordset to an Excel QueryTable and refreshes it. The sheet is cleaned up
' afterwards: flag columns become Yes/No, headers are renamed, and alignment, number style, frozen
' panes and AutoFilter are applied. Screen updating and alerts are switched off for the run and
' turned back on before the method returns.
Imports System.Diagnostics
Imports System.Threading.Thread
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Ribbon
Imports WINCER_PF
Imports System.Security.Cryptography
Imports System.Net.Http

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Every step after the prompt sits in nested Try blocks. Most cosmetic steps swallow their own
    ''' errors so the import still finishes, while a failed connection or query ends the method
    ''' early with a message.
    ''' </summary>
    Private Sub Compliances_TDSRates_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Compliances_TDSRates.Click

        Try
            ' Answering anything but Yes goes straight to the Else branch, which only turns alerts
            ' and screen updating back on.
            Dim rst_TDSRateChallan As DialogResult = MessageBox.Show("Do you want to import ""TDS Rates"" from Tally? ", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            If rst_TDSRateChallan = System.Windows.Forms.DialogResult.Yes Then
                ' Turned off so the many Select and Replace calls below neither redraw the screen
                ' nor raise Excel prompts; each exit path turns both back on.
                Application.ScreenUpdating = False
                Application.DisplayAlerts = False
                Dim xmlPTVAL As Object = Nothing
                Try
                    Dim QryField As String = Nothing
                    Dim QryTable As String = Nothing

                    ' define the input
                    QryField = "$TdsRateChallanCode,$TDSRateSection,$Notes,$SectionName,$AsOriginal,$IsActive,$MarkforDeletion,$IsForTCS,$Alterid,$SingleBillLimit"
                    QryTable = "TDSRate"
                    ' Each exit below calls EndProgressBar, including the early Exit Sub paths, so
                    ' the bar started here is always closed.
                    Call STartProgressBar()
                    Dim QueryTableObj As Excel.QueryTable

                    Dim xmlobj As Object = Nothing
                    Try
                        ' detect bitness of current Excel process and choose ODBC
                        ' reference accordingly
                        ' (this write-up here for Excel 'living in 32bit registry view'
                        ' while running on Win7-x64: http://support.microsoft.com/kb/896459)
                        If IntPtr.Size = 4 Then
                            ' 32-bit
                            xmlPTVAL = CreateObject("ADODB.Connection")
                            ' IntPtr.Size is 4 in a 32-bit process, which selects this DSN, and 8
                            ' in a 64-bit process, which selects the one below. A failed Open
                            ' falls into the Catch that reports Tally as not open.
                            xmlPTVAL.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            ' 64-bit
                            xmlPTVAL = CreateObject("ADODB.Connection")
                            xmlPTVAL.Open("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As Exception
                        ' Connecting failed, so the progress bar is closed and both Excel flags
                        ' are restored before leaving.
                        Call HttpReplace()
                        Call EndProgressBar()
                        Application.ScreenUpdating = True
                        Application.DisplayAlerts = True
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                    Dim CheckIndex As Integer = 1
                    Try
                        xmlobj = CreateObject("ADODB.Recordset")
                        ' 3 is adUseClient, so the result is fetched to the client side. The Open
                        ' call below asks for a keyset cursor (1) and optimistic locking (3).
                        xmlobj.CursorLocation = 3

                        ' The statement sent is "Select $TdsRateChallanCode,...,$SingleBillLimit
                        ' from  TDSRate ". Its ten fields fill columns A to J in that order.
                        xmlobj.Open("Select " & QryField & " from  " & QryTable & " ", xmlPTVAL, 1, 3)

                        Try
                            Call HttpReplace()
                        Catch ex As Exception

                        End Try

                    Catch ex As Exception
                        Call HttpReplace()
                        Call EndProgressBar()
                        Application.ScreenUpdating = True
                        Application.DisplayAlerts = True
                        ' The connection opened above is still held at this point, so it is closed
                        ' before leaving.
                        If xmlPTVAL IsNot Nothing Then xmlPTVAL.Close()
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try

                    Try
                        Call HttpReplace()
                    Catch ex As Exception

                    End Try

                    'Starting : Full Table Refresh Process


                    GFName = "TDSRate"

                    Try

                        ' When the status is "Yes", the activity-log setup is skipped. Otherwise
                        ' the activity-log globals are filled and TCAAT_AddTo_Table(1) is called.
                        If TCAAT_Rerun_Status = "Yes" Then

                        Else

                            Try
                                Call GetCompanyName()
                            Catch ex As Exception
                            End Try

                            ' Copies the current gReFirstFld and gReSecFld into the activity-log
                            ' globals.
                            ALgReActualFuncName = "TDSRate"
                            ALgReFirstFld = gReFirstFld
                            ALgReSecFld = gReSecFld

                            ' Each lookup has its own Try. With no active workbook or sheet, the
                            ' matching global keeps its previous value and the next lookup still
                            ' runs.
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

                            Call TCAAT_AddTo_Table(1)

                        End If


                    Catch ex As Exception

                    End Try

                    'Ending : Full Table Refresh Process

                    Application.ActiveWorkbook.Sheets.Add
                    ' Sheets.Add makes the new sheet active, so ActiveSheet refers to it here.
                    ' Renaming fails if a TDSRate sheet already exists, and the fallback then
                    ' appends the current millisecond, e.g. TDSRate_537.
                    Try
                        Application.ActiveSheet.Name = "TDSRate"
                    Catch ex As Exception
                        Application.ActiveSheet.Name = "TDSRate" & "_" & Now.Millisecond
                    End Try
                    Try
                        Call Delimiters()
                    Catch ex As Exception
                    End Try
                    ' The recordset becomes the QueryTable's source and is written from A1 of the
                    ' new sheet. Refresh writes the field names to row 1 and the data rows below
                    ' them.
                    QueryTableObj = Application.Worksheets(Application.ActiveSheet.index).QueryTables.Add(Connection:=xmlobj, Destination:=Application.Worksheets(Application.ActiveSheet.index).Range("A1"))
                    GlobalVariable1.cDs = New System.Data.DataSet
                    QueryTableObj.Refresh()
                    ' The connection is closed only after Refresh, because the QueryTable reads
                    ' the rows through it.
                    xmlPTVAL.Close()
                    xmlPTVAL = Nothing

                    Try
                        Application.DisplayAlerts = False
                        Application.Cells(1, 1).select
                        ' Selects the contiguous header cells from A1 rightward, where the field
                        ' names still carry the $ prefix used in the query.
                        With Application.ActiveSheet.Range(Application.Selection, Application.Selection.End(Excel.XlDirection.xlToRight))
                            .select
                        End With
                        With Application.Selection
                            .Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        End With

                        ' Shifts the start of the used range to row 2 so the headers are left out,
                        ' e.g. $A$1:$J$25 becomes $A$2:$J$25.
                        Dim dataRange As String = Application.ActiveSheet.usedrange.address
                        dataRange = dataRange.Replace("$A$1", "$A$2")


                        ' Limits the Yes/No conversion to columns A to H of the data rows.
                        With Application.Intersect(Application.ActiveSheet.Range(dataRange), Application.ActiveSheet.Range("A:H"))
                            .select
                        End With
                        With Application.Selection
                            ' Matches whole cells only, so "10" or "-1" are untouched by this
                            ' pass. It applies to columns A to H only, so Alter Id and Single
                            ' Bill Limit keep their numbers.
                            .Replace(What:="1", Replacement:="Yes", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        End With

                        With Application.Selection
                            ' True values that arrive as -1 also become Yes, matching the earlier
                            ' pass that handled 1.
                            .Replace(What:="-1", Replacement:="Yes", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        End With

                        With Application.Selection
                            ' Whole-cell 0 becomes No, which completes the Yes/No mapping for the
                            ' flag columns.
                            .Replace(What:="0", Replacement:="No", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        End With

                        Application.Cells(1, 1).select
                        ' Overwrites the field names with readable headers in the same order as
                        ' QryField. Column C shows the Notes field under the heading Payment Type.
                        Application.Cells(1, 1).value = "TDS Rate Challan Code"
                        Application.Cells(1, 2).value = "TDS Rate Section"
                        Application.Cells(1, 3).value = "Payment Type"
                        Application.Cells(1, 4).value = "Section Name"
                        Application.Cells(1, 5).value = "As Original"
                        Application.Cells(1, 6).value = "Is Active"
                        Application.Cells(1, 7).value = "Marked for Deletion"
                        Application.Cells(1, 8).value = "Is For TCS"
                        Application.Cells(1, 9).value = "Alter Id"
                        Application.Cells(1, 10).value = "Single Bill Limit"

                        Application.ActiveSheet.Tab.ColorIndex = 33
                        Application.ActiveSheet.columns.autofit

                        Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                        Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        ' Selecting row 2 before setting FreezePanes freezes only the header row.
                        Application.ActiveSheet.Rows(2).Select()
                        Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                        Application.ActiveSheet.cells(1, 1).select()
                        Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Application.ActiveSheet.columns.autofit

                        Try
                            ' Column J holds Single Bill Limit and is shown in Comma number style.
                            Application.ActiveSheet.Columns("J:J").EntireColumn.Select()
                            Application.Selection.Style = "Comma"
                        Catch ex As Exception
                            ' Handle any errors if they occur
                        End Try

                        Try
                            Application.ActiveSheet.Range("I2:J2").Select()
                            Application.Selection.entirecolumn.select
                            Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        Catch ex As Exception

                        End Try

                        Try
                            Application.Range("A1").Select()
                            Application.Selection.AutoFilter()

                        Catch ex As Exception

                        End Try

                        Try
                            Call HormoniseColName()
                            Call HormoniseWorksheetName()

                        Catch ex As Exception

                        End Try

                        ' When there are no data rows, row 2 is empty after the header rename. The
                        ' whole sheet is then cleared and only a message is left in A1.
                        Try
                            ' Check if the cell values in A2 through E2 have no value
                            If Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                                Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                                Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                                Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                                Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                                Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                Application.Selection.ClearContents()

                                Application.ActiveSheet.cells(1, 1).Value = "No Records Found"

                                Application.ActiveSheet.Columns.Autofit()
                            End If
                        Catch ex As Exception

                        End Try

                        Application.ActiveSheet.cells(1, 1).select

                        Application.DisplayAlerts = True
                    Catch ex As Exception
                        ' A formatting error still closes the progress bar and restores alerts,
                        ' and the imported data stays on the sheet.
                        Call EndProgressBar()
                        Application.DisplayAlerts = True
                    End Try
                    Call EndProgressBar()
                Catch ex As Exception
                    ' Any other failure closes the connection if it is still held and shows the
                    ' exception message.
                    Call EndProgressBar()
                    If xmlPTVAL IsNot Nothing Then xmlPTVAL.Close()
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                ' Restored here for both the success path and the outer error path.
                Application.ScreenUpdating = True
                Application.DisplayAlerts = True
            Else
                ' Declining changes nothing in the workbook, but both flags are still set back on.
                Application.DisplayAlerts = True
                Application.ScreenUpdating = True
            End If
        Catch ex As Exception
        End Try


    End Sub

End Class
