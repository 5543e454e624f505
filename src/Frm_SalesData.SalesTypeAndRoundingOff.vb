' Sets up a sales-data form for the chosen transaction type and rounds amount columns on an Excel
' worksheet. The transaction-type radio handlers show or hide groups of labels. When sales &
' purchases is chosen with the load option checked, the form hides the manual option checkboxes
' and checks whether the external ledger source is open. If it is, it fills the company and ledger
' combos and loads voucher types over ODBC through Load_VoucherTypes. RoundingOff first copies the
' active sheet and saves the workbook, then rounds each column listed in GlobalVariable1.gCFNum to
' the decimal count in Txt_RoundOff. Most handlers swallow exceptions silently.
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Math
Imports System.Net.Http
Imports Newtonsoft.Json
Imports WINCER_Tab.CustomTabControl
Imports System.Data.Odbc

Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form

#Region "Form Events"
    ''' <summary>
    ''' Applies the sales &amp; purchases layout: labels 76–78 are shown and 5, 71, 7 and 79 are
    ''' hidden. Unchecking restores 5, 71 and 7 and hides 76–78 but leaves 79 as it was.
    ''' </summary>
    Private Sub RB_Sales_Purchase_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Sales_Purchase.CheckedChanged
        Try
            If RB_Sales_Purchase.Checked = True Then
                Me.Text = "Sales & Purchases"
                Label76.Enabled = True
                Label77.Enabled = True
                Label78.Enabled = True
                Label79.Enabled = False

                Label76.Visible = True
                Label77.Visible = True
                Label78.Visible = True
                Label5.Enabled = False
                Label71.Enabled = False
                Label7.Enabled = False

                Label5.Visible = False
                Label71.Visible = False
                Label7.Visible = False
                Label79.Enabled = False
                Label79.Visible = False

                ' Ledger data is fetched only when the load checkbox is ticked. The manual option
                ' checkboxes are then hidden because ledgers come from the combos filled below.
                If Me.chk_LoadTallyData.Checked = True Then
                    'Get list of tally's ledger if tally is connected
                    GlobalVariable1.ConnectTally_Status = "Yes"
                    Me.chk_GSTSalesOPtion.Visible = False
                    Me.chk_IGSTOPtion.Visible = False
                    Me.chk_SGSTOption.Visible = False
                    Me.chk_CGSTOption.Visible = False
                    Me.chk_OthersOption.Visible = False
                    Me.chk_discountOption.Visible = False
                    Me.chk_roundoffOption.Visible = False

                    Me.chk_GSTSalesasHeader.Visible = False
                    Me.chk_IGSTAsLedger.Visible = False
                    Me.chk_SGSTAsLedger.Visible = False
                    Me.chk_CGSTasHeader.Visible = False
                    Me.chk_CessAsHeader.Visible = False
                    Me.chk_discountAsHeader.Visible = False
                    Me.chk_roundoffAsHeader.Visible = False
                    Try
                        GlobalVariable1.CheckIfTallyOpen()
                        ' CheckIfTallyOpen sets TallyNtOpen; "Yes" means the source could not be
                        ' reached, so the load checkbox is cleared and the text boxes stay in
                        ' place of the combos.
                        If GlobalVariable1.TallyNtOpen = "Yes" Then
                            Me.chk_LoadTallyData.Checked = False
                        Else
                            ' Fills the company and ledger lists, then swaps each ledger text box
                            ' for its combo so the user picks from loaded names.
                            GetCompanyNames()
                            Me.cb_CompanyName.Visible = True
                            Me.txt_CompanyName.Visible = False
                            GetSalesLedgers()
                            Me.cb_CessLedger.Visible = True
                            Me.txt_CessLedger.Visible = False
                            Me.cb_CGSTLedger.Visible = True
                            Me.txt_CGSTLedger.Visible = False
                            Me.cb_IGSTLedger.Visible = True
                            Me.txt_IGSTLedger.Visible = False
                            Me.cb_SGSTLedger.Visible = True
                            Me.txt_SGSTLedger.Visible = False
                            Me.cb_discountLedger.Visible = True
                            Me.txt_DiscountLedger.Visible = False
                            Me.cb_roundoffLedger.Visible = True
                            Me.txt_RoundOffLedger.Visible = False
                            Me.cb_GSTSales.Visible = True
                            Me.txt_GSTSales.Visible = False
                            Me.rb_ParentIGST.Visible = True
                            Me.rb_ParentSGSTCGST.Visible = True
                            Try
                                ' Setting the selection to the placeholder and back makes the
                                ' combo raise its selection-change events again for the same
                                ' column. If nothing is selected, SelectedItem is Nothing,
                                ' ToString throws, and the reselect is skipped.
                                Dim IGSTCol As String = cb_ColumnToSegragateCGSTSGST.SelectedItem.ToString
                                Me.cb_ColumnToSegragateCGSTSGST.SelectedItem = "---------------Select Column---------------"
                                Me.cb_ColumnToSegragateCGSTSGST.SelectedItem = IGSTCol
                            Catch ex As Exception

                            End Try
                            Me.chk_ConnectToTallyTransType.Checked = True
                            Me.chk_ConnectToTallyTransType.Visible = True
                        End If
                    Catch ex As Exception
                        ' On any failure while connecting, screen updating in Excel is turned back
                        ' on so the workbook does not stay frozen.
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                    End Try
                    Me.Chk_HeaderAsLedgerName.Visible = False
                    Try
                        ' Switches voucher type from a sheet column to a single fixed type, then
                        ' loads the list of types to choose from.
                        Me.RB_VoucherType_Column.Checked = False
                        Me.RB_VoucherType.Checked = True
                        Load_VoucherTypes()
                    Catch ex As Exception

                    End Try
                    ' If the company combo has no items, no company is selected, and the invoice
                    ' label text below is still set.
                    If Me.cb_CompanyName.Items.Count > 0 Then
                        Me.cb_CompanyName.SelectedIndex = 0
                    End If
                End If
                ' The invoice labels are set whether or not ledger data was loaded.
                Me.Label46.Text = "Inv. No :"
                Me.Label43.Text = "Inv. Date :"
            Else
                Label76.Enabled = False
                Label77.Enabled = False
                Label78.Enabled = False
                Label76.Visible = False
                Label77.Visible = False
                Label78.Visible = False
                Label5.Enabled = True
                Label71.Enabled = True
                Label7.Enabled = True

                Label5.Visible = True
                Label71.Visible = True
                Label7.Visible = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sales and delivery notes share the same layout: labels 5, 71 and 7 shown, 76–79 hidden.
    ''' Nothing happens on uncheck; the handler of the newly checked button sets the layout instead.
    ''' </summary>
    Private Sub rb_Sales_CheckedChanged_1(sender As Object, e As EventArgs) Handles rb_Sales.CheckedChanged
        Try
            If rb_Sales.Checked = True Then
                Label76.Enabled = False
                Label77.Enabled = False
                Label78.Enabled = False
                Label79.Enabled = False
                Label76.Visible = False
                Label77.Visible = False
                Label78.Visible = False
                Label79.Visible = False
                Label5.Enabled = True
                Label71.Enabled = True
                Label7.Enabled = True
                Label5.Visible = True
                Label71.Visible = True
                Label7.Visible = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Rb_DeliveryNote_CheckedChanged_1(sender As Object, e As EventArgs) Handles Rb_DeliveryNote.CheckedChanged
        Try
            If Rb_DeliveryNote.Checked = True Then
                Label76.Enabled = False
                Label77.Enabled = False
                Label78.Enabled = False
                Label79.Enabled = False
                Label76.Visible = False
                Label77.Visible = False
                Label78.Visible = False
                Label79.Visible = False
                Label5.Enabled = True
                Label71.Enabled = True
                Label7.Enabled = True
                Label5.Visible = True
                Label71.Visible = True
                Label7.Visible = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sales returns show labels 79, 76 and 77 and hide 78, 5, 71 and 7, then set the invoice
    ''' captions.
    ''' </summary>
    Private Sub RB_Sales_Return_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Sales_Return.CheckedChanged
        Try
            If RB_Sales_Return.Checked = True Then
                Me.Text = "Sales & Returns"
                Label79.Enabled = True
                Label79.Visible = True
                Label76.Enabled = True
                Label77.Enabled = True
                Label78.Enabled = False

                Label76.Visible = True
                Label77.Visible = True
                Label78.Visible = False

                Label5.Enabled = False
                Label71.Enabled = False
                Label7.Enabled = True

                Label5.Visible = False
                Label71.Visible = False
                Label7.Visible = False

                Label46.Text = "Inv. No :"
                Label43.Text = "Inv. Date :"

            Else
                Label76.Enabled = False
                Label77.Enabled = False
                Label78.Enabled = False

                Label76.Visible = False
                Label77.Visible = False
                Label78.Visible = False
                Label5.Enabled = True
                Label71.Enabled = True
                Label7.Enabled = True

                Label5.Visible = True
                Label71.Visible = True
                Label7.Visible = True
                Label79.Enabled = False
                Label79.Visible = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Checking copies each row's AmountColumns value into LedgerName, so the column headers become
    ''' the ledger names. Unchecking blanks LedgerName in every row, including names typed by hand.
    ''' </summary>
    Private Sub Chk_HeaderAsLedgerName_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_HeaderAsLedgerName.CheckedChanged
        If Chk_HeaderAsLedgerName.Checked = True Then
            'Copy Amount Columns to Ledger Name
            For Each Ros As DataGridViewRow In dgv_MutlipleColumnsEntry.Rows
                Dim LdgAmt As String = (Ros.Cells("AmountColumns").Value)
                Ros.Cells("LedgerName").Value = LdgAmt
            Next
        ElseIf Not (Chk_HeaderAsLedgerName.Checked) Then
            'Clear Value
            For Each Ros As DataGridViewRow In dgv_MutlipleColumnsEntry.Rows
                Ros.Cells("LedgerName").Value = ""
            Next
        End If
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Reads every voucher type name through ODBC and fills Cbo_Conect2TallyVchType and its
    ''' autocomplete list (lst and MySource) with distinct, non-empty names, then selects the first.
    ''' </summary>
    Private Sub Load_VoucherTypes()
        Dim Conect2Tally As OdbcConnection
        Dim dtbl As DataTable
        Dim name As String
        Try
            Conect2Tally = New Odbc.OdbcConnection
            dtbl = New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching
                ' the process bitness is used.
                If IntPtr.Size = 4 Then
                    Conect2Tally = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Conect2Tally = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            name = ""
            name = "Select $Name as [Name]" & " From VoucherType"
            Conect2Tally.Open()
            Try
                Dim da As New OdbcDataAdapter(name, Conect2Tally)
                da.Fill(dtbl)
            Finally
                Conect2Tally.Close()
            End Try
            Cbo_Conect2TallyVchType.Items.Clear()
            lst.Clear()
            For Each row As DataRow In dtbl.Rows
                ' Contains compares values, so a name repeated in the result is added only once.
                If Cbo_Conect2TallyVchType.Items.Contains(row(0)) = True Then
                Else
                    If row(0) = Nothing Then

                    Else
                        Cbo_Conect2TallyVchType.Items.Add(row(0))
                        lst.Add(row(0))
                    End If
                End If
            Next
            Try
                MySource.Clear()
                MySource.AddRange(lst.ToArray)
                Cbo_Conect2TallyVchType.AutoCompleteCustomSource = MySource
                Cbo_Conect2TallyVchType.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_Conect2TallyVchType.AutoCompleteSource = AutoCompleteSource.CustomSource
            Catch ex As Exception
            End Try
            ' With an empty list this throws and is swallowed, leaving nothing selected.
            Cbo_Conect2TallyVchType.SelectedIndex = 0
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Removes only the first selected row; with no selection the index throws and the click does
    ''' nothing.
    ''' </summary>
    Private Sub Btn_DeleteRows_Click(sender As Object, e As EventArgs) Handles Btn_DeleteRows.Click
        Try
            dgv_MutlipleColumnsEntry.Rows.Remove(dgv_MutlipleColumnsEntry.SelectedRows(0))
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Function"
    ''' <summary>
    ''' Txt_RoundOff can be edited only while rounding is on; unchecking also clears it so no stale
    ''' decimal count is used.
    ''' </summary>
    Private Sub Chk_RoundOff_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_RoundOff.CheckedChanged
        If Chk_RoundOff.Checked = True Then
            Txt_RoundOff.Enabled = True
        ElseIf Not (Chk_RoundOff.Checked) Then
            Txt_RoundOff.Enabled = False
            Txt_RoundOff.Text = ""
        End If
    End Sub
    Private Sub RoundingOff()
        Dim sheet As String
        Dim copied As Boolean = False
        ' The current DisplayAlerts setting is kept so the Finally block can restore it after the
        ' silent save.
        Dim prevAlerts As Boolean = Globals.ThisAddIn.Application.DisplayAlerts
        Try
            sheet = Globals.ThisAddIn.Application.ActiveSheet.Name
            Globals.ThisAddIn.Application.Sheets(sheet).Select()
            ' Worksheet.Copy activates the new sheet, so the rename and save that follow act on
            ' the copy. The rounding below then runs on that copy, and the original sheet keeps
            ' its values.
            Globals.ThisAddIn.Application.Sheets(sheet).Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
            copied = True
            Globals.ThisAddIn.Application.ActiveSheet.Name = sheet + "_Copy"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception
            ' Failures before the copy exists show a message and abort. Failures after it, such as
            ' the rename or save, are ignored and rounding carries on with the active sheet.
            If Not copied Then
                MsgBox(ex.Message)
                Exit Sub
            End If
        Finally
            Globals.ThisAddIn.Application.DisplayAlerts = prevAlerts
        End Try
        Try
            ' The trimmed text is placed straight into the formula, e.g. "2" gives
            ' =ROUND(RC[1],2).
            Dim Round As String = Trim(Txt_RoundOff.Text)
            Dim Rowcount As Integer
            Dim FormulaNumber As Integer
            Dim strCurrentValue As String
            Dim FrmSR As String
            ' UsedRange row count is taken as the last data row, with headers in row 1 and data
            ' from row 2.
            Rowcount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            For FormulaNumber = 0 To GlobalVariable1.gCFNum.Count - 1
                strCurrentValue = GlobalVariable1.gCFNum(FormulaNumber).ToString
                Try
                    ' TransId and the voucher-number column are not rounded. If no voucher number
                    ' is selected, ToString throws and that column's iteration ends in the Catch.
                    If strCurrentValue = "TransId" Then
                        Continue For
                    End If
                    If strCurrentValue = cb_VchNumber.SelectedItem.ToString Then
                        GoTo Rm
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    ' Looks for a row-1 cell whose whole formula equals the column name, ignoring
                    ' case. If none matches, Find returns Nothing, Select throws, and the column
                    ' is skipped.
                    Globals.ThisAddIn.Application.Selection.Find(What:=strCurrentValue, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, _
                               LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:= _
                               False, SearchFormat:=False).Select()

                    ' The address of the found header, e.g. $C$1, is reduced by REMOVEALPHA to the
                    ' text used below as the column letter (C).
                    FrmSR = Globals.ThisAddIn.Application.Selection.Address()
                    FrmSR = GlobalVariable1.REMOVEALPHA(FrmSR)

                    ' Inserting at the header's column pushes the original column one place right.
                    ' In the example, a blank C appears and the data moves to D, so RC[1] in C
                    ' refers to D.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(FrmSR + ":" + FrmSR & "").Select()
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:= _
                        Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "General"
                    Globals.ThisAddIn.Application.ActiveSheet.Range(FrmSR + "1").Select()
                    ' The helper column gets its own header so the original column's name stays
                    ' unique in row 1.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "RoundOff"

                    Globals.ThisAddIn.Application.ActiveSheet.Range(FrmSR + "2").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=ROUND(RC[1]," & Round & ")"
                    Globals.ThisAddIn.Application.ActiveSheet.Range(FrmSR + "2").Select()
                    ' AutoFill copies the relative formula from row 2 down to Rowcount, e.g.
                    ' C2:C50 each rounding the cell to its right.
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range(FrmSR + "2:" + FrmSR & "" & Rowcount))
                    Globals.ThisAddIn.Application.ActiveSheet.Range(FrmSR + "2:" + FrmSR & "" & Rowcount).Select()
                    Globals.ThisAddIn.Application.Selection.Copy()

                    Dim FrmSRoff As String = ""
                    Try
                        ' The header is searched again because the insert moved it one column
                        ' right (D in the example).
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        Globals.ThisAddIn.Application.Selection.Find(What:=strCurrentValue, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, _
                      LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:= _
                      False, SearchFormat:=False).Select()

                        FrmSRoff = Globals.ThisAddIn.Application.Selection.Address()
                        FrmSRoff = GlobalVariable1.REMOVEALPHA(FrmSRoff)
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range(FrmSRoff + "2").Select()
                    ' Pasting values only makes the original column hold plain numbers, so nothing
                    ' refers to the helper column when it is deleted.
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=
                        Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range(FrmSRoff + "2:" + FrmSRoff & "" & Rowcount).Select()
                        ' ROUND on non-numeric cells yields #VALUE!; these cells are set to 0.
                        Globals.ThisAddIn.Application.Selection.Replace(What:="#VALUE!", Replacement:="0", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try
                    ' Deleting the helper shifts the rounded column back to its original letter,
                    ' so the sheet layout is unchanged for the next name in gCFNum.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(FrmSR + ":" + FrmSR & "").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
Rm:
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class
