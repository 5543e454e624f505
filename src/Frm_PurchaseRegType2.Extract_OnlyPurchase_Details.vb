' Builds a purchase-register summary sheet from the day-book sheet named by Deleted_ShtName. A
' grouped query counts the entries for each ledger under its Parent and PrimaryGroup and sums
' their debit and credit amounts, rounded to two decimals. FrmResultsEarlyBinding fills cDs with
' the result, and a FrmNavigate instance loads and exports it to a new active sheet. That sheet is
' then renamed, formatted, sorted by Parent, frozen at the header and filtered, with its name kept
' in Org_SheetName.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_PurchaseRegType2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Failures up to the rename show a message and stop, while later formatting and sorting
    ''' failures are silently ignored.
    ''' </summary>
    Private Sub Extract_OnlyPurchase_Details()

        Try
            ' Turns off prompts and screen redraw while sheets are selected and rewritten.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            STartProgressBar()
            ' ********** SORTING OF LEDGER ENTERIES WITH COUNT OF LEDGERS and DEBIT/CREDIT AMOUNTS
            ' MAKING DYNAMIC QUERY STRING BASED ON FINALLY SELECTED SHEET NAME

            Globals.ThisAddIn.Application.Sheets(Deleted_ShtName).Select()
            Dim sheet As String
            ' The active sheet's name is placed in the query's FROM clause as [name$].
            sheet = Globals.ThisAddIn.Application.ActiveSheet.Name

            ' The query's output columns run A to F as LedgerName, CountOfLedgerName, SumOfDebit,
            ' SumOfCredit, Parent and PrimaryGroup. This is why C:D get comma style, B1 is
            ' relabelled Count and the sort keys on E.
            GFName = "DayBook_Extract"

            ' Change the range of aggregate queries from A to D and query string generated dynamically with bill Query
            ' and for GRD tool connot run multiple GROUP BY levels other than 1 group by so omitting second one
            ' 8-Aug-23
            gREQryStr = "Select [Particulars] as LedgerName,Count(isnull([Particulars])) as CountOfLedgerName,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[Parent],[PrimaryGroup] FROM [" & sheet & "$]  Group By  [Parent],[PrimaryGroup], [Particulars] Order By [Particulars] Asc"

            ' ShtName stays empty when FrmResultsEarlyBinding returns False, so selecting it below
            ' throws and the inner handler reports the error.
            Dim ShtName As String = ""
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim FrmNavRef As New FrmNavigate
            With FrmNavRef
                If FrmResultsEarlyBinding() Then

                    ' An empty result ends the run before anything is exported.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False


                    .LoadClassify()
                    .ExportToExcel()

                    ' Export leaves the new sheet active, so its name is captured here.
                    ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End If
            End With

            Try
                Globals.ThisAddIn.Application.Sheets(ShtName).Select()

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Details"
                Catch ex As Exception
                    ' If the name is already taken, the current second (0 to 59) is appended, for
                    ' example PurchaseReg_Ext_Details42.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Details" & DateAndTime.Now.Second
                End Try


                ' The sort below refers to this sheet by the name stored here.
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Globals.ThisAddIn.Application.Columns("C:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.Range("A1").Select()

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        ' Header-row formatting is best effort, and any error is swallowed.
        Try
            ''Center Align All the cell values of First Row Row #1
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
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
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try

        Try

            ' The used range includes the header row, so 11 used rows give a sort range of A2:F11,
            ' covering 10 data rows.
            Dim rowsnow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count


            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Clear()

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

            with Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & rowsnow))
                ' Header is xlNo because the range already starts below the header row.
                .Header = XlYesNoGuess.xlNo
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = XlSortMethod.xlPinYin
                .Apply

            End with

            ' The header row is frozen first, then AutoFilter is applied from A1.
            GlobalVariable1.FreezeHeaderRow()  ''Freeze
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try


    End Sub
End Class
