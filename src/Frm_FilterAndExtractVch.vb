''' <summary>
''' Filter and extract complete vouchers: the rows of the active sheet that meet the condition
''' pick their vouchers, and every row of those vouchers is copied to a new sheet. The fields come
''' from LoadGlobalVariables, which the callers run first.
''' </summary>
Public Class Frm_FilterAndExtractVch

    ''' <summary>
    ''' The same gCFOrderFields list fills both column pickers in the same order, and Btn_OK_Click
    ''' later looks up the chosen text in row 1 of the sheet by exact match.
    ''' </summary>
    Private Sub Frm_FilterAndExtractVch_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Cbo_VoucherColumn.Items.Clear()
        Cbo_FilterColumn.Items.Clear()
        For i As Integer = 0 To gCFOrderFields.Count - 1
            Cbo_VoucherColumn.Items.Add(gCFOrderFields(i).ToString)
            Cbo_FilterColumn.Items.Add(gCFOrderFields(i).ToString)
        Next
        Cbo_Condition.Items.Clear()
        Cbo_Condition.Items.AddRange(New Object() {"Equal To", "Not Equal To", "Contains", "Greater Than", "Less Than"})
        If Cbo_VoucherColumn.Items.Count > 0 Then
            Cbo_VoucherColumn.SelectedIndex = 0
            Cbo_FilterColumn.SelectedIndex = 0
        End If
        Cbo_Condition.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Appending "" turns an empty cell into "". Equal and Not Equal trim both sides and ignore
    ''' case, so " abc " equals "ABC". Contains does not trim. Greater and Less return False unless
    ''' both sides are numeric, so "12.5" Greater Than "10" is True and "N/A" is False.
    ''' </summary>
    Private Function Matches(cellValue As Object) As Boolean
        Dim text As String = CStr(cellValue & "")
        Dim wanted As String = Txt_Value.Text
        Select Case Cbo_Condition.Text
            Case "Equal To" : Return String.Equals(text.Trim, wanted.Trim, StringComparison.OrdinalIgnoreCase)
            Case "Not Equal To" : Return Not String.Equals(text.Trim, wanted.Trim, StringComparison.OrdinalIgnoreCase)
            Case "Contains" : Return text.IndexOf(wanted, StringComparison.OrdinalIgnoreCase) >= 0
            Case "Greater Than" : Return IsNumeric(text) AndAlso IsNumeric(wanted) AndAlso CDbl(text) > CDbl(wanted)
            Case "Less Than" : Return IsNumeric(text) AndAlso IsNumeric(wanted) AndAlso CDbl(text) < CDbl(wanted)
        End Select
        Return False
    End Function

    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        If Cbo_VoucherColumn.Text = "" Or Cbo_FilterColumn.Text = "" Then Exit Sub
        ' A blank value is accepted only for Equal To and Not Equal To, so Equal To with a blank
        ' value selects vouchers that have a blank filter cell.
        If Txt_Value.Text = "" And Cbo_Condition.Text <> "Equal To" And Cbo_Condition.Text <> "Not Equal To" Then
            MessageBox.Show("Please Enter the Value.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Dim src As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim lastRow As Integer = src.UsedRange.Rows.Count
            Dim lastCol As Integer = src.UsedRange.Columns.Count
            Dim vchCol As Integer = 0, fltCol As Integer = 0
            For c As Integer = 1 To lastCol
                ' The comparison is exact and case-sensitive, and a repeated header leaves the
                ' column set to its last occurrence.
                If CStr(src.Cells(1, c).Value & "") = Cbo_VoucherColumn.Text Then vchCol = c
                If CStr(src.Cells(1, c).Value & "") = Cbo_FilterColumn.Text Then fltCol = c
            Next
            ' Exit Sub inside Try still runs Finally, which restores screen updates and alerts,
            ' but it skips Me.Close, so the form stays open.
            If vchCol = 0 Or fltCol = 0 Then Exit Sub
            ' First pass: the vouchers that have at least one row meeting the condition.
            Dim vouchers As New HashSet(Of String)
            For r As Integer = 2 To lastRow
                ' The key is the voucher cell's text, so duplicates collapse and all rows with a
                ' blank voucher share the key "".
                If Matches(src.Cells(r, fltCol).Value) Then vouchers.Add(CStr(src.Cells(r, vchCol).Value & ""))
            Next
            If vouchers.Count = 0 Then
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Second pass: every row of those vouchers, under the same header.
            Dim srcName As String = src.Name
            ' The added sheet becomes active, which is how the next line gets hold of it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(After:=src)
            Dim dst As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                ' If naming fails, the sheet keeps Excel's default name and the run continues.
                dst.Name = ListOfSheetNames("FilterAndExtract")
            Catch ex As Exception
            End Try
            src.Rows(1).Copy(dst.Rows(1))
            ' Source order is kept. If matched voucher V1 occupies source rows 2, 5 and 9, they
            ' land in output rows 2, 3 and 4.
            Dim outRow As Integer = 1
            For r As Integer = 2 To lastRow
                If vouchers.Contains(CStr(src.Cells(r, vchCol).Value & "")) Then
                    outRow += 1
                    src.Rows(r).Copy(dst.Rows(outRow))
                End If
            Next
            dst.Columns.AutoFit()
            FreezeHeaderRow()
        Catch ex As Exception
            MessageBox.Show("Filter & Extract: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        ' The form also closes after an error has been reported in the Catch block above.
        Me.Close()
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub
End Class
