' Turns salary sheets into journal-voucher rows in the dgv_SalesData grid.
' CheckForMultipleBankStatements takes header labels from row 1 of the active sheet, visits each
' selected worksheet or each sheet of each selected workbook, and finds a row that repeats those
' labels. ConvertData_Multiple then appends the rows below that header to the shared datatab
' table. After all sheets are read, datatab goes either to the per-employee conversion or to the
' per-date totals conversion. Both build ledger lines through SalaryLines and write them through
' AddSalaryLine. State is shared through form fields such as RowValues, datatab and the combo
' boxes and check lists that map sheet columns to ledgers, so the labels must be gathered before
' any sheet is searched.
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_ConvertSalariesData
    Inherits System.Windows.Forms.Form

    Protected Sub CheckForMultipleBankStatements()
        Try
            ' ifirstcol stays 0 until a filled header cell is met, so it ends as the column of the
            ' first non-empty cell in row 1.
            Dim icolumncount, irowCount, ifirstcol As Integer
            icolumncount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            irowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            For i As Integer = 1 To icolumncount
                Try
                    ' An empty cell has a Nothing value, so ToString throws and the catch skips
                    ' it; RowValues gains only the filled labels, in column order, added after
                    ' whatever it already held.
                    RowValues.Add(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value.ToString())
                    If ifirstcol = 0 Then ifirstcol = i
                Catch ex As Exception
                End Try
            Next
            ProgressBar1.Value = "0"
            pintMultiple = 1

            ' MultipleType decides what ListOfSelectedItems holds: worksheet names of the active
            ' workbook in this branch, workbook names in the branch below.
            If GlobalVariable1.MultipleType = "Worksheet" Then
                For s As Integer = 0 To GlobalVariable1.ListOfSelectedItems.Count - 1
                    ' The sheet the headers came from is not searched. It is converted from its
                    ' header row 1 and the column of its first header label.
                    If Globals.ThisAddIn.Application.ActiveSheet.Name <> GlobalVariable1.ListOfSelectedItems(s).ToString() Then

                        ' Activating makes this the ActiveSheet that the Cells and UsedRange calls
                        ' below and in ConvertData_Multiple read, and it is also the sheet the
                        ' name test compares against on the next pass.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(GlobalVariable1.ListOfSelectedItems(s).ToString).Activate()
                        ' The range runs down column A only, from row 1 to the last filled cell
                        ' found by going up from row 65536, so Find locates the header only when
                        ' its first label sits in column A.
                        Dim LastUsedRow = Globals.ThisAddIn.Application.ActiveSheet.Range("A1", Globals.ThisAddIn.Application.ActiveSheet.Range("A65536").End(Excel.XlDirection.xlUp))
                        Dim tempSearchWorsheet As Excel.Range = CType(LastUsedRow, Excel.Range)
                        ' This matches the whole cell value of the first non-empty header label.
                        ' A sheet where no cell matches is passed over.
                        Dim FoundCell As Excel.Range = tempSearchWorsheet.Find(RowValues(0).ToString, , Excel.XlFindLookIn.xlValues, Excel.XlLookAt.xlWhole, , Excel.XlSearchDirection.xlNext)
                        If FoundCell Is Nothing Then Continue For

                        Dim pintColCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                        ' foundFirstRowIndex holds the found cell's column and
                        ' foundFirstRowIndrowex its row; the row is later passed as the header row
                        ' and the column as the first column to copy.
                        Dim foundFirstRowIndex As Integer = FoundCell.Column
                        Dim foundFirstRowIndrowex As Integer = FoundCell.Row
                        Dim foundsecondflag As Boolean = False
                        ' Empty cells throw and leave the flag unchanged; the first filled cell
                        ' that is not a header clears it and ends the check.
                        For Col2 As Integer = foundFirstRowIndex To pintColCount
                            Try
                                If RowValues.Contains(Globals.ThisAddIn.Application.ActiveSheet.Cells(foundFirstRowIndrowex, Col2).Value.ToString()) Then
                                    foundsecondflag = True
                                Else
                                    foundsecondflag = False
                                    Exit For
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                        ' For example, a found row reading Name, Basic, Remarks where Remarks is
                        ' not in RowValues clears the flag, and that sheet adds nothing to
                        ' datatab.
                        If foundsecondflag = True Then
                            If chk_RemoveUnwantedRows.Checked Then
                                Remove_Empty_Rows_Mulitple(foundFirstRowIndrowex)
                            End If
                            ' Rows below the header row are appended to datatab, the found column
                            ' filling datatab's first column.
                            convertData_Multiple(foundFirstRowIndrowex, foundFirstRowIndex)
                        End If

                    Else
                        If chk_RemoveUnwantedRows.Checked = True Then
                            Remove_Empty_Rows_Mulitple(1)
                        End If
                        ' Copying starts at the first filled header column, the same column
                        ' RowValues began at.
                        convertData_Multiple(1, ifirstcol)

                    End If
                Next
                ' The converter runs once, after every sheet has added its rows, so the vouchers
                ' cover all selected sheets together; rb_LedgerNames picks per-employee vouchers
                ' over per-date totals.
                If rb_LedgerNames.Checked Then
                    ConvertExcelToDataTable_Salaries_Ledgers(datatab)
                Else
                    ConvertExcelToDataTable_Salaries_Total(datatab)
                End If

                dgv_SalesData.Dock = DockStyle.Fill
                pintMultiple = ProgressBar1.Maximum
                ProgressBar1.Value = pintMultiple
                UpdatePBar()


            ElseIf GlobalVariable1.MultipleType = "Workbook" Then
                ' Each selected workbook is handled in turn, and in it every worksheet whose name
                ' does not contain "Bnk_stmt" (a case-sensitive test) is searched for the header
                ' row.
                For s As Integer = 0 To GlobalVariable1.ListOfSelectedItems.Count - 1
                    ' Only a workbook that is already active when its turn comes takes the Else
                    ' branch, where a sheet can be converted from row 1 without a search.
                    If Globals.ThisAddIn.Application.ActiveWorkbook.Name <> GlobalVariable1.ListOfSelectedItems(s).ToString() Then

                        Globals.ThisAddIn.Application.Workbooks(GlobalVariable1.ListOfSelectedItems(s)).Activate()
                        Dim pob As New List(Of String)
                        Try
                            ' If walking the worksheets throws, the catch keeps the names gathered
                            ' so far and the loop below uses that partial list.
                            For Each ws As Microsoft.Office.Interop.Excel.Worksheet In Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets
                                If ws.Name.Contains("Bnk_stmt") = False Then
                                    pob.Add(ws.Name)
                                End If
                            Next
                        Catch ex As Exception
                        End Try
                        For io As Integer = 0 To pob.Count - 1
                            ' In another workbook, the sheet that is active when that workbook is
                            ' activated is taken at io = 0 when it is first, like the others.
                            If io = 0 OrElse Globals.ThisAddIn.Application.ActiveSheet.Name <> pob(io).ToString() Then

                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(pob(io).ToString).Activate()
                                ' This is the same column-A search as the worksheet branch; it
                                ' appears three times, so a change to the matching rules has to be
                                ' made in each copy.
                                Dim LastUsedRow = Globals.ThisAddIn.Application.ActiveSheet.Range("A1", Globals.ThisAddIn.Application.ActiveSheet.Range("A65536").End(Excel.XlDirection.xlUp))
                                Dim tempSearchWorsheet As Excel.Range = CType(LastUsedRow, Excel.Range)
                                Dim FoundCell As Excel.Range = tempSearchWorsheet.Find(RowValues(0).ToString, , Excel.XlFindLookIn.xlValues, Excel.XlLookAt.xlWhole, , Excel.XlSearchDirection.xlNext)
                                If FoundCell Is Nothing Then Continue For
                                Dim pintColCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                                Dim foundFirstRowIndex As Integer = FoundCell.Column
                                Dim foundFirstRowIndrowex As Integer = FoundCell.Row
                                Dim foundsecondflag As Boolean = False
                                For Col2 As Integer = foundFirstRowIndex To pintColCount
                                    Try
                                        If RowValues.Contains(Globals.ThisAddIn.Application.ActiveSheet.Cells(foundFirstRowIndrowex, Col2).Value.ToString()) Then
                                            foundsecondflag = True
                                        Else
                                            foundsecondflag = False
                                            Exit For
                                        End If
                                    Catch ex As Exception
                                    End Try
                                Next
                                If foundsecondflag = True Then
                                    If chk_RemoveUnwantedRows.Checked Then
                                        Remove_Empty_Rows_Mulitple(foundFirstRowIndrowex)
                                    End If
                                    convertData_Multiple(foundFirstRowIndrowex, foundFirstRowIndex)
                                End If

                            Else

                            End If

                        Next
                    Else
                        ' In the workbook already active, sheets are listed the same way, but a
                        ' sheet that is already active on its turn is converted from row 1 instead
                        ' of being searched.
                        Dim pob As New List(Of String)
                        Try
                            For Each ws As Microsoft.Office.Interop.Excel.Worksheet In Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets
                                If ws.Name.Contains("Bnk_stmt") = False Then
                                    pob.Add(ws.Name)
                                End If
                            Next
                        Catch ex As Exception
                        End Try
                        For io As Integer = 0 To pob.Count - 1
                            ' Every earlier pass leaves its own sheet active, so this test can
                            ' only fail at io = 0, when the first listed sheet is the active one.
                            If Globals.ThisAddIn.Application.ActiveSheet.Name <> pob(io).ToString() Then

                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(pob(io).ToString).Activate()
                                Dim LastUsedRow = Globals.ThisAddIn.Application.ActiveSheet.Range("A1", Globals.ThisAddIn.Application.ActiveSheet.Range("A65536").End(Excel.XlDirection.xlUp))
                                Dim tempSearchWorsheet As Excel.Range = CType(LastUsedRow, Excel.Range)
                                Dim FoundCell As Excel.Range = tempSearchWorsheet.Find(RowValues(0).ToString, , Excel.XlFindLookIn.xlValues, Excel.XlLookAt.xlWhole, , Excel.XlSearchDirection.xlNext)
                                If FoundCell Is Nothing Then Continue For
                                Dim pintColCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                                Dim foundFirstRowIndex As Integer = FoundCell.Column
                                Dim foundFirstRowIndrowex As Integer = FoundCell.Row
                                Dim foundsecondflag As Boolean = False
                                For Col2 As Integer = foundFirstRowIndex To pintColCount
                                    Try
                                        If RowValues.Contains(Globals.ThisAddIn.Application.ActiveSheet.Cells(foundFirstRowIndrowex, Col2).Value.ToString()) Then
                                            foundsecondflag = True
                                        Else
                                            foundsecondflag = False
                                            Exit For
                                        End If
                                    Catch ex As Exception
                                    End Try
                                Next
                                If foundsecondflag = True Then
                                    If chk_RemoveUnwantedRows.Checked Then
                                        Remove_Empty_Rows_Mulitple(foundFirstRowIndrowex)
                                    End If
                                    convertData_Multiple(foundFirstRowIndrowex, foundFirstRowIndex)
                                End If

                            Else
                                ' The header sheet itself is converted from its header row 1 and
                                ' the column of its first header label.
                                convertData_Multiple(1, ifirstcol)

                            End If

                        Next
                    End If
                Next
                If rb_LedgerNames.Checked Then
                    ConvertExcelToDataTable_Salaries_Ledgers(datatab)
                Else
                    ConvertExcelToDataTable_Salaries_Total(datatab)
                End If

                dgv_SalesData.Dock = DockStyle.Fill

                pintMultiple = ProgressBar1.Maximum
                ProgressBar1.Value = pintMultiple
                UpdatePBar()
            End If
        Catch ex As Exception
            ' Every error above lands here, so a failure on one sheet stops the remaining sheets
            ' and the final conversion, while rows already in datatab stay.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Copies each row below startRowNum of the active sheet, from StartcolNum to the used-range
    ''' column count, into datatab as one new row; any error is swallowed.
    ''' </summary>
    Protected Sub ConvertData_Multiple(ByVal startRowNum As Integer, ByVal StartcolNum As Integer)

        Try

            With Globals.ThisAddIn

                Dim numOfCandidateCols As Integer = 0 ' lastCOlIndex
                ' Columns.Count is a count, not the last column's index, so it equals the last
                ' used column only when UsedRange starts in column A; the loop below treats it as
                ' the last column.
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

                ' Example: a UsedRange that starts at row 3 and has 10 rows gives 3 + 10 - 1 = 12,
                ' the last used row.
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
                            ' Value is an Object; assigning it to a String turns numbers and dates
                            ' into text and keeps Nothing for empty cells, while a failed read
                            ' leaves "".
                            cellValueTextHtm = .Application.ActiveSheet.Cells(kd, j).Value
                        Catch ex As Exception

                        End Try
                        Try
                            listValues.Add(cellValueTextHtm)
                        Catch ex As Exception

                        End Try
                    Next

                    Try

                        ' No values are read when StartcolNum lies beyond the column count, and
                        ' that row is dropped; so is a row whose cells are all Nothing, empty or
                        ' whitespace.
                        If listValues.Count = 0 Then

                        Else
                            If listValues.All(Function(x) String.IsNullOrWhiteSpace(x)) Then

                            Else
                                ' Rows.Add fills columns in order and throws when the array has
                                ' more values than datatab has columns; the catch then drops that
                                ' row without notice.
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

    ''' <summary>
    ''' Parses with the current culture; text that does not parse, including "" and Nothing, counts
    ''' as 0. Under a culture using a period as decimal separator, "12500.50" gives 12500.5 and
    ''' "n/a" gives 0.
    ''' </summary>
    Private Function AmountOf(ByVal text As String) As Double
        Dim amt As Double = 0
        If Not Double.TryParse(text, amt) Then amt = 0
        Return amt
    End Function

    ''' <summary>The cell of the sheet column chosen in a combo box; "" when none is chosen.</summary>
    Private Function MappedValue(ByVal dr As DataRow, ByVal cb As ComboBox) As String
        Try
            If cb.SelectedItem Is Nothing Then Return ""
            Dim colName As String = cb.SelectedItem.ToString()
            If colName = "" Or colName = "----Select the column----" Then Return ""
            ' A column name missing from the row's table, or any error, also yields ""; a DBNull
            ' cell gives "" because its text is empty.
            If dr.Table.Columns.Contains(colName) Then Return dr(colName).ToString().Trim()
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' The salary ledgers of a row: each ticked earning column is debited, each ticked deduction
    ''' column and the salary payable column are credited, every column's header being its ledger.
    ''' </summary>
    Private Function SalaryLines(ByVal dr As DataRow) As List(Of Object())
        ' Each line is {ledger name, amount as Double, True for debit or False for credit};
        ' AddSalaryLine and the totals code read these three slots by index. Lines come in order:
        ' earnings, deductions, then payable.
        Dim lines As New List(Of Object())
        For Each colName As Object In chkl_SelectEarnings.CheckedItems
            ' A ticked column absent from the row's table is skipped rather than failing.
            If dr.Table.Columns.Contains(colName.ToString()) Then lines.Add(New Object() {colName.ToString(), AmountOf(dr(colName.ToString()).ToString()), True})
        Next
        For Each colName As Object In chkl_SelectDeductions.CheckedItems
            If dr.Table.Columns.Contains(colName.ToString()) Then lines.Add(New Object() {colName.ToString(), AmountOf(dr(colName.ToString()).ToString()), False})
        Next
        ' Any selected item adds a payable line, the placeholder included; MappedValue then
        ' returns "" for it, so the amount is 0 and AddSalaryLine drops it.
        If cb_SalaryPayable.SelectedItem IsNot Nothing Then
            lines.Add(New Object() {cb_SalaryPayable.SelectedItem.ToString(), AmountOf(MappedValue(dr, cb_SalaryPayable)), False})
        End If
        Return lines
    End Function

    ''' <summary>
    ''' Writes one grid row for a line; VchNumber repeats the serial number, so every line of a
    ''' voucher shares both. The fixed cells are set outside any Try, so a missing grid column
    ''' throws to the caller.
    ''' </summary>
    Private Sub AddSalaryLine(ByVal slNo As Integer, ByVal trDate As String, ByVal line As Object(), ByVal employee As String, ByVal dr As DataRow)
        ' Zero amounts add no row, while negative amounts are still written on the side the flag
        ' names.
        If CDbl(line(1)) = 0 Then Exit Sub
        Dim row As DataGridViewRow = dgv_SalesData.Rows(dgv_SalesData.Rows.Add())
        row.Cells("SlNo").Value = slNo
        row.Cells("TrDate").Value = trDate
        row.Cells("VchNumber").Value = slNo
        row.Cells("VchType").Value = "Journal"
        row.Cells("PartyName").Value = line(0)
        ' Example: {"Basic", 25000.0, True} gives DebitAmt 25000 and CreditAmount 0; with False
        ' the two amounts swap.
        row.Cells("DebitAmt").Value = If(CBool(line(2)), line(1), 0)
        row.Cells("CreditAmount").Value = If(CBool(line(2)), 0, line(1))
        row.Cells("EmployeeName").Value = employee
        ' Total vouchers pass Nothing here, so their rows carry only the fixed cells above.
        If dr IsNot Nothing Then
            ' Keys are grid column names and values are the combos that pick the sheet column for
            ' each; every mapped cell is filled from this row's data.
            Dim map As New Dictionary(Of String, ComboBox) From {
                {"LedgerWiseNarration", Cbo_LedgerWiseNarration}, {"TransType", cb_TransType}, {"PartyLedgerName", cb_PartyName},
                {"BuyerName", cb_BuyerName}, {"ValueDate", cb_ValueDate}, {"InvoiceNo", cb_SalesRefNo}, {"EnteredBy", cb_EnteredBy},
                {"InstNo", cb_InstNo}, {"BillDueDate", cb_BillDueDate}, {"GSTIN", cb_GSTIN}, {"GSTRegType", cb_GSTRegType},
                {"PAN", cb_Pan}, {"VATTinNo", cb_VatTinNo}, {"CSTNo", cb_CSTNo}, {"Address1", cb_Address1}, {"Country", cb_Country},
                {"StateName", cb_StateName}, {"PlaceofSupply", cb_PlaceOfSupply}, {"BillType", cb_BillType}, {"BillRefName", cb_RefName},
                {"BWDebit", cb_BWDebit}, {"BWCredit", cb_BWCredit}, {"BillCreditPeriod", cb_CreditPeriod}}
            For Each kv As KeyValuePair(Of String, ComboBox) In map
                ' Each cell is set in its own Try, so one missing grid column does not stop the
                ' others.
                Try
                    row.Cells(kv.Key).Value = MappedValue(dr, kv.Value)
                Catch ex As Exception
                End Try
            Next
        End If
    End Sub

    Private Function SalaryDate(ByVal dr As DataRow) As String
        ' ToShortDateString follows the current culture; the totals conversion groups by this
        ' text, so one day written two ways forms two vouchers.
        If RB_Date.Checked = True Then Return DTP_Date_Column_Value.Value.ToShortDateString()
        Return MappedValue(dr, cb_SelectDate)
    End Function

    ''' <summary>One journal voucher per employee row, its earnings, deductions and net pay.</summary>
    Protected Sub ConvertExcelToDataTable_Salaries_Ledgers(Optional ByVal dtSource As System.Data.DataTable = Nothing)
        ' Errors are swallowed, leaving the grid with the rows written before the failure.
        Try
            ' Without a source table, datatab is rebuilt from the active sheet, treating row 1 as
            ' the header and reading from column 1.
            If dtSource Is Nothing Then
                datatab.Rows.Clear()
                If chk_RemoveUnwantedRows.Checked = True Then Remove_Empty_Rows_Mulitple(1)
                ConvertData_Multiple(1, 1)
                dtSource = datatab
            End If
            dgv_SalesData.Rows.Clear()
            Dim slNo As Integer = 0
            For Each dr As DataRow In dtSource.Rows
                Dim lines As List(Of Object()) = SalaryLines(dr)
                ' Rows whose lines are all zero get no voucher and use no serial number; this
                ' includes every row when nothing is ticked or selected, since All over an empty
                ' list is True.
                If lines.All(Function(l) CDbl(l(1)) = 0) Then Continue For
                slNo += 1
                For Each l As Object() In lines
                    ' SalaryDate and the employee name are looked up again for each line, giving
                    ' the same values within one row.
                    AddSalaryLine(slNo, SalaryDate(dr), l, MappedValue(dr, cb_employeeName), dr)
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>One journal voucher per date, each ledger carrying the total of all employees.</summary>
    Protected Sub ConvertExcelToDataTable_Salaries_Total(Optional ByVal dtSource As System.Data.DataTable = Nothing)
        Try
            If dtSource Is Nothing Then
                datatab.Rows.Clear()
                If chk_RemoveUnwantedRows.Checked = True Then Remove_Empty_Rows_Mulitple(1)
                ConvertData_Multiple(1, 1)
                dtSource = datatab
            End If
            dgv_SalesData.Rows.Clear()
            ' Maps each date text to its merged lines; a line is keyed by ledger name plus side,
            ' so one ledger can hold both a debit and a credit total.
            Dim totals As New Dictionary(Of String, List(Of Object()))
            For Each dr As DataRow In dtSource.Rows
                Dim trDate As String = SalaryDate(dr)
                ' When dates come from a column, rows with no mapped date share the "" key and
                ' form one voucher.
                If Not totals.ContainsKey(trDate) Then totals(trDate) = New List(Of Object())
                For Each l As Object() In SalaryLines(dr)
                    Dim found As Object() = totals(trDate).FirstOrDefault(Function(t) t(0).ToString() = l(0).ToString() AndAlso CBool(t(2)) = CBool(l(2)))
                    If found Is Nothing Then
                        ' The first line for a ledger is stored as is and later rows add into its
                        ' amount slot; SalaryLines builds new arrays on each call, so this alters
                        ' no other row's lines. Example: Basic debits of 20000 and 15000 on one
                        ' date give one Basic debit of 35000.
                        totals(trDate).Add(l)
                    Else
                        found(1) = CDbl(found(1)) + CDbl(l(1))
                    End If
                Next
            Next
            Dim slNo As Integer = 0
            For Each kv As KeyValuePair(Of String, List(Of Object())) In totals
                ' A date whose totals are all zero still takes a serial number, though
                ' AddSalaryLine writes none of its lines.
                slNo += 1
                For Each l As Object() In kv.Value
                    ' The date text becomes TrDate and the employee name stays blank, since the
                    ' voucher spans all employees.
                    AddSalaryLine(slNo, kv.Key, l, "", Nothing)
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub
End Class
