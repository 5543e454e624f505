' Builds a purchase-register summary from the sheet named by Deleted_ShtName by grouping its rows
' on PrimaryGroup and Parent, with a row count and rounded debit and credit totals for each group.
' The SQL is passed through gREQryStr to FrmResultsEarlyBinding, and its result in cDs is checked
' for rows before FrmNavigate classifies it and exports it to a new sheet. That sheet is renamed
' and formatted, then sorted, frozen and filtered. Errors up to the rename end the progress bar
' and show a message, while errors during header styling and sorting are silently ignored.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports T_CAAT.GlobalVariable1
Partial Public Class Frm_PurchaseRegType2
    Inherits System.Windows.Forms.Form

    Private Sub Extract_OnlyPurchase_Summary()

        Try

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            STartProgressBar()
            ' Activating this sheet lets its name be read and used as the "[name$]" table in the
            ' OLE DB query below.
            Globals.ThisAddIn.Application.Sheets(Deleted_ShtName & "").Select()
            Dim _ActiveSheetName As String
            _ActiveSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            GFName = "DayBook_Extract"
            ' In Access SQL, IsNull returns True or False and never Null, so Count counts every
            ' row in the group. For example, three rows for one Parent and PrimaryGroup give
            ' CountOfParent 3.
            Dim Str As String = "Select [Parent],Count(isnull([Parent])) as CountOfParent,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[PrimaryGroup] FROM [" & _ActiveSheetName & "$]  Group By  [PrimaryGroup],[Parent] Order By [Parent] Asc"

            gREQryStr = Str
            Dim _ActiveSheetName1 As String
            _ActiveSheetName1 = ""

            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim Frmresult = New FrmNavigate()
            Dim f = Frmresult
            If FrmResultsEarlyBinding() = True Then
                If cDs.Tables(0).Rows.Count = 0 Then
                    EndProgressBar()
                    MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Frmresult.LoadClassify()
                Frmresult.ExportToExcel()
                ' ExportToExcel leaves the exported sheet active, so its name is captured here for
                ' reselection after f is released.
                _ActiveSheetName1 = Globals.ThisAddIn.Application.ActiveSheet.Name

            End If

            f = Nothing

            Try
                Globals.ThisAddIn.Application.Sheets(_ActiveSheetName1).Select()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Summary"
                Catch ex As Exception
                    ' A duplicate name makes the rename throw, so the current second is appended,
                    ' giving for example "PurchaseReg_Ext_Summary37".
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Summary" & Now.Second
                End Try
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' Columns C and D hold the two summed amounts in the query's field order, so only
                ' they get the Comma number style.
                Globals.ThisAddIn.Application.Columns("C:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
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

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' End(xlToRight) stops at the last filled cell before a gap, so only the contiguous
            ' header cells are centred.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = XlHAlign.xlHAlignCenter
                .VerticalAlignment = XlVAlign.xlVAlignCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = XlReadingOrder.xlContext
                .MergeCells = False
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try

        Try
            Dim r1 As Integer
            ' Row 1 is the header, so r1 is the last data row only when the used range begins in
            ' row 1.
            r1 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName & "").Sort.SortFields.Clear()
            ' The key is column C, the debit total, sorted ascending; Header is xlNo because the
            ' range starts below the header.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2"),
            SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName & "").Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & r1 & ""))
                .Header = XlYesNoGuess.xlNo
                .MatchCase = False
                .Orientation = XlSortOrientation.xlSortColumns
                .SortMethod = XlSortMethod.xlPinYin
                .Apply()
            End With
            ' The header is frozen and AutoFilter is set on the region around A1; failures here
            ' are swallowed.
            FreezeHeaderRow()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try

    End Sub
End Class
