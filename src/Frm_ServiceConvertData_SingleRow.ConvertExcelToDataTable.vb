' Reads a block of the active Excel sheet into the form's shared datatab table, starting at a
' header cell and ending at a chosen end row. It then sorts the table by a date column and expands
' each record into one or more rows of the dgv_BankStatementTemplateStructure grid. The combo
' boxes decide which sheet headers feed each grid column, and the radio buttons decide whether a
' record becomes a single debit row, a single credit row or a debit-and-credit pair. The steps run
' in a fixed order: read the sheet, add and sort by an OADate column, pre-add one blank grid row
' per record, fill and split rows, then drop rows without a party name. Nearly every step has its
' own empty Catch, so a failing cell or lookup leaves that value unset and the run carries on.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_ServiceConvertData_SingleRow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the grid from scratch on each call: the debit and credit totals and the grid rows
    ''' are reset first. Progress is reported through ProgressBar1 with one running counter shared
    ''' by the read phase and the fill phase. Any exception that escapes the inner handlers ends the
    ''' method silently at the outermost Catch.
    ''' </summary>
    Protected Sub ConvertExcelToDataTable()
        Try
            SumOfDt = 0
            SumOfCr = 0
            dgv_BankStatementTemplateStructure.Rows.Clear()
            ' Each of these three numbers keeps its starting value of 1 unless both the load and
            ' auto-numbering boxes are ticked. In that case it is rebuilt from one of the
            ' voucher-number patterns below.
            Dim ValueDate_As_VchNumber As Integer = 1
            Dim Dr_VchNo_AutoNumber As Integer = 1
            Dim Cr_VchNo_AutoNumber As Integer = 1
            ' Each voucher-number pattern is split into two builders: its digits in order, and its
            ' letters plus the listed punctuation characters. Spaces and any other characters go
            ' into neither builder.
            Dim Dr_LastFourDigit As New StringBuilder
            Dim Dr_Getnonnumeric As New StringBuilder
            Dim Cr_LastFourDigit As New StringBuilder
            Dim Cr_Getnonnumeric As New StringBuilder
            Dim last_four_digit As New StringBuilder
            Dim Getnonnumeric As New StringBuilder
            ' Both boxes must be ticked for the patterns to be parsed. With either box unticked,
            ' the builders stay empty and the three numbers stay at 1.
            If chk_LoadTallyData.Checked = True And chk_AutoNumbering.Checked = True Then

                'Dr_VchNo_AutoNumber
                Dim st As String = PaymentVchNo
                ' Example: a payment pattern "PV/045/17" gives the digits "04517" and the
                ' non-numeric part "PV//", because "/" is in the punctuation class.
                Try
                    For Each ch As Char In st
                        If Char.IsNumber(ch) Then
                            Dr_LastFourDigit.Append(ch)
                        ElseIf Char.IsLetter(ch) Or Regex.IsMatch(ch, "[`~!@#\$%\^&\*\(\)_\-\+=\{\}\[\]\\\|:;""'<>,\.\?/]") Then
                            Dr_Getnonnumeric.Append(ch)
                        End If
                    Next
                Catch ex As Exception
                End Try

                'ReceiptVchNo
                Dim st1 As String = ReceiptVchNo
                ' Same split for the receipt pattern. Its digits feed ValueDate_As_VchNumber
                ' below, not Cr_VchNo_AutoNumber.
                Try
                    For Each ch1 As Char In st1
                        If Char.IsNumber(ch1) Then
                            Cr_LastFourDigit.Append(ch1)
                        ElseIf Char.IsLetter(ch1) Or Regex.IsMatch(ch1, "[`~!@#\$%\^&\*\(\)_\-\+=\{\}\[\]\\\|:;""'<>,\.\?/]") Then
                            Cr_Getnonnumeric.Append(ch1)
                        End If
                    Next
                Catch ex As Exception
                End Try

                'ContraVchNo
                Dim st2 As String = ContraVchNo
                ' Same split for the contra pattern. Its digits are the ones Cr_VchNo_AutoNumber
                ' is built from.
                Try
                    For Each ch2 As Char In st2
                        If Char.IsNumber(ch2) Then
                            last_four_digit.Append(ch2)
                        ElseIf Char.IsLetter(ch2) Or Regex.IsMatch(ch2, "[`~!@#\$%\^&\*\(\)_\-\+=\{\}\[\]\\\|:;""'<>,\.\?/]") Then
                            Getnonnumeric.Append(ch2)
                        End If
                    Next
                Catch ex As Exception
                End Try


                ' Each digit string is converted to Integer implicitly, so "04517" becomes 4517.
                ' An empty string (a pattern with no digits) throws and falls back to 0. So does a
                ' string too large for Integer, such as "12345678901".
                Try
                    ValueDate_As_VchNumber = Cr_LastFourDigit.ToString()
                Catch ex As Exception
                    ValueDate_As_VchNumber = 0
                End Try
                Try
                    Dr_VchNo_AutoNumber = Dr_LastFourDigit.ToString()
                Catch ex As Exception
                    Dr_VchNo_AutoNumber = 0
                End Try
                Try
                    Cr_VchNo_AutoNumber = last_four_digit.ToString()
                Catch ex As Exception
                    Cr_VchNo_AutoNumber = 0
                End Try
            End If


            ''6 Sep 2018 - DatatableClear
            datatab.Rows.Clear()

            ' Only datatab's rows were cleared just above; its columns stay. The read loop relies
            ' on those column names both to spot repeated header rows and to place each added
            ' row's values.
            Dim count As Integer = 0
            ' The last used column: where the used range starts plus its width. The scan runs from
            ' the start column up to it.
            count = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1
            Dim A As Integer = 0
            Dim B As Integer = 0
            Dim C As Integer = 0 ''JAN 8 2017 
            Dim d1 As Integer = 0
            Dim e As Integer = 0
            ' The header cell named in txt_CellAddress fixes the first column and the header row,
            ' which is kept in C. Data is read from the next row down to the row of the txt_EndRow
            ' cell. Example: header at "B5", end cell "H40" and a used range starting in column A
            ' that is 8 columns wide give count 8, so columns 2 to 8 and rows 6 to 40 are read.
            A = Globals.ThisAddIn.Application.ActiveSheet.Range(txt_CellAddress.Text).Column
            B = Globals.ThisAddIn.Application.ActiveSheet.Range(txt_CellAddress.Text).Row
            C = B
            d1 = Globals.ThisAddIn.Application.ActiveSheet.Range(txt_EndRow.Text).Column  '28 Sep 2017
            e = Globals.ThisAddIn.Application.ActiveSheet.Range(txt_EndRow.Text).Row  '28 Sep 2017

            Dim lst As New List(Of String)
            ' Starts below the header row. An end row at or above the header row therefore reads
            ' nothing and leaves datatab empty.
            B = B + 1
            ProgressBar1.Value = "0"

            ' The counter starts at 2 and keeps running through the fill loop further down, so
            ' both phases advance the same bar.
            Dim count_rws As Integer = 0
            count_rws = 2
            ''28 sep 2017
            Try
                ' An exception not caught inside this loop ends the read early. Rows already added
                ' stay in datatab.
                For ii = B To e

                    ' lst collects one value per headed column of the current sheet row, in sheet
                    ' order. Rows.Add places values by position, so this order must match
                    ' datatab's column order.
                    lst.Clear()
                    For jj = A To count
                        Dim Columnvaluehead As String = Nothing
                        Dim Columnvalue As String = ""
                        Try
                            ' Each column is read twice: the header from row C names it and the
                            ' cell in row ii gives the data. Assigning Value to a String turns
                            ' numbers and dates into text. If the header read throws, the column
                            ' is skipped below. If only the value read throws, an empty string is
                            ' kept for it.
                            Columnvaluehead = Globals.ThisAddIn.Application.ActiveSheet.Cells(C, jj).Value '21 Jan 2021
                            Columnvalue = Globals.ThisAddIn.Application.ActiveSheet.Cells(ii, jj).Value
                            If Columnvaluehead = cb_DrAmt.SelectedItem.ToString Then ''JAN 8 2017
                                If Columnvalue = Nothing Or Columnvalue = "" Then ''JAN 8 2017
                                    Columnvalue = "0" ''JAN 8 2017
                                End If
                            ElseIf Columnvaluehead = cb_CrAmt.SelectedItem.ToString Then
                                If Columnvalue = Nothing Or Columnvalue = "" Then ''JAN 8 2017
                                    Columnvalue = "0" ''JAN 8 2017
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            ' A value equal to a datatab column name marks a repeated header row
                            ' on the sheet. The list is emptied and the column loop ends, so
                            ' nothing is added for that row. Example: if datatab has a column
                            ' "Narration" and any cell of a sheet row holds exactly "Narration",
                            ' the whole row is skipped.
                            If datatab.Columns.Contains(Columnvalue) Then
                                lst.Clear()
                                Exit For
                            End If
                        Catch ex As Exception
                        End Try
                        ' Columns with an empty or missing header are left out, so a gap column on
                        ' the sheet does not shift the values after it.
                        If Not Columnvaluehead = Nothing Then
                            lst.Add(Columnvalue)
                        End If
                    Next
                    Try
                        ' An empty list adds nothing, and a list whose values are all blank or
                        ' whitespace is skipped by Exit Try. Because blank amount cells became "0"
                        ' above, a row that is blank except for headed amount columns is still
                        ' added. Rows.Add throws when lst has more values than datatab has
                        ' columns, and the Catch drops just that row.
                        If Not lst.Count = 0 Then
                            If lst.All(Function(x) String.IsNullOrWhiteSpace(x)) Then
                                Exit Try
                            End If
                            datatab.Rows.Add(lst.ToArray)
                        End If
                    Catch ex As Exception
                    End Try
                    ' The bar advances once per sheet row. Once the counter passes
                    ' ProgressBar1.Maximum, setting Value throws and the Catch pins the bar at its
                    ' maximum.
                    count_rws = count_rws + 1
                    Try
                        ProgressBar1.Value = count_rws
                    Catch ex As Exception
                        ProgressBar1.Value = ProgressBar1.Maximum
                    End Try
                    UpdatePBar()
                Next
            Catch ex As Exception
            End Try
            Dim i_dt As Integer = 0
            i_dt = 1
            Try
                ' A Double column holds each row's date as an OLE Automation number, so the view
                ' sorts by date value rather than by text. If datatab already has an OADate
                ' column, Add throws and the Catch skips both the conversion and the sort.
                datatab.Columns.Add("OADate", GetType(Double))
                For i = 0 To datatab.Rows.Count - 1
                    Try
                        ' Rows whose date text CDate cannot parse under the current culture keep a
                        ' null OADate. Each later day is one higher, and a time of day adds a
                        ' fraction; noon adds 0.5.
                        datatab.Rows(i)("OADate") = CDate(Trim(datatab.Rows(i).Item(cb_SelectDate.SelectedItem.ToString))).ToOADate
                    Catch ex As Exception
                    End Try
                Next
                Dim dv As New DataView
                dv = datatab.DefaultView
                dv.Sort = datatab.Columns("OADate").ColumnName + " " + "Asc"
                ' ToTable builds a new table in sorted order that replaces the shared datatab.
                ' Every later lookup here, and any reader of datatab after this method, sees the
                ' sorted rows including the OADate column.
                datatab = dv.ToTable()
            Catch ex As Exception
            End Try

            ''For Add the RowValues
            Try
                ' One blank grid row is pre-added per record. The fill loop uses each as that
                ' record's first row and inserts its split rows right after it, which pushes the
                ' remaining blank rows down for the following records.
                For iy = 0 To datatab.Rows.Count - 1
                    dgv_BankStatementTemplateStructure.Rows.Add()
                Next
            Catch ex As Exception
            End Try
            Dim j_dt As Integer = 0
            Dim k_dt As Integer = 0
            Dim l_dt As Integer = 0
            Dim m_dt As Integer = 0
            Try
                ' Column 1 is typed as DateTime and the grid's OADate column as Double. If the
                ' grid has no OADate column, the second line throws and only the first change
                ' takes effect.
                dgv_BankStatementTemplateStructure.Columns(1).ValueType = GetType(System.DateTime)
                dgv_BankStatementTemplateStructure.Columns("OADate").ValueType = GetType(System.Double)
            Catch ex As Exception
            End Try
            Dim rowscount As Integer = datatab.Rows.Count - 1
            Dim loopnumber As Integer = 0
            ' j_dt counts records from 1, and datatab.Rows(j_dt - 1) is the current record, so
            ' rows 0 to rowscount are visited. loopnumber is the grid row being written and moves
            ' ahead faster than j_dt because of the inserted rows.
            Dim actualcount_of_rows As Integer = rowscount
            Try
                While j_dt <= actualcount_of_rows
                    j_dt = j_dt + 1

                    Try
                        ' The record's first row gets the shared fields: serial and voucher
                        ' number, dates, voucher type and corresponding ledger. Each inserted row
                        ' starts as a copy of the row above, so every split row inherits them.
                        dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("SlNo").Value = datatab.Rows(j_dt - 1).Item(cb_VchNumber.SelectedItem.ToString)
                    Catch ex As Exception
                    End Try

                    Try
                        Dim hold_value As Double = CDate(Trim(datatab.Rows(j_dt - 1).Item(cb_SelectDate.SelectedItem.ToString))).ToOADate
                        Dim getvalue As Date = Date.FromOADate(hold_value)
                    Catch ex As Exception
                    End Try

                    Try
                        ' The transaction date passes through
                        ' GlobalFunctions.CurrentDate_For_Date_format and is rebuilt from year,
                        ' month and day to drop any time. It is then written as text in
                        ' GlobalVariable1.SystemDateFormat. If no date comes out, the cell stays
                        ' empty.
                        Dim dtval_TrDate As Date = GlobalFunctions.CurrentDate_For_Date_format(datatab.Rows(j_dt - 1).Item(cb_SelectDate.SelectedItem.ToString))
                        Dim d1_TrDate As Date = New Date(dtval_TrDate.Year, dtval_TrDate.Month, dtval_TrDate.Day).Date
                        dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("TrDate").Value = d1_TrDate.ToString(GlobalVariable1.SystemDateFormat)
                    Catch ex As Exception
                    End Try
                    ''Value Date
                    Try
                        ' The value date is built the same way from its own mapped column.
                        Dim dtval_ValueDate As Date = GlobalFunctions.CurrentDate_For_Date_format(datatab.Rows(j_dt - 1).Item(cb_ValueDate.SelectedItem.ToString))
                        Dim d1_ValueDate As Date = New Date(dtval_ValueDate.Year, dtval_ValueDate.Month, dtval_ValueDate.Day).Date
                        dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("ValueDate").Value = d1_ValueDate.ToString(GlobalVariable1.SystemDateFormat)
                    Catch ex As Exception
                    End Try
                    Try
                        ' The voucher type is either the fixed text typed by the user or the value
                        ' of the chosen sheet column for this record.
                        If RB_VoucherType.Checked = True Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("VchrType").Value = txt_VchType.Text
                        Else
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("VchrType").Value = datatab.Rows(j_dt - 1).Item(cb_vchType.SelectedItem.ToString)
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("VchrNo").Value = datatab.Rows(j_dt - 1).Item(cb_VchNumber.SelectedItem.ToString)
                    Catch ex As Exception
                    End Try
                    ''For the Corresponding_Column
                    If rb_CorrespondingColumn.Checked = True Then
                        Try
                            ' With the column option, the ledger comes from the sheet per record;
                            ' otherwise one typed name is used for every record.
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("CorrespondingLedgerName").Value = datatab.Rows(j_dt - 1).Item(cb_CorrLedgerColumn.SelectedItem.ToString)
                        Catch ex As Exception
                        End Try
                    Else
                        Try
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("CorrespondingLedgerName").Value = txt_CorrLedger.Text
                        Catch ex As Exception
                        End Try
                    End If

                    Dim singledebit_single_gs As String = Nothing ''18 mar 2017
                    Dim single_net_amt As String = Nothing ''18 mar 2017
                    ' Set when the single-debit branch has already written the credit row of a
                    ' record with a debit. The single-credit section below then adds no further
                    ' row.
                    Dim skip_single_credit As Boolean = False

                    ' Single-debit mode. A record whose debit is zero becomes one row for the
                    ' credit party carrying the credit amount as a debit. A record with a debit
                    ' becomes a debit row for the debit party followed by a credit row for the
                    ' credit party.
                    If rb_SingleDebit.Checked = True Then
                        loopnumber = loopnumber + 1
                        ' Insert with an empty array adds a blank row at loopnumber, and the loop
                        ' copies every cell from the row above into it. The new row therefore also
                        ' carries whatever amounts that row held.
                        dgv_BankStatementTemplateStructure.Rows.Insert(loopnumber, New Object(-1) {})
                        For cols As Integer = 0 To dgv_BankStatementTemplateStructure.ColumnCount - 1
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells(cols).Value = dgv_BankStatementTemplateStructure.Rows(loopnumber - 1).Cells(cols).Value
                        Next
                        ' Lookups here use the column name as headed on the sheet, as datatab
                        ' columns carry it. Blank amounts were set to "0"
                        ' when read, so this conversion succeeds for them. Any other non-numeric
                        ' amount throws to the outer Catch and ends the whole loop.
                        singledebit_single_gs = Convert.ToDouble(datatab.Rows(j_dt - 1).Item(cb_DrAmt.SelectedItem.ToString).ToString)
                        ' Or evaluates both sides. Example: a debit of "0" and a credit of "500"
                        ' take this branch and end as one row with the credit party and DebitAmt
                        ' "500".
                        If CDbl(singledebit_single_gs) = 0 Or singledebit_single_gs = "" Then
                            '' FOR THE Year 2020-2021
                            If datatab.Rows(j_dt - 1).Item(cb_DrAmt.SelectedItem.ToString).ToString <> "" Or datatab.Rows(j_dt - 1).Item(cb_DrAmt.SelectedItem.ToString).ToString <> Nothing Then
                                Try
                                    dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("PartyName").Value = datatab.Rows(j_dt - 1).Item(cb_CrPartyName.SelectedItem.ToString).ToString
                                Catch ex As Exception
                                End Try
                                Try
                                    ' CreditAmt is cleared because the copied row may carry an
                                    ' amount from the row above.
                                    dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("CreditAmt").Value = Nothing
                                    single_net_amt = Convert.ToDouble(datatab.Rows(j_dt - 1).Item(cb_CrAmt.SelectedItem.ToString).ToString)
                                Catch ex As Exception
                                End Try
                                Try
                                    singledebit_single_gs = Convert.ToDouble(datatab.Rows(j_dt - 1).Item(cb_DrAmt.SelectedItem.ToString).ToString)
                                    ' The debit text is "0" on this path, so DebitAmt takes the
                                    ' credit amount held in single_net_amt.
                                    If singledebit_single_gs = "" Or singledebit_single_gs = "0" Or singledebit_single_gs = Nothing Then
                                        dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("DebitAmt").Value = single_net_amt
                                    Else
                                        dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("DebitAmt").Value = Convert.ToDouble(datatab.Rows(j_dt - 1).Item(cb_DrAmt.SelectedItem.ToString).ToString)
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                        Else
                            ' Non-zero debit. Example: a debit of 1200 and a credit of 0 give a
                            ' row with the debit party and DebitAmt 1200. It is followed by a row
                            ' with the credit party and CreditAmt "1200".
                            singledebit_single_gs = Nothing
                            single_net_amt = Nothing
                            If datatab.Rows(j_dt - 1).Item(cb_CrAmt.SelectedItem.ToString).ToString <> "" Or datatab.Rows(j_dt - 1).Item(cb_CrAmt.SelectedItem.ToString).ToString <> Nothing Then
                                Try
                                    dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("PartyName").Value = datatab.Rows(j_dt - 1).Item(cb_DrPartyName.SelectedItem.ToString).ToString
                                Catch ex As Exception
                                End Try
                                Try
                                    dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("CreditAmt").Value = Nothing
                                    single_net_amt = Convert.ToDouble(datatab.Rows(j_dt - 1).Item(cb_CrAmt.SelectedItem.ToString).ToString)
                                Catch ex As Exception
                                End Try
                                Try
                                    singledebit_single_gs = Convert.ToDouble(datatab.Rows(j_dt - 1).Item(cb_DrAmt.SelectedItem.ToString).ToString)
                                    If singledebit_single_gs = "" Or singledebit_single_gs = "0" Or singledebit_single_gs = Nothing Then
                                        dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("DebitAmt").Value = single_net_amt
                                    Else
                                        dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("DebitAmt").Value = Convert.ToDouble(datatab.Rows(j_dt - 1).Item(cb_DrAmt.SelectedItem.ToString).ToString)
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                            singledebit_single_gs = Nothing
                            single_net_amt = Nothing
                            ' The second row of the pair copies the debit row just written, so
                            ' DebitAmt is cleared before the credit is set.
                            loopnumber = loopnumber + 1
                            dgv_BankStatementTemplateStructure.Rows.Insert(loopnumber, New Object(-1) {})
                            For cols As Integer = 0 To dgv_BankStatementTemplateStructure.ColumnCount - 1
                                dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells(cols).Value = dgv_BankStatementTemplateStructure.Rows(loopnumber - 1).Cells(cols).Value
                            Next
                            ' This test mixes the debit and credit columns; with amounts never
                            ' blank after reading, it passes.
                            If datatab.Rows(j_dt - 1).Item(cb_DrAmt.SelectedItem.ToString).ToString <> "" Or datatab.Rows(j_dt - 1).Item(cb_CrAmt.SelectedItem.ToString).ToString <> Nothing Then
                                Try
                                    dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("PartyName").Value = datatab.Rows(j_dt - 1).Item(cb_CrPartyName.SelectedItem.ToString).ToString
                                Catch ex As Exception
                                End Try
                                Try
                                    dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("DebitAmt").Value = Nothing
                                    singledebit_single_gs = Convert.ToDouble(datatab.Rows(j_dt - 1).Item(cb_DrAmt.SelectedItem.ToString).ToString)
                                Catch ex As Exception
                                End Try
                                Try
                                    single_net_amt = Convert.ToDouble(datatab.Rows(j_dt - 1).Item(cb_CrAmt.SelectedItem.ToString).ToString)
                                    ' When the credit is "0", the credit row repeats the debit
                                    ' amount; otherwise the record's own credit amount is written.
                                    If single_net_amt = "" Or single_net_amt = Nothing Or single_net_amt = "0" Then
                                        dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("CreditAmt").Value = singledebit_single_gs
                                    Else
                                        dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("CreditAmt").Value = Convert.ToDouble(datatab.Rows(j_dt - 1).Item(cb_CrAmt.SelectedItem.ToString).ToString)
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                            skip_single_credit = True
                        End If
                        ''30 DEC 2016 
                    ElseIf cb_DrPartyName.SelectedItem <> Nothing Then
                        ' Outside single-debit mode, a debit row is added only when a debit party
                        ' column is chosen. It carries the debit party and the record's debit
                        ' amount, which may be 0. An empty-string selection counts as no selection
                        ' in this comparison.
                        loopnumber = loopnumber + 1
                        dgv_BankStatementTemplateStructure.Rows.Insert(loopnumber, New Object(-1) {})
                        For cols As Integer = 0 To dgv_BankStatementTemplateStructure.ColumnCount - 1
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells(cols).Value = dgv_BankStatementTemplateStructure.Rows(loopnumber - 1).Cells(cols).Value
                        Next
                        If datatab.Rows(j_dt - 1).Item(cb_DrAmt.SelectedItem.ToString).ToString <> "" Or datatab.Rows(j_dt - 1).Item(cb_DrAmt.SelectedItem.ToString).ToString <> Nothing Then
                            Try
                                dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("PartyName").Value = datatab.Rows(j_dt - 1).Item(cb_DrPartyName.SelectedItem.ToString).ToString ''nov 14 2016
                            Catch ex As Exception
                            End Try
                            Try
                                dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("CreditAmt").Value = Nothing
                                single_net_amt = Convert.ToDouble(datatab.Rows(j_dt - 1).Item(cb_CrAmt.SelectedItem.ToString).ToString)
                            Catch ex As Exception
                            End Try
                            Try
                                dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("DebitAmt").Value = Convert.ToDouble(datatab.Rows(j_dt - 1).Item(cb_DrAmt.SelectedItem.ToString).ToString)
                            Catch ex As Exception
                            End Try

                            If GlobalVariable1.btnAddDr = True Then  ''MAY 20 2017
                            End If  ''MAY 20 2017
                        End If
                    End If
                    ''FOR SINGLE CREDIT
                    If Not skip_single_credit Then
                        ' Single-credit mode mirrors single-debit: one row for the debit party
                        ' carrying the credit amount, or the debit amount when the credit is "0".
                        ' Example: a debit of 750 and a credit of 0 give one row with CreditAmt
                        ' "750".
                        If rb_SingleCredit.Checked = True Then
                            loopnumber = loopnumber + 1
                            dgv_BankStatementTemplateStructure.Rows.Insert(loopnumber, New Object(-1) {})
                            For cols As Integer = 0 To dgv_BankStatementTemplateStructure.ColumnCount - 1
                                dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells(cols).Value = dgv_BankStatementTemplateStructure.Rows(loopnumber - 1).Cells(cols).Value
                            Next
                            singledebit_single_gs = Nothing
                            single_net_amt = Nothing
                            If datatab.Rows(j_dt - 1).Item(cb_CrAmt.SelectedItem.ToString).ToString <> "" Or datatab.Rows(j_dt - 1).Item(cb_CrAmt.SelectedItem.ToString).ToString <> Nothing Then
                                Try
                                    dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("PartyName").Value = datatab.Rows(j_dt - 1).Item(cb_DrPartyName.SelectedItem.ToString).ToString
                                Catch ex As Exception
                                End Try
                                Try
                                    ' DebitAmt is cleared because the inserted row copies the row
                                    ' above, which may be the debit row just written.
                                    dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("DebitAmt").Value = Nothing
                                    singledebit_single_gs = Convert.ToDouble(datatab.Rows(j_dt - 1).Item(cb_DrAmt.SelectedItem.ToString).ToString)
                                Catch ex As Exception
                                End Try
                                Try
                                    single_net_amt = Convert.ToDouble(datatab.Rows(j_dt - 1).Item(cb_CrAmt.SelectedItem.ToString).ToString)
                                    If single_net_amt = "" Or single_net_amt = Nothing Or single_net_amt = "0" Then
                                        dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("CreditAmt").Value = singledebit_single_gs
                                    Else
                                        dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("CreditAmt").Value = Convert.ToDouble(datatab.Rows(j_dt - 1).Item(cb_CrAmt.SelectedItem.ToString).ToString)
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                        Else
                            ''30 DEC 2016
                            If cb_CrPartyName.SelectedItem <> Nothing Then
                                ' Otherwise a credit row is added only when a credit party column
                                ' is chosen, with the credit party and credit amount. With both
                                ' party columns chosen and neither single mode, each record yields
                                ' a debit row and a credit row. Example: a debit of 0 and a credit
                                ' of 300 give DebitAmt 0 on one row and CreditAmt 300 on the next.
                                loopnumber = loopnumber + 1
                                dgv_BankStatementTemplateStructure.Rows.Insert(loopnumber, New Object(-1) {})
                                For cols As Integer = 0 To dgv_BankStatementTemplateStructure.ColumnCount - 1
                                    dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells(cols).Value = dgv_BankStatementTemplateStructure.Rows(loopnumber - 1).Cells(cols).Value
                                Next
                                If datatab.Rows(j_dt - 1).Item(cb_CrAmt.SelectedItem.ToString).ToString <> "" Or datatab.Rows(j_dt - 1).Item(cb_CrAmt.SelectedItem.ToString).ToString <> Nothing Then
                                    Try
                                        dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("PartyName").Value = datatab.Rows(j_dt - 1).Item(cb_CrPartyName.SelectedItem.ToString).ToString ''nov 14 2016
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("DebitAmt").Value = Nothing
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("CreditAmt").Value = Convert.ToDouble(datatab.Rows(j_dt - 1).Item(cb_CrAmt.SelectedItem.ToString).ToString)
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If
                        End If
                    End If
                    Try
                    Catch ex As Exception
                    End Try
                    Try
                    Catch ex As Exception
                    End Try
                    ''For Other Details
                    Try
                        ' The detail fields are written only to Rows(loopnumber), the last row
                        ' inserted for the record, so in a debit-and-credit pair only the credit
                        ' row carries them. When the selection names no datatab column, as with
                        ' the placeholder text or no selection, the lookup throws and the Catch
                        ' leaves the cell empty.
                        If cb_PartyName.SelectedItem <> "" Or cb_PartyName.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("PartyLedgerName").Value = datatab.Rows(j_dt - 1).Item(cb_PartyName.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        If cb_BuyerName.SelectedItem <> "" Or cb_BuyerName.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("BuyerName").Value = datatab.Rows(j_dt - 1).Item(cb_BuyerName.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        If cb_SalesRefNo.SelectedItem <> "" Or cb_SalesRefNo.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("InvoiceNo").Value = datatab.Rows(j_dt - 1).Item(cb_SalesRefNo.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If cb_EnteredBy.SelectedItem <> "" Or cb_EnteredBy.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("EnteredBy").Value = datatab.Rows(j_dt - 1).Item(cb_EnteredBy.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If cb_BillDueDate.SelectedItem <> "" Or cb_BillDueDate.SelectedItem <> "----Select the column----" Then
                            ' The due date is copied as the cell's text and is not converted to a
                            ' date.
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("BillDueDate").Value = datatab.Rows(j_dt - 1).Item(cb_BillDueDate.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If cb_GSTIN.SelectedItem <> "" Or cb_GSTIN.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("GSTIN").Value = datatab.Rows(j_dt - 1).Item(cb_GSTIN.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If cb_GSTRegType.SelectedItem <> "" Or cb_GSTRegType.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("GSTRegType").Value = datatab.Rows(j_dt - 1).Item(cb_GSTRegType.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If cb_Pan.SelectedItem <> "" Or cb_Pan.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("PAN").Value = datatab.Rows(j_dt - 1).Item(cb_Pan.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If cb_VatTinNo.SelectedItem <> "" Or cb_VatTinNo.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("VATTinNo").Value = datatab.Rows(j_dt - 1).Item(cb_VatTinNo.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        If cb_CSTNo.SelectedItem <> "" Or cb_CSTNo.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("CSTNo").Value = datatab.Rows(j_dt - 1).Item(cb_CSTNo.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        If cb_Address1.SelectedItem <> "" Or cb_Address1.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("Address1").Value = datatab.Rows(j_dt - 1).Item(cb_Address1.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        If cb_Country.SelectedItem <> "" Or cb_Country.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("Country").Value = datatab.Rows(j_dt - 1).Item(cb_Country.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        If cb_StateName.SelectedItem <> "" Or cb_StateName.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("StateName").Value = datatab.Rows(j_dt - 1).Item(cb_StateName.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        If cb_PlaceOfSupply.SelectedItem <> "" Or cb_PlaceOfSupply.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("PlaceofSupply").Value = datatab.Rows(j_dt - 1).Item(cb_PlaceOfSupply.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If cb_Category.SelectedItem <> "" Or cb_Category.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("CostCategory").Value = datatab.Rows(j_dt - 1).Item(cb_Category.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If cb_CostCentre.SelectedItem <> "" Or cb_CostCentre.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("CostCentre").Value = datatab.Rows(j_dt - 1).Item(cb_CostCentre.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If cb_CCDebit.SelectedItem <> "" Or cb_CCDebit.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("CCDebit").Value = datatab.Rows(j_dt - 1).Item(cb_CCDebit.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If cb_CCCredit.SelectedItem <> "" Or cb_CCCredit.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("CCCredit").Value = datatab.Rows(j_dt - 1).Item(cb_CCCredit.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        If cb_BillType.SelectedItem <> "" Or cb_BillType.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("BillType").Value = datatab.Rows(j_dt - 1).Item(cb_BillType.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If cb_RefName.SelectedItem <> "" Or cb_RefName.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("BillRefName").Value = datatab.Rows(j_dt - 1).Item(cb_RefName.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If cb_CreditPeriod.SelectedItem <> "" Or cb_CreditPeriod.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("BillCreditPeriod").Value = datatab.Rows(j_dt - 1).Item(cb_CreditPeriod.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If cb_BWDebit.SelectedItem <> "" Or cb_BWDebit.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("BWDebit").Value = datatab.Rows(j_dt - 1).Item(cb_BWDebit.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If cb_BWCredit.SelectedItem <> "" Or cb_BWCredit.SelectedItem <> "----Select the column----" Then
                            dgv_BankStatementTemplateStructure.Rows(loopnumber).Cells("BWCredit").Value = datatab.Rows(j_dt - 1).Item(cb_BWCredit.SelectedItem.ToString).ToString
                        End If
                    Catch ex As Exception
                    End Try
                    ' Moves past the last row written for this record onto the next pre-added
                    ' blank row, which the next record uses as its first row.
                    loopnumber = loopnumber + 1
                    Try
                        count_rws = count_rws + 1
                        ' The bar is advanced only while the counter is below the maximum, so this
                        ' phase never sets an out-of-range value.
                        If count_rws < ProgressBar1.Maximum Then
                            ProgressBar1.Value = count_rws  ''JAN 8 2017
                            UpdatePBar()
                        End If

                    Catch ex As Exception
                    End Try
                    ''28 sep 2017
                End While
            Catch ex As Exception
            End Try
            'For Remove the Empty Rows(According to Party Name)
            Try
                ' Walks from the bottom so that RemoveAt does not shift rows still to be checked.
                ' Each record's first row never gets a PartyName, so it is removed here, leaving
                ' the inserted rows. Unused pre-added rows and rows whose party value came out
                ' empty are removed as well, and a Nothing value compares equal to "".
                For iz As Integer = dgv_BankStatementTemplateStructure.Rows.Count - 1 To 0 Step -1
                    If dgv_BankStatementTemplateStructure.Rows(iz).Cells("PartyName").Value = "" Then
                        dgv_BankStatementTemplateStructure.Rows.RemoveAt(iz)
                    End If
                Next
            Catch ex As Exception
            End Try
            ' Runs after the removal, so it works only on the rows that are kept.
            Call MakeColumnsVisibleBasedOnCountOfValues()
            ' Sizing to all cells measures every row, so it is set once the grid is complete.
            dgv_BankStatementTemplateStructure.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        Catch ex As Exception
        End Try
    End Sub

End Class
