' Builds a cash-transaction summary sheet from the active worksheet and fills a ledger checklist
' from an ODBC source. Extract_CashTransactionSummary groups the active sheet's rows by
' Particulars with SQL, has FrmNavigate export the result to a new sheet, then renames, reformats
' and extends that sheet in a fixed order of column moves. LoadLedgers4BankTransactions reads
' ledger names through ODBC into Chk_Grpledger. Both methods swallow exceptions, so a failed step
' is skipped silently.
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports System.Management

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by LoadLedgers4BankTransactions with the first column, Name, of each returned ledger
    ''' row.
    ''' </summary>
    Friend WithEvents Chk_Grpledger As System.Windows.Forms.CheckedListBox

    Private Sub Extract_CashTransactionSummary()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            STartProgressBar()
            Dim CurSheet As String
            ' The active sheet is the data source: its name becomes the table "[Name$]" in the
            ' query below.
            CurSheet = Globals.ThisAddIn.Application.ActiveSheet.Name
            GFName = "DayBook_Extract"

            Dim SQry As String
            SQry = vbNullString
            ' IsNull never yields null, so the Count counts every row of a group. Three "Cash"
            ' rows with Debit 100, 200 and 0 give Count 3, SumOfDebit 300, Min_Debit 0 and
            ' Max_Debit 200.
            SQry = "Select [Particulars],Count(isnull([Particulars])) as CountOfParticulars," &
                "Round(Sum([Debit]),2) as [SumOfDebit],Round(Sum([Credit]),2) as [SumOfCredit], " &
                "Min([Debit]) As [Min_Debit], Max([Debit]) As [Max_Debit]," &
                "Min([Credit]) As [Min_Credit], Max([Credit]) As [Max_Credit] " &
              "From [" & CurSheet & "$] " &
                "Group By [Particulars] Order By [Particulars] Asc"
            ' The query is published through the shared gREQryStr; this method never runs it
            ' itself.
            gREQryStr = SQry
            Dim frm1 As FrmNavigate, NewWS As String
            NewWS = ""

            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            frm1 = New FrmNavigate
            With frm1
                If FrmResultsEarlyBinding() = True Then
                    ' When FrmResultsEarlyBinding returns True, the rows are read from the first
                    ' table of cDs; zero rows end the run with a message.
                    If (cDs.Tables(0).Rows.Count = 0) Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    Else
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False

                        .LoadClassify()
                        .ExportToExcel()
                        ' Export leaves its new sheet active. If there are no results, NewWS
                        ' stays empty and the summary stops before any formatting.
                        NewWS = Globals.ThisAddIn.Application.ActiveSheet.Name
                    End If
                End If
            End With
            ' NewWS is also empty when FrmResultsEarlyBinding returned False.
            If NewWS = "" Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                Globals.ThisAddIn.Application.Sheets(NewWS).Select
                Try
                    ' Renaming fails if the name is already taken, so the retry appends the
                    ' current second (0–59), for example CashTransVch_Summary37. If that fails
                    ' too, the inner Catch skips the rest of this block, including Org_SheetName.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "CashTransVch_Summary"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "CashTransVch_Summary" & Now.Second
                End Try
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' In the SELECT order, columns C:D hold SumOfDebit and SumOfCredit.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' Replaces the B1 header with the shorter label Count.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Any failure up to here ends the run before the later formatting.
            EndProgressBar()
            Exit Sub
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

            ' End(xlToRight) stops at the last contiguous filled header cell, so a blank header
            ' would cut the range short.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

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

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception

        End Try

        ' The steps after this call address columns by fixed letters, so they rely on the layout
        ' the sheet has once it returns.
        Add_ParentAndPrimaryGroup()
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select
            Globals.ThisAddIn.Application.Selection.Cut
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select
            ' Inserting the cut columns before B shifts B onward right by two, so the former E:F
            ' become B:C.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:C").Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception

        End Try

        Try

            Dim TotRecs As Integer
            ' The used range includes the header row, so TotRecs is the last data row for the
            ' fill.
            TotRecs = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select
            ' Inserts an empty column at G, pushing the old G onward one column right and copying
            ' the format from the left.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            ' Relative R1C1 reference: E minus F of the same row, so E2 = 500 and F2 = 200 give
            ' 300.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & TotRecs))
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & TotRecs).Select()
            Globals.ThisAddIn.Application.Selection.Copy
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            ' Pasting values replaces the formulas with fixed numbers, so later column changes
            ' cannot alter them.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            ' Ends copy mode and clears the marching border left by Copy.
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Globals.ThisAddIn.Application.Selection.AutoFilter()
        Try
            ' Deletes row 2 when its first three cells are blank, leaving the header directly
            ' above filled rows.
            If Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Value = "" And
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Value = "" And
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Value = "" Then
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Delete
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Queries ledger names and primary groups over ODBC and lists the names in Chk_Grpledger.
    ''' </summary>
    Private Sub LoadLedgers4BankTransactions()
        Try

            Dim tCon As New Odbc.OdbcConnection

            Dim dt As New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one; the DSN is chosen to
                ' match that bitness.
                If IntPtr.Size = 4 Then
                    tCon = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    tCon = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            Dim Sqry As String

            Sqry = ""

            Sqry = "Select $Name as [Name],$_PrimaryGroup as [Primary_Group] from ListofAllLedgers " &
            "where $_PrimaryGroup = 'Bank Accounts' Or $_PrimaryGroup = 'Bank OD A/c' And $_ThisYearBalance > 0"

            ' Open runs outside the Finally, so a connection failure jumps to the outer Catch and
            ' leaves Chk_Grpledger's items unchanged.
            tCon.Open()
            Dim sDa As New System.Data.Odbc.OdbcDataAdapter(Sqry, tCon)
            Try
                sDa.Fill(dt)
            Finally
                ' The Finally closes the connection even if Fill throws.
                tCon.Close()
            End Try
            ' Cleared only after a successful fill, so the list holds just the names from this
            ' query.
            Chk_Grpledger.Items.Clear()
            For Each dr As DataRow In dt.Rows
                Chk_Grpledger.Items.Add(dr(0))
            Next
        Catch ex As Exception

        End Try

    End Sub

End Class
