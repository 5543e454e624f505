' Builds a per-group purchase summary from a worksheet: a grouped query over the sheet named by
' Deleted_ShtName totals debits and credits for each Parent and PrimaryGroup pair. The query is
' stored in gREQryStr, FrmResultsEarlyBinding is called, and cDs is checked for rows before
' FrmNavigate exports the result to a new sheet. That sheet is renamed, formatted, sorted and
' filtered, and each step acts on whatever sheet is active, so the order of the Select calls
' matters. A checkbox handler ticks or clears the three extract options together.
Imports T_CAAT.GlobalVariable1
Imports System.Net.Mail
Imports System.Drawing.Drawing2D

Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports PRISAREX_IPM
Imports Exceed.ExecuteProcess
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    Private Sub Extract_OnlyPurchase_Group()
        Dim str As String
        Dim str2 As String
        Dim NavigateFrm As FrmNavigate
        Dim Str5 As String

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Call GlobalVariable1.STartProgressBar()
            Globals.ThisAddIn.Application.Sheets(Deleted_ShtName & "").Select()
            ' The name is read back from the active sheet so that the query's [name$] table
            ' reference uses the sheet's exact name.
            str = Globals.ThisAddIn.Application.ActiveSheet.Name
            GlobalVariable1.GFName = "DayBook_Extract"
            ' Output columns are PrimaryGroup, CountOfPrimaryGroup, SumOfDebit, SumOfCredit and
            ' Parent, in that order. Because isnull yields True or False rather than null, Count
            ' tallies every row in the group, including rows with a blank PrimaryGroup.
            str2 = "Select [PrimaryGroup],Count(isnull([PrimaryGroup])) as CountOfPrimaryGroup,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[Parent] FROM [" & str & "$] " & " Group By  [Parent],[PrimaryGroup] Order By [PrimaryGroup] Asc"
            gREQryStr = str2
            Str5 = ""
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            NavigateFrm = New FrmNavigate
            With NavigateFrm
                If FrmResultsEarlyBinding() Then
                    ' An empty result ends the progress bar and leaves before any sheet is renamed
                    ' or formatted.
                    If (cDs.Tables(0).Rows.Count = 0) Then
                        Call EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    .LoadClassify()
                    .ExportToExcel()
                    ' Str5 holds the exported sheet's name. It stays empty if
                    ' FrmResultsEarlyBinding returns False, and then the Select below fails into
                    ' the silent Catch.
                    Str5 = Globals.ThisAddIn.Application.ActiveSheet.Name
                End If
            End With
            Try
                Globals.ThisAddIn.Application.Sheets(Str5).Select()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Group"
                Catch ex As Exception
                    ' Renaming fails when a sheet with that name already exists, so the current
                    ' second is appended, for example PurchaseReg_Ext_Group37.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Group" & Now.Second
                End Try

                ' Org_SheetName is kept so the sort step below can address this sheet by name.
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Globals.ThisAddIn.Application.Columns("C:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' The exported header CountOfPrimaryGroup is replaced with the shorter label
                ' Count.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            Call EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Extends the selection from A1 to the last filled cell on its right, which covers the
            ' header row.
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
            ' UsedRange is taken to start at row 1. With ten groups it has eleven rows, which
            ' gives the sort range A2:F11 and leaves the header out.
            Dim RowsCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Clear()
            ' Sorting on column C orders the groups by SumOfDebit ascending, replacing the query's
            ' PrimaryGroup order.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & RowsCount & ""))
                .Header = Excel.XlYesNoGuess.xlNo
                .MatchCase = False
                .Orientation = Excel.Constants.xlTopToBottom
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
            Call FreezeHeaderRow()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Ticking the select-all box ticks all three extract options, and clearing it clears all
    ''' three.
    ''' </summary>
    Private Sub Chk_SelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectAll_Ext.CheckedChanged
        If Chk_SelectAll_Ext.Checked Then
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
