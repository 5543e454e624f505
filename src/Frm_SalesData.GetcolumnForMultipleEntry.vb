' Builds a grid that pairs each numeric or money field with a tax or charge category and guesses
' the category from the field name. GetcolumnForMultipleEntry draws its candidate fields from
' shared lists on GlobalVariable1. It adds one empty row per candidate, then adds the two combo
' columns. It then walks the candidates in order and fills rows through NextTagRow, which hands
' out the next row index and grows the grid when needed. Picking the active-sheet option hides the
' browse controls and reloads column details.
Imports System.Deployment.Application
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Word
Imports Newtonsoft.Json

Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form

    Protected Sub GetcolumnForMultipleEntry()

        Try

            ' Each AmountType value set below must match one of these strings exactly, because a
            ' combo cell only displays values found in its Items.
            Dim cmb As New DataGridViewComboBoxColumn

            cmb.Name = "AmountType"
            cmb.HeaderText = "Type"
            cmb.Items.Add("GST Sales Amt")
            cmb.Items.Add("IGST Amt")
            cmb.Items.Add("CGST Amt")
            cmb.Items.Add("SGST Amt")
            cmb.Items.Add("Cess Amt")
            cmb.Items.Add("Round-Off Amt")
            cmb.Items.Add("Discount Amt")
            cmb.Items.Add("Packing/OtherCharges Amt")

            Dim cmbColumns As New DataGridViewComboBoxColumn

            cmbColumns.Name = "AmountColumns"
            cmbColumns.HeaderText = "ColumnName/Amount"
            ' Only fields listed in gCFNum or gCFMoney become choices, and "#" in a stored name is
            ' shown as ".". Each choice also adds an empty row, so the grid starts with one row
            ' per candidate field.
            For I As Integer = 0 To GlobalVariable1.gCFOrderFields.Count - 1

                If GlobalVariable1.gCFNum.Contains(GlobalVariable1.gCFOrderFields(I).ToString) Or GlobalVariable1.gCFMoney.Contains(GlobalVariable1.gCFOrderFields(I).ToString) Then

                    cmbColumns.Items.Add(GlobalVariable1.gCFOrderFields(I).ToString.Replace("#", "."))
                    dgv_MutlipleColumnsEntry.Rows.Add()
                End If

            Next
            dgv_MutlipleColumnsEntry.Columns.Add(cmbColumns)
            ' Display order puts the field column first and the category column second, whatever
            ' order the grid's columns were added in.
            dgv_MutlipleColumnsEntry.Columns("AmountColumns").DisplayIndex = 1
            dgv_MutlipleColumnsEntry.Columns.Add(cmb)
            dgv_MutlipleColumnsEntry.Columns("AmountType").DisplayIndex = 2
            ' Starting at -1 lets the first NextTagRow call return row 0.
            Dim irowCount As Integer = -1


            For I As Integer = 0 To cmbColumns.Items.Count - 1
                ' Only the IGST, CGST and SGST tests use this lower-cased copy. The other tests
                ' are case-sensitive, so a field named "round amt" matches no Round-Off test.
                Dim str As String = LCase(cmbColumns.Items(I).ToString)

                ' Each test that matches takes a new row, so a name matching several tests fills
                ' several rows. "Taxable IGST" gives one Sales row and one IGST row. Going past
                ' the last row adds a new row.
                If cmbColumns.Items(I).ToString.Contains("Taxable") Or cmbColumns.Items(I).ToString.Contains("Sales") Or cmbColumns.Items(I).ToString.Contains("sales") Or cmbColumns.Items(I).ToString.Contains("Sale") Or cmbColumns.Items(I).ToString.Contains("sale") Then
                    irowCount = NextTagRow(irowCount)
                    dgv_MutlipleColumnsEntry.Rows(irowCount).Cells("AmountColumns").Value = cmbColumns.Items(I).ToString
                    dgv_MutlipleColumnsEntry.Rows(irowCount).Cells("AmountType").Value = "GST Sales Amt"

                End If
                ' A name containing "sale" in any case gets no GST row, so "Sales IGST" yields
                ' only a Sales row while "IGST Value" yields an IGST row.
                If str.Contains("sale") = False And str.Contains("igst") Then
                    irowCount = NextTagRow(irowCount)

                    dgv_MutlipleColumnsEntry.Rows(irowCount).Cells("AmountColumns").Value = cmbColumns.Items(I).ToString
                    dgv_MutlipleColumnsEntry.Rows(irowCount).Cells("AmountType").Value = "IGST Amt"

                End If
                If str.Contains("sale") = False And str.Contains("cgst") Then

                    irowCount = NextTagRow(irowCount)


                    dgv_MutlipleColumnsEntry.Rows(irowCount).Cells("AmountColumns").Value = cmbColumns.Items(I).ToString
                    dgv_MutlipleColumnsEntry.Rows(irowCount).Cells("AmountType").Value = "CGST Amt"

                End If
                If str.Contains("sale") = False And str.Contains("sgst") Then
                    irowCount = NextTagRow(irowCount)


                    dgv_MutlipleColumnsEntry.Rows(irowCount).Cells("AmountColumns").Value = cmbColumns.Items(I).ToString
                    dgv_MutlipleColumnsEntry.Rows(irowCount).Cells("AmountType").Value = "SGST Amt"

                End If
                ' A field containing "Others" is also tagged Cess Amt, not Packing/OtherCharges
                ' Amt.
                If cmbColumns.Items(I).ToString.Contains("Cess") Or cmbColumns.Items(I).ToString.Contains("Others") Then

                    irowCount = NextTagRow(irowCount)

                    dgv_MutlipleColumnsEntry.Rows(irowCount).Cells("AmountColumns").Value = cmbColumns.Items(I).ToString
                    dgv_MutlipleColumnsEntry.Rows(irowCount).Cells("AmountType").Value = "Cess Amt"

                End If
                ' "Round" alone already covers "Round-Off", so either spelling gives one Round-Off
                ' row.
                If cmbColumns.Items(I).ToString.Contains("Round-Off") Or cmbColumns.Items(I).ToString.Contains("Round") Then

                    irowCount = NextTagRow(irowCount)

                    dgv_MutlipleColumnsEntry.Rows(irowCount).Cells("AmountColumns").Value = cmbColumns.Items(I).ToString
                    dgv_MutlipleColumnsEntry.Rows(irowCount).Cells("AmountType").Value = "Round-Off Amt"

                End If
                If cmbColumns.Items(I).ToString.Contains("Discount") Or cmbColumns.Items(I).ToString.Contains("discount") Then

                    irowCount = NextTagRow(irowCount)

                    dgv_MutlipleColumnsEntry.Rows(irowCount).Cells("AmountColumns").Value = cmbColumns.Items(I).ToString
                    dgv_MutlipleColumnsEntry.Rows(irowCount).Cells("AmountType").Value = "Discount Amt"

                End If
                ' "Packing Charge" covers "Packing Charges", but "PackingCharge" without the final
                ' s matches neither of the other two tests.
                If cmbColumns.Items(I).ToString.Contains("PackingCharges") Or cmbColumns.Items(I).ToString.Contains("Packing Charges") Or cmbColumns.Items(I).ToString.Contains("Packing Charge") Then

                    irowCount = NextTagRow(irowCount)

                    dgv_MutlipleColumnsEntry.Rows(irowCount).Cells("AmountColumns").Value = cmbColumns.Items(I).ToString
                    dgv_MutlipleColumnsEntry.Rows(irowCount).Cells("AmountType").Value = "Packing/OtherCharges Amt"

                End If
            Next


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the next row index and adds a row once that index reaches the real row count. When
    ''' AllowUserToAddRows is on, the new-row placeholder is not counted. For example, 3 real rows
    ''' plus the placeholder give Rows.Count 4, so index 3 meets 4 - 1 and a row is added before 3
    ''' is returned.
    ''' </summary>
    Private Function NextTagRow(ByVal irowCount As Integer) As Integer
        irowCount = irowCount + 1
        If irowCount >= dgv_MutlipleColumnsEntry.Rows.Count - If(dgv_MutlipleColumnsEntry.AllowUserToAddRows, 1, 0) Then dgv_MutlipleColumnsEntry.Rows.Add()
        Return irowCount
    End Function
    ''' <summary>
    ''' Runs only when the option becomes checked. Unchecking it changes nothing here, so the browse
    ''' group and delete button stay hidden until other code shows them.
    ''' </summary>
    Private Sub rb_Activesheet_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Activesheet.CheckedChanged
        If rb_Activesheet.Checked Then
            grp_BrowseData.Visible = False
            TabControl1.Enabled = True
            btn_DeleteUnwantedRows.Visible = False
            loadcolumndetails()

        End If
    End Sub
End Class
