Partial Public Class Frm_SalesReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The trendline in the display form (DB_Trendline20 = "DisplayForm"): the rows of Dt are
    ''' grouped by the key column (DB_Trendline5), each key giving one row with its values of the
    ''' trend column (DB_Trendline7) across, as AddTrendLine lays out its TL_ sheet, with the same
    ''' "Variance" rule (keys whose spread exceeds DB_Trendline13 percent, or all at 0). The result
    ''' becomes cDs.Tables(0) and is shown in FrmNavigate, as Frm_Sparklines shows its chart.
    ''' </summary>
    Private Sub addTrendlineNewlogic(ByVal Dt As DataTable)
        Dim KeyCol As Integer = If(Dt.Columns.Contains(DB_Trendline5), Dt.Columns.IndexOf(DB_Trendline5), 0)
        Dim ValCol As Integer = If(Dt.Columns.Contains(DB_Trendline7), Dt.Columns.IndexOf(DB_Trendline7), 1)
        Dim Keys As New List(Of String)
        Dim Values As New Dictionary(Of String, List(Of Double))
        For Each Row As DataRow In Dt.Rows
            Dim Key As String = Row(KeyCol).ToString
            If IsNumeric(Row(ValCol)) = False Then Continue For
            If Values.ContainsKey(Key) = False Then
                Keys.Add(Key)
                Values(Key) = New List(Of Double)
            End If
            Values(Key).Add(CDbl(Row(ValCol)))
        Next
        Dim Result As New DataTable
        Result.Columns.Add(DB_Trendline5)
        Dim MaxCount As Integer = 0
        For Each Key As String In Keys
            Dim Vals As List(Of Double) = Values(Key)
            If DB_Trendline12 = "Variance" Then
                ' The spread is the percentage by which the largest value exceeds the smallest.
                Dim Spread As Double = 0
                If Vals.Min() <> 0 Then Spread = ((Vals.Max() - Vals.Min()) * 100) / Vals.Min()
                If Not (Spread > CDbl(Val(DB_Trendline13)) Or CDbl(Val(DB_Trendline13)) = 0) Then Continue For
            End If
            Do While MaxCount < Vals.Count
                MaxCount += 1
                Result.Columns.Add(DB_Trendline7 & MaxCount, GetType(Double))
            Loop
            Dim NewRow As DataRow = Result.NewRow()
            NewRow(0) = Key
            For i As Integer = 0 To Vals.Count - 1
                NewRow(i + 1) = Vals(i)
            Next
            Result.Rows.Add(NewRow)
        Next
        cDs = New DataSet()
        cDs.Tables.Add(Result)
        EndPrb()
        If Result.Rows.Count = 0 Then
            MessageBox.Show("No records available to generate trendline.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If Result.Columns.Count >= 255 Then
            MessageBox.Show("Results cannot be displayed in the Display Form.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim s As FrmNavigate = New FrmNavigate
        ExtensionMethods.ExtensionMethods.DoubleBuffered(s.DataGridView1, True)
        s.ShowDialog()
    End Sub

End Class
