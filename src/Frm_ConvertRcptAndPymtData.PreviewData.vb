' Builds the preview table for receipt and payment data by copying every row of dgv_SalesData into
' a freshly created dtPreview, mapping grid cell names to the preview's column names. A progress
' message is shown first and EndPrb is called on both the success and the error path. When
' Chk_Dr_Amt_as_CC_DR is ticked, each row's CC Debit is replaced by its debit amount.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports WINCER_PF
Partial Public Class Frm_ConvertRcptAndPymtData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the preview from scratch with one row per grid row. A failure part-way jumps to the
    ''' outer Catch, which calls EndPrb and shows the error. Rows already added stay in dtPreview.
    ''' </summary>
    Protected Sub PreviewData()
        Try
            ' The busy message stays up until EndPrb runs after the loop, or in the Catch if any
            ' step throws.
            processThread.Show("Loading data...Please wait")

            ' Columns added by name only are String columns, so every value put into dtPreview,
            ' numbers included, is stored as text or DBNull.
            dtPreview = New DataTable() ' Clear the existing DataTable
            dtPreview.Columns.Add("SlNo")
            dtPreview.Columns.Add("Date")
            dtPreview.Columns.Add("LedgerName")
            dtPreview.Columns.Add("VchType")
            dtPreview.Columns.Add("VchNumber")
            dtPreview.Columns.Add("Debit")
            dtPreview.Columns.Add("Credit")
            dtPreview.Columns.Add("Narration")


            ' Several preview column names contain spaces and differ from the grid's cell names,
            ' so the loop below is the only place where the two sets of names are matched.
            dtPreview.Columns.Add("LedgerWiseNarration")
            dtPreview.Columns.Add("Trans Type")
            dtPreview.Columns.Add("Party Name")
            dtPreview.Columns.Add("Buyer Name")
            dtPreview.Columns.Add("Value Date")
            dtPreview.Columns.Add("Instrument Date")
            dtPreview.Columns.Add("Invoice No")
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
            dtPreview.Columns.Add("Cost Category")
            dtPreview.Columns.Add("Cost Centre")
            dtPreview.Columns.Add("CC Debit")
            dtPreview.Columns.Add("CC Credit")
            dtPreview.Columns.Add("Bill Type")
            dtPreview.Columns.Add("Ref Name")
            dtPreview.Columns.Add("Credit Period")
            dtPreview.Columns.Add("BW Debit")
            dtPreview.Columns.Add("BW Credit")

            Dim SlNo As Integer = 0

            SlNo = 1

            Dim LastBillDate As Date = Nothing
            Dim LastBillName As String = Nothing
            Dim LastTmpBillDate As Date = Nothing
            Dim LastTmpBillName As String = Nothing

            ' Cells are looked up by column name, so a grid without one of these columns throws,
            ' and the outer Catch ends the preview.
            For Each row As DataGridViewRow In dgv_SalesData.Rows
                Dim dr As DataRow = dtPreview.NewRow()
                dr("SlNo") = row.Cells("SlNo").Value
                dr("Date") = row.Cells("TrDate").Value
                dr("VchType") = row.Cells("VchType").Value
                dr("VchNumber") = row.Cells("VchNumber").Value
                ' LedgerName is filled from the grid's PartyName cell, while Party Name is filled
                ' from PartyLedgerName, so the two preview columns can differ.
                dr("LedgerName") = row.Cells("PartyName").Value
                dr("Debit") = row.Cells("DebitAmt").Value
                dr("Credit") = row.Cells("CreditAmount").Value
                dr("Narration") = row.Cells("Narration").Value

                dr("LedgerWiseNarration") = row.Cells("LedgerWiseNarration").Value
                dr("Trans Type") = row.Cells("TransType").Value
                dr("Party Name") = row.Cells("PartyLedgerName").Value
                dr("Buyer Name") = row.Cells("BuyerName").Value
                dr("Value Date") = row.Cells("ValueDate").Value
                dr("Instrument Date") = row.Cells("InstrumentDate").Value
                dr("Invoice No") = row.Cells("InvoiceNo").Value
                dr("Entered By") = row.Cells("EnteredBy").Value
                dr("Inst No") = row.Cells("InstNo").Value
                dr("Bill Due Date") = row.Cells("BillDueDate").Value
                dr("GSTIN") = row.Cells("GSTIN").Value
                dr("GST Registration Type") = row.Cells("GSTRegType").Value
                dr("PAN") = row.Cells("PAN").Value
                dr("VAT TIN No") = row.Cells("VATTinNo").Value
                dr("CST No") = row.Cells("CSTNo").Value
                dr("Address") = row.Cells("Address1").Value
                dr("Country") = row.Cells("Country").Value
                dr("State Name") = row.Cells("StateName").Value
                dr("Place Of Supply") = row.Cells("PlaceOfSupply").Value
                dr("Cost Category") = row.Cells("CostCategory").Value
                dr("Cost Centre") = row.Cells("CostCentre").Value
                ' This value is only a default that the checkbox branch below may overwrite.
                dr("CC Debit") = row.Cells("CCDebit").Value
                dr("CC Credit") = row.Cells("CCCredit").Value
                dr("Bill Type") = row.Cells("BillType").Value
                dr("Ref Name") = row.Cells("BillRefName").Value
                dr("Credit Period") = row.Cells("BillCreditPeriod").Value
                dr("BW Debit") = row.Cells("BWDebit").Value
                dr("BW Credit") = row.Cells("BWCredit").Value

                Try
                    ' When the box is ticked, a DebitAmt of 2500 becomes the Double 2500.0 and is
                    ' stored as "2500" in the string column. A Nothing cell converts to 0.
                    ' Non-numeric text makes the conversion throw, which the inner Catch swallows,
                    ' so the copied CCDebit value stays. When the box is unticked, nothing
                    ' changes.
                    If Chk_Dr_Amt_as_CC_DR.Checked = True Then
                        Try
                            dr("CC Debit") = Convert.ToDouble(row.Cells("DebitAmt").Value)
                        Catch ex As Exception

                        End Try

                    ElseIf Chk_Dr_Amt_as_CC_DR.Checked = False Then

                    End If

                Catch ex As Exception
                End Try

                ' The row joins the table only after every field, including the override, has been
                ' set, so a row whose mapping throws part-way is never added.
                dtPreview.Rows.Add(dr)
            Next
            EndPrb()

        Catch ex As Exception
            EndPrb()
            ' Only the exception message is shown to the user.
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try

    End Sub

End Class
