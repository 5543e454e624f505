' Builds a grouped summary of the sheet named by Deleted_ShtName and writes it to a new sheet. An
' SQL query over that sheet groups rows by Parent and PrimaryGroup, counting rows and summing
' debit and credit amounts. The query text goes to FrmResultsEarlyBinding through gREQryStr, and
' cDs.Tables(0) is then read as the result. FrmNavigate exports the result, and the output sheet
' is renamed, formatted, sorted on column C and given a filter. A select-all checkbox also sets
' three extract checkboxes together.
Partial Public Class Frm_SalesRegType2
    Inherits System.Windows.Forms.Form

    Private Sub Extract_OnlySales_Group()
        Try


            ' Alerts and screen updating are turned off before the sheet work, and nothing in this
            ' method turns them back on.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            '07. Progress Bar For User Interaction
            STartProgressBar()
            '
            '01. To Select Active Sheet
            Globals.ThisAddIn.Application.Sheets(Deleted_ShtName & "").Select()
            ' The name is read back from the active sheet so the FROM clause, written as
            ' "[Name$]", names the sheet that was actually selected.
            Dim C_Ap_ActvSht As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            '02. To Query Active Sheet And Sum Of Total Record
            GFName = "DayBook_Extract"
            Dim aSQLstring As String = Nothing
            ' Rows that share Parent and PrimaryGroup collapse into one row, and the sums are
            ' rounded to two decimals, so debits of 10.004 and 5.002 give 15.01.
            aSQLstring = "Select [PrimaryGroup],Count(isnull([PrimaryGroup])) as CountOfPrimaryGroup,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[Parent] FROM [" & C_Ap_ActvSht & "$]  Group By  [Parent],[PrimaryGroup] Order By [PrimaryGroup] Asc"
            ' The query text reaches the result routine only through this shared field, so it must
            ' be set before FrmResultsEarlyBinding is called.
            gREQryStr = aSQLstring
            '
            Dim Wt_SheetName As String = ""
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim FRS As New FrmNavigate
            With FRS
                ' A False result ends the method with the progress bar stopped and no message
                ' shown.
                If FrmResultsEarlyBinding() Then
                    ' An empty first table means there are no groups, so the user is told and
                    ' nothing is exported.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    Else

                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False

                        .LoadClassify()
                        .ExportToExcel()
                        ' The sheet that is active after the export is taken as the output sheet,
                        ' and its name is kept for the renaming below.
                        Wt_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    End If


                Else
                    EndProgressBar()
                    Exit Sub
                End If

            End With
            Try
                ' Any failure in renaming or formatting is swallowed by this handler, so the sort
                ' step below still runs.
                Globals.ThisAddIn.Application.Sheets(Wt_SheetName).Select()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "SalesReg_Ext_Group"
                Catch ex As Exception
                    ' A sheet of this name already exists, so the first free numbered name is taken,
                    ' such as "SalesReg_Ext_Group1".
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GlobalVariable1.ListOfSheetNames("SalesReg_Ext_Group")
                End Try
                ' Org_SheetName keeps the final name, and the sort below uses it to find the
                ' sheet.
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' In the query's column order, C and D hold the debit and credit sums, which get
                ' Comma style here.
                Globals.ThisAddIn.Application.Columns("C:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' The CountOfPrimaryGroup header in B1 is replaced with the shorter "Count".
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.Range("A1").Select()

            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' An error before this point ends the method here, so the formatting and the sort
            ' below are skipped.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' The header row is selected from A1 to the last filled cell on its right and then
            ' centred.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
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
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()


        Catch ex As Exception

        End Try
        Try
            ' The used range's row count sets the last row of the sort range, so rows 2 to dr are
            ' sorted and row 1 stays as the header.
            Dim dr As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName & "").Sort.SortFields.Clear()
            ' Column C, the debit sums, is the sort key, in ascending order.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2"), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName & "").Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & dr & ""))
                .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlNo
                .MatchCase = False
                .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' AutoFilter with no arguments toggles the filter buttons on the region around A1.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            FreezeHeaderRow()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll_Ext.CheckedChanged
        ' Checking or clearing the select-all box sets the detail, summary and group boxes to the
        ' same state.
        If Chk_SelectAll_Ext.Checked = True Then
            Me.Chk_SE_Details.Checked = True
            Me.Chk_SE_Summary.Checked = True
            Me.Chk_SE_Group.Checked = True
        Else
            Me.Chk_SE_Details.Checked = False
            Me.Chk_SE_Summary.Checked = False
            Me.Chk_SE_Group.Checked = False
        End If
    End Sub

End Class
