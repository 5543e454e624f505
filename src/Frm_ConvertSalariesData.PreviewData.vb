' Builds a preview table from the rows of the sales grid, and hides grid columns that hold no
' data. PreviewData reads dgv_SalesData cell by cell into the form-level dtPreview, replacing any
' earlier table. It passes a wait message to processThread first and calls EndPrb after the last
' row. MakeColumnsVisibleBasedOnCountOfValues works on the same grid's column visibility. It keeps
' the bill-wise columns shown when chk_BillWiseDetails is checked.
Imports WINCER_PF

Partial Public Class Frm_ConvertSalariesData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call creates a new dtPreview rather than appending, so the preview mirrors exactly the
    ''' grid rows present at that moment. Any exception, such as a grid column name not found, jumps
    ''' to the empty Catch. In that case EndPrb is not called and no message appears.
    ''' </summary>
    Protected Sub PreviewData()
        Try
            processThread.Show("Loading data...Please wait")

            dtPreview = New DataTable
            ' Columns are added without a type, which DataTable treats as String, so each copied
            ' cell value is stored in text form.
            dtPreview.Columns.Add("SlNo")
            dtPreview.Columns.Add("Date")
            dtPreview.Columns.Add("LedgerName")
            dtPreview.Columns.Add("VchType")
            dtPreview.Columns.Add("VchNumber")
            dtPreview.Columns.Add("Debit")
            dtPreview.Columns.Add("Credit")
            dtPreview.Columns.Add("CostCategory")
            dtPreview.Columns.Add("CostCentre")
            dtPreview.Columns.Add("CC_Debit")
            dtPreview.Columns.Add("CC_Credit")
            dtPreview.Columns.Add("Narration")
            dtPreview.Columns.Add("LedgerWiseNarration")
            dtPreview.Columns.Add("Party Name")
            dtPreview.Columns.Add("Buyer Name")
            dtPreview.Columns.Add("Value Date")
            dtPreview.Columns.Add("Sales Ref No")
            dtPreview.Columns.Add("Entered By")
            dtPreview.Columns.Add("Inst No")
            dtPreview.Columns.Add("Bill Due Date")
            dtPreview.Columns.Add("GSTIN")
            dtPreview.Columns.Add("GST Registration Type")
            dtPreview.Columns.Add("PAN")
            dtPreview.Columns.Add("VAT TIN No")
            dtPreview.Columns.Add("CST No")
            dtPreview.Columns.Add("Address")
            dtPreview.Columns.Add("Country")
            dtPreview.Columns.Add("State Name")
            dtPreview.Columns.Add("Place Of Supply")
            dtPreview.Columns.Add("Bill Type")
            dtPreview.Columns.Add("Ref Name")
            dtPreview.Columns.Add("Credit Period")
            dtPreview.Columns.Add("BW Debit")
            dtPreview.Columns.Add("BW Credit")

            Dim SlNo As Integer = 0
            SlNo = 1
            Dim prevDate As Date = Nothing
            Dim prevVchNo As String = Nothing
            Dim prevInvoiceNo As Date = Nothing
            Dim prevInvoiceRefNo As String = Nothing

            ' Grid rows are read in display order, and each becomes one preview row with the
            ' grid's own SlNo value rather than a recounted one.
            For Each r As DataGridViewRow In dgv_SalesData.Rows
                Dim dr As DataRow = dtPreview.NewRow
                dr("SlNo") = r.Cells("SlNo").Value
                dr("Date") = r.Cells("TrDate").Value
                dr("VchType") = r.Cells("VchType").Value
                dr("VchNumber") = r.Cells("VchNumber").Value
                ' Several preview columns take their data from differently named grid columns.
                ' LedgerName comes from PartyName, Narration from EmployeeName, and "Party Name"
                ' from PartyLedgerName. Renaming a grid column requires changing the matching line
                ' here.
                dr("LedgerName") = r.Cells("PartyName").Value
                dr("Debit") = r.Cells("DebitAmt").Value
                dr("Credit") = r.Cells("CreditAmount").Value
                dr("CostCategory") = r.Cells("CostCategory").Value
                dr("CostCentre") = r.Cells("CostCentre").Value
                dr("CC_Debit") = r.Cells("CC_Debit").Value
                dr("CC_Credit") = r.Cells("CC_Credit").Value
                dr("Narration") = r.Cells("EmployeeName").Value
                dr("LedgerWiseNarration") = r.Cells("LedgerWiseNarration").Value
                dr("Party Name") = r.Cells("PartyLedgerName").Value
                dr("Buyer Name") = r.Cells("BuyerName").Value
                dr("Value Date") = r.Cells("ValueDate").Value
                dr("Sales Ref No") = r.Cells("InvoiceNo").Value
                dr("Entered By") = r.Cells("EnteredBy").Value
                dr("Inst No") = r.Cells("InstNo").Value
                dr("Bill Due Date") = r.Cells("BillDueDate").Value
                dr("GSTIN") = r.Cells("GSTIN").Value
                dr("GST Registration Type") = r.Cells("GSTRegType").Value
                dr("PAN") = r.Cells("PAN").Value
                dr("VAT TIN No") = r.Cells("VATTinNo").Value
                dr("CST No") = r.Cells("CSTNo").Value
                dr("Address") = r.Cells("Address1").Value
                dr("Country") = r.Cells("Country").Value
                dr("State Name") = r.Cells("StateName").Value
                dr("Place Of Supply") = r.Cells("PlaceOfSupply").Value
                dr("Bill Type") = r.Cells("BillType").Value
                dr("Ref Name") = r.Cells("BillRefName").Value
                dr("Credit Period") = r.Cells("BillCreditPeriod").Value
                dr("BW Debit") = r.Cells("BWDebit").Value
                dr("BW Credit") = r.Cells("BWCredit").Value
                ' The row is added only after every field is set, so a failing cell lookup leaves
                ' no partial row in the table.
                dtPreview.Rows.Add(dr)
            Next

            EndPrb()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows a column when at least one grid row has a non-empty value in it and hides it
    ''' otherwise. For example, a column whose cells are all Nothing gets cnt 0 and is hidden.
    ''' </summary>
    Protected Sub MakeColumnsVisibleBasedOnCountOfValues()
        Try
            For i = 0 To dgv_SalesData.Columns.Count - 1
                ' The loop index is copied into td so the query reads a fixed column index.
                Dim td As Integer = i
                Dim cnt As Integer = 0
                ' If the count throws, cnt stays 0 and the column is treated as empty and hidden.
                Try
                    ' Each cell value is converted to its text form, so numeric values count as
                    ' data and a Nothing cell counts as empty.
                    cnt = (From r As DataGridViewRow In dgv_SalesData.Rows Where Convert.ToString(r.Cells(td).Value) <> "").Count
                Catch ex As Exception

                End Try
                If cnt > 0 Then
                    dgv_SalesData.Columns(i).Visible = True
                Else
                    dgv_SalesData.Columns(i).Visible = False
                    ' This override applies only to empty columns. With the box checked, an
                    ' all-empty BWDebit column is made visible again so bill-wise entry stays
                    ' possible.
                    If chk_BillWiseDetails.Checked = True Then
                        If dgv_SalesData.Columns(i).Name = "BillType" Or dgv_SalesData.Columns(i).Name = "BillRefName" Or
                            dgv_SalesData.Columns(i).Name = "BWDebit" Or dgv_SalesData.Columns(i).Name = "BWCredit" Or
                            dgv_SalesData.Columns(i).Name = "BillCreditPeriod" Then
                            dgv_SalesData.Columns(i).Visible = True
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

End Class
