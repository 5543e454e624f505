' Adds lookup columns to the add-in's active worksheet, clears an empty report, and reads ledger
' names from Tally through ODBC. AddParentAndPrimaryGroup looks up each row's column B value in
' the sheet named by Deleted_ShtName1, so that sheet and LedgersCnt must be set before it runs.
' The lookup results are turned into plain values so they no longer depend on that sheet. The two
' query methods clear and refill the shared lists Ary_ContraTransLedgers and
' Ary_RcptPymtsCashBankLedgers, so calling them again does not add duplicates.
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    Private Sub AddParentAndPrimaryGroup()
        Dim LastRow As Integer
        ' UsedRange row count matches the last row number only when the used range starts in row
        ' 1, as it does when headers are in row 1.
        LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("H1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()

        ' From column G, RC[-5] is column B. The lookup searches columns A to D of rows 2 to
        ' LedgersCnt on the ledger sheet, returns the second column (Parent), and needs an exact
        ' match. For example, LedgersCnt = 50 gives R2C1:R50C4.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-5]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()

        ' From column H, RC[-6] is also column B, and this lookup returns the third column
        ' (PrimaryGroup) from the same table.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-6]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,3,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H2").Select()
        ' AutoFill copies the relative formulas down, so each row looks up its own column B value.
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H" & LastRow))
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H" & LastRow).Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
        ' Pasting values over the formulas keeps the results even if the ledger sheet is later
        ' changed or removed.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False

        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").Select()

        With Globals.ThisAddIn.Application.Selection
            .HorizontalAlignment = Excel.Constants.xlLeft
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Excel.Constants.xlContext
            .MergeCells = False
        End With

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        ' This selects from A1 to the last filled header cell in row 1 so that only the header row
        ' is centred.
        With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
            .Select()
        End With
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

        Try
            ' Turning alerts off stops Excel from showing a prompt during Replace. Any error here
            ' is ignored so that formatting can finish.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").Select()
            ' Ledgers with no match return #N/A, and this blanks those whole-cell errors in the
            ' Parent and PrimaryGroup columns.
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
    End Sub
    Private Sub CheckRecordsAvailableOrNot()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The sheet counts as having no records only when all four cells A2, B2, A3 and B3 are
        ' empty. Data elsewhere is not checked.
        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
            Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 1).Value = Nothing And
            Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 2).Value = Nothing Then

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()    'Select entire worksheet
            Globals.ThisAddIn.Application.Selection.ClearContents()                      'Delete all content
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
            ' After the sheet is cleared, the columns from B rightwards are deleted, so only the
            ' message in A1 remains.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select
            With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                .Select()
            End With
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
            ' Saving writes the "No Records Found" result into the workbook.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        End If
    End Sub
    Private Sub ContraTrans4Ledgers()
        Try
            Ary_ContraTransLedgers.Clear()
            Dim conn As System.Data.Odbc.OdbcConnection = New System.Data.Odbc.OdbcConnection
            Dim dt As DataTable = New DataTable
            Try
                ' The 32-bit or 64-bit Tally DSN is chosen to match the process bitness. If
                ' neither size matches, the connection has no connection string, Open throws, and
                ' the outer handler shows the message.
                If IntPtr.Size = 4 Then
                    conn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    conn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            Dim sqlStr As String = ""
            ' This Tally ODBC query uses $-prefixed fields and returns only ledgers with a
            ' positive balance for the current year.
            sqlStr = "Select $Name From Ledger Where $_ThisYearBalance > 0"
            conn.Open()
            Try
                Dim ad As System.Data.Odbc.OdbcDataAdapter = New System.Data.Odbc.OdbcDataAdapter(sqlStr, conn)
                ad.Fill(dt)
            Finally
                ' Finally closes the connection even if Fill fails. The error then goes to the
                ' outer Catch, which leaves the list empty because it was cleared at the start.
                conn.Close()
            End Try
            For Each dr As DataRow In dt.Rows
                ' Column 0 holds the $Name value, which is the ledger name.
                Ary_ContraTransLedgers.Add(dr(0))
            Next
        Catch ex As Exception
            MessageBox.Show("Ledgers with a balance could not be read: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub RcptPymtsCashBank4Ledgers()
        Try
            Ary_RcptPymtsCashBankLedgers.Clear()
            Dim conn As System.Data.Odbc.OdbcConnection = New System.Data.Odbc.OdbcConnection
            Dim dt As DataTable = New DataTable
            Try
                If IntPtr.Size = 4 Then
                    conn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    conn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            Dim sqlStr As String = ""
            ' The query matches either spelling of the cash primary group name.
            sqlStr = "Select $Name From Ledger Where $_PrimaryGroup = 'Cash-In-hand' Or $_PrimaryGroup = 'CashInHand' And $_ThisYearBalance > 0"
            conn.Open()
            Try
                Dim ad As System.Data.Odbc.OdbcDataAdapter = New System.Data.Odbc.OdbcDataAdapter(sqlStr, conn)
                ad.Fill(dt)
            Finally
                conn.Close()
            End Try
            For Each dr As DataRow In dt.Rows
                ' The list is filled in the order the rows come back from the Tally ODBC driver.
                Ary_RcptPymtsCashBankLedgers.Add(dr(0))
            Next
        Catch ex As Exception
            MessageBox.Show("Cash ledgers could not be read: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
