Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_ServicesConvertData
    Inherits System.Windows.Forms.Form

    ''Declare Module Variables

    ''' <summary>
    ''' Reads the header values from the first row of the active sheet, then finds and converts the
    ''' matching row on each selected worksheet, or on every sheet of each selected workbook. Any
    ''' error that escapes the inner handlers reaches the outer Catch, which shows it, and ends the
    ''' whole run.
    ''' </summary>
    Protected Sub CheckForMultipleBankStatements()


Try

            ' This is a count from UsedRange, not the last column number. A used range of C3:F10
            ' gives 4 columns.
            Dim intLastColumn = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count)

            'Validation added
            'Loop here is to store the items from the first row into RowValues list
            'Step 1 is to get the values stored in the first row
            Dim iCounter1 As Integer = 1
            For iCounter2 = 1 To intLastColumn
                Try
                    ' An empty header cell has a Nothing value, so ToString throws and the cell is
                    ' skipped. RowValues(0) is therefore the first non-empty header, which is not
                    ' always A1.
                    RowValues.Add((Globals.ThisAddIn.Application.ActiveSheet.Cells(iCounter1, iCounter2).Value).ToString)
                Catch ex As Exception

                End Try
            Next


            ProgressBar1.Value = "0"
            pintMultiple = 1

            ' The comparison is exact. Any other MultipleType value converts nothing and leaves
            ' the progress bar at 0.
            If GlobalVariable1.MultipleType = "Worksheet" Then

            Dim iMult As Integer = 0
            Dim jMult As Integer = GlobalVariable1.ListOfSelectedItems.Count - 1

                For iMult = 0 To jMult
                    ' The sheet the headers came from is not searched. It is converted from its
                    ' header in row 1.
                    If Not Globals.ThisAddIn.Application.ActiveSheet.Name = GlobalVariable1.ListOfSelectedItems(iMult).ToString Then
                        ' Activate must come first, because every ActiveSheet call below reads the
                        ' sheet it makes active.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(GlobalVariable1.ListOfSelectedItems(iMult).ToString).Activate()

                        'Validation added
                        'Get the range up to the LastRow of the Worksheet
                        Dim mySelection As Microsoft.Office.Interop.Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A1", Globals.ThisAddIn.Application.ActiveSheet.Range("A65536").End(XlDirection.xlUp))

                        'This Loop here searches for the value, the code then calculates where the row is based on the first value
                        Dim foundCell As Microsoft.Office.Interop.Excel.Range = mySelection.Find(RowValues(0).ToString, , Microsoft.Office.Interop.Excel.XlFindLookIn.xlValues, Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, , Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext)
                        If foundCell Is Nothing Then Continue For

                        ' The search range covers only column A, from A1 to the last filled cell
                        ' found by going up from A65536. That makes foundCell.Column always 1, so
                        ' this loop checks from column 1 to the used column count.
                        Dim intLastGColumn = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count)
                        Dim iCount1 As Integer = foundCell.Column
                        Dim iCount2 As Integer = foundCell.Row

                        Dim bolChecker As Boolean = False
                        'Checks the values of the found row against the RowValues collection
                        For iCounters1 As Integer = iCount1 To intLastGColumn
                            Try
                                ' An empty cell throws and is skipped, so it does not change
                                ' bolChecker.
                                If RowValues.Contains(Globals.ThisAddIn.Application.ActiveSheet.Cells(iCount2, iCounters1).Value.ToString) Then
                                    bolChecker = True
                                Else
                                    bolChecker = False
                                    Exit For
                                End If
                            Catch ex As Exception

                            End Try
                        Next

                        'Convert the found Row
                        If bolChecker Then
                            If chk_RemoveUnwantedRows.Checked Then
                                ' Row removal runs before conversion of the same sheet.
                                Remove_Empty_Rows_Mulitple(iCount2)
                            End If
                            convertData_Multiple(iCount2, iCount1)
                        End If

                    Else
                        If chk_RemoveUnwantedRows.Checked Then
                            Remove_Empty_Rows_Mulitple(1)
                        End If
                        ' The starting sheet's header is row 1, where the headers were read.
                        convertData_Multiple(1, 1)
                    End If
                Next
                ' The grid is filled once, after every selected item has been processed, not once
                ' per sheet.
                addDataToDataGridView(datatab)
                ' The bar is set to its maximum at the end, whatever happened during the loop.
                pintMultiple = ProgressBar1.Maximum
                ProgressBar1.Value = pintMultiple
                UpdatePBar()

            ElseIf GlobalVariable1.MultipleType = "Workbook" Then

            Dim iw As Integer = 0
            Dim jw As Integer = GlobalVariable1.ListOfSelectedItems.Count - 1

                For iw = 0 To jw
                    ' The starting workbook is handled in the Else branch below, without
                    ' activating it again.
                    If Not Globals.ThisAddIn.Application.ActiveWorkbook.Name = GlobalVariable1.ListOfSelectedItems(iw).ToString Then

                        Globals.ThisAddIn.Application.Workbooks(GlobalVariable1.ListOfSelectedItems(iw)).Activate()
                        Dim objList As New List(Of String)
                        Try
                            For Each ws As Worksheet In Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets
                                ' Sheets whose name contains "Bnk_stmt" are left out. Contains is
                                ' case-sensitive, so "bnk_stmt" would still be processed.
                                If Not ws.Name.Contains("Bnk_stmt") Then
                                    objList.Add(ws.Name)
                                End If
                            Next
                        Catch ex As Exception

                        End Try

                        ' Check ActiveSheet Name
                        For i = 0 To objList.Count - 1
                            ' In a newly activated workbook, the sheet that is active on
                            ' activation is taken at i = 0 when it is first in the list, so it
                            ' is searched and converted like the others.
                            If i = 0 OrElse Not Globals.ThisAddIn.Application.ActiveSheet.Name = objList(i).ToString Then

                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objList(i).ToString).Activate()

                                'Validation added
                                'Get the range up to the LastRow of the Worksheet
                                Dim mySelection As Microsoft.Office.Interop.Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A1", Globals.ThisAddIn.Application.ActiveSheet.Range("A65536").End(XlDirection.xlUp))

                                'This Loop here searches for the value, the code then calculates where the row is based on the first value
                                Dim foundCell As Microsoft.Office.Interop.Excel.Range = mySelection.Find(RowValues(0).ToString, , Microsoft.Office.Interop.Excel.XlFindLookIn.xlValues, Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, , Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext)
                                If foundCell Is Nothing Then Continue For

                                Dim intLastGColumn = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count)
                                Dim iCount1 As Integer = foundCell.Column
                                Dim iCount2 As Integer = foundCell.Row

                                Dim bolChecker As Boolean = False
                                'Checks the values of the found row against the RowValues collection
                                For iCounters1 As Integer = iCount1 To intLastGColumn
                                    Try
                                        If RowValues.Contains(Globals.ThisAddIn.Application.ActiveSheet.Cells(iCount2, iCounters1).Value.ToString) Then
                                            bolChecker = True
                                        Else
                                            bolChecker = False
                                            Exit For
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next

                                'Convert the found Row
                                If bolChecker Then
                                    If chk_RemoveUnwantedRows.Checked Then
                                        Remove_Empty_Rows_Mulitple(iCount2)
                                    End If
                                    convertData_Multiple(iCount2, iCount1)
                                End If
                            End If
                        Next

                    Else
                        Dim objList As New List(Of String)
                        Try
                            For Each ws As Worksheet In Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets
                                If Not ws.Name.Contains("Bnk_stmt") Then
                                    objList.Add(ws.Name)
                                End If

                            Next
                        Catch ex As Exception

                        End Try

                        ' Check ActiveSheet Name
                        For i = 0 To objList.Count - 1
                            ' In the starting workbook, the active sheet is the header source. It
                            ' takes the Else branch and is converted from its header in row 1.
                            If Not Globals.ThisAddIn.Application.ActiveSheet.Name = objList(i).ToString Then

                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objList(i).ToString).Activate()

                                'Validation added
                                'Get the range up to the LastRow of the Worksheet
                                Dim mySelection As Microsoft.Office.Interop.Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A1", Globals.ThisAddIn.Application.ActiveSheet.Range("A65536").End(XlDirection.xlUp))

                                'This Loop here searches for the value, the code then calculates where the row is based on the first value
                                Dim foundCell As Microsoft.Office.Interop.Excel.Range = mySelection.Find(RowValues(0).ToString, , Microsoft.Office.Interop.Excel.XlFindLookIn.xlValues, Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, , Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext)
                                If foundCell Is Nothing Then Continue For

                                Dim intLastGColumn = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count)
                                Dim iCount1 As Integer = foundCell.Column
                                Dim iCount2 As Integer = foundCell.Row

                                Dim bolChecker As Boolean = False
                                'Checks the values of the found row against the RowValues collection
                                For iCounters1 As Integer = iCount1 To intLastGColumn
                                    Try
                                        If RowValues.Contains(Globals.ThisAddIn.Application.ActiveSheet.Cells(iCount2, iCounters1).Value.ToString) Then
                                            bolChecker = True
                                        Else
                                            bolChecker = False
                                            Exit For
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next

                                'Convert the found Row
                                If bolChecker Then
                                    If chk_RemoveUnwantedRows.Checked Then
                                        Remove_Empty_Rows_Mulitple(iCount2)
                                    End If
                                    convertData_Multiple(iCount2, iCount1)
                                End If
                            Else
                                If chk_RemoveUnwantedRows.Checked Then
                                    Remove_Empty_Rows_Mulitple(1)
                                End If
                                convertData_Multiple(1, 1)
                            End If
                        Next
                    End If
                Next
                ' As in the worksheet branch, the grid and progress bar are updated once, after
                ' all workbooks are done.
                addDataToDataGridView(datatab)
                pintMultiple = ProgressBar1.Maximum
                ProgressBar1.Value = pintMultiple
                UpdatePBar()
            End If

Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
End Try

    End Sub

    Protected Sub ConvertData_Multiple(ByVal startRowNum As Integer, ByVal StartcolNum As Integer)

        Try

            With Globals.ThisAddIn

                Dim numOfCandidateCols As Integer = 0 ' lastCOlIndex
                numOfCandidateCols = .Application.ActiveSheet.UsedRange.Columns.Count
                Dim firstColmNumOfChamberSet1 As Integer = 0
                Dim rowStartNum As Integer = 0
                Dim HeaderRow123 As Integer = 0
                Dim numOfRows As Integer = 0
                Dim iRows As Integer = 0

                firstColmNumOfChamberSet1 = StartcolNum
                rowStartNum = startRowNum
                HeaderRow123 = rowStartNum
                iRows = numOfCandidateCols

                numOfRows = .Application.ActiveSheet.UsedRange.Row + .Application.ActiveSheet.UsedRange.Rows.Count - 1

                Dim listValues As New List(Of String)
                rowStartNum = rowStartNum + 1
                ' The start row is treated as the header, so reading begins on the row after it.
                For kd As Integer = rowStartNum To numOfRows

                    listValues.Clear()
                    For j As Integer = firstColmNumOfChamberSet1 To numOfCandidateCols
                        Dim cellValue As String = Nothing
                        Dim cellValueTextHtm As String = ""

                        Try
                            ' A failed read leaves "" so the column count stays aligned; an empty
                            ' cell yields Nothing, which counts as blank below.
                            cellValueTextHtm = .Application.ActiveSheet.Cells(kd, j).Value
                        Catch ex As Exception

                        End Try
                        Try
                            listValues.Add(cellValueTextHtm)
                        Catch ex As Exception

                        End Try
                    Next

                    Try

                        If listValues.Count = 0 Then

                        Else
                            ' A row is skipped only when every cell is null, empty or whitespace.
                            If listValues.All(Function(x) String.IsNullOrWhiteSpace(x)) Then

                            Else
                                ' datatab must already exist with at least as many columns as the
                                ' used range; otherwise Add throws and the catch drops the row
                                ' without notice.
                                datatab.Rows.Add(listValues.ToArray)
                            End If

                        End If
                    Catch ex As Exception
                    End Try

                Next

            End With

        Catch ex As Exception


        End Try


    End Sub
    
    ''' <summary>The cell of the sheet column chosen in a combo box; "" when none is chosen.</summary>
    Private Function MappedValue(ByVal dr As DataRow, ByVal cb As ComboBox) As String
        Try
            If cb.SelectedItem Is Nothing Then Return ""
            Dim colName As String = cb.SelectedItem.ToString()
            If colName = "" Or colName = "----Select the column----" Then Return ""
            If dr.Table.Columns.Contains(colName) Then Return dr(colName).ToString().Trim()
        Catch ex As Exception
        End Try
        Return ""
    End Function

    Private Function AmountOf(ByVal text As String) As Double
        Dim amt As Double = 0
        If Not Double.TryParse(text, amt) Then amt = 0
        Return amt
    End Function

    ''' <summary>
    ''' Writes the voucher lines of every source row into the grid: the debit ledger(s) first, then
    ''' the credit ledger(s), then the additional ledgers. A single side takes the ledger and amount
    ''' columns chosen for it; a multiple side takes each ticked amount column, whose header is the
    ''' ledger. Cost-centre fields are copied only when cost centres are chosen and withCostCentres
    ''' is set.
    ''' </summary>
    Protected Sub addDataToDataGridView(ByVal dtSource As System.Data.DataTable, Optional ByVal withCostCentres As Boolean = True)
        Try
            dgv_SalesData.Rows.Clear()
            Dim slNo As Integer = 0
            For Each dr As DataRow In dtSource.Rows
                slNo += 1
                Dim lines As New List(Of Object())
                If rb_MultipleDebit.Checked = True Then
                    For Each colName As Object In chkl_AdditionalDetails.CheckedItems
                        If dtSource.Columns.Contains(colName.ToString()) Then lines.Add(New Object() {colName.ToString(), AmountOf(dr(colName.ToString()).ToString()), True})
                    Next
                Else
                    lines.Add(New Object() {MappedValue(dr, cb_DrPartyName), AmountOf(MappedValue(dr, cb_DrAmt)), True})
                End If
                If rb_MultipleCredit.Checked = True Then
                    For Each colName As Object In chkl_DrOrCr.CheckedItems
                        If dtSource.Columns.Contains(colName.ToString()) Then lines.Add(New Object() {colName.ToString(), AmountOf(dr(colName.ToString()).ToString()), False})
                    Next
                Else
                    ' A single credit line without its own amount column balances the debits.
                    Dim crAmt As Double = AmountOf(MappedValue(dr, cb_CrAmt))
                    If crAmt = 0 Then crAmt = lines.Where(Function(l) CBool(l(2))).Sum(Function(l) CDbl(l(1)))
                    lines.Add(New Object() {MappedValue(dr, cb_CrPartyName), crAmt, False})
                End If
                ' The ten slots the additional ledgers dialogs' OK stores: amount column, side, ledger
                ' and where the ledger comes from (a column's cell, the amount header or typed text).
                If Chk_AdditionalLedgers_Dr.Checked Or Chk_AdditionalLedgers_Cr.Checked Then
                    For Each s As String() In AdditionalLedgerSlots()
                        If s(0) Is Nothing OrElse Not dtSource.Columns.Contains(s(0)) Then Continue For
                        Dim ledger As String = If(s(3) = "columnwithledgernames", If(dtSource.Columns.Contains(s(2)), dr(s(2)).ToString().Trim(), ""), s(2))
                        lines.Add(New Object() {ledger, AmountOf(dr(s(0)).ToString()), s(1) = "dr"})
                    Next
                End If
                For Each l As Object() In lines
                    If l(0).ToString() = "" OrElse CDbl(l(1)) = 0 Then Continue For
                    Dim row As DataGridViewRow = dgv_SalesData.Rows(dgv_SalesData.Rows.Add())
                    row.Cells("SlNo").Value = slNo
                    If RB_Date.Checked = True Then
                        row.Cells("TrDate").Value = DTP_Date_Column_Value.Value.ToShortDateString()
                    Else
                        row.Cells("TrDate").Value = MappedValue(dr, cb_SelectJVDate)
                    End If
                    row.Cells("VchNumber").Value = MappedValue(dr, cb_VchNumber)
                    row.Cells("VchType").Value = If(RB_VoucherType.Checked, Cbo_Conect2TallyVchType.Text, MappedValue(dr, cb_vchType))
                    row.Cells("PartyName").Value = l(0)
                    row.Cells(If(CBool(l(2)), "DebitAmt", "CreditAmount")).Value = l(1)
                    row.Cells(If(CBool(l(2)), "CreditAmount", "DebitAmt")).Value = 0
                    Dim map As New Dictionary(Of String, ComboBox) From {
                        {"Narration", cb_Narration}, {"LedgerWiseNarration", Cbo_LedgerWiseNarration}, {"TransType", cb_TransType},
                        {"PartyLedgerName", cb_PartyLedgerName}, {"BuyerName", cb_BuyerName}, {"ValueDate", cb_ValueDate},
                        {"InvoiceNo", cb_PurchaseInvoiceNo}, {"EnteredBy", cb_EnteredBy}, {"InstNo", cb_InstNo},
                        {"BillDueDate", cb_BillDueDate}, {"GSTIN", cb_GSTIN}, {"GSTRegType", cb_GSTRegType}, {"PAN", cb_Pan},
                        {"VATTinNo", cb_VatTinNo}, {"CSTNo", cb_CSTNo}, {"Address1", cb_Address1}, {"Country", cb_Country},
                        {"StateName", cb_StateName}, {"PlaceOfSupply", cb_PlaceOfSupply}, {"BillType", cb_BillType},
                        {"BillRefName", cb_RefName}, {"BWDebit", cb_BWDebit}, {"BWCredit", cb_BWCredit},
                        {"BillCreditPeriod", cb_CreditPeriod}, {"ItemName", cb_ItemName}, {"Rate", cb_Rate},
                        {"ItemLedger", cb_LedgerItem}, {"UOM", cb_UOM}, {"Quantity", cb_Qty}, {"Godown", cb_Godown}}
                    If withCostCentres AndAlso chk_SelectCostCentres.Checked Then
                        map.Add("CostCategory", cb_Category) : map.Add("CostCentre", cb_CostCentre)
                        map.Add("CCDebit", cb_CCDebit) : map.Add("CCCredit", cb_CCCredit)
                    End If
                    For Each kv As KeyValuePair(Of String, ComboBox) In map
                        Try
                            row.Cells(kv.Key).Value = MappedValue(dr, kv.Value)
                        Catch ex As Exception
                        End Try
                    Next
                Next
                Try
                    ProgressBar1.Value = Math.Min(ProgressBar1.Maximum, ProgressBar1.Value + 1)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Reads the active sheet into datatab and converts it with cost-centre details.</summary>
    Protected Sub ConvertExcelToDataTable()
        Try
            datatab.Rows.Clear()
            If chk_RemoveUnwantedRows.Checked = True Then Remove_Empty_Rows_Mulitple(1)
            ConvertData_Multiple(1, 1)
            addDataToDataGridView(datatab, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Reads the active sheet into datatab and converts it without cost-centre details.</summary>
    Protected Sub ConvertExcelToDataTable_WithoutCC()
        Try
            datatab.Rows.Clear()
            If chk_RemoveUnwantedRows.Checked = True Then Remove_Empty_Rows_Mulitple(1)
            ConvertData_Multiple(1, 1)
            addDataToDataGridView(datatab, False)
        Catch ex As Exception
        End Try
    End Sub
End Class
