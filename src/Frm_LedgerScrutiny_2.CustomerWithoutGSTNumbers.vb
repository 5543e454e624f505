' Code behind a ledger-scrutiny form in an Excel add-in. The buttons close the form, show a tip
' dialog, or open a help topic. CustomerWithoutGSTNumbers opens an ADO connection to Tally through
' an ODBC DSN and queries ledgers in the Sundry Debtors group that have an empty PartyGSTIN.
' Unless the run is a rerun, it records an activity-log entry. It then writes the result through a
' QueryTable into a newly added worksheet and formats that sheet. The work runs with Excel screen
' updating and alerts switched off, behind a progress bar that each exit path ends. It shares
' global state such as GFName and the ActivityLog* variables with other code.
Imports System.Data.Odbc
Imports System.Management
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports T_CAAT.GlobalVariable1
Imports T_CAAT.WINCER_GRD

Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Closes the form first, then turns Excel screen updating and alerts back on, since
    ''' CustomerWithoutGSTNumbers switches them off.
    ''' </summary>
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim log As New Frm_TCAAT_TipOftheDay
        log.ShowDialog()
    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            ' The global TCAAT_Pro_SelectState picks which of two help files to open, and both use
            ' the same topic page. Any exception, such as a missing help file, is swallowed so the
            ' form stays usable.
            If TCAAT_Pro_SelectState Then
                Help.ShowHelp(Me, gReHelpFile_TCPro, HelpNavigator.Topic, "LedgerScrutiny2.html")
            Else
                Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "LedgerScrutiny2.html")
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Extracts debtor ledgers without a GSTIN from Tally into a new worksheet named
    ''' Cus_WithoutGSTNo. It shows its result only in Excel and returns nothing.
    ''' </summary>
    Private Sub CustomerWithoutGSTNumbers()
        ' These are switched off before the sheet is added and filled, so Excel neither redraws at
        ' each step nor raises dialogs, for example when the "$" replace finds nothing.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            Try
                ''Show Progress bar 
                WINCER_PF.processThread.Show("Extracting Customer Without GST Numbers...Please Wait")

                Dim strComputer As String = "."

                ''Extract Record
                Dim cnSource As Object = Nothing
                Dim rsSource As Object = Nothing
                Dim odbcConn As New OdbcConnection
                Dim query As Excel.QueryTable

                ''for connection with Tally
                Try
                    Dim connection As Object
                    ' The DSN must match the process bitness because ODBC drivers are registered
                    ' separately for 32-bit and 64-bit processes. A size of 4 means a 32-bit
                    ' process and 8 means a 64-bit one. With any other size cnSource stays
                    ' Nothing, and the recordset open below fails into its own catch.
                    If IntPtr.Size = 4 Then
                        Debug.Print("Running as 32 bit")
                        cnSource = CreateObject("ADODB.Connection")
                        cnSource.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        Debug.Print("Running as 64 bit")
                        cnSource = CreateObject("ADODB.Connection")
                        cnSource.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    HttpReplace()
                    ''ENd Progress bar
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim f As Double = 1
                Try
                    rsSource = CreateObject("ADODB.Recordset")
                    ' Sets 3 as the ADO client-side cursor location. The Open call passes 1
                    ' (keyset cursor) and 3 (optimistic locking). In Tally's ODBC SQL the "$"
                    ' prefix marks Tally field names. The filter keeps only ledgers whose primary
                    ' group is Sundry Debtors and whose PartyGSTIN is empty.
                    rsSource.CursorLocation = 3
                    rsSource.Open("Select $Name As [CustomerName] From ListOfAllLedgers Where $_PrimaryGroup = 'Sundry Debtors' And $PartyGSTIN = ''", cnSource, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    HttpReplace()
                    ''ENd Progress bar
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                GFName = "Customers Without GST Number"
                Try
                    ' A rerun skips the activity log. Otherwise the active workbook name, sheet
                    ' name and path are captured, each in its own Try so that one missing value
                    ' does not stop the log entry. They are read before the new sheet is added, so
                    ' they describe where the user was working.
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else
                        Try
                            GetCompanyName()
                        Catch ex As Exception

                        End Try
                        ALgReActualFuncName = "Customers Without GST Number"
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
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception
                End Try

                ' Sheets.Add makes the new sheet active. All code that follows works through
                ' ActiveSheet and relies on this.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Cus_WithoutGSTNo"
                Catch ex As Exception
                    ' When the name already exists, the current second is appended, giving for
                    ' example "Cus_WithoutGSTNo_37". If that name also exists, the exception
                    ' reaches the outer handler, which ends the progress bar.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Cus_WithoutGSTNo_" & Now.Second
                End Try

                ''' Call Delimiters
                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rsSource, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                End With

                ' Binds a QueryTable to the open recordset at A1. Refreshing with BackgroundQuery
                ' False blocks until the rows are written, so the connection can be closed and the
                ' formatting below works on filled cells.
                query = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rsSource, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                query.Refresh(BackgroundQuery:=False)

                cnSource.Close()
                cnSource = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    ' Selects the header row from A1 rightward to the last contiguous filled cell,
                    ' then strips the "$" that Tally field names carry.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart,
                                                            SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                                                            SearchFormat:=False, ReplaceFormat:=False)

                    ' Writes the header text explicitly, whatever the query produced after the
                    ' replace.
                    Globals.ThisAddIn.Application.Cells(1, 1).Value = "CustomerName"

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before FreezePanes freezes everything above it, so header
                    ' row 1 stays visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' Adds filter dropdowns to the header row. A failure here is ignored
                            ' so the remaining formatting still runs.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception

                        End Try
                        Try
                            ' Runs in its own Try so that an exception does not skip the A1
                            ' formatting that follows.
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                            ' Resets A1 to centred, unwrapped, unindented and unmerged formatting,
                            ' leaving the header cell in a known state after the earlier whole-row
                            ' and whole-column changes.
                            With Globals.ThisAddIn.Application.Selection
                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                                .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                                .WrapText = False
                                .Orientation = 0
                                .AddIndent = False
                                .IndentLevel = 0
                                .ShrinkToFit = False
                                .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                                .MergeCells = False
                            End With
                        Catch ex As Exception

                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

                    Catch exp51 As Exception
                    End Try

                Catch ex As Exception
                    ' A formatting failure ends the progress bar and turns alerts back on. The
                    ' extracted data stays on the sheet.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

                ''To call Progress bar End Function
                EndProgressBar()
            Catch ex As Exception
                ' Catches failures outside the inner handlers, such as a sheet rename that fails
                ' twice, so the progress bar does not stay on screen.
                EndProgressBar()
            End Try
        Catch ex As Exception

        End Try
    End Sub
End Class
