' Imports the godown master list from the ODBC data source into a new worksheet, started from a
' ribbon menu click. The handler first checks the CrushTally flag. It saves a never-saved workbook
' and asks the user to confirm. It then opens an ADODB connection and recordset and writes an
' activity-log entry unless a rerun is flagged. It binds the recordset to a QueryTable on a new
' "Mst_Godowns" sheet and refreshes it, then rewrites and formats the headers and columns. Screen
' updating, alerts and the progress bar are switched off or on around each exit path, and an
' analytics task is queued at the end.
Imports System.Management
Imports System.Drawing
Imports System.Net.NetworkInformation
Imports System.Security.Cryptography
Imports Microsoft.Office.Interop.Excel
Imports System.IO.Path
Imports Newtonsoft.Json
Imports System.Net.Http
Imports Microsoft.Win32
Imports Microsoft.Office
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Tools.Ribbon
Imports System.Windows.Forms


Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

   
    Private Sub Mnu_tCAAT_Inv_ListOfGodowns_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_Godowns.Click

        ' TallyCrush runs first, and the handler leaves at once when CrushTally then reads "Yes",
        ' before the workbook, alerts or screen are touched.
        TallyCrush()
        If CrushTally = "Yes" Then
            Exit Sub
        End If
        Try
            ' Alerts are turned off here so SaveAs cannot stop on a prompt, and every later exit
            ' path turns them back on.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim Fullpath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName()
            ' A FullName with no path separator belongs to a workbook that has never been saved,
            ' so only that case is saved as .xlsx under the per-user TemporaryFiles folder.
            If Fullpath.Contains("\") Or Fullpath.Contains("/") Then
            Else
                ' A name like "Book1_20240105_104207_317" comes from the date and time. A failed save
                ' is ignored and the import carries on.
                Dim StrModDate As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & StrModDate & ".xlsx", XlFileFormat.xlOpenXMLWorkbook)
            End If
        Catch ex As Exception

        End Try
        Try
            Dim result1 As Integer = MessageBox.Show("Do you want to import ""Godowns details"" from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            ' Any answer other than Yes restores the alert and screen settings changed above and
            ' ends the handler, so nothing is imported and no analytics event is sent.
            If result1 <> DialogResult.Yes Then
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    Dim ReqField As String = Nothing
                    Dim ReqTable As String = Nothing

                    ' The 18 fields, in this order, fix the sheet's columns A to R. The header
                    ' text written from row 1 onward and the F:Q and J:Q ranges formatted later
                    ' all depend on this order.
                    ReqField = "$Name,$Address,$ExciseRegistrationType as [Excise Registration Type],$ExciseManufacturerType as [Excise Manufacturer Types],$TaxUnitName as [Tax Unit Name],$_OpeningBalance as [Opening Balance],$_ClosingBalance as [Closing Balance],$_CreditTotals as [Credit Totals],$_DebitTotals as [Debit Totals],$_OpeningValue as [Opening Value],$_ClosingValue as [Closing Value],$_InwardValue as [InwardValue],$_OutwardValue as [Outward Value],$_ThisYearBalance as [This Year Balance],$_PrevYearBalance as [Previous Year Balance],$_ThisQuarterBalance as [This Quarter Balance],$_PrevQuarterBalance as [Previous Quarter Balance],$$Alias as [Alias]"
                    ReqTable = "ListofGodowns"
                    Dim QrtName As QueryTable

                    ' The progress bar starts before the connection attempt, so every exit from
                    ' here on calls EndProgressBar.
                    Call STartProgressBar()
                    Dim con As Object = Nothing
                    Dim rs As Object = Nothing
                    Try

                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the DSN
                        ' is chosen to match because an ODBC driver must have the same bitness as
                        ' the process loading it.
                        If IntPtr.Size = 4 Then
                            con = CreateObject("ADODB.Connection")
                            con.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            con = CreateObject("ADODB.Connection")
                            con.Open("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As Exception
                        ' Any failure to open the connection is reported to the user as the source
                        ' not being open, after HttpReplace runs and the Excel settings are
                        ' restored.
                        HttpReplace()
                        Call EndProgressBar()

                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        Exit Sub
                    End Try
                    Dim i As Integer = 1
                    Try
                        rs = CreateObject("ADODB.Recordset")
                        ' The ADO constants select a client-side cursor (3) with a keyset cursor
                        ' (1) and optimistic locking (3). The query is sent as "Select <fields>
                        ' from ListofGodowns".
                        rs.CursorLocation = 3
                        rs.Open("Select " & ReqField & " from  " & ReqTable & " ", con, 1, 3)
                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                        HttpReplace()
                        Call EndProgressBar()
                        ' The connection opened above is closed before leaving, because the
                        ' recordset failed to open.
                        If con IsNot Nothing Then con.Close()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                    ' GFName is set before the logging block and before the sheet is created,
                    ' whatever the rerun status is.
                    GFName = "Godowns"
                    Try




                        ' Activity-log fields are filled and TCAAT_AddTo_Table(1) is called only
                        ' when TCAAT_Rerun_Status is not "Yes". Each workbook read has its own
                        ' Try, so one failure leaves only that field as it was.
                        If TCAAT_Rerun_Status = "Yes" Then
                        Else

                            Try
                                Call GetCompanyName()
                            Catch ex As Exception
                            End Try
                            ALgReActualFuncName = "Godowns"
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
                                ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName()
                            Catch ex As Exception
                            End Try
                            ALgReintFld = "Godowns"
                            TCAAT_AddTo_Table(1)
                        End If

                    Catch ex As Exception
                    End Try
                    Try
                        ' Sheets.Add makes the new sheet active, and every later ActiveSheet and
                        ' Selection call works on it.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_Godowns"
                        Catch ex As Exception
                            ' When the name is taken, the current millisecond is added, for
                            ' example "Mst_Godowns_317". If that also fails, the exception passes
                            ' through the Finally below and reaches the outer Catch, which shows
                            ' its message.
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_Godowns" & "_" & Now.Millisecond
                        End Try
                        Try
                            Call Delimiters()
                        Catch ex As Exception

                        End Try
                        ' The QueryTable reads its rows from the open recordset and writes them
                        ' starting at A1 of the new sheet.
                        QrtName = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                        GlobalVariable1.cDs = New System.Data.DataSet

                        ' Refresh writes the recordset's field names as row 1 and each record as a
                        ' row below it.
                        QrtName.Refresh()
                    Finally
                        ' The recordset and connection are closed once Refresh has run, whether
                        ' or not it wrote the rows to the sheet.
                        rs.Close
                        con.Close
                        con = Nothing
                    End Try
                    Try

                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.Cells(1, 1).select
                        ' The selection runs from A1 rightward to the last filled cell before the
                        ' first blank. Within it, xlPart removes every "$", so "$Name" becomes
                        ' "Name".
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        ' Headers are written by position and override whatever names the query
                        ' produced, so column 12 reads "Inward Value" even though its alias is
                        ' "InwardValue".
                        Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                        Globals.ThisAddIn.Application.Cells(1, 2).value = "Address"
                        Globals.ThisAddIn.Application.Cells(1, 3).value = "Excise Registration Type"
                        Globals.ThisAddIn.Application.Cells(1, 4).value = "Excise Manufacturer Types"
                        Globals.ThisAddIn.Application.Cells(1, 5).value = "Tax Unit Name"
                        Globals.ThisAddIn.Application.Cells(1, 6).value = "Opening Balance"
                        Globals.ThisAddIn.Application.Cells(1, 7).value = "Closing Balance"
                        Globals.ThisAddIn.Application.Cells(1, 8).value = "Credit Totals"
                        Globals.ThisAddIn.Application.Cells(1, 9).value = "Debit Totals"
                        Globals.ThisAddIn.Application.Cells(1, 10).value = "Opening Value"
                        Globals.ThisAddIn.Application.Cells(1, 11).value = "Closing Value"
                        Globals.ThisAddIn.Application.Cells(1, 12).value = "Inward Value"
                        Globals.ThisAddIn.Application.Cells(1, 13).value = "Outward Value"
                        Globals.ThisAddIn.Application.Cells(1, 14).value = "This Year Balance"
                        Globals.ThisAddIn.Application.Cells(1, 15).value = "Previous Year Balance"
                        Globals.ThisAddIn.Application.Cells(1, 16).value = "This Quarter Balance"
                        Globals.ThisAddIn.Application.Cells(1, 17).value = "Previous Quarter Balance"
                        Globals.ThisAddIn.Application.Cells(1, 18).value = "Alias"


                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                        ' Freezing panes with row 2 selected keeps row 1 visible while scrolling.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        Try
                            ' Selecting F2:Q2 and then its entire columns right-aligns columns F
                            ' to Q, the balance, total and value fields.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("F2:Q2").Select
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("J:Q").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"

                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select
                            ' AutoFilter applied from A1 covers the contiguous data block around
                            ' it.
                            Globals.ThisAddIn.Application.Selection.AutoFilter

                        Catch ex As Exception

                        End Try
                        Try
                            Call HormoniseColName()
                            Call HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try

                        ' FreezeHeaderRow is outside any inner Try, so if it fails, the Catch just
                        ' below ends the progress bar and restores alerts.
                        Call FreezeHeaderRow()

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                    Catch ex As Exception
                        Call EndProgressBar()
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                    End Try
                    ' This call also runs after the Catch above has already ended the progress
                    ' bar.
                    Call EndProgressBar()
                Catch ex As Exception
                    Call EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                ' Both settings are restored here after the import succeeds or fails. The early
                ' exits above restore them themselves.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If
        Catch ex As Exception
        End Try
        Try
            ' Task.Run is not awaited, so the event is sent in the background. This Try only
            ' catches a failure to start the task, not failures inside Add_MixPanel.
            Task.Run(Function() GlobalFunctions.Add_MixPanel("Stock Items -" & Mnu_TCAAT_Godowns.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Inventory.Label))
        Catch ex As Exception
        End Try
    End Sub


End Class
