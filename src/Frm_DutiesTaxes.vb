' Turns off Excel redraws and alerts, shows a progress message, and reads the ledgers of that
' primary group from the accounting system's ODBC source through late-bound ADO objects. A failure
' while connecting or querying restores Excel, shows one message and leaves. If rows come back, a
' new sheet is added after the active one and filled through a QueryTable. The connection is then
' closed and Excel's settings restored on every path that gets past the first Try.
Imports Microsoft.Office.Interop.Excel

''' <summary>
''' Imports the Duties and Taxes ledgers from Tally into a new sheet. The callers run DutiesTaxes
''' directly without showing the form.
''' </summary>
Public Class Frm_DutiesTaxes
    Inherits System.Windows.Forms.Form

    Public Sub DutiesTaxes()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim objConn As Object = Nothing
        Dim objRs1 As Object = Nothing
        WINCER_PF.processThread.Show("Extracting Duties and Taxes Ledgers...Please Wait")
        Try
            objConn = CreateObject("ADODB.Connection")
            ' Size 4 means a 32-bit process; any other size takes the 64-bit DSN, since this is a
            ' plain Else.
            If IntPtr.Size = 4 Then
                objConn.Open("DSN=TallyODBC_9000;")
            Else
                objConn.Open("DSN=TallyODBC64_9000;")
            End If
            objRs1 = CreateObject("ADODB.Recordset")
            ' A cursor location of 3 is ADO's client-side cursor, which gives a real RecordCount
            ' for the zero test below.
            objRs1.CursorLocation = 3
            objRs1.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $TaxType as [Tax Type], $OpeningBalance as [Opening Balance], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Duties & Taxes'", objConn, 1, 3)
        Catch ex As Exception
            ' Any exception from the connection or from the query ends here, and each gets the
            ' same message.
            WINCER_PF.processThread.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            If objRs1.RecordCount = 0 Then
                WINCER_PF.processThread.Close()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                GFName = "DutiesTaxes"
                ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference
                ' relies on that.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(After:=Globals.ThisAddIn.Application.ActiveSheet)
                Try
                    ' If the rename throws, the sheet keeps the name Excel gave it.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("DutiesTaxes")
                Catch ex As Exception
                End Try
                Dim qt As QueryTable
                ' The QueryTable writes the query's column aliases into row 1 and the records
                ' below them.
                qt = Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=objRs1, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))
                qt.Refresh()
                Globals.ThisAddIn.Application.ActiveSheet.Rows(1).Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                FreezeHeaderRow()
                WINCER_PF.processThread.Close()
            End If
        Catch ex As Exception
            WINCER_PF.processThread.Close()
            MessageBox.Show("Duties and Taxes: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Try
            ' objConn is set by this point, because a failure before the connection existed
            ' already left through Exit Sub.
            objConn.Close()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
