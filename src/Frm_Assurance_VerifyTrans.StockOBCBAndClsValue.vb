Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    Private StockOpeningQty As Double

    ''' <summary>
    ''' Column of the active sheet whose row-1 header, letters and digits alone, matches one of
    ''' Names (case ignored); 0 when none does.
    ''' </summary>
    Private Function StockColumnOf(ByVal Sht As Object, ByVal ParamArray Names() As String) As Integer
        Dim LastCol As Integer = Sht.UsedRange.Columns.Count
        For c As Integer = 1 To LastCol
            Dim Header As String = System.Text.RegularExpressions.Regex.Replace(CStr(Sht.Cells(1, c).Value), "[^A-Za-z0-9]", "").ToLower
            For Each Name As String In Names
                If Header = Name Then Return c
            Next
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Reads the item's opening quantity from the StockItem sheet Inventory_StackItems
    ''' wrote (CurrentSheetName), then, on the daily breakup sheet (Act_SheetName), inserts an
    ''' "Opening Balance" row at row 2 with the opening quantity as inward quantity and adds a
    ''' "Closing Balance" row at the end.
    ''' </summary>
    Private Sub Adding_OBCB()
        StockOpeningQty = 0
        Try
            If CurrentSheetName IsNot Nothing Then
                Dim Item As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(CurrentSheetName)
                Dim OpCol As Integer = StockColumnOf(Item, "openingbalance")
                If OpCol > 0 Then StockOpeningQty = Val(CStr(Item.Cells(2, OpCol).Value))
            End If
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.Sheets(Act_SheetName).Select()
            Dim Sht As Object = Globals.ThisAddIn.Application.ActiveSheet
            If CStr(Sht.Range("A1").Value) = "No Records Found" Then Exit Sub
            Dim InCol As Integer = StockColumnOf(Sht, "qtyin")
            Sht.Rows("2:2").Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlDown)
            Sht.Cells(2, 1).Value = "Opening Balance"
            If InCol > 0 Then Sht.Cells(2, InCol).Value = StockOpeningQty
            Dim LastRow As Integer = Sht.UsedRange.Rows.Count
            Sht.Cells(LastRow + 1, 1).Value = "Closing Balance"
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds the running stock quantity after the last column of the daily breakup sheet: the
    ''' opening quantity on the Opening Balance row, then previous + Qty_In - Qty_Out on each
    ''' transaction, and the final figure on the Closing Balance row. A value below zero is the
    ''' negative stock the report marks.
    ''' </summary>
    Private Sub Computing_ClsValue()
        Try
            Dim Sht As Object = Globals.ThisAddIn.Application.ActiveSheet
            If CStr(Sht.Range("A1").Value) = "No Records Found" Then Exit Sub
            Dim InCol As Integer = StockColumnOf(Sht, "qtyin")
            Dim OutCol As Integer = StockColumnOf(Sht, "qtyout")
            Dim LastRow As Integer = Sht.UsedRange.Rows.Count
            Dim BalCol As Integer = Sht.UsedRange.Columns.Count + 1
            Sht.Cells(1, BalCol).Value = "ClosingQty"
            Dim Balance As Double = StockOpeningQty
            Sht.Cells(2, BalCol).Value = Balance
            For r As Integer = 3 To LastRow - 1
                If InCol > 0 Then Balance += Val(CStr(Sht.Cells(r, InCol).Value))
                If OutCol > 0 Then Balance -= Val(CStr(Sht.Cells(r, OutCol).Value))
                Sht.Cells(r, BalCol).Value = Balance
            Next
            If LastRow > 2 Then Sht.Cells(LastRow, BalCol).Value = Balance
            Sht.Range("A1").Select()
        Catch ex As Exception
        End Try
    End Sub

End Class
