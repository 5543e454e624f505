Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_TransposeSpecial
    Inherits System.Windows.Forms.Form

    ' Sparkline type for SparkLine4RepeatedTrans, set by the caller (Frm_RepeatedTrans).
    Friend WithEvents rb_Lines As New System.Windows.Forms.RadioButton With {.Name = "rb_Lines", .Text = "Line", .Checked = True}
    Friend WithEvents rb_Column As New System.Windows.Forms.RadioButton With {.Name = "rb_Column", .Text = "Column"}
    Friend WithEvents rb_winLoss As New System.Windows.Forms.RadioButton With {.Name = "rb_winLoss", .Text = "Win / Loss"}

    ''' <summary>
    ''' Puts a new first column on the active sheet with one sparkline per row, drawn from the
    ''' numeric columns right of the name column, of the type chosen in rb_Lines/rb_Column/rb_winLoss.
    ''' </summary>
    Public Sub SparkLine4RepeatedTrans()
        Try
            Dim ws As Object = Globals.ThisAddIn.Application.ActiveSheet
            ws.Columns("A:A").Insert(Shift:=XlDirection.xlToRight)
            ws.Range("A1").Value = "Trend"
            Dim lastRow As Integer = ws.UsedRange.Rows.Count
            Dim lastCol As Integer = ws.UsedRange.Columns.Count
            If lastRow < 2 Or lastCol < 3 Then Exit Sub
            Dim source As String = "C2:" & ConvertToLetter(lastCol) & lastRow
            Dim sparkType As XlSparkType = XlSparkType.xlSparkLine
            If rb_Column.Checked = True Then
                sparkType = XlSparkType.xlSparkColumn
            ElseIf rb_winLoss.Checked = True Then
                sparkType = XlSparkType.xlSparkColumnStacked100
            End If
            ws.Range("A2:A" & lastRow).SparklineGroups.Add(Type:=sparkType, SourceData:=source)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The crosstab the TransposeRows2Columns_* choices call for, on a new sheet CrossTab after the
    ''' active sheet: one row for each value of the base column (under its Group By value when one is
    ''' chosen, the rows of a group together), the total of the base numeric column, then each numeric
    ''' column to transpose summed for each value of each criteria column. Rows and values come in the
    ''' order they first appear on the sheet.
    ''' </summary>
    Private Sub TransposeRows2Columns()
        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Dim Src As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim Data As Object = Src.UsedRange.Value
            ' The sheet's column of each field, named as gCFOrderFields names them ("." read as "#").
            Dim Col As New Dictionary(Of String, Integer)
            For c As Integer = 1 To Data.GetLength(1)
                If Data(1, c) IsNot Nothing AndAlso Not Col.ContainsKey(CStr(Data(1, c)).Replace(".", "#")) Then Col(CStr(Data(1, c)).Replace(".", "#")) = c
            Next
            Dim Grouped As Boolean = TransposeRows2Columns_GroupBy IsNot Nothing
            Dim Keys As New List(Of String)
            Dim RowOf As New Dictionary(Of String, Object())
            Dim Heads As New List(Of String)
            Dim Sums As New Dictionary(Of String, Decimal)
            Dim Add = Sub(Key As String, Amount As Object) Sums(Key) = If(Sums.ContainsKey(Key), Sums(Key), 0D) + If(IsNumeric(Amount), CDec(Amount), 0D)
            For r As Integer = 2 To Data.GetLength(0)
                Dim Group As Object = If(Grouped, Data(r, Col(TransposeRows2Columns_GroupBy)), Nothing)
                Dim Key As String = CStr(Group) & vbTab & CStr(Data(r, Col(TransposeRows2Columns_BaseColumn)))
                If Not RowOf.ContainsKey(Key) Then
                    Keys.Add(Key)
                    RowOf(Key) = {Group, Data(r, Col(TransposeRows2Columns_BaseColumn))}
                End If
                Add(Key, Data(r, Col(TransposeRows2Columns_BaseCol4NumericColumns)))
                For Each Criteria As String In TransposeRows2Columns_Ary_CriteriaToTranspose
                    For Each Numeric As String In TransposeRows2Columns_AryNumericColumnToTranspose
                        Dim Head As String = CStr(Data(r, Col(Criteria)))
                        If TransposeRows2Columns_AryNumericColumnToTranspose.Count > 1 Then Head = Head & " - " & Numeric
                        If Not Heads.Contains(Head) Then Heads.Add(Head)
                        Add(Key & vbTab & Head, Data(r, Col(Numeric)))
                    Next
                Next
            Next
            Dim Groups As List(Of String) = Keys.Select(Function(k) k.Split(vbTab)(0)).Distinct().ToList()
            Keys = Keys.OrderBy(Function(k) Groups.IndexOf(k.Split(vbTab)(0))).ToList()

            Dim First As Integer = If(Grouped, 2, 1)
            Dim Out(Keys.Count, First + Heads.Count) As Object
            Out(0, 0) = TransposeRows2Columns_GroupBy
            Out(0, First - 1) = TransposeRows2Columns_BaseColumn
            Out(0, First) = "Total " & TransposeRows2Columns_BaseCol4NumericColumns
            For h As Integer = 0 To Heads.Count - 1
                Out(0, First + 1 + h) = Heads(h)
            Next
            For i As Integer = 0 To Keys.Count - 1
                Out(i + 1, 0) = RowOf(Keys(i))(0)
                Out(i + 1, First - 1) = RowOf(Keys(i))(1)
                Out(i + 1, First) = Sums(Keys(i))
                For h As Integer = 0 To Heads.Count - 1
                    If Sums.ContainsKey(Keys(i) & vbTab & Heads(h)) Then Out(i + 1, First + 1 + h) = Sums(Keys(i) & vbTab & Heads(h))
                Next
            Next

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Src)
            Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("CrossTab")
            Dim Sht As Object = Globals.ThisAddIn.Application.ActiveSheet
            Sht.Range(Sht.Cells(1, 1), Sht.Cells(Keys.Count + 1, First + Heads.Count + 1)).Value = Out
            Sht.Rows(1).Font.Bold = True
            Sht.Range(Sht.Cells(2, First + 1), Sht.Cells(Keys.Count + 1, First + Heads.Count + 1)).NumberFormat = "#,##0.00"
            Sht.Columns.AutoFit()
            FreezeHeaderRow()
            Sht.Range("A1").Select()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
