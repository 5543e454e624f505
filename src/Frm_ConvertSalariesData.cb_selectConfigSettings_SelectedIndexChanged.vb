' Loads a saved salary conversion setup, chosen by name in a combo box, and applies it to the
' form's controls. The handler shows a progress window and reads the matching
' SalariesConfiguration row from an Access database under pfFolderPath through OLE DB. It copies
' the row's 32 columns into local strings, then sets combo boxes, radio buttons, checked lists and
' the cost category grid from them. List fields are stored as names joined by "*". Most
' assignments have their own Try, so a value that cannot be applied is skipped and the rest still
' load, and EndPrb closes the progress window on both the normal and the error path.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports WINCER_PF

Partial Public Class Frm_ConvertSalariesData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the progress window before any database work, so every exit from the handler must
    ''' reach one of the EndPrb calls at the end.
    ''' </summary>
    Private Sub cb_selectConfigSettings_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cb_selectConfigSettings.SelectedIndexChanged
        processThread.Show("Loading settings...Please wait")

        ' Every setting starts as Nothing and keeps that value if no row matches the selected
        ' name, so the steps below must cope with Nothing: the company text box becomes blank, and
        ' the radio choices fall to their Else branches.
        Dim CompanyName As String = Nothing
        Dim VchDate As String = Nothing
        Dim Narration As String = Nothing
        Dim EarningOption As String = Nothing
        Dim ListOfEarnings As String = Nothing
        Dim ListOfDeductions As String = Nothing
        Dim SalaryPayable As String = Nothing
        Dim CreateVoucherAsPer As String = Nothing
        Dim CostCentreOption As String = Nothing
        Dim ListOfCostCentres As String = Nothing
        Dim ListOfCostCategoriesCol As String = Nothing
        Dim ListOfCostCentresCol As String = Nothing
        Dim TransType As String = Nothing
        Dim PartyName As String = Nothing
        Dim BuyerName As String = Nothing
        Dim BillDueDate As String = Nothing
        Dim InvoiceNo As String = Nothing
        Dim EnteredBy As String = Nothing
        Dim GSTIN As String = Nothing
        Dim GSTRegType As String = Nothing
        Dim Pan As String = Nothing
        Dim VatTinNo As String = Nothing
        Dim CSTNo As String = Nothing
        Dim Address1 As String = Nothing
        Dim Country As String = Nothing
        Dim StateName As String = Nothing
        Dim PlaceOfSupply As String = Nothing
        Dim BillType As String = Nothing
        Dim BillRefName As String = Nothing
        Dim CreditPeriod As String = Nothing
        Dim BWDebit As String = Nothing
        Dim BWCredit As String = Nothing

        ' Conn is created before the Try so the Catch blocks always have an object to call Close
        ' on, even if building the real connection fails; it is replaced on the next lines.
        Dim Conn As New OleDbConnection
        Try

            ' Requires the ACE 12.0 OLE DB provider and the database file at this path; if either
            ' is missing, Open throws and the outer Catch reports the message.
            Dim StrCon As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & pfFolderPath & "\WINCER\T_CAAT\E2TDB.mdb;Jet OLEDB:Database Password=;"
            Conn = New OleDbConnection(StrCon)
            Conn.Open()
            Dim qrystr As String = ""

            Try

                ' The reader below reads columns by position, so the order of names in this SELECT
                ' fixes which local each value lands in; adding or moving a column here shifts
                ' every dtr(n) index.
                qrystr = "Select CompanyName,VchDate,Narration,EarningOption,ListOfEarnings,ListOfDeductions,SalaryPayable,CreateVoucherAsPer,CostCentreOption,ListOfCostCentres,ListOfCostCategoriesCol,ListOfCostCentresCol,TransType,PartyName,BuyerName,BillDueDate,InvoiceNo,EnteredBy,GSTIN,GSTRegType,Pan,VatTinNo,CSTNo,Address1,Country,StateName,PlaceOfSupply,BillType,BillRefName,CreditPeriod,BWDebit,BWCredit from SalariesConfiguration where CompanyName = ?"
                Dim cmd11 As New OleDbCommand(qrystr)
                cmd11.Connection = Conn
                ' OLE DB binds ? placeholders by position, so the parameter name has no effect and
                ' only its order matters. If nothing is selected, ToString on Nothing throws, and the
                ' inner Catch closes the connection and passes the error on.
                cmd11.Parameters.AddWithValue("@CompanyName", cb_selectConfigSettings.SelectedItem.ToString)
                Dim dtr As OleDbDataReader = cmd11.ExecuteReader()

                ' Each Read overwrites all the locals, so if several rows share the company name,
                ' the last row returned wins. A NULL column becomes an empty string because
                ' DBNull.ToString returns String.Empty.
                While dtr.Read()
                    CompanyName = dtr(0).ToString
                    VchDate = dtr(1).ToString
                    Narration = dtr(2).ToString
                    EarningOption = dtr(3).ToString
                    ListOfEarnings = dtr(4).ToString
                    ListOfDeductions = dtr(5).ToString
                    SalaryPayable = dtr(6).ToString
                    CreateVoucherAsPer = dtr(7).ToString
                    CostCentreOption = dtr(8).ToString
                    ListOfCostCentres = dtr(9).ToString
                    ListOfCostCategoriesCol = dtr(10).ToString
                    ListOfCostCentresCol = dtr(11).ToString
                    TransType = dtr(12).ToString
                    PartyName = dtr(13).ToString
                    BuyerName = dtr(14).ToString
                    BillDueDate = dtr(15).ToString
                    InvoiceNo = dtr(16).ToString
                    EnteredBy = dtr(17).ToString
                    GSTIN = dtr(18).ToString
                    GSTRegType = dtr(19).ToString
                    Pan = dtr(20).ToString
                    VatTinNo = dtr(21).ToString
                    CSTNo = dtr(22).ToString
                    Address1 = dtr(23).ToString
                    Country = dtr(24).ToString
                    StateName = dtr(25).ToString
                    PlaceOfSupply = dtr(26).ToString
                    BillType = dtr(27).ToString
                    BillRefName = dtr(28).ToString
                    CreditPeriod = dtr(29).ToString
                    BWDebit = dtr(30).ToString
                    BWCredit = dtr(31).ToString
                End While
                ' The connection is closed once reading is done, before any controls are updated,
                ' so the database is not held open during the UI work.
                Conn.Close()
            Catch ex As Exception
                Conn.Close()
                ' The bare Throw rethrows the original exception with its stack trace, so control
                ' moves to the outer Catch, which closes the progress window and shows the
                ' message.
                Throw
            End Try

            ' From here on the stored values only drive controls. A combo box is changed only if
            ' the stored text matches one of its items.
            txt_CompanyName.Text = CompanyName
            Try
                cb_SelectDate.SelectedItem = VchDate
            Catch ex As Exception
            End Try
            Try
                cb_employeeName.SelectedItem = Narration
            Catch ex As Exception
            End Try
            Try
                ' The comparison is exact and case-sensitive: any other value, including Nothing
                ' or an empty string, selects multiple earnings and applies the stored list.
                If EarningOption = "Single" Then
                    rb_SingleEarning.Checked = True
                Else
                    rb_MultipleEarning.Checked = True
                    Dim lstEarnings As New List(Of String)
                    Dim eachEarnings As String()
                    ' The stored list uses "*" as separator: "Basic*HRA" gives Basic and HRA, and
                    ' only list items whose text equals one of those parts end up checked.
                    eachEarnings = Split(ListOfEarnings, "*")
                    For Each eachEarning As String In eachEarnings
                        lstEarnings.Add(eachEarning)
                    Next
                    For lp As Integer = 0 To chkl_SelectEarnings.Items.Count - 1
                        If lstEarnings.Contains(chkl_SelectEarnings.Items.Item(lp).ToString) Then
                            ' Items not in the stored list are unchecked, so checks left from an
                            ' earlier selection are cleared.
                            chkl_SelectEarnings.SetItemChecked(lp, True)
                        Else
                            chkl_SelectEarnings.SetItemChecked(lp, False)
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try
            Try

                ' Deductions are applied whatever the earning option is, with the same rule: each
                ' item in the list is either checked or unchecked.
                Dim lstDeduction As New List(Of String)
                Dim eachDeduction As String()
                eachDeduction = Split(ListOfDeductions, "*")
                For Each eachDeducts As String In eachDeduction
                    lstDeduction.Add(eachDeducts)
                Next
                For lp As Integer = 0 To chkl_SelectDeductions.Items.Count - 1
                    If lstDeduction.Contains(chkl_SelectDeductions.Items.Item(lp).ToString) Then
                        chkl_SelectDeductions.SetItemChecked(lp, True)
                    Else
                        chkl_SelectDeductions.SetItemChecked(lp, False)
                    End If
                Next
            Catch ex As Exception
            End Try
            Try

                cb_SalaryPayable.SelectedItem = SalaryPayable
            Catch ex As Exception
            End Try
            Try
                ' Only the exact text "Ledger" selects ledger names, and every other value selects
                ' the total option.
                If CreateVoucherAsPer = "Ledger" Then
                    rb_LedgerNames.Checked = True
                Else
                    rb_Total.Checked = True
                End If
            Catch ex As Exception
            End Try
            Try
                ' This Try also holds the party and tax assignments further down, so an exception
                ' in the cost centre steps skips them. A CostCentreOption other than "Header" or
                ' "Column" changes neither radio button nor any list.
                If CostCentreOption = "Header" Then
                    rb_HeaderAsCC.Checked = True
                    Dim lstCostCenterHeaders As New List(Of String)
                    Dim costCenterHeader As String()
                    ' Header mode reads only ListOfCostCentres. Unlike the earnings loop, this
                    ' loop only checks matches and never unchecks, so checks set earlier on this
                    ' list stay.
                    costCenterHeader = Split(ListOfCostCentres, "*")
                    For Each eachHeader As String In costCenterHeader
                        lstCostCenterHeaders.Add(eachHeader)
                    Next
                    For lp As Integer = 0 To chkl_CostCentresHeaders.Items.Count - 1
                        If lstCostCenterHeaders.Contains(chkl_CostCentresHeaders.Items.Item(lp).ToString) Then
                            chkl_CostCentresHeaders.SetItemChecked(lp, True)
                        End If
                    Next
                ElseIf CostCentreOption = "Column" Then
                    rb_ColumnAsCC.Checked = True
                    Dim lstCostCenterCol As New List(Of String)
                    Dim getCostCenterCol As String()
                    ' Column mode uses two separate stored lists: ListOfCostCategoriesCol for the
                    ' category list and ListOfCostCentresCol for the centre list. Like the header
                    ' loop, both loops only add checks.
                    getCostCenterCol = Split(ListOfCostCategoriesCol, "*")
                    For Each eachCol As String In getCostCenterCol
                        lstCostCenterCol.Add(eachCol)
                    Next
                    For lp As Integer = 0 To chkl_CostCategory.Items.Count - 1
                        If lstCostCenterCol.Contains(chkl_CostCategory.Items.Item(lp).ToString) Then
                            chkl_CostCategory.SetItemChecked(lp, True)
                        End If
                    Next
                    Dim lstCostCenter As New List(Of String)
                    Dim getCostCenter As String()
                    getCostCenter = Split(ListOfCostCentresCol, "*")
                    For Each eachCol As String In getCostCenter
                        lstCostCenter.Add(eachCol)
                    Next
                    For lp As Integer = 0 To chkl_CostCentre.Items.Count - 1
                        If lstCostCenter.Contains(chkl_CostCentre.Items.Item(lp).ToString) Then
                            chkl_CostCentre.SetItemChecked(lp, True)
                        End If
                    Next
                    Dim CostCategory As String = Nothing
                    Dim CostCentre As String = Nothing
                    ' Only the first checked category is used, and it is paired with every checked
                    ' centre. Category "Dept" with centres "A" and "B" gives grid rows (Dept, A)
                    ' and (Dept, B). With no category checked, no rows are added and the party
                    ' and tax selections below are still applied.
                    dgv_CostCategoryCentres.Rows.Clear()
                    If chkl_CostCategory.CheckedItems.Count > 0 Then
                        CostCategory = chkl_CostCategory.CheckedItems(0).ToString
                        For lp As Integer = 0 To chkl_CostCentre.CheckedItems.Count - 1
                            CostCentre = chkl_CostCentre.CheckedItems(lp).ToString
                            ' Rows are added to the grid emptied just above.
                            dgv_CostCategoryCentres.Rows.Add(CostCategory, CostCentre)
                        Next
                    End If
                    Try


                        ' After the grid is built, both lists are emptied and refilled from
                        ' lstNumChars, leaving out any name already in a grid row as a category or
                        ' a centre. With lstNumChars Dept, A, B, C and rows (Dept, A) and (Dept,
                        ' B), both lists end up holding only C.
                        UnSelectAll(chkl_CostCategory)
                        chkl_CostCategory.Items.Clear()
                        Dim lstCheckedCostCategoryNames As New List(Of Object)
                        ' Cells are looked up by grid column name, so renaming Col_CostCategory or
                        ' ColCostCentre makes this lookup throw after the list above was cleared,
                        ' and the Catch leaves that list empty.
                        lstCheckedCostCategoryNames = (From row As DataGridViewRow In dgv_CostCategoryCentres.Rows
                            Select row.Cells("Col_CostCategory").Value).ToList()

                        UnSelectAll(chkl_CostCentre)
                        chkl_CostCentre.Items.Clear()
                        Dim lstCheckedCostCenterNames As New List(Of Object)
                        lstCheckedCostCenterNames = (From row As DataGridViewRow In dgv_CostCategoryCentres.Rows
                            Select row.Cells("ColCostCentre").Value).ToList()
                        For lpc As Integer = 0 To lstNumChars.Count - 1
                            ' Both conditions are evaluated because And does not short-circuit.
                            ' The grid values were added as strings, so Contains compares them to
                            ' these names by string equality.
                            If Not lstCheckedCostCategoryNames.Contains(lstNumChars(lpc).ToString) And Not lstCheckedCostCenterNames.Contains(lstNumChars(lpc).ToString) Then
                                chkl_CostCategory.Items.Add(lstNumChars(lpc))
                            End If
                        Next
                        ' The centre list is refilled in the same order from the same source, so
                        ' the two lists hold the same names once refilling is done.
                        For lpc As Integer = 0 To lstNumChars.Count - 1
                            If Not lstCheckedCostCenterNames.Contains(lstNumChars(lpc).ToString) And Not lstCheckedCostCategoryNames.Contains(lstNumChars(lpc).ToString) Then
                                chkl_CostCentre.Items.Add(lstNumChars(lpc))
                            End If
                        Next
                    Catch ex As Exception
                    End Try

                End If
                Try
                    ' Each of the following combo boxes is set on its own. A value that matches no
                    ' item, or an assignment that throws, leaves that box as it was and the next
                    ' one is still tried.
                    cb_TransType.SelectedItem = TransType
                Catch ex As Exception
                End Try
                Try
                    cb_PartyName.SelectedItem = PartyName
                Catch ex As Exception
                End Try
                Try
                    cb_BuyerName.SelectedItem = BuyerName
                Catch ex As Exception
                End Try
                Try
                    cb_BillDueDate.SelectedItem = BillDueDate
                Catch ex As Exception
                End Try
                Try
                    cb_SalesRefNo.SelectedItem = InvoiceNo
                Catch ex As Exception
                End Try
                Try
                    cb_EnteredBy.SelectedItem = EnteredBy
                Catch ex As Exception
                End Try
                Try
                    cb_GSTIN.SelectedItem = GSTIN
                Catch ex As Exception
                End Try
                Try
                    cb_GSTRegType.SelectedItem = GSTRegType
                Catch ex As Exception
                End Try
                Try
                    cb_Pan.SelectedItem = Pan
                Catch ex As Exception
                End Try
                Try
                    cb_VatTinNo.SelectedItem = VatTinNo
                Catch ex As Exception
                End Try
                Try
                    cb_CSTNo.SelectedItem = CSTNo
                Catch ex As Exception
                End Try
                Try
                    cb_Address1.SelectedItem = Address1
                Catch ex As Exception
                End Try
                Try
                    cb_Country.SelectedItem = Country
                Catch ex As Exception
                End Try
                Try
                    cb_StateName.SelectedItem = StateName
                Catch ex As Exception
                End Try
                Try
                    cb_PlaceOfSupply.SelectedItem = PlaceOfSupply
                Catch ex As Exception
                End Try
                Try
                    cb_BillType.SelectedItem = BillType
                Catch ex As Exception
                End Try
                Try
                    cb_RefName.SelectedItem = BillRefName
                Catch ex As Exception
                End Try
                Try
                    cb_CreditPeriod.SelectedItem = CreditPeriod
                Catch ex As Exception
                End Try
                Try
                    cb_BWDebit.SelectedItem = BWDebit
                Catch ex As Exception
                End Try
                Try
                    cb_BWCredit.SelectedItem = BWCredit
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try

            ' If opening the database throws, control jumps to the outer Catch, which closes
            ' the progress window there.
            EndPrb()

        Catch ex As Exception
            EndPrb()
            ' Only the exception text is shown. No settings are applied when the database open or
            ' the query fails, because the error is thrown before any control is touched.
            MessageBox.Show(ex.Message)
        End Try

    End Sub
End Class
