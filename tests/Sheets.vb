''' <summary>Reads a sheet the way a user reads it: header row, then one row of cells per line.</summary>
Public Module Sheets
    ''' <summary>The rows under the header of the sheet, each as column header -> cell value.</summary>
    Public Function Rows(excel As Microsoft.Office.Interop.Excel.Application, sheetName As String) As List(Of Dictionary(Of String, Object))
        Dim ws = excel.ActiveWorkbook.Worksheets(sheetName)
        Dim lastRow As Integer = ws.UsedRange.Rows.Count
        Dim lastColumn As Integer = ws.UsedRange.Columns.Count
        Dim result As New List(Of Dictionary(Of String, Object))
        For r As Integer = 2 To lastRow
            Dim row As New Dictionary(Of String, Object)
            For c As Integer = 1 To lastColumn
                Dim header As String = CStr(ws.Cells(1, c).Value)
                If header <> "" AndAlso Not row.ContainsKey(header) Then row(header) = ws.Cells(r, c).Value
            Next
            result.Add(row)
        Next
        Return result
    End Function

    Public Function Amount(row As Dictionary(Of String, Object), header As String) As Decimal
        Dim value As Object = Nothing
        If Not row.TryGetValue(header, value) OrElse value Is Nothing OrElse CStr(value) = "" Then Return 0D
        Return CDec(value)
    End Function
End Module
