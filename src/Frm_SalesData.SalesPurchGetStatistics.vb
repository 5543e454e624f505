Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Microsoft.Office.Interop
Imports System.Management
Imports System.Math
Imports WINCER_PF
Imports Newtonsoft.Json

Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rebuilds dgv_Statistics from dgv_SalesData. It first removes blank rows from dgv_SalesData,
    ''' then counts and sums amounts per VchType, then writes the labelled rows. The second section
    ''' covers Purchases when RB_Sales_Purchase is checked and Sales Returns otherwise. A figure
    ''' that cannot be read stays 0 and nothing is raised to the caller. The output block sits in
    ''' one Try, so a failure there leaves only the rows written so far.
    ''' </summary>
    Protected Sub SalesPurchGetStatistics() 'Older Code before 07/12/2023
        ' Summary rows are written by fixed index from 0, so the grid has to start empty for each
        ' label to land on its own row.
        dgv_Statistics.Rows.Clear()

        Dim TotNum As Integer
        Dim MaxDate, MinDate As Date

        Dim SumIGST As Double = 0
        Dim SumSGST As Double = 0
        Dim SumCGST As Double = 0
        Dim NumIGST, NumSGST, NumCGST, NumCess, NumSales, NumSalesRet, Col15 As Integer
        Dim SumCess As Double = 0
        Dim SumSales As Double = 0
        Dim SumSalesRet As Double = 0
        Dim SumPurch As Double = 0
        Dim NumPurch, NumPurchRet As Integer
        Dim SumPurchRet As Double = 0
        Dim SumTrans As Double = 0

        Dim NumCredits, NumPurchases, NumSalesReturn As Integer
        Dim SumCredits As Double = 0
        Dim SumPurchases As Double = 0
        Dim SumSalesReturn As Double = 0
        Dim NumPurchIGST, NumPurchSGST, NumPurchCGST, NumPurchCess As Integer
        Dim SumPurchIGST As Double = 0
        Dim SumPurchSGST As Double = 0
        Dim SumPurchCGST As Double = 0
        Dim SumPurchCess As Double = 0
        Dim NumSalesRetIGST, NumSalesRetSGST, NumSalesRetCGST, NumSalesRetCess As Integer
        Dim SumSalesRetIGST As Double = 0
        Dim SumSalesRetSGST As Double = 0
        Dim SumSalesRetCGST As Double = 0
        Dim SumSalesRetCess As Double = 0
        Dim TotalSum3 As Double = 0
        Dim SumTrans2 As Double = 0

        Dim DvNum, DvNum2, LnNum, SrvNum As Integer
        Dim SumDiscount As Double = 0
        Dim SumDisc2 As Double = 0
        Dim DiscountAmount As Double = 0
        Dim SumDisc3 As Double = 0
        Dim LnNum2, LnNum3, LnNum4, LnNum5, LnNum6, LnNum7, LnNum8, LnNum9, LnNum10 As Integer
        Dim SumDisc4, SumDisc5, SumDisc6, SumDisc7, SumDisc8, SumDisc9, SumDisc10, SumDisc11, SumDisc12 As Double
        Dim SumDiscountAmount, SumDiscountBalAmount As Double

        Dim SINos As String = Nothing
        ' dt1 mirrors the grid's non-blank rows. It is read only by the Compute fallbacks and the
        ' distinct-amount mode.
        Dim dt1 As New DataTable
        Dim dt2 As New DataTable
        Dim dr As DataRow
        Dim dr2 As DataRow
        Dim Str As String
        Dim oDataColumn As DataColumn


        '***********************************************************************************************************


        'Below Code added for removing Blank Rows -NEW CODE 05/02/2024
        For Each column As DataGridViewColumn In dgv_SalesData.Columns

            If column.ToString() <> "SINo" Then
                ' Columns are added by grid column name with no type, so each one is String and
                ' holds the text of its cell. The Compute filters below use these names and
                ' compare against '' for that reason.
                dt1.Columns.Add(column.Name)
                ' The caption keeps the grid header text alongside the column name.
                dt1.Columns(column.Name).Caption = column.HeaderText
            End If
        Next
        For Each dgvr As DataGridViewRow In dgv_SalesData.Rows.Cast(Of DataGridViewRow)().ToList()
            dr = dt1.NewRow()
            dr2 = dt2.NewRow()
            For Each column As DataColumn In dt1.Columns
                ' The serial number column is left empty in the copy, so a row whose only content
                ' is its serial number still counts as blank below.
                If column.ColumnName <> "SlNo" Then
                    dr(column.ColumnName) = dgvr.Cells(column.ColumnName).Value
                End If
            Next
            Dim itemArray As List(Of Object) = New List(Of Object)(dr.ItemArray)
            Dim values As String = Nothing
            ' Each cell's string form is concatenated, and an empty cell adds nothing. Cells "",
            ' empty and "" give "", so the row is blank, while a single "0" keeps it.
            For Each item As Object In itemArray
                values += item.ToString()
            Next
            ' IsNullOrEmpty also covers a copy with no columns, where the loop never runs and
            ' values stays Nothing. A cell holding only spaces makes the row non-blank.
            If String.IsNullOrEmpty(values) Then
                ' Blank rows are removed from the grid itself, not only kept out of dt1, because
                ' TotNum, the dates and every count and sum below are read from the grid.
                dgv_SalesData.Rows.RemoveAt(dgvr.Index())
                SrvNum = SrvNum + 1
            Else
                ' Only non-blank rows reach dt1, so the Compute fallbacks work on the same rows as
                ' the grid queries.
                dt1.Rows.Add(dr)
            End If
        Next
        Try
            ' The count is taken after blank rows are removed, so the total excludes them.
            TotNum = dgv_SalesData.Rows.Count
        Catch ex As Exception
        End Try

        'Above Code added for removing Blank Rows -NEW CODE 05/02/2024

        Try 'Function Lambda Expression added for extracting Max/Min date from DGV
            ' Empty cells are skipped, as "" throws and Nothing would convert to the default Date.
            ' Text that is not a date, or a grid with no rows, throws and leaves MaxDate at the
            ' default Date.
            MaxDate = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where Convert.ToString(r.Cells("TrDate").Value) <> "" Select Convert.ToDateTime(r.Cells("TrDate").Value)).Max
        Catch ex As Exception
        End Try
        Try 'Function Lambda Expression added for extracting Max/Min date from DGV
            ' Empty cells are skipped here too.
            MinDate = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where Convert.ToString(r.Cells("TrDate").Value) <> "" Select Convert.ToDateTime(r.Cells("TrDate").Value)).Min
        Catch ex As Exception
        End Try

        ' When unchecked, sales figures are counted and summed per VchType. When checked, they
        ' come from the distinct DebitAmt texts of dt1, whatever the VchType.
        If rb_MultipleColumns.Checked = False Then

            'Below Code replaced from Dt to DGV - NEW CODE 20/09/2023
            Try
                ' Every figure below follows the same pattern. The inner Try reads the grid, and
                ' its Catch falls back to DataTable.Compute on dt1. The outer Try swallows a
                ' failing fallback, so the figure keeps its declared value of 0.
                Try 'Function Lambda Expression added for extracting Count from DGV
                    ' AndAlso stops before converting the amounts of non-Sales rows. A cell
                    ' holding Nothing converts to 0 and is not counted. An empty string or other
                    ' non-numeric text throws FormatException and sends the whole count to the
                    ' fallback.
                    NumSales = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Sales" AndAlso Convert.ToDouble(r.Cells("DebitAmt").Value) <> 0).Count
                Catch ex As Exception
                    ' This fallback counts any non-empty DebitAmt text, so a row holding "0" is
                    ' counted here but not by the grid query above.
                    NumSales = Convert.ToInt32(dt1.Compute("COUNT([DebitAmt])", "[DebitAmt] <> '' and [VchType] = 'Sales' "))
                End Try
            Catch ex As Exception
            End Try
            'Above Code replaced from Dt to DGV - NEW CODE 20/09/2023

            If RB_Sales_Purchase.Checked = True Then
                'Below Code replaced from Dt to DGV - NEW CODE 20/09/2023
                Try
                    Try 'Function Lambda Expression added for extracting Count from DGV
                        ' With RB_Sales_Purchase checked this counts Purchase rows, otherwise
                        ' Credit Note rows. The same variable holds either.
                        NumSalesRet = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Purchase" AndAlso Convert.ToDouble(r.Cells("DebitAmt").Value) <> 0).Count
                    Catch ex As Exception
                        NumSalesRet = Convert.ToInt32(dt1.Compute("COUNT([DebitAmt])", "[DebitAmt] <> '' and [VchType] = 'Purchase' "))
                    End Try
                Catch ex As Exception
                End Try
                'Above Code replaced from Dt to DGV - NEW CODE 20/09/2023
            Else
                'Below Code replaced from Dt to DGV - NEW CODE 20/09/2023
                Try
                    Try 'Function Lambda Expression added for extracting Count from DGV
                        NumSalesRet = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Credit Note" AndAlso Convert.ToDouble(r.Cells("DebitAmt").Value) <> 0).Count
                    Catch ex As Exception
                        NumSalesRet = Convert.ToInt32(dt1.Compute("COUNT([DebitAmt])", "[DebitAmt] <> '' and [VchType] = 'Credit Note' "))
                    End Try
                Catch ex As Exception
                End Try
                'Above Code replaced from Dt to DGV - NEW CODE 20/09/2023
            End If

            'Below Code replaced from Dt to DGV - NEW CODE 20/09/2023
            Try
                Try 'Function Lambda Expression added for extracting Sum from DGV
                    ' A DebitAmt of Nothing adds 0, so this sum covers the same rows as the count
                    ' above. One non-numeric cell sends the whole sum to the fallback.
                    SumSales = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Sales" Select Convert.ToDouble(r.Cells("DebitAmt").Value)).Sum
                Catch ex As Exception
                    SumSales = (From row In dt1.AsEnumerable() Where Convert.ToString(row("VchType")) = "Sales" AndAlso IsNumeric(row("DebitAmt")) Select Convert.ToDouble(row("DebitAmt"))).Sum
                End Try
            Catch ex As Exception
            End Try
            'Above Code replaced from Dt to DGV - NEW CODE 20/09/2023

            If RB_Sales_Purchase.Checked = True Then
                'Below Code replaced from Dt to DGV - NEW CODE 20/09/2023
                Try
                    Try 'Function Lambda Expression added for extracting Sum from DGV
                        ' SumPurchRet holds the DebitAmt total of Purchase rows. This is the
                        ' value shown as "Sum of Purchases".
                        SumPurchRet = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Purchase" Select Convert.ToDouble(r.Cells("DebitAmt").Value)).Sum
                    Catch ex As Exception
                        SumPurchRet = (From row In dt1.AsEnumerable() Where Convert.ToString(row("VchType")) = "Purchase" AndAlso IsNumeric(row("DebitAmt")) Select Convert.ToDouble(row("DebitAmt"))).Sum
                    End Try
                Catch ex As Exception
                End Try
                'Above Code replaced from Dt to DGV - NEW CODE 20/09/2023
            Else
                'Below Code replaced from Dt to DGV - NEW CODE 20/09/2023
                Try
                    Try 'Function Lambda Expression added for extracting Sum from DGV
                        ' SumSalesRet holds the DebitAmt total of Credit Note rows. This is the
                        ' value shown as "Sum of Sales Return".
                        SumSalesRet = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Credit Note" Select Convert.ToDouble(r.Cells("DebitAmt").Value)).Sum
                    Catch ex As Exception
                        SumSalesRet = (From row In dt1.AsEnumerable() Where Convert.ToString(row("VchType")) = "Credit Note" AndAlso IsNumeric(row("DebitAmt")) Select Convert.ToDouble(row("DebitAmt"))).Sum
                    End Try
                Catch ex As Exception
                End Try
                'Above Code replaced from Dt to DGV - NEW CODE 20/09/2023
            End If

        Else

            Try
                ' Distinct compares the text. Equal amounts in several rows count once, and "100"
                ' and "100.00" count as two. Example: DebitAmt 100, 100, 250 gives NumSales 2 and
                ' SumSales 350.
                Dim distinctValues As IEnumerable(Of String) = dt1.AsEnumerable().[Select](Function(row) row.Field(Of String)("DebitAmt")).Distinct
                Dim NumCount As Integer = distinctValues.Count
                ' NumSales is set before any amount is converted. If one text fails to convert,
                ' the count stays and SumSales keeps 0. A missing amount counts as one distinct
                ' value that adds 0 to the sum.
                NumSales = NumCount

                Dim Sums As New List(Of Double)()
                Dim TotalSum As Double
                For i As Integer = 0 To distinctValues.Count - 1
                    Sums.Add(Convert.ToDouble(distinctValues(i)))
                Next
                TotalSum = Sums.Sum()
                SumSales = TotalSum
            Catch ex As Exception
            End Try

        End If


        'Below Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''

        Try
            Try 'Function Lambda Expression added for extracting counts from DGV
                ' This counts Sales rows with a nonzero CreditAmount. It is shown under a sales or
                ' a return label depending on CheckReturnvalue.
                NumCredits = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Sales" AndAlso Convert.ToDouble(r.Cells("CreditAmount").Value) <> 0).Count
            Catch ex As Exception
                NumCredits = Convert.ToInt32(dt1.Compute("COUNT([CreditAmount])", "[CreditAmount] <> '' and [VchType] = 'Sales' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try 'Function Lambda Expression added for extracting sum from DGV 
                SumCredits = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Sales" Select Convert.ToDouble(r.Cells("CreditAmount").Value)).Sum
            Catch ex As Exception
                SumCredits = (From row In dt1.AsEnumerable() Where Convert.ToString(row("VchType")) = "Sales" AndAlso IsNumeric(row("CreditAmount")) Select Convert.ToDouble(row("CreditAmount"))).Sum
            End Try
        Catch ex As Exception
        End Try

        'Above Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''


        If RB_Sales_Purchase.Checked = True Then
            'Below Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
            Try
                Try 'Function Lambda Expression added for extracting counts from DGV 
                    NumPurchases = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Purchase" AndAlso Convert.ToDouble(r.Cells("CreditAmount").Value) <> 0).Count
                Catch ex As Exception
                    NumPurchases = Convert.ToInt32(dt1.Compute("COUNT([CreditAmount])", "[CreditAmount] <> '' and [VchType] = 'Purchase' "))
                End Try
            Catch ex As Exception
            End Try
            Try
                Try 'Function Lambda Expression added for extracting sum from DGV
                    SumPurchases = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Purchase" Select Convert.ToDouble(r.Cells("CreditAmount").Value)).Sum
                Catch ex As Exception
                    SumPurchases = (From row In dt1.AsEnumerable() Where Convert.ToString(row("VchType")) = "Purchase" AndAlso IsNumeric(row("CreditAmount")) Select Convert.ToDouble(row("CreditAmount"))).Sum
                End Try
            Catch ex As Exception
            End Try
            'Above Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
        Else
            'Below Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
            Try
                Try 'Function Lambda Expression added for extracting counts from DGV
                    NumSalesReturn = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Credit Note" AndAlso Convert.ToDouble(r.Cells("CreditAmount").Value) <> 0).Count
                Catch ex As Exception
                    NumSalesReturn = Convert.ToInt32(dt1.Compute("COUNT([CreditAmount])", "[CreditAmount] <> '' and [VchType] = 'Credit Note' "))
                End Try
            Catch ex As Exception
            End Try
            Try
                Try 'Function Lambda Expression added for extracting sum from DGV
                    SumSalesReturn = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Credit Note" Select Convert.ToDouble(r.Cells("CreditAmount").Value)).Sum
                Catch ex As Exception
                    SumSalesReturn = (From row In dt1.AsEnumerable() Where Convert.ToString(row("VchType")) = "Credit Note" AndAlso IsNumeric(row("CreditAmount")) Select Convert.ToDouble(row("CreditAmount"))).Sum
                End Try
            Catch ex As Exception
            End Try
            'Above Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
        End If

        'Below Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
        Try
            ' Tax and cess figures in this block are read from Sales rows only. The second section
            ' takes the same columns from Purchase or Credit Note rows, using the same
            ' RB_Sales_Purchase switch.
            Try 'Function Lambda Expression added for extracting counts from DGV
                NumIGST = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Sales" AndAlso Convert.ToDouble(r.Cells("IGST").Value) <> 0).Count
            Catch ex As Exception
                NumIGST = Convert.ToInt32(dt1.Compute("COUNT([IGST])", "[IGST] <> '' and [VchType] = 'Sales' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try 'Function Lambda Expression added for extracting sum from DGV 
                SumIGST = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Sales" Select Convert.ToDouble(r.Cells("IGST").Value)).Sum
            Catch ex As Exception
                SumIGST = Convert.ToInt32(dt1.Compute("SUM([IGST])", "[IGST] <> '' and [VchType] = 'Sales' "))
            End Try
        Catch ex As Exception
        End Try
        'Above Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''

        If RB_Sales_Purchase.Checked = True Then
            'Below Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
            Try
                Try 'Function Lambda Expression added for extracting counts from DGV
                    NumPurchIGST = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Purchase" AndAlso Convert.ToDouble(r.Cells("IGST").Value) <> 0).Count
                Catch ex As Exception
                    NumPurchIGST = Convert.ToInt32(dt1.Compute("COUNT([IGST])", "[IGST] <> '' and [VchType] = 'Purchase' "))
                End Try
            Catch ex As Exception
            End Try
            Try
                Try 'Function Lambda Expression added for extracting sum from DGV 
                    SumPurchIGST = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Purchase" Select Convert.ToDouble(r.Cells("IGST").Value)).Sum
                Catch ex As Exception
                    SumPurchIGST = Convert.ToInt32(dt1.Compute("SUM([IGST])", "[IGST] <> '' and [VchType] = 'Purchase' "))
                End Try
            Catch ex As Exception
            End Try
            'Above Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
        Else
            'Below Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
            Try
                Try 'Function Lambda Expression added for extracting counts from DGV
                    NumSalesRetIGST = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Credit Note" AndAlso Convert.ToDouble(r.Cells("IGST").Value) <> 0).Count
                Catch ex As Exception
                    NumSalesRetIGST = Convert.ToInt32(dt1.Compute("COUNT([IGST])", "[IGST] <> '' and [VchType] = 'Credit Note' "))
                End Try
            Catch ex As Exception
            End Try
            Try
                Try 'Function Lambda Expression added for extracting sum from DGV
                    SumSalesRetIGST = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Credit Note" Select Convert.ToDouble(r.Cells("IGST").Value)).Sum
                Catch ex As Exception
                    SumSalesRetIGST = Convert.ToInt32(dt1.Compute("SUM([IGST])", "[IGST] <> '' and [VchType] = 'Credit Note' "))
                End Try
            Catch ex As Exception
            End Try
            'Above Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
        End If

        'Below Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
        Try
            Try 'Function Lambda Expression added for extracting counts from DGV
                NumSGST = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Sales" AndAlso Convert.ToDouble(r.Cells("SGST").Value) <> 0).Count
            Catch ex As Exception
                NumSGST = Convert.ToInt32(dt1.Compute("COUNT([SGST])", "[SGST] <> '' and [VchType] = 'Sales' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try 'Function Lambda Expression added for extracting sum from DGV 
                SumSGST = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Sales" Select Convert.ToDouble(r.Cells("SGST").Value)).Sum
            Catch ex As Exception
                SumSGST = Convert.ToInt32(dt1.Compute("SUM([SGST])", "[SGST] <> '' and [VchType] = 'Sales' "))
            End Try
        Catch ex As Exception
        End Try
        'Above Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''

        If RB_Sales_Purchase.Checked = True Then
            'Below Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
            Try
                Try 'Function Lambda Expression added for extracting counts from DGV
                    NumPurchSGST = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Purchase" AndAlso Convert.ToDouble(r.Cells("SGST").Value) <> 0).Count
                Catch ex As Exception
                    NumPurchSGST = Convert.ToInt32(dt1.Compute("COUNT([SGST])", "[SGST] <> '' and [VchType] = 'Purchase' "))
                End Try
            Catch ex As Exception
            End Try
            Try
                Try 'Function Lambda Expression added for extracting sum from DGV
                    SumPurchSGST = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Purchase" Select Convert.ToDouble(r.Cells("SGST").Value)).Sum
                Catch ex As Exception
                    SumPurchSGST = Convert.ToInt32(dt1.Compute("SUM([SGST])", "[SGST] <> '' and [VchType] = 'Purchase' "))
                End Try
            Catch ex As Exception
            End Try
            'Above Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
        Else
            'Below Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
            Try
                Try 'Function Lambda Expression added for extracting counts from DGV
                    NumSalesRetSGST = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Credit Note" AndAlso Convert.ToDouble(r.Cells("SGST").Value) <> 0).Count
                Catch ex As Exception
                    NumSalesRetSGST = Convert.ToInt32(dt1.Compute("COUNT([SGST])", "[SGST] <> '' and [VchType] = 'Credit Note' "))
                End Try
            Catch ex As Exception
            End Try
            Try
                Try 'Function Lambda Expression added for extracting sum from DGV
                    SumSalesRetSGST = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Credit Note" Select Convert.ToDouble(r.Cells("SGST").Value)).Sum
                Catch ex As Exception
                    SumSalesRetSGST = Convert.ToInt32(dt1.Compute("SUM([SGST])", "[SGST] <> '' and [VchType] = 'Credit Note' "))
                End Try
            Catch ex As Exception
            End Try
            'Above Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
        End If

        'Below Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
        Try
            Try 'Function Lambda Expression added for extracting counts from DGV
                NumCGST = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Sales" AndAlso Convert.ToDouble(r.Cells("CGST").Value) <> 0).Count
            Catch ex As Exception
                NumCGST = Convert.ToInt32(dt1.Compute("COUNT([CGST])", "[CGST] <> '' and [VchType] = 'Sales' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try 'Function Lambda Expression added for extracting sum from DGV 
                SumCGST = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Sales" Select Convert.ToDouble(r.Cells("CGST").Value)).Sum
            Catch ex As Exception
                SumCGST = Convert.ToInt32(dt1.Compute("SUM([CGST])", "[CGST] <> '' and [VchType] = 'Sales' "))
            End Try
        Catch ex As Exception
        End Try
        'Above Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''

        If RB_Sales_Purchase.Checked = True Then
            'Below Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
            Try
                Try 'Function Lambda Expression added for extracting counts from DGV
                    NumPurchCGST = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Purchase" AndAlso Convert.ToDouble(r.Cells("CGST").Value) <> 0).Count
                Catch ex As Exception
                    NumPurchCGST = Convert.ToInt32(dt1.Compute("COUNT([CGST])", "[CGST] <> '' and [VchType] = 'Purchase' "))
                End Try
            Catch ex As Exception
            End Try
            Try
                Try 'Function Lambda Expression added for extracting sum from DGV 
                    SumPurchCGST = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Purchase" Select Convert.ToDouble(r.Cells("CGST").Value)).Sum
                Catch ex As Exception
                    SumPurchCGST = Convert.ToInt32(dt1.Compute("SUM([CGST])", "[CGST] <> '' and [VchType] = 'Purchase' "))
                End Try
            Catch ex As Exception
            End Try
            'Above Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
        Else
            'Below Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
            Try
                Try 'Function Lambda Expression added for extracting counts from DGV
                    NumSalesRetCGST = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Credit Note" AndAlso Convert.ToDouble(r.Cells("CGST").Value) <> 0).Count
                Catch ex As Exception
                    NumSalesRetCGST = Convert.ToInt32(dt1.Compute("COUNT([CGST])", "[CGST] <> '' and [VchType] = 'Credit Note' "))
                End Try
            Catch ex As Exception
            End Try
            Try
                Try 'Function Lambda Expression added for extracting sum from DGV
                    SumSalesRetCGST = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Credit Note" Select Convert.ToDouble(r.Cells("CGST").Value)).Sum
                Catch ex As Exception
                    SumSalesRetCGST = Convert.ToInt32(dt1.Compute("SUM([CGST])", "[CGST] <> '' and [VchType] = 'Credit Note' "))
                End Try
            Catch ex As Exception
            End Try
            'Above Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
        End If

        'Below Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
        Try
            Try 'Function Lambda Expression added for extracting counts from DGV
                NumCess = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Sales" AndAlso Convert.ToDouble(r.Cells("Cess").Value) <> 0).Count
            Catch ex As Exception
                NumCess = Convert.ToInt32(dt1.Compute("COUNT([Cess])", "[Cess] <> '' and [VchType] = 'Sales' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try 'Function Lambda Expression added for extracting sum from DGV 
                SumCess = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Sales" Select Convert.ToDouble(r.Cells("Cess").Value)).Sum
            Catch ex As Exception
                SumCess = Convert.ToInt32(dt1.Compute("SUM([Cess])", "[Cess] <> '' and [VchType] = 'Sales' "))
            End Try
        Catch ex As Exception
        End Try
        'Above Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''

        If RB_Sales_Purchase.Checked = True Then
            'Below Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
            Try
                Try 'Function Lambda Expression added for extracting counts from DGV
                    NumPurchCess = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Purchase" AndAlso Convert.ToDouble(r.Cells("Cess").Value) <> 0).Count
                Catch ex As Exception
                    NumPurchCess = Convert.ToInt32(dt1.Compute("COUNT([Cess])", "[Cess] <> '' and [VchType] = 'Purchase' "))
                End Try
            Catch ex As Exception
            End Try
            Try
                Try 'Function Lambda Expression added for extracting sum from DGV
                    SumPurchCess = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Purchase" Select Convert.ToDouble(r.Cells("Cess").Value)).Sum
                Catch ex As Exception
                    SumPurchCess = Convert.ToInt32(dt1.Compute("SUM([Cess])", "[Cess] <> '' and [VchType] = 'Purchase' "))
                End Try
            Catch ex As Exception
            End Try
            'Above Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
        Else
            'Below Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
            Try
                Try 'Function Lambda Expression added for extracting counts from DGV
                    NumSalesRetCess = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Credit Note" AndAlso Convert.ToDouble(r.Cells("Cess").Value) <> 0).Count
                Catch ex As Exception
                    NumSalesRetCess = Convert.ToInt32(dt1.Compute("COUNT([Cess])", "[Cess] <> '' and [VchType] = 'Credit Note' "))
                End Try
            Catch ex As Exception
            End Try
            Try
                Try 'Function Lambda Expression added for extracting sum from DGV
                    SumSalesRetCess = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Credit Note" Select Convert.ToDouble(r.Cells("Cess").Value)).Sum
                Catch ex As Exception
                    SumSalesRetCess = Convert.ToInt32(dt1.Compute("SUM([Cess])", "[Cess] <> '' and [VchType] = 'Credit Note' "))
                End Try
            Catch ex As Exception
            End Try
            'Above Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
        End If

        'Below Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
        Try
            Try 'Function Lambda Expression added for extracting counts from DGV
                ' The discount count and SumDiscount cover Sales rows only. SumDiscount is
                ' subtracted in the net sales figure below.
                DvNum = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Sales" AndAlso Convert.ToDouble(r.Cells("Discount").Value) <> 0).Count
            Catch ex As Exception
                DvNum = Convert.ToInt32(dt1.Compute("COUNT([Discount])", "[Discount] <> '' and [VchType] = 'Sales' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try 'Function Lambda Expression added for extracting sum of discount from DGV
                SumDiscount = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Sales" Select Convert.ToDouble(r.Cells("Discount").Value)).Sum
            Catch ex As Exception
                SumDiscount = Convert.ToInt32(dt1.Compute("SUM([Discount])", "[Discount] <> '' and [VchType] = 'Sales' "))
            End Try
        Catch ex As Exception
        End Try
        'Above Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''

        If RB_Sales_Purchase.Checked = True Then
            'Below Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
            Try
                Try 'Function Lambda Expression added for extracting counts from DGV 
                    DvNum2 = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Purchase" AndAlso Convert.ToDouble(r.Cells("Discount").Value) <> 0).Count
                Catch ex As Exception
                    DvNum2 = Convert.ToInt32(dt1.Compute("COUNT([Discount])", "[Discount] <> '' and [VchType] = 'Purchase' "))
                End Try
            Catch ex As Exception
            End Try
            Try
                Try 'Function Lambda Expression added for extracting sum of discount from DGV
                    SumDisc2 = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Purchase" Select Convert.ToDouble(r.Cells("Discount").Value)).Sum
                Catch ex As Exception
                    SumDisc2 = Convert.ToInt32(dt1.Compute("SUM([Discount])", "[Discount] <> '' and [VchType] = 'Purchase' "))
                End Try
            Catch ex As Exception
            End Try
            'Above Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
        Else
            'Below Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
            Try
                Try 'Function Lambda Expression added for extracting counts from DGV 
                    ' DvNum2 and SumDisc2 hold the Purchases discount or the Sales Returns
                    ' discount, depending on which section is active.
                    DvNum2 = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Credit Note" AndAlso Convert.ToDouble(r.Cells("Discount").Value) <> 0).Count
                Catch ex As Exception
                    DvNum2 = Convert.ToInt32(dt1.Compute("COUNT([Discount])", "[Discount] <> '' and [VchType] = 'Credit Note' "))
                End Try
            Catch ex As Exception
            End Try
            Try
                Try 'Function Lambda Expression added for extracting sum of discount from DGV
                    SumDisc2 = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where r.Cells("VchType").Value = "Credit Note" Select Convert.ToDouble(r.Cells("Discount").Value)).Sum
                Catch ex As Exception
                    SumDisc2 = Convert.ToInt32(dt1.Compute("SUM([Discount])", "[Discount] <> '' and [VchType] = 'Credit Note' "))
                End Try
            Catch ex As Exception
            End Try
            'Above Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
        End If

        'Below Code is changed/divided from dt code to Summary DGV-NEW CODE 06/07/2023''
        Try
            Try 'Function Lambda Expression added for extracting counts from DGV 
                ' Ledger amounts are counted and summed over all rows whatever their VchType,
                ' unlike the tax and discount figures.
                LnNum = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where Convert.ToDouble(r.Cells("LedgerAmt1").Value) <> 0).Count
            Catch ex As Exception
                LnNum = Convert.ToInt32(dt1.Compute("COUNT([LedgerAmt1])", "[LedgerAmt1] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try 'Function Lambda Expression added for extracting sum of discount from DGV
                SumDisc3 = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Select Convert.ToDouble(r.Cells("LedgerAmt1").Value)).Sum
            Catch ex As Exception
                SumDisc3 = Convert.ToInt32(dt1.Compute("SUM([LedgerAmt1])", "[LedgerAmt1] <> '' "))
            End Try
        Catch ex As Exception
        End Try

        Try
            Try 'Function Lambda Expression added for extracting counts from DGV 
                LnNum2 = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where Convert.ToDouble(r.Cells("LedgerAmt2").Value) <> 0).Count
            Catch ex As Exception
                LnNum2 = Convert.ToInt32(dt1.Compute("COUNT([LedgerAmt2])", "[LedgerAmt2] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try 'Function Lambda Expression added for extracting sum of discount from DGV
                SumDisc4 = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Select Convert.ToDouble(r.Cells("LedgerAmt2").Value)).Sum
            Catch ex As Exception
                SumDisc4 = Convert.ToInt32(dt1.Compute("SUM([LedgerAmt2])", "[LedgerAmt2] <> '' "))
            End Try
        Catch ex As Exception
        End Try

        Try
            Try 'Function Lambda Expression added for extracting counts from DGV 
                LnNum3 = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where Convert.ToDouble(r.Cells("LedgerAmt3").Value) <> 0).Count
            Catch ex As Exception
                LnNum3 = Convert.ToInt32(dt1.Compute("COUNT([LedgerAmt3])", "[LedgerAmt3] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try 'Function Lambda Expression added for extracting sum of discount from DGV
                SumDisc5 = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Select Convert.ToDouble(r.Cells("LedgerAmt3").Value)).Sum
            Catch ex As Exception
                SumDisc5 = Convert.ToInt32(dt1.Compute("SUM([LedgerAmt3])", "[LedgerAmt3] <> '' "))
            End Try
        Catch ex As Exception
        End Try

        Try
            Try 'Function Lambda Expression added for extracting counts from DGV 
                LnNum4 = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where Convert.ToDouble(r.Cells("LedgerAmt4").Value) <> 0).Count
            Catch ex As Exception
                LnNum4 = Convert.ToInt32(dt1.Compute("COUNT([LedgerAmt4])", "[LedgerAmt4] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try 'Function Lambda Expression added for extracting sum of discount from DGV
                SumDisc6 = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Select Convert.ToDouble(r.Cells("LedgerAmt4").Value)).Sum
            Catch ex As Exception
                SumDisc6 = Convert.ToInt32(dt1.Compute("SUM([LedgerAmt4])", "[LedgerAmt4] <> '' "))
            End Try
        Catch ex As Exception
        End Try

        Try
            Try 'Function Lambda Expression added for extracting counts from DGV 
                LnNum5 = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where Convert.ToDouble(r.Cells("LedgerAmt5").Value) <> 0).Count
            Catch ex As Exception
                LnNum5 = Convert.ToInt32(dt1.Compute("COUNT([LedgerAmt5])", "[LedgerAmt5] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try 'Function Lambda Expression added for extracting sum of discount from DGV
                SumDisc7 = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Select Convert.ToDouble(r.Cells("LedgerAmt5").Value)).Sum
            Catch ex As Exception
                SumDisc7 = Convert.ToInt32(dt1.Compute("SUM([LedgerAmt5])", "[LedgerAmt5] <> '' "))
            End Try
        Catch ex As Exception
        End Try

        Try
            Try 'Function Lambda Expression added for extracting counts from DGV 
                LnNum6 = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Where Convert.ToDouble(r.Cells("LedgerAmt6").Value) <> 0).Count
            Catch ex As Exception
                LnNum6 = Convert.ToInt32(dt1.Compute("COUNT([LedgerAmt6])", "[LedgerAmt6] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try 'Function Lambda Expression added for extracting sum of discount from DGV
                SumDisc8 = (From r In dgv_SalesData.Rows.Cast(Of DataGridViewRow)() Select Convert.ToDouble(r.Cells("LedgerAmt6").Value)).Sum
            Catch ex As Exception
                SumDisc8 = Convert.ToInt32(dt1.Compute("SUM([LedgerAmt6])", "[LedgerAmt6] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        'Above Code is changed/divided from dt code to Summary DGV-NEW CODE ''06/07/2023

        SumDiscountAmount = 0
        SumDiscountBalAmount = 0

        ' Each configured ledger total is assigned by its type. "dr" adds to SumDiscountAmount,
        ' which is subtracted below. "cr" adds to SumDiscountBalAmount, which is added below. Any
        ' other value leaves the total out of both.
        If GlobalVariable1.ledgerAmountType1 = "dr" Then
            SumDiscountAmount = SumDiscountAmount + SumDisc3
        ElseIf GlobalVariable1.ledgerAmountType1 = "cr" Then
            SumDiscountBalAmount = SumDiscountBalAmount + SumDisc3
        End If
        If GlobalVariable1.ledgerAmountType2 = "dr" Then
            SumDiscountAmount = SumDiscountAmount + SumDisc4
        ElseIf GlobalVariable1.ledgerAmountType2 = "cr" Then
            SumDiscountBalAmount = SumDiscountBalAmount + SumDisc4
        End If
        If GlobalVariable1.ledgerAmountType3 = "dr" Then
            SumDiscountAmount = SumDiscountAmount + SumDisc5
        ElseIf GlobalVariable1.ledgerAmountType3 = "cr" Then
            SumDiscountBalAmount = SumDiscountBalAmount + SumDisc5
        End If
        If GlobalVariable1.ledgerAmountType4 = "dr" Then
            SumDiscountAmount = SumDiscountAmount + SumDisc6
        ElseIf GlobalVariable1.ledgerAmountType4 = "cr" Then
            SumDiscountBalAmount = SumDiscountBalAmount + SumDisc6
        End If
        If GlobalVariable1.ledgerAmountType5 = "dr" Then
            SumDiscountAmount = SumDiscountAmount + SumDisc7
        ElseIf GlobalVariable1.ledgerAmountType5 = "cr" Then
            SumDiscountBalAmount = SumDiscountBalAmount + SumDisc7
        End If
        If GlobalVariable1.ledgerAmountType6 = "dr" Then
            SumDiscountAmount = SumDiscountAmount + SumDisc8
        ElseIf GlobalVariable1.ledgerAmountType6 = "cr" Then
            SumDiscountBalAmount = SumDiscountBalAmount + SumDisc8
        End If
        If GlobalVariable1.ledgerAmountType7 = "dr" Then
            SumDiscountAmount = SumDiscountAmount + SumDisc9
        ElseIf GlobalVariable1.ledgerAmountType7 = "cr" Then
            SumDiscountBalAmount = SumDiscountBalAmount + SumDisc9
        End If
        If GlobalVariable1.ledgerAmountType8 = "dr" Then
            SumDiscountAmount = SumDiscountAmount + SumDisc10
        ElseIf GlobalVariable1.ledgerAmountType8 = "cr" Then
            SumDiscountBalAmount = SumDiscountBalAmount + SumDisc10
        End If
        If GlobalVariable1.ledgerAmountType9 = "dr" Then
            SumDiscountAmount = SumDiscountAmount + SumDisc11
        ElseIf GlobalVariable1.ledgerAmountType9 = "cr" Then
            SumDiscountBalAmount = SumDiscountBalAmount + SumDisc11
        End If
        If GlobalVariable1.ledgerAmountType10 = "dr" Then
            SumDiscountAmount = SumDiscountAmount + SumDisc12
        ElseIf GlobalVariable1.ledgerAmountType10 = "cr" Then
            SumDiscountBalAmount = SumDiscountBalAmount + SumDisc12
        End If

        Try
            ' Net sales is credits plus taxes plus "cr" ledgers, less the discount and "dr"
            ' ledgers. Example: 1000 + 180 IGST + 50 cr - 20 discount - 30 dr gives 1180.
            SumTrans = SumCredits + SumIGST + SumCGST + SumSGST + SumCess + SumDiscountBalAmount - SumDiscount - SumDiscountAmount
        Catch ex As Exception
        End Try

        If RB_Sales_Purchase.Checked = True Then
            Try
                ' This applies the same netting to Purchases, using the Purchases DebitAmt total
                ' and the Purchases discount. The ledger sides are shared with the sales figure.
                TotalSum3 = SumPurchRet + SumPurchIGST + SumPurchCGST + SumPurchSGST + SumPurchCess + SumDiscountBalAmount - SumDisc2 - SumDiscountAmount
            Catch ex As Exception
            End Try
        Else
            Try
                ' This applies the same netting to Sales Returns, using their DebitAmt total and
                ' their discount.
                SumTrans2 = SumSalesRet + SumSalesRetIGST + SumSalesRetCGST + SumSalesRetSGST + SumSalesRetCess + SumDiscountBalAmount - SumDisc2 - SumDiscountAmount
            Catch ex As Exception
            End Try
        End If

        Try

            ' Each Rows.Add makes the next index valid before that row's cells are set. The fixed
            ' indices depend on this one-Add-per-row order.
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(0).Cells("Col1").Value = "Sales"
            dgv_Statistics.Rows(0).Cells("Col2").Value = ""

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(1).Cells("Col1").Value = "Total No. Of Transactions"
            dgv_Statistics.Rows(1).Cells("Col2").Value = TotNum

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(2).Cells("Col1").Value = "Trans. Begin Date"
            ' With no readable dates, this shows the default Date in SystemDateFormat.
            dgv_Statistics.Rows(2).Cells("Col2").Value = MinDate.ToString(GlobalVariable1.SystemDateFormat)

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(3).Cells("Col1").Value = "Trans. End Date"
            dgv_Statistics.Rows(3).Cells("Col2").Value = MaxDate.ToString(GlobalVariable1.SystemDateFormat)

            dgv_Statistics.Rows.Add()
            ' The same NumCredits and SumCredits appear under either a sales or a return label.
            ' Only CheckReturnvalue and RB_Sales_Purchase choose the wording.
            If GlobalVariable1.CheckReturnvalue = "sales" Then
                dgv_Statistics.Rows(4).Cells("Col1").Value = "No. of Sales"
                dgv_Statistics.Rows(4).Cells("Col2").Value = NumCredits

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(5).Cells("Col1").Value = "Sum of Sales"
                ' "N2" follows the current culture, with two decimals and group separators. In a
                ' culture using comma groups, 1234.5 shows as 1,234.50.
                dgv_Statistics.Rows(5).Cells("Col2").Value = SumCredits.ToString("N2")
            ElseIf GlobalVariable1.CheckReturnvalue = "purchasereturn" Then
                If RB_Sales_Purchase.Checked = True Then
                    dgv_Statistics.Rows.Add()
                    dgv_Statistics.Rows(4).Cells("Col1").Value = "No. of Purchase Return"
                    dgv_Statistics.Rows(4).Cells("Col2").Value = NumCredits

                    dgv_Statistics.Rows.Add()
                    dgv_Statistics.Rows(5).Cells("Col1").Value = "Sum of Purchase Return"
                    dgv_Statistics.Rows(5).Cells("Col2").Value = SumCredits.ToString("N2")
                Else
                    dgv_Statistics.Rows.Add()
                    dgv_Statistics.Rows(4).Cells("Col1").Value = "No. of Sales Return"
                    dgv_Statistics.Rows(4).Cells("Col2").Value = NumCredits

                    dgv_Statistics.Rows.Add()
                    dgv_Statistics.Rows(5).Cells("Col1").Value = "Sum of Sales Return"
                    dgv_Statistics.Rows(5).Cells("Col2").Value = SumCredits.ToString("N2")
                End If
            End If

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(6).Cells("Col1").Value = "No. of IGST"
            dgv_Statistics.Rows(6).Cells("Col2").Value = NumIGST

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(7).Cells("Col1").Value = "Sum of IGST"
            dgv_Statistics.Rows(7).Cells("Col2").Value = SumIGST.ToString("N2")

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(8).Cells("Col1").Value = "No. of SGST"
            dgv_Statistics.Rows(8).Cells("Col2").Value = NumSGST

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(9).Cells("Col1").Value = "Sum of SGST"
            dgv_Statistics.Rows(9).Cells("Col2").Value = SumSGST.ToString("N2")

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(10).Cells("Col1").Value = "No. of CGST"
            dgv_Statistics.Rows(10).Cells("Col2").Value = NumCGST

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(11).Cells("Col1").Value = "Sum of CGST"
            dgv_Statistics.Rows(11).Cells("Col2").Value = SumCGST.ToString("N2")

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(12).Cells("Col1").Value = "No. of Cess"
            dgv_Statistics.Rows(12).Cells("Col2").Value = NumCess

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(13).Cells("Col1").Value = "Sum of Cess"
            dgv_Statistics.Rows(13).Cells("Col2").Value = SumCess.ToString("N2")

            dgv_Statistics.Rows.Add()
            If RB_Sales_Purchase.Checked = True Then
                dgv_Statistics.Rows(14).Cells("Col1").Value = ""
                dgv_Statistics.Rows(14).Cells("Col2").Value = ""

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(15).Cells("Col1").Value = "Purchases"
                dgv_Statistics.Rows(15).Cells("Col2").Value = ""

                dgv_Statistics.Rows.Add()

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(16).Cells("Col1").Value = "No. of Purchases"
                ' The count shown here is NumPurchases, taken from CreditAmount. The sum on the
                ' next row is SumPurchRet, taken from DebitAmt.
                dgv_Statistics.Rows(16).Cells("Col2").Value = NumPurchases

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(17).Cells("Col1").Value = "Sum of Purchases"
                dgv_Statistics.Rows(17).Cells("Col2").Value = SumPurchRet.ToString("N2")

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(18).Cells("Col1").Value = "No. of IGST"
                dgv_Statistics.Rows(18).Cells("Col2").Value = NumPurchIGST


                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(19).Cells("Col1").Value = "Sum of IGST"
                dgv_Statistics.Rows(19).Cells("Col2").Value = SumPurchIGST.ToString("N2")


                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(20).Cells("Col1").Value = "No. of SGST"
                dgv_Statistics.Rows(20).Cells("Col2").Value = NumPurchSGST


                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(21).Cells("Col1").Value = "Sum of SGST"
                dgv_Statistics.Rows(21).Cells("Col2").Value = SumPurchSGST.ToString("N2")


                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(22).Cells("Col1").Value = "No. of CGST"
                dgv_Statistics.Rows(22).Cells("Col2").Value = NumPurchCGST


                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(23).Cells("Col1").Value = "Sum of CGST"
                dgv_Statistics.Rows(23).Cells("Col2").Value = SumPurchCGST.ToString("N2")

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(24).Cells("Col1").Value = "No. of Cess"
                dgv_Statistics.Rows(24).Cells("Col2").Value = NumPurchCess

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(25).Cells("Col1").Value = "Sum of Cess"
                dgv_Statistics.Rows(25).Cells("Col2").Value = SumPurchCess.ToString("N2")
            Else
                dgv_Statistics.Rows(14).Cells("Col1").Value = ""
                dgv_Statistics.Rows(14).Cells("Col2").Value = ""

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(15).Cells("Col1").Value = "Sales Returns"
                dgv_Statistics.Rows(15).Cells("Col2").Value = ""

                dgv_Statistics.Rows.Add()

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(16).Cells("Col1").Value = "No. of Sales Return"
                ' The count shown here is NumSalesReturn, taken from CreditAmount. The sum on the
                ' next row is SumSalesRet, taken from DebitAmt.
                dgv_Statistics.Rows(16).Cells("Col2").Value = NumSalesReturn

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(17).Cells("Col1").Value = "Sum of Sales Return"
                dgv_Statistics.Rows(17).Cells("Col2").Value = SumSalesRet.ToString("N2")

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(18).Cells("Col1").Value = "No. of IGST"
                dgv_Statistics.Rows(18).Cells("Col2").Value = NumSalesRetIGST

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(19).Cells("Col1").Value = "Sum of IGST"
                dgv_Statistics.Rows(19).Cells("Col2").Value = SumSalesRetIGST.ToString("N2")

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(20).Cells("Col1").Value = "No. of SGST"
                dgv_Statistics.Rows(20).Cells("Col2").Value = NumSalesRetSGST

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(21).Cells("Col1").Value = "Sum of SGST"
                dgv_Statistics.Rows(21).Cells("Col2").Value = SumSalesRetSGST.ToString("N2")

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(22).Cells("Col1").Value = "No. of CGST"
                dgv_Statistics.Rows(22).Cells("Col2").Value = NumSalesRetCGST

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(23).Cells("Col1").Value = "Sum of CGST"
                dgv_Statistics.Rows(23).Cells("Col2").Value = SumSalesRetCGST.ToString("N2")

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(24).Cells("Col1").Value = "No. of Cess"
                dgv_Statistics.Rows(24).Cells("Col2").Value = NumSalesRetCess

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(25).Cells("Col1").Value = "Sum of Cess"
                dgv_Statistics.Rows(25).Cells("Col2").Value = SumSalesRetCess.ToString("N2")
            End If
            ' From here on, rows are appended with a running index, so ledgers that are not
            ' configured leave no gap.
            Dim i As Integer = 26
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(i).Cells("Col1").Value = "No. of Discount"
            dgv_Statistics.Rows(i).Cells("Col2").Value = DvNum
            i = i + 1
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(i).Cells("Col1").Value = "Sum of Discount"
            dgv_Statistics.Rows(i).Cells("Col2").Value = SumDiscount.ToString("N2")
            i = i + 1

            'Below code added for including Discount Description  novEMBER20222 10NOS
            If GlobalVariable1.ledgerName1 <> Nothing Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(i).Cells("Col1").Value = "No. of " + GlobalVariable1.ledgerName1
                dgv_Statistics.Rows(i).Cells("Col2").Value = LnNum
                i = i + 1

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(i).Cells("Col1").Value = "Sum of " + GlobalVariable1.ledgerName1
                dgv_Statistics.Rows(i).Cells("Col2").Value = SumDisc3.ToString("N2")
                i = i + 1
            End If

            If GlobalVariable1.ledgerName2 <> Nothing Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(i).Cells("Col1").Value = "No. of " + GlobalVariable1.ledgerName2
                dgv_Statistics.Rows(i).Cells("Col2").Value = LnNum2
                i = i + 1

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(i).Cells("Col1").Value = "Sum of " + GlobalVariable1.ledgerName2
                dgv_Statistics.Rows(i).Cells("Col2").Value = SumDisc4.ToString("N2")
                i = i + 1
            End If

            If GlobalVariable1.ledgerName3 <> Nothing Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(i).Cells("Col1").Value = "No. of " + GlobalVariable1.ledgerName3
                dgv_Statistics.Rows(i).Cells("Col2").Value = LnNum3
                i = i + 1

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(i).Cells("Col1").Value = "Sum of " + GlobalVariable1.ledgerName3
                dgv_Statistics.Rows(i).Cells("Col2").Value = SumDisc5.ToString("N2")
                i = i + 1
            End If

            If GlobalVariable1.ledgerName4 <> Nothing Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(i).Cells("Col1").Value = "No. of " + GlobalVariable1.ledgerName4
                dgv_Statistics.Rows(i).Cells("Col2").Value = LnNum4
                i = i + 1

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(i).Cells("Col1").Value = "Sum of " + GlobalVariable1.ledgerName4
                dgv_Statistics.Rows(i).Cells("Col2").Value = SumDisc6.ToString("N2")
                i = i + 1
            End If


            If GlobalVariable1.ledgerName5 <> Nothing Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(i).Cells("Col1").Value = "No. of " + GlobalVariable1.ledgerName5
                dgv_Statistics.Rows(i).Cells("Col2").Value = LnNum5
                i = i + 1

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(i).Cells("Col1").Value = "Sum of " + GlobalVariable1.ledgerName5
                dgv_Statistics.Rows(i).Cells("Col2").Value = SumDisc7.ToString("N2")
                i = i + 1
            End If


            If GlobalVariable1.ledgerName6 <> Nothing Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(i).Cells("Col1").Value = "No. of " + GlobalVariable1.ledgerName6
                dgv_Statistics.Rows(i).Cells("Col2").Value = LnNum6
                i = i + 1

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(i).Cells("Col1").Value = "Sum of " + GlobalVariable1.ledgerName6
                dgv_Statistics.Rows(i).Cells("Col2").Value = SumDisc8.ToString("N2")
                i = i + 1
            End If

            If GlobalVariable1.ledgerName7 <> Nothing Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(i).Cells("Col1").Value = "No. of " + GlobalVariable1.ledgerName7
                dgv_Statistics.Rows(i).Cells("Col2").Value = LnNum7
                i = i + 1

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(i).Cells("Col1").Value = "Sum of " + GlobalVariable1.ledgerName7
                dgv_Statistics.Rows(i).Cells("Col2").Value = SumDisc9.ToString("N2")
                i = i + 1
            End If

            If GlobalVariable1.ledgerName8 <> Nothing Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(i).Cells("Col1").Value = "No. of " + GlobalVariable1.ledgerName8
                dgv_Statistics.Rows(i).Cells("Col2").Value = LnNum8
                i = i + 1

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(i).Cells("Col1").Value = "Sum of " + GlobalVariable1.ledgerName8
                dgv_Statistics.Rows(i).Cells("Col2").Value = SumDisc10.ToString("N2")
                i = i + 1
            End If

            If GlobalVariable1.ledgerName9 <> Nothing Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(i).Cells("Col1").Value = "No. of " + GlobalVariable1.ledgerName9
                dgv_Statistics.Rows(i).Cells("Col2").Value = LnNum9
                i = i + 1

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(i).Cells("Col1").Value = "Sum of " + GlobalVariable1.ledgerName9
                dgv_Statistics.Rows(i).Cells("Col2").Value = SumDisc11.ToString("N2")
                i = i + 1
            End If

            If GlobalVariable1.ledgerName10 <> Nothing Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(i).Cells("Col1").Value = "No. of " + GlobalVariable1.ledgerName10
                dgv_Statistics.Rows(i).Cells("Col2").Value = LnNum10
                i = i + 1

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(i).Cells("Col1").Value = "Sum of " + GlobalVariable1.ledgerName10
                dgv_Statistics.Rows(i).Cells("Col2").Value = SumDisc12.ToString("N2")
                i = i + 1
            End If

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(i).Cells("Col1").Value = "No. Of Blank Rows" 'NEW CODE 26/03/2024
            dgv_Statistics.Rows(i).Cells("Col2").Value = SrvNum
            'Above code added for including Discount Description  novEMBER20222 10NOS

            dgv_Statistics.Columns("Col2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Statistics.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            dgv_Statistics.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        Catch ex As Exception
        End Try

    End Sub


End Class
