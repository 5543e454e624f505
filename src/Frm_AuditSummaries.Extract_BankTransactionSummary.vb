' Builds a bank transaction summary sheet from the active worksheet, and fills a checklist of bank
' ledgers read over ODBC. Extract_BankTransactionSummary groups the active sheet by Particulars
' with an SQL string, hands that string on through shared fields, and exports the result to a new
' sheet when rows come back. It then renames, reorders and extends that sheet's columns step by
' step. Each step runs in its own Try, so a failed step is skipped and the later ones still run.
' LoadLedgers4CashBankTransactions separately rebuilds Chk_Grpledger from an ODBC query and adds a
' fixed "Cash" entry.
Imports System.Data.Odbc
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every later step works on whatever sheet is active, so the order of the Select calls below
    ''' decides which cells change.
    ''' </summary>
    Private Sub Extract_BankTransactionSummary()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            ''STARTING PROGRESS BAR
            STartProgressBar()

            ' The sheet active on entry is the data source, captured before the export makes
            ' another sheet active.
            Dim shName As String = Globals.ThisAddIn.Application.ActiveSheet.Name

            GFName = "DayBook_Extract"
            Dim QryStr As String = Nothing

            ' The sheet is named in the [Name$] worksheet-table form, so a sheet "Daybook" is
            ' queried as [Daybook$]. One row comes back per distinct Particulars, with its count,
            ' rounded debit and credit totals, and debit and credit minimum and maximum.
            QryStr = "Select [Particulars],Count(isnull([Particulars])) as CountOfParticulars,Round(Sum([Debit]),2) as [SumOfDebit],Round(Sum([Credit]),2) as [SumOfCredit], Min([Debit]) As [Min_Debit], Max([Debit]) As [Max_Debit],Min([Credit]) As [Min_Credit], Max([Credit]) As [Max_Credit] From [" & shName & "$] Group By [Particulars] Order By [Particulars] Asc"
            ' The query reaches the results step only through this shared field, so it must be set
            ' before FrmResultsEarlyBinding is called.
            gREQryStr = QryStr

            Dim SHtName As String = ""
            S = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim F As New FrmNavigate

            With F
                If FrmResultsEarlyBinding() = True Then
                    ' An empty first table in cDs ends the run with a message before any sheet is
                    ' touched.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False

                    .LoadClassify()
                    .ExportToExcel()
                    ' The sheet active right after ExportToExcel is taken to be the new results
                    ' sheet.
                    SHtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End If
            End With
            ' SHtName stays empty when no result was exported, and the run ends here.
            If SHtName = "" Then Exit Sub
            Try
                Globals.ThisAddIn.Application.Sheets(SHtName).Select()

                Try
                    ' If renaming fails, for example because the name is taken, the current second
                    ' (0–59) is appended instead, giving a name such as "BankTransVch_Summary37".
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "BankTransVch_Summary"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "BankTransVch_Summary" & Now.Second()
                End Try

                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"

                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' A failure anywhere above exits before any later formatting runs.
            Exit Sub
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' The header run reaches from A1 to the last contiguous filled cell on its right, and
            ' only that run is centred.
            With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                .Select()
            End With
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Constants.xlCenter
                .VerticalAlignment = Constants.xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception

        End Try

        ' Columns are moved and inserted below only after this call returns.
        Add_ParentAndPrimaryGroup()

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
            ' Cutting E:F and inserting the cut at B moves those two columns to B:C and shifts the
            ' columns between them one place right.
            Globals.ThisAddIn.Application.Selection.Cut()

            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)

            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:C").Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try

        Try
            ''CREATING NEW COLUMN
            Dim rCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

            Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            ' Each G cell becomes E minus F of its own row, so E2=500 and F2=200 give 300.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & rCount & ""))
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & rCount & "").Select()
            ' Pasting the filled range back as values removes the formulas, so later column moves
            ' cannot change the net amounts.
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues,
                Operation:=Excel.Constants.xlNone,
                SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        ' AutoFilter is applied at A1 while that cell is selected, which turns filtering on or off
        ' for the header row.
        Globals.ThisAddIn.Application.Selection.AutoFilter()

        Try
            ' Under late binding an empty cell compares equal to "". A row 2 whose first three
            ' cells are all empty is therefore deleted.
            If Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Value = "" Then
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Delete
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LoadLedgers4CashBankTransactions()
        Try
            Dim SelLedger_Consolidated_AccConn As New OdbcConnection

            Dim SelLedger_Consolidated_Dt As New DataTable

            Try
                ' The pointer size shows the process bitness: 4 picks the 32-bit DSN and 8 picks
                ' the 64-bit one. Any other size leaves the connection without a connection
                ' string, so Open throws and the checklist is left as it was.
                If System.IntPtr.Size = 4 Then ''32 bit
                    SelLedger_Consolidated_AccConn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf System.IntPtr.Size = 8 Then ''64 bit
                    SelLedger_Consolidated_AccConn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim SelLedger_Consolidated_Qry As String = ""

            ' The query keeps ledgers whose primary group is one of the two bank groups named
            ' here.
            SelLedger_Consolidated_Qry = "Select $Name as [Name],$_PrimaryGroup as [Primary_Group] from ListofAllLedgers where $_PrimaryGroup = 'Bank Accounts' Or $_PrimaryGroup = 'Bank OD A/c' And $_ThisYearBalance > 0"

            Try
                SelLedger_Consolidated_AccConn.Open()

                Dim SelLedger_Consolidated_DtBse As New OdbcDataAdapter(SelLedger_Consolidated_Qry, SelLedger_Consolidated_AccConn)
                SelLedger_Consolidated_DtBse.Fill(SelLedger_Consolidated_Dt)
            Finally
                ' Finally closes the connection even when Fill throws. The exception then reaches
                ' the outer Catch, so the checklist is not cleared.
                SelLedger_Consolidated_AccConn.Close()
            End Try

            Chk_Grpledger.Items.Clear()
            For Each row As DataRow In SelLedger_Consolidated_Dt.Rows
                ' Only the first column, the ledger name, becomes a checklist item.
                Chk_Grpledger.Items.Add(row(0))
            Next
            ' "Cash" is always added last, after the bank ledgers and even when the query returns
            ' no rows.
            Chk_Grpledger.Items.Add("Cash")
        Catch ex As Exception

        End Try
    End Sub

End Class
