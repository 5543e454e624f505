' Sorts the used block of the active worksheet by columns A, C, D, E and F, all ascending, with
' row 1 as a header, then saves the workbook and applies an accounting format. The block's
' bottom-right corner comes from the sheet's used-range address, and that range's row count bounds
' each sort key. Sort fields are cleared and rebuilt on each call, so earlier sort state on the
' sheet does not carry over.
Partial Class Frm_BillWiseTrans
    Inherits System.Windows.Forms.Form

    Private Sub SortingBasedOnColumns()
        Dim WS As String = ""
        WS = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
        Dim LRow As Integer
        Dim range As String
        ' LRow is the number of rows in the used range, and each key runs from row 2 down to it,
        ' so 20 used rows give keys such as A2:A20.
        LRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
        range = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
        ' An address such as "$A$1:$F$20" splits into "$A$1" and "$F$20", and removing the dollar
        ' signs leaves "F20" as the corner cell.
        Dim splits() As String = range.Split(New Char() {":"c})
        splits(1) = splits(1).Replace("$", "")
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & splits(1) & "").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Activate()

        ' Add appends to the existing list, so clearing first keeps keys from earlier sorts out of
        ' this one.
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(WS).Sort.SortFields.Clear()
        ' The order of the Add calls sets priority: A is the primary key, then C, D, E and F break
        ' ties, and column B does not affect the order.
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(WS).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & LRow & ""),
        SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)

        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(WS).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & LRow & ""),
        SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)

        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(WS).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & LRow & ""),
        SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)

        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(WS).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & LRow & ""),
        SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)

        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(WS).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:F" & LRow & ""),
        SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)


        ' The sort fields above are applied through the worksheet's own sort object, over the
        ' selected range.
        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(WS).Sort
            .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & splits(1) & ""))
            ' With a header declared, row 1 is left in place and only the rows below it are
            ' reordered.
            .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
            .MatchCase = False
            .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
            .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
            .Apply()

        End With

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        ' Alerts are turned off so the save runs without prompts, and they stay off after this
        ' method returns.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveWorkbook.Save()


        ' Any formatting error is swallowed, and because the formatting runs after the save, its
        ' changes are not saved by this method.
        Try
            ChangesColumnAsAccountingFormat()

        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

    End Sub

End Class
