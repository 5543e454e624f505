' Builds a grouped journal summary sheet from the sheet named by Deleted_ShtName, with one row per
' Parent and PrimaryGroup pair holding a row count and rounded debit and credit sums. The query
' text and workbook path are stored in GlobalVariable1 before FrmNavigate's LoadClassify and
' ExportToExcel write the result sheet. That sheet is then renamed and its name kept in
' Org_SheetName, which the later sort needs. The sheet is then formatted, sorted by debit, given a
' frozen header and filtered. A select-all checkbox sets the three extraction sub-type checkboxes
' together.
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_JournalType1
    Inherits System.Windows.Forms.Form


#Region "Extraction of Detail Entry File Header"

    Private Sub Extract_OnlyJournal_Group()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            GlobalVariable1.STartProgressBar()
            Globals.ThisAddIn.Application.Sheets(Deleted_ShtName).Select()

            ' The query's table is "[name$]" built from this sheet, so the source sheet must be
            ' selected first.
            Dim cDBName As String = Globals.ThisAddIn.Application.ActiveSheet.Name


            GlobalVariable1.GFName = "DayBook_Extract"

            ' The column order puts SumOfDebit and SumOfCredit in columns C and D, which the Comma
            ' style and the sort key below depend on. Count(isnull(...)) counts every row in the
            ' group, because IsNull returns a value that is never null.
            GlobalVariable1.gREQryStr = "Select [PrimaryGroup],Count(isnull([PrimaryGroup])) as CountOfPrimaryGroup,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[Parent] FROM [" & cDBName & "$]  Group By [Parent],[PrimaryGroup] Order By [PrimaryGroup] Asc"

            Dim cSheetName As String = ""
            GlobalVariable1.s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim fNavigate As New FrmNavigate
            With fNavigate
                ' When FrmResultsEarlyBinding is False nothing is exported, so cSheetName stays
                ' empty and the Select below fails into the error message.
                If GlobalVariable1.FrmResultsEarlyBinding = True Then
                    ' An empty result stops here with a message, before any sheet is renamed or
                    ' formatted.
                    If GlobalVariable1.cDs.Tables(0).Rows.Count = 0 Then
                        GlobalVariable1.EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    fNavigate.LoadClassify()
                    Call fNavigate.ExportToExcel()
                    ' The exported sheet is taken to be the one left active after the export.
                    cSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End If
            End With
            Try
                Globals.ThisAddIn.Application.Sheets(cSheetName).Select()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "JournalReg_Ext_Group"
                Catch ex As Exception
                    ' Renaming fails if the name is already taken; the fallback adds the current
                    ' second (0 to 59), giving, for example, "JournalReg_Ext_Group37".
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "JournalReg_Ext_Group" & Now.Second
                End Try
                ' This final name, including any suffix, is what the sort below looks up.
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Globals.ThisAddIn.Application.Columns("C:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                'Global to include the updation of Count tag to the excel sheet
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' Gives column B the short header Count.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Extends the selection from A1 to the last filled header cell on the right, so only
            ' the header row is centred.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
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
            ' UsedRange starts at row 1 here, so its row count is the last data row; 40 used rows
            ' give the sort range A2:F40.
            Dim Last_Row As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Clear()
            ' Keying on C2 reorders the rows by ascending debit sum, which replaces the
            ' PrimaryGroup order from the query.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" + CStr(Last_Row)))
                ' Header is xlNo because the range already starts below the header row.
                .Header = Excel.XlYesNoGuess.xlNo
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
            'Freeze Top Row
            GlobalVariable1.FreezeHeaderRow()
            'AutoFilter

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' AutoFilter from A1 covers the contiguous data region, header included.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Select All CheckBox for sub types
    ''' </summary>   
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll_Ext.CheckedChanged
        ' Checking or clearing select-all forces the Details, Summary and Group checkboxes to the
        ' same state.
        If Chk_SelectAll_Ext.Checked = True Then
            Chk_JE_Details.Checked = True
            Chk_JE_Summary.Checked = True
            Chk_JE_Group.Checked = True
        Else
            Chk_JE_Details.Checked = False
            Chk_JE_Summary.Checked = False
            Chk_JE_Group.Checked = False
        End If
    End Sub

End Class
