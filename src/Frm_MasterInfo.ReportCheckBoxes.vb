' Drives the report-selection checkboxes on the master-info form, plus two helpers for COM release
' and XML file output. Group select-all boxes copy their state onto their member boxes. A user
' click on any of eighteen report boxes recomputes Chk_SelectAll from those same eighteen.
' Rb_Default and Rb_Display_Flds switch modes. In display mode the select-all boxes are hidden,
' and each change to an individual report box stores a key in the shared TCAAT_DisplayFlds and
' opens a modal Frm_DisplayFields_TCAAT; in default mode those handlers return at once. The mode
' must therefore be chosen before boxes are toggled, because a box changed in display mode opens
' its dialog immediately.
Imports System.IO
Imports System.Xml
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Bound to Click rather than CheckedChanged, so it runs only for user clicks. Checked values
    ''' set in code, such as by the group select-all handlers, do not raise Click and leave
    ''' Chk_SelectAll unchanged until the next click on one of these boxes.
    ''' </summary>
    Private Sub Chk_Acc_Ledgers_Click(sender As Object, e As System.EventArgs) Handles Chk_Acc_Voucher.Click, Chk_Acc_Groups.Click, Chk_Acc_Ledgers.Click, Chk_Inv_CategoryAnalysis.Click, Chk_Inv_PriceList.Click, Chk_Inv_ItemMovementAnalysis.Click, Chk_Inv_StackItems.Click, Chk_Inv_Godowns.Click, Chk_Compli_ITClassification.Click, Chk_Payroll_PTComputation.Click, Chk_Payroll_PayInfo.Click, Chk_Payroll_Employee.Click, Chk_Cost_CostCategory.Click, Chk_Cost_LedgerCostBreakup.Click, Chk_Cost_CostBreakup.Click, Chk_Cost_CategorySum.Click, Chk_Inv_GrpSummary.Click, Chk_RevenueLedgers.Click
        ' Chk_SelectAll is checked only when all eighteen boxes in the Handles list are checked;
        ' one unchecked box, e.g. Chk_Cost_CategorySum, clears it. Boxes outside this list, such
        ' as Chk_Compli_TDSRates, play no part. And does not short-circuit, so every Checked
        ' property is read.
        If Chk_Acc_Ledgers.Checked = True And Chk_Acc_Groups.Checked = True And Chk_Acc_Voucher.Checked = True And Chk_Inv_Godowns.Checked = True And Chk_Inv_StackItems.Checked = True And Chk_Inv_ItemMovementAnalysis.Checked = True And Chk_Inv_PriceList.Checked = True And Chk_Inv_CategoryAnalysis.Checked = True And Chk_Inv_GrpSummary.Checked = True And Chk_Cost_CostBreakup.Checked = True And Chk_Cost_LedgerCostBreakup.Checked = True And Chk_Cost_CostCategory.Checked = True And Chk_Cost_CategorySum.Checked = True And Chk_Compli_ITClassification.Checked = True And Chk_Payroll_Employee.Checked = True And Chk_Payroll_PayInfo.Checked = True And Chk_Payroll_PTComputation.Checked = True And Chk_RevenueLedgers.Checked = True Then
            Chk_SelectAll.Checked = True
        Else
            Chk_SelectAll.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Releases a COM wrapper and forces a garbage collection. Any exception from the release is
    ''' swallowed, including the ArgumentException for a non-COM object or the ArgumentNullException
    ''' for Nothing.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            ' ReleaseComObject decrements the runtime-callable wrapper's reference count once; the
            ' COM object is freed only when that count reaches zero.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' obj is passed ByVal, so this clears only the method's own copy of the reference; the
            ' caller's variable still points at the wrapper.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Runs on both the success and the failure path, so every call forces a collection.
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Writes XmlStr to test_Db.XML under pfFolderPath, dropping every line that carries a
    ''' user-defined-field tag. A failed delete is ignored; a failed write is raised to the caller.
    ''' </summary>
    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            ' The inner Try makes a failed delete, for example on a locked or read-only file,
            ' non-fatal; the write below then decides whether the call succeeds.
            Try
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' vbCrLf is listed first so a CR LF pair is consumed as one separator; matching CR and
            ' LF separately would put an empty line between them. StringSplitOptions.None keeps
            ' blank lines, and an empty XmlStr yields one empty element, so the file gets a single
            ' empty line.
            Dim XmlLines As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim SavedLines As New List(Of String)(XmlLines)
            ' Walks backwards so RemoveAt shifts only elements already visited; a forward loop
            ' would skip the line after each removal.
            For i As Integer = SavedLines.Count - 1 To 0 Step -1
                ' Filtering is per line: any line containing an opening or closing UDF: tag is
                ' dropped whole, along with any other markup on it. For "<A>", "<UDF:X>1</UDF:X>",
                ' "</A>" the middle line goes and "<A>", "</A>" remain. Content lines between an
                ' opening and closing tag on separate lines are kept.
                If SavedLines(i).Contains("<UDF:") Or SavedLines(i).Contains("</UDF:") Then
                    SavedLines.RemoveAt(i)
                End If
            Next
            ' WriteAllLines creates or overwrites the file, ends every line with a newline and
            ' encodes as UTF-8 without a byte order mark.
            IO.File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", SavedLines)
        Catch ex As Exception
            ' Throw without an argument rethrows the same exception with its original stack trace.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Copies the accounting select-all state onto its seven members, including
    ''' Chk_GST_RelatedLedgers and Chk_RevenueLedgers. Each assignment that actually changes a box
    ''' raises that box's CheckedChanged handler. In display mode each changed member would
    ''' therefore open its dialog in turn. Setting a box to the value it already has raises nothing.
    ''' </summary>
    Private Sub Chk_Acc_SelectAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Acc_SelectAll.CheckedChanged
        If Chk_Acc_SelectAll.Checked = True Then
            Chk_Acc_Ledgers.Checked = True
            Chk_Acc_Groups.Checked = True
            Chk_Acc_Voucher.Checked = True
            Chk_Acc_GroupSummary.Checked = True
            Chk_Acc_ExpenseLedgers.Checked = True
            Chk_GST_RelatedLedgers.Checked = True
            Chk_RevenueLedgers.Checked = True
        Else
            Chk_Acc_Ledgers.Checked = False
            Chk_Acc_Groups.Checked = False
            Chk_Acc_Voucher.Checked = False
            Chk_Acc_GroupSummary.Checked = False
            Chk_Acc_ExpenseLedgers.Checked = False
            Chk_GST_RelatedLedgers.Checked = False
            Chk_RevenueLedgers.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' The same pattern covers the eight inventory boxes, Chk_Stock_Group among them. These are
    ''' code assignments, so no Click fires and Chk_SelectAll is not recomputed.
    ''' </summary>
    Private Sub Chk_Inv_SelectAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Inv_SelectAll.CheckedChanged
        If Chk_Inv_SelectAll.Checked = True Then
            Chk_Inv_Godowns.Checked = True
            Chk_Inv_StackItems.Checked = True
            Chk_Inv_ItemMovementAnalysis.Checked = True
            Chk_Inv_PriceList.Checked = True
            Chk_Inv_CategoryAnalysis.Checked = True
            Chk_Inv_GrpSummary.Checked = True
            Chk_Inv_StockGroupItem.Checked = True
            Chk_Stock_Group.Checked = True
        Else
            Chk_Inv_Godowns.Checked = False
            Chk_Inv_StackItems.Checked = False
            Chk_Inv_ItemMovementAnalysis.Checked = False
            Chk_Inv_PriceList.Checked = False
            Chk_Inv_CategoryAnalysis.Checked = False
            Chk_Inv_GrpSummary.Checked = False
            Chk_Inv_StockGroupItem.Checked = False
            Chk_Stock_Group.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Drives the four cost boxes, all four of which are also in the Chk_SelectAll condition.
    ''' </summary>
    Private Sub Chk_Cost_SelectAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Cost_SelectAll.CheckedChanged
        If Chk_Cost_SelectAll.Checked = True Then
            Chk_Cost_CostBreakup.Checked = True
            Chk_Cost_LedgerCostBreakup.Checked = True
            Chk_Cost_CostCategory.Checked = True
            Chk_Cost_CategorySum.Checked = True
        Else
            Chk_Cost_CostBreakup.Checked = False
            Chk_Cost_LedgerCostBreakup.Checked = False
            Chk_Cost_CostCategory.Checked = False
            Chk_Cost_CategorySum.Checked = False
        End If
    End Sub


    ''' <summary>
    ''' Chk_Payroll_PTComputation is driven here, not by the payroll select-all. Chk_Compli_TDSRates
    ''' is set here but is outside the Chk_SelectAll condition.
    ''' </summary>
    Private Sub Chk_Comp_SelectAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Comp_SelectAll.CheckedChanged
        If Chk_Comp_SelectAll.Checked = True Then
            Chk_Compli_ITClassification.Checked = True
            Chk_Compli_TDSRates.Checked = True
            Chk_Payroll_PTComputation.Checked = True
        Else
            Chk_Compli_ITClassification.Checked = False
            Chk_Compli_TDSRates.Checked = False
            Chk_Payroll_PTComputation.Checked = False
        End If
    End Sub


    ''' <summary>
    ''' Covers only Chk_Payroll_Employee and Chk_Payroll_PayInfo.
    ''' </summary>
    Private Sub Chk_Payroll_SelectAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Payroll_SelectAll.CheckedChanged
        If Chk_Payroll_SelectAll.Checked = True Then
            Chk_Payroll_Employee.Checked = True
            Chk_Payroll_PayInfo.Checked = True
        Else
            Chk_Payroll_Employee.Checked = False
            Chk_Payroll_PayInfo.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Hides every select-all box in display mode, so the user cannot toggle a whole group and
    ''' trigger one dialog per changed box. Rb_Default_CheckedChanged sets the opposite visibility,
    ''' so when one radio button is checked and the other cleared, both handlers run and agree.
    ''' </summary>
    Private Sub Rb_Display_Flds_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Rb_Display_Flds.CheckedChanged
        If Rb_Display_Flds.Checked = True Then
            Chk_Payroll_SelectAll.Visible = False
            Chk_Acc_SelectAll.Visible = False
            Chk_Inv_SelectAll.Visible = False
            Chk_Cost_SelectAll.Visible = False
            Chk_Comp_SelectAll.Visible = False
            Chk_GST_SelectAll.Visible = False
            Chk_SelectAll.Visible = False
        Else
            Chk_Payroll_SelectAll.Visible = True
            Chk_Acc_SelectAll.Visible = True
            Chk_Inv_SelectAll.Visible = True
            Chk_Cost_SelectAll.Visible = True
            Chk_Comp_SelectAll.Visible = True
            Chk_GST_SelectAll.Visible = True
            Chk_SelectAll.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the display-mode handler: visibility here follows Rb_Default's own state.
    ''' </summary>
    Private Sub Rb_Default_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Rb_Default.CheckedChanged
        If Rb_Default.Checked = True Then
            Chk_Payroll_SelectAll.Visible = True
            Chk_Acc_SelectAll.Visible = True
            Chk_Inv_SelectAll.Visible = True
            Chk_Cost_SelectAll.Visible = True
            Chk_Comp_SelectAll.Visible = True
            Chk_GST_SelectAll.Visible = True
            Chk_SelectAll.Visible = True
        Else
            Chk_Payroll_SelectAll.Visible = False
            Chk_Acc_SelectAll.Visible = False
            Chk_Inv_SelectAll.Visible = False
            Chk_Cost_SelectAll.Visible = False
            Chk_Comp_SelectAll.Visible = False
            Chk_GST_SelectAll.Visible = False
            Chk_SelectAll.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Fires on unchecking as well as checking, so clearing the box in display mode opens the field
    ''' dialog again. With neither radio button checked, neither branch runs. This box is also in
    ''' the Click handler's list. Checked changes before Click is raised, so the dialog opens and
    ''' closes before Chk_SelectAll is recomputed.
    ''' </summary>
    Private Sub Chk_Acc_Ledgers_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Acc_Ledgers.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            ' The key is in place in the shared TCAAT_DisplayFlds before the dialog's constructor
            ' runs.
            TCAAT_DisplayFlds = "Accounting_ListofLedger"
            Dim FrmDsplyFlds As New Frm_DisplayFields_TCAAT
            ' ShowDialog blocks this handler until the dialog closes.
            FrmDsplyFlds.ShowDialog()
            ' A form shown with ShowDialog is hidden, not disposed, when closed, so Dispose
            ' releases it here.
            FrmDsplyFlds.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Same mode check and dialog sequence as the ledger box; only the stored key differs.
    ''' </summary>
    Private Sub Chk_Acc_Groups_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Acc_Groups.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Accounting_LedgerGrp"
            Dim FrmDsplyFields As New Frm_DisplayFields_TCAAT
            FrmDsplyFields.ShowDialog()
            FrmDsplyFields.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Chk_Acc_Voucher is handled by both this method and the Click handler, so one user click
    ''' opens the dialog and then updates Chk_SelectAll.
    ''' </summary>
    Private Sub Chk_Acc_Voucher_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Acc_Voucher.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Accounting_VoucherType"
            Dim FrmDsplyFlds As New Frm_DisplayFields_TCAAT
            FrmDsplyFlds.ShowDialog()
            FrmDsplyFlds.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The stored key does not follow the control name: the group-summary box stores
    ''' Accounting_GrpConfig. This box is driven by the accounting select-all but is not in the
    ''' Chk_SelectAll condition.
    ''' </summary>
    Private Sub Chk_Acc_GroupSummary_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Acc_GroupSummary.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Accounting_GrpConfig"
            Dim FrmDsplyFlds As New Frm_DisplayFields_TCAAT
            FrmDsplyFlds.ShowDialog()
            FrmDsplyFlds.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Like the group-summary box, this one sits outside the Chk_SelectAll condition, so checking
    ''' it never affects the master box.
    ''' </summary>
    Private Sub Chk_Acc_ExpenseLedgers_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Acc_ExpenseLedgers.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Accounting_ExpenseLedger"
            Dim FrmDsplyFlds As New Frm_DisplayFields_TCAAT
            FrmDsplyFlds.ShowDialog()
            FrmDsplyFlds.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The GST-related box belongs to the accounting select-all group and is likewise outside the
    ''' Chk_SelectAll condition.
    ''' </summary>
    Private Sub Chk_GST_RelatedLedgers_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_GST_RelatedLedgers.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Accounting_GSTRelatedLedger"
            Dim FrmDsplyFlds As New Frm_DisplayFields_TCAAT
            FrmDsplyFlds.ShowDialog()
            FrmDsplyFlds.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other GST and expense boxes, the revenue box is in both the accounting group and
    ''' the Chk_SelectAll condition.
    ''' </summary>
    Private Sub Chk_RevenueLedgers_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_RevenueLedgers.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Accounting_RevenueLedgers"
            Dim FrmDsplyFlds As New Frm_DisplayFields_TCAAT
            FrmDsplyFlds.ShowDialog()
            FrmDsplyFlds.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Inventory boxes store keys prefixed Inventory_, starting with the godowns box.
    ''' </summary>
    Private Sub Chk_Inv_Godowns_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Inv_Godowns.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Inventory_Godowns"
            Dim FrmDsplyFields As New Frm_DisplayFields_TCAAT
            FrmDsplyFields.ShowDialog()
            FrmDsplyFields.Dispose()
        End If
    End Sub

    Private Sub Chk_Inv_StackItems_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Inv_StackItems.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Inventory_StackItemList"
            Dim FrmDsplyFields As New Frm_DisplayFields_TCAAT
            FrmDsplyFields.ShowDialog()
            FrmDsplyFields.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The movement-analysis box stores Inventory_ItemConfig, not a name matching the control.
    ''' </summary>
    Private Sub Chk_Inv_ItemMovementAnalysis_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Inv_ItemMovementAnalysis.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Inventory_ItemConfig"
            Dim FrmDsplyFields As New Frm_DisplayFields_TCAAT
            FrmDsplyFields.ShowDialog()
            FrmDsplyFields.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The price-list box stores Inventory_Balances.
    ''' </summary>
    Private Sub Chk_Inv_PriceList_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Inv_PriceList.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Inventory_Balances"
            Dim FrmDsplyFields As New Frm_DisplayFields_TCAAT
            FrmDsplyFields.ShowDialog()
            FrmDsplyFields.Dispose()
        End If
    End Sub

    Private Sub Chk_Inv_CategoryAnalysis_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Inv_CategoryAnalysis.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Inventory_CategoryAnalysis"
            Dim FrmDsplyFields As New Frm_DisplayFields_TCAAT
            FrmDsplyFields.ShowDialog()
            FrmDsplyFields.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The group-summary box is in both the inventory select-all and the Chk_SelectAll condition.
    ''' </summary>
    Private Sub Chk_Inv_GrpSummary_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Inv_GrpSummary.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Inventory_GrpSummary"
            Dim FrmDsplyFields As New Frm_DisplayFields_TCAAT
            FrmDsplyFields.ShowDialog()
            FrmDsplyFields.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The stock group item box changes only through a direct click or the inventory select-all,
    ''' and it does not count toward Chk_SelectAll.
    ''' </summary>
    Private Sub Chk_Inv_StockGroupItem_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Inv_StockGroupItem.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Inventory_StockGrpItm"
            Dim FrmDsplyFields As New Frm_DisplayFields_TCAAT
            FrmDsplyFields.ShowDialog()
            FrmDsplyFields.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Cost handlers store keys with the CC_ prefix.
    ''' </summary>
    Private Sub Chk_Cost_CostBreakup_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Cost_CostBreakup.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "CC_BreakUp"
            Dim FrmDsplyFields As New Frm_DisplayFields_TCAAT
            FrmDsplyFields.ShowDialog()
            FrmDsplyFields.Dispose()
        End If
    End Sub

    Private Sub Chk_Cost_LedgerCostBreakup_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Cost_LedgerCostBreakup.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "CC_LedgerCostBreakUp"
            Dim FrmDsplyFields As New Frm_DisplayFields_TCAAT
            FrmDsplyFields.ShowDialog()
            FrmDsplyFields.Dispose()
        End If
    End Sub

    Private Sub Chk_Cost_CostCategory_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Cost_CostCategory.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "CC_CostCategoty"
            Dim FrmDsplyFields As New Frm_DisplayFields_TCAAT
            FrmDsplyFields.ShowDialog()
            FrmDsplyFields.Dispose()
        End If
    End Sub

    Private Sub Chk_Cost_CategorySum_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Cost_CategorySum.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "CC_CategorySummary"
            Dim FrmDsplyFields As New Frm_DisplayFields_TCAAT
            FrmDsplyFields.ShowDialog()
            FrmDsplyFields.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Compliance handlers store keys with the Comp_ prefix.
    ''' </summary>
    Private Sub Chk_Compli_ITClassification_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Compli_ITClassification.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Comp_ITClassification"
            Dim FrmDsplyFields As New Frm_DisplayFields_TCAAT
            FrmDsplyFields.ShowDialog()
            FrmDsplyFields.Dispose()
        End If
    End Sub

    Private Sub Chk_Compli_TDSRates_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Compli_TDSRates.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Comp_TDSRates"
            Dim FrmDsplyFields As New Frm_DisplayFields_TCAAT
            FrmDsplyFields.ShowDialog()
            FrmDsplyFields.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Despite its payroll name, this box stores the compliance key Comp_ProfTax and is driven by
    ''' the compliance select-all.
    ''' </summary>
    Private Sub Chk_Payroll_PTComputation_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Payroll_PTComputation.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Comp_ProfTax"
            Dim FrmDsplyFields As New Frm_DisplayFields_TCAAT
            FrmDsplyFields.ShowDialog()
            FrmDsplyFields.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Payroll handlers store keys with the Payroll_ prefix.
    ''' </summary>
    Private Sub Chk_Payroll_Employee_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Payroll_Employee.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Payroll_Employee"
            Dim FrmDsplyFields As New Frm_DisplayFields_TCAAT
            FrmDsplyFields.ShowDialog()
            FrmDsplyFields.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The pay-info box stores Payroll_Salary.
    ''' </summary>
    Private Sub Chk_Payroll_PayInfo_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_Payroll_PayInfo.CheckedChanged
        If Rb_Default.Checked = True Then
            Return
        ElseIf Rb_Display_Flds.Checked = True Then
            TCAAT_DisplayFlds = "Payroll_Salary"
            Dim FrmDsplyFields As New Frm_DisplayFields_TCAAT
            FrmDsplyFields.ShowDialog()
            FrmDsplyFields.Dispose()
        End If
    End Sub
End Class
