' Builds a purchase-register summary sheet inside an Excel add-in. It runs a grouped SQL query
' over the worksheet named by Deleted_ShtName, totalling debit and credit per PrimaryGroup and
' Parent, and hands the result to FrmNavigate for export to a new sheet. GFName, gREQryStr and s
' are set before FrmResultsEarlyBinding is called, and cDs is read after it. The exported sheet is
' then renamed, its amount columns formatted and its header centred. Finally its rows are sorted
' by debit total, the header row is frozen and an AutoFilter is added.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop

Partial Public Class Frm_PurchaseRegisters
    Inherits Form


    Private Sub Extract_OnlyPurchase_Summary()
        Try
            '.........................Common Begin...............................................................................
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            '.........................Common End.................................................................................
            Call STartProgressBar()

            Globals.ThisAddIn.Application.Sheets(If(Deleted_ShtName, "")).Select()

            ' The sheet name becomes the query's table as "[name$]", the OLE DB form that
            ' addresses a whole worksheet.
            Dim sh As String = Globals.ThisAddIn.Application.ActiveSheet.Name

            GFName = "DayBook_Extract"
            ' IsNull returns a Boolean for every row, never Null, so Count counts all rows of a
            ' group, including rows whose Parent is empty; a Parent with three rows gives
            ' CountOfParent 3.
            gREQryStr = "Select [Parent],Count(isnull([Parent])) as CountOfParent,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[PrimaryGroup] FROM [" & sh & "$]  Group By  [PrimaryGroup],[Parent] Order By [Parent] Asc"
            Dim Wb_Name As String = ""
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim obj As New FrmNavigate()
            With obj
                ' Wb_Name is only assigned on this path.
                If (FrmResultsEarlyBinding()) Then

                    ' Exit Sub here also skips the formatting stages after the outer Try.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        Call EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False

                    obj.LoadClassify()
                    obj.ExportToExcel()
                    ' The sheet left active by ExportToExcel is taken to be the new output sheet.
                    Wb_Name = Globals.ThisAddIn.Application.ActiveSheet.Name
                End If
            End With


            Try
                Globals.ThisAddIn.Application.Sheets(Wb_Name).Select()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Summary"
                Catch ex As Exception
                    ' Renaming fails if the name is already taken, so the current second (0–59) is
                    ' appended, giving for example PurchaseReg_Ext_Summary37.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Summary" & Now.Second
                End Try

                ' The final name is kept so the sort stage can address this sheet in Worksheets.
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' With the query's column order, C and D hold SumOfDebit and SumOfCredit.
                Globals.ThisAddIn.Application.Columns("C:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' Replaces the CountOfParent header with a shorter label.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try


        Catch ex As Exception
            ' Errors from the query and export land here; errors while renaming are absorbed by
            ' the inner Catch.
            Call EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        ' Each formatting stage has its own Try, so one failing stage does not stop the ones after
        ' it. They do not run if the extract above failed or found no rows.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Extends the selection from A1 to the last filled cell on the right, covering the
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
            ' UsedRange counts the header too, so a header plus 40 groups gives 41 and a sort
            ' range of A2:F41.
            Dim dRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(If(Org_SheetName, "")).Sort.SortFields.Clear()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(If(Org_SheetName, "")).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(If(Org_SheetName, "")).Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & dRow))
                ' The range starts at row 2, so it holds no header row.
                .Header = Excel.XlYesNoGuess.xlNo
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
            FreezeHeaderRow()

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' AutoFilter applies to the block of data around A1.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try

    End Sub
End Class
