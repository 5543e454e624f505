' Lists supplier ledgers that have no GST number by querying the accounting data over ODBC and
' writing the rows into a new, formatted Excel worksheet. SellersWithoutGSTNumbers opens an ADO
' connection that matches the process bitness and runs a recordset query. Unless this is a rerun,
' it records activity-log values. It then hands the open recordset to an Excel QueryTable, which
' pulls the rows onto the sheet synchronously. The connection and recordset are closed only after
' that refresh, and the remaining steps format the header, freeze panes and add a filter.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Drawing
Imports System.IO.Directory
Imports PRISAREX_TP.Winforms.CustomControls
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting



Imports Newtonsoft.Json.Serialization
Imports Newtonsoft.Json
Imports System.Data
Imports System.Linq
Imports System.Security
Imports System.Threading.Thread
Imports System.Management


Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Nested Try blocks keep failures apart. Connection or query errors show a message and return
    ''' early. Errors while logging, naming or formatting are absorbed so the report still
    ''' completes. Anything else reaches the catch that shows ex.Message.
    ''' </summary>
    Private Sub SellersWithoutGSTNumbers()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Try
                Call PRISAREX_PF.processThread.Show("Extracting Sellers Without GST Numbers...Please Wait")
                Dim conTally As Object = Nothing
                Dim rstTally As Object = Nothing
                Dim QTable As QueryTable
                Dim intLoop As Integer
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' opened matches the bitness of the ODBC driver the process can load. For
                    ' example, a 64-bit host opens TallyODBC64_9000.
                    If IntPtr.Size = 4 Then
                        conTally = CreateObject("ADODB.Connection")
                        conTally.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        conTally = CreateObject("ADODB.Connection")
                        conTally.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' A failed connection means nothing can be read. The progress display is ended
                    ' and screen updating restored before returning, and no sheet has been added
                    ' yet.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try

                intLoop = 1
                Try
                    rstTally = CreateObject("ADODB.Recordset")
                    ' CursorLocation 3 is the ADO client-side cursor. The Open arguments 1 and 3
                    ' request a keyset cursor with optimistic locking.
                    rstTally.CursorLocation = 3
                    ' Selects the name of each ledger whose primary group is Sundry Creditors and
                    ' whose party GSTIN field is empty. A ledger with any GSTIN value is left out.
                    rstTally.Open("Select $Name As [SellerName] From ListOfAllLedgers Where $_PrimaryGroup = 'Sundry Creditors' And $PartyGSTIN = ''", conTally, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' If the query fails, the connection opened above is closed before returning
                    ' so it is not left open.
                    If conTally IsNot Nothing AndAlso conTally.State <> 0 Then conTally.Close()
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                GFName = "Sellers Without GST Number"

                Try
                    ' When TCAAT_Rerun_Status is "Yes", logging is skipped entirely. Otherwise the
                    ' function name, fields and the active workbook, sheet and path are captured
                    ' before TCAAT_AddTo_Table(1) is called. Each capture is guarded, so a missing
                    ' active workbook leaves that value unchanged.
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else
                        Try
                            GetCompanyName()
                        Catch ex As Exception

                        End Try
                        ALgReActualFuncName = "Sellers Without GST Number"
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        Try
                            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                        Catch ex As Exception

                        End Try
                        Try
                            ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex As Exception

                        End Try
                        Try
                            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Catch ex As Exception

                        End Try
                        Call TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception

                End Try
                Try
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' Excel rejects a sheet name already used in the workbook. On failure the
                    ' current second (0 to 59) is appended, e.g. Sellers_WithoutGSTNo37.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Sellers_WithoutGSTNo"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Sellers_WithoutGSTNo" & Now.Second
                End Try

                Try
                    Call Delimiters()
                Catch ex As Exception
                End Try

                ' The QueryTable is bound to the open recordset and writes from A1 of the sheet
                ' just added, with the field name in row 1 and one ledger per row below it.
                QTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rstTally, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                ' BackgroundQuery False makes Refresh block until every row is on the sheet. This
                ' is required because the connection is closed on the next line and the formatting
                ' below expects the data in place.
                QTable.Refresh(BackgroundQuery:=False)
                conTally.Close()
                conTally = Nothing
                Finally
                    ' The Finally runs whether or not the sheet steps succeed. It closes the
                    ' recordset and connection only if they are still open, meaning State is
                    ' non-zero.
                    If rstTally IsNot Nothing AndAlso rstTally.State <> 0 Then rstTally.Close()
                    rstTally = Nothing
                    If conTally IsNot Nothing AndAlso conTally.State <> 0 Then conTally.Close()
                    conTally = Nothing
                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    ' The header range runs from A1 to the last filled cell on its right. Any "$"
                    ' left in the header text is stripped, and A1 is then set explicitly to
                    ' SellerName.
                    Dim oRange3 As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    oRange3.Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).Value = "SellerName"
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                    ' Selecting row 2 before setting FreezePanes keeps row 1 fixed as the header
                    ' while the list scrolls.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.Font.Bold = True

                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' AutoFilter is applied with A1 selected, so Excel extends it over the
                            ' contiguous data region under the header.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception
                        End Try
                        Try
                            Call HormoniseColName()
                            Call HormoniseWorksheetName()
                        Catch ex As Exception
                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                            With Globals.ThisAddIn.Application.Selection
                                .HorizontalAlignment = Excel.Constants.xlCenter
                                .VerticalAlignment = Excel.Constants.xlCenter
                                .WrapText = False
                                .Orientation = 0
                                .AddIndent = False
                                .IndentLevel = 0
                                .ShrinkToFit = False
                                .ReadingOrder = Excel.Constants.xlContext
                                .MergeCells = False
                            End With
                        Catch ex As Exception
                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A formatting failure ends the progress display and re-enables alerts. The
                    ' rows already written stay on the sheet.
                    Call EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                ' This line is reached after success and after the handled formatting failure, so
                ' on that failure path EndProgressBar runs twice.
                Call EndProgressBar()
            Catch ex As Exception
                Call EndProgressBar()
                ' Errors not handled by the inner blocks are shown to the user here. The outermost
                ' Try absorbs failures raised outside this one, such as those from setting the
                ' Excel application flags.
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Catch ex As Exception
        End Try
    End Sub

End Class
