' Builds a grouped purchase-register summary sheet from the worksheet named by Deleted_ShtName,
' then formats it. The SQL is stored in gREQryStr before FrmResultsEarlyBinding is called, and cDs
' is then checked for rows. FrmNavigate loads and exports the result, leaving the new sheet
' active. That sheet is renamed and its name kept in Org_SheetName, and the later formatting and
' sorting work on the active sheet, so they must run after the export. A checkbox handler sets or
' clears the three extract options together.
Imports Microsoft.Office.Interop
Partial Public Class Frm_PurchaseRegType2
    Inherits System.Windows.Forms.Form

    Private Sub Extract_OnlyPurchase_Group()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            STartProgressBar()

            Globals.ThisAddIn.Application.Sheets(Deleted_ShtName).Select()
            ' The active sheet's name becomes the query's table as [name$], the form Excel data
            ' providers use to address a worksheet.
            Dim crtRange As String = Globals.ThisAddIn.Application.ActiveSheet.Name

            GFName = "DayBook_Extract"

            ' Grouping by both Parent and PrimaryGroup gives one row per pair. Counting
            ' isnull(...) counts every row in the group, since isnull never returns null.
            Dim NewQuery = "Select [PrimaryGroup],Count(isnull([PrimaryGroup])) as CountOfPrimaryGroup,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[Parent] " +
                "FROM [" & crtRange & "$]  Group By  [Parent],[PrimaryGroup] Order By [PrimaryGroup] Asc"
            gREQryStr = NewQuery
            Dim ShtName As String = ""

            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim FilterFrm As New FrmNavigate
            With FilterFrm
                If FrmResultsEarlyBinding() = True Then
                    ' An empty result ends here, before any sheet is created.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    .LoadClassify()
                    .ExportToExcel()
                    ' The export leaves its new sheet active, so its name is captured here. If
                    ' FrmResultsEarlyBinding returns False, ShtName stays empty and the select
                    ' below fails into the inner Catch.
                    ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End If
            End With
            Try
                Globals.ThisAddIn.Application.Sheets(ShtName).Select()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Group"
                Catch ex As Exception
                    ' Renaming fails if the name is already taken. The current second (0–59) is
                    ' then appended, e.g. "PurchaseReg_Ext_Group37".
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Group" & Now.Second
                End Try

                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                Globals.ThisAddIn.Application.Columns("C:D").Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' Replaces the exported CountOfPrimaryGroup heading in B1.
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
        ' Formatting failures are ignored, and the sheet is kept as exported.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Extends the selection from A1 to the last filled header cell in row 1, so only the
            ' header row is aligned.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select() 'Selecting through keyboard ctrl+shift+right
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
            ' The used range includes the header row. One header plus 10 data rows gives 11, so
            ' the sort range is A2:F11.
            Dim usedRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Clear
            ' Sorts the data rows ascending by the values in column C.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & usedRows))
                ' No header is declared, because the range already starts below it at row 2.
                .Header = Excel.XlYesNoGuess.xlNo
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
            FreezeHeaderRow()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Applies AutoFilter to the region around A1, after the sort and freeze.
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Checks or unchecks the Details, Summary and Group extract options to match the select-all
    ''' box.
    ''' </summary>
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll_Ext.CheckedChanged
        If Chk_SelectAll_Ext.Checked = True Then
            Chk_PE_Details.Checked = True
            Chk_PE_Summary.Checked = True
            Chk_PE_Group.Checked = True
        Else
            Chk_PE_Details.Checked = False
            Chk_PE_Summary.Checked = False
            Chk_PE_Group.Checked = False
        End If
    End Sub
End Class
