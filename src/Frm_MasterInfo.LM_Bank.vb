' Reads each ledger's name, e-banking flag, account holder name and bank details from an ODBC data
' source through late-bound ADODB objects, and writes them to a new sheet in the active workbook.
' LM_Bank opens the connection and queries the Ledger table into a client-side recordset. It then
' gives that recordset to an Excel QueryTable, which copies the rows starting at A1. The header
' row is rewritten, the sheet is formatted and filtered, and a final pass turns the 0/1 values in
' column B into No/Yes. Screen updating and alerts are turned off at the start, and each failure
' path that shows a message turns screen updating back on.
Imports System.Data
Imports System.Diagnostics
Imports System.Management
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32
Imports Mixpanel
Imports Newtonsoft.Json
Imports T_CAAT.CSVLib
Imports T_CAAT.GlobalVariable1

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

#Region "Master Info-Ledger Master"
    ''' <summary>
    ''' If connecting, querying or refreshing fails, the user sees a message and the method returns
    ''' early. Failures during formatting are swallowed, so the steps after them still run.
    ''' </summary>
    Public Sub LM_Bank()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Try
                Dim scriptToRun As String = Nothing
                Dim ConnectionStr As String = Nothing
                Dim tableName As String = Nothing
                Dim objConn As Object = Nothing
                Dim objRs1 As Object = Nothing
                Dim counter As Integer
                ' Each $-prefixed source field gets a plain alias, and these aliases become the
                ' column headings the QueryTable writes.
                scriptToRun = "$Name As [LedgerName], $IseBankingEnabled As [eBankingEnabled], $BankAccHolderName As [BankAccHolderName], $BankDetails As [BankDetails]"
                    tableName = "Ledger"
                    WINCER_PF.processThread.Show("Extracting Ledger Masters - Bank details...Please Wait")
                    objConn = Nothing
                    objRs1 = Nothing
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                        ' chosen matches the bitness of the host Excel process.
                        If IntPtr.Size = 4 Then
                            objConn = CreateObject("ADODB.Connection")
                            objConn.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            objConn = CreateObject("ADODB.Connection")
                            objConn.Open("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As Exception
                        HttpReplace()
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                    counter = 1
                    Try
                        objRs1 = CreateObject("ADODB.Recordset")
                        ' 3 is adUseClient. In Open, 1 is adOpenKeyset and 3 is adLockOptimistic.
                        objRs1.CursorLocation = 3
                        ' The SQL is built by concatenation, so it reads "Select <aliased fields>
                        ' From Ledger".
                        objRs1.Open("Select " & scriptToRun & " From " & tableName & "", objConn, 1, 3)
                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception
                        HttpReplace()
                        EndProgressBar()
                        ' The connection is closed here because Exit Sub leaves before the Finally
                        ' below that normally closes it.
                        objConn.Close()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                    GFName = "LM - Bank"
                    ' Sheets.Add inserts a sheet and makes it active, and every later ActiveSheet
                    ' reference relies on that.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_LM_Bank"
                    Catch ex As Exception
                        ' Renaming throws if a sheet with that name already exists. The fallback
                        ' then adds the current second (0 to 59) as a suffix, for example
                        ' Mst_LM_Bank_37, and passes the result through ListOfSheetNames.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("Mst_LM_Bank" & "_" & Now.Second)
                    End Try
                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try
                    Dim qt As QueryTable
                    ' The QueryTable takes the open recordset as its connection, so it must be
                    ' added while objRs1 and objConn are still open, before the Finally closes
                    ' them.
                    qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRs1, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                    cDs = New DataSet
                    Try
                        ' Refresh does the actual copy into the sheet. The Finally closes the
                        ' recordset and connection even if it fails. That exception then reaches
                        ' the outer handler, which shows its message and exits before the Yes/No
                        ' pass.
                        qt.Refresh()
                    Finally
                        objRs1.Close()
                        objConn.Close()
                    End Try
                    objConn = Nothing
                    Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.Cells(1, 1).select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                        ' Any "$" left in the contiguous header cells from A1 rightward is
                        ' removed, because xlPart also matches inside cell text.
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                                                                        SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, _
                                                                        SearchFormat:=False, ReplaceFormat:=False)
                    ' Fixed heading names then overwrite A1:D1 whatever the query produced.
                    Globals.ThisAddIn.Application.Cells(1, 1).Value = "LedgerName"
                    Globals.ThisAddIn.Application.Cells(1, 2).Value = "eBankingEnabled"
                    Globals.ThisAddIn.Application.Cells(1, 3).Value = "BankAccHolderName"
                    Globals.ThisAddIn.Application.Cells(1, 4).Value = "BankDetails"

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' Row 2 is selected before FreezePanes so that the split falls above it,
                    ' keeping the header row visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        Try
                            ' Selecting A2:D2 and expanding to whole columns left-aligns all of
                            ' columns A to D, including the header cells that were just centred.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:D2").Select
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                            Try
                                Globals.ThisAddIn.Application.Range("A1").Select()
                                ' AutoFilter on A1 applies to the current region around it, which
                                ' is the extracted table.
                                Globals.ThisAddIn.Application.Selection.AutoFilter()
                            Catch ex As Exception

                            End Try
                            Try
                                HormoniseColName()
                                HormoniseWorksheetName()
                            Catch ex As Exception

                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                        Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' On a formatting failure the sheet is kept. EndProgressBar runs again just
                    ' after this, and execution continues to the Yes/No pass.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Catch ex As Exception

        End Try
        ' Still runs after an exception caught above, on whichever sheet is then active. An Exit
        ' Sub on a connection, query or extraction failure skips it.
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select
            ' xlWhole matches only cells whose whole value is 0 or 1, so values such as 10 or 01A
            ' stay unchanged. Both replacements work on the same column B selection.
            Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=XlLookAt.xlWhole _
      , SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False _
      , ReplaceFormat:=False)

            Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=XlLookAt.xlWhole _
      , SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False _
      , ReplaceFormat:=False)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception

        End Try
    End Sub

#End Region
End Class
