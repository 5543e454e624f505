' Drives the extract tab of the ledger voucher form and the date pickers on its input tab. Three
' radio buttons choose how ledgers are picked: by parent group, by exact name, or by contained
' text. Each choice shows its own panel and reloads its list. Every list, and its select-all box,
' feeds the same rules: with more than one ledger checked the daily breakup option is off, and
' with more than 255 checked GroupBox6 is shown. The opening/closing balance boxes depend on
' Chk_Ledgerwise and on whether the chosen dates equal the period text boxes. Opening the
' Monthwise tab asks the ledger server whether it runs in educational mode, and closes the form if
' it does.
Imports System.Xml

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shown only when the ledger list that changed last has more than 255 checked items; each list
    ''' handler and select-all handler recomputes this.
    ''' </summary>
    Friend WithEvents GroupBox6 As GroupBox
    ''' <summary>
    ''' With Ext_StrDate, compared with Txt_StartingPeriod and Txt_EndingPeriod; any mismatch clears
    ''' Chk_OBCB.
    ''' </summary>
    Friend WithEvents Ext_EndDate As DateTimePicker
    Friend WithEvents Ext_StrDate As DateTimePicker
    ''' <summary>
    ''' Unchecked and disabled once a ledger list has more than one checked item, and enabled again
    ''' at exactly one; a count of zero leaves it as it was.
    ''' </summary>
    Friend WithEvents Chk_DlyBrkUp As CheckBox
    ''' <summary>
    ''' Enabled when Chk_Ledgerwise is turned on, unless either audit summary register flag is
    ''' "True".
    ''' </summary>
    Friend WithEvents Chk_InvTrans As CheckBox

    ''' <summary>
    ''' Each time this becomes checked, the voucher type list is filled again by
    ''' SpecificVchTypeIn_ExtractTab; unchecking only hides the controls and keeps their contents.
    ''' </summary>
    Private Sub Rb_SpecificVch_CheckedChanged_1(sender As Object, e As EventArgs) Handles Rb_SpecificVch.CheckedChanged
            If Rb_SpecificVch.Checked = True Then
                Chk_Ext_VchType.Visible = True
                Chk_Vch_SelectAll.Visible = True
                SpecificVchTypeIn_ExtractTab()
            ElseIf Rb_SpecificVch.Checked = False Then
                Chk_Ext_VchType.Visible = False
                Chk_Vch_SelectAll.Visible = False
            End If
        End Sub

        Private Sub Chk_Vch_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Vch_SelectAll.CheckedChanged
            If Chk_Vch_SelectAll.Checked = True Then
                GlobalVariable1.SelectAll(Chk_Ext_VchType)
            Else
                GlobalVariable1.UnSelectAll(Chk_Ext_VchType)
            End If
        End Sub

        ''' <summary>
        ''' Wired to Click rather than CheckedChanged, so every click on an already checked button
        ''' clears and reloads the group panel. The ledger type radio sets DB_Ledgers_Status (for
        ''' example, Rb_Exp_Ledgers gives "Expense"); if none is checked, the previous value stays.
        ''' A modal Frm_SelectLedgerBasedOnParent then runs, and the shared Close_LoadingBox decides
        ''' whether LoadValidLedgerGroup is called.
        ''' </summary>
        Private Sub Rb_Group_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Group.Click
            If Rb_Group.Checked = True Then
                Grp_Grouped.Visible = True
                Cbo_LoadGroup.Items.Clear()
                Chk_Grpledger.Items.Clear()
                lst.Clear()
                If Rb_All_Ledgers.Checked = True Then
                    DB_Ledgers_Status = "All"
                ElseIf Rb_Exp_Ledgers.Checked = True Then
                    DB_Ledgers_Status = "Expense"
                ElseIf Rb_Ext_Revenue.Checked = True Then
                    DB_Ledgers_Status = "Revenue"
                End If
                ' Cb_PrimaryGroupList must have a selected item when this box is checked;
                ' otherwise the user is told and nothing is loaded.
                If Chk_PrimaryGroup.Checked = True Then
                    ' Leaving here happens after the lists were cleared and Grp_Grouped shown, so
                    ' the panel stays visible but empty.
                    If Cb_PrimaryGroupList.SelectedItem Is Nothing Then
                        MessageBox.Show("Please select a primary group.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    DB_PriGrp_Name = Cb_PrimaryGroupList.SelectedItem.ToString
                End If

                ' The dialog returns nothing directly; its outcome is read afterwards from
                ' Close_LoadingBox, which is why it is checked only after Dispose.
                Dim loading As New Frm_SelectLedgerBasedOnParent
                loading.ShowDialog()
                loading.Dispose()
                If Close_LoadingBox = "Close" Then
                Else
                    Call LoadValidLedgerGroup()
                End If
                ' The other two panels are hidden whether or not loading ran.
                Grp_Equal.Visible = False
                Grp_Containing.Visible = False
                EndProgressBar()

            End If
        End Sub

        ''' <summary>
        ''' Handles both Click and CheckedChanged, so one click that changes the state can run this
        ''' twice, clearing and reloading the list each time. The placeholder is added before
        ''' LoadValidLedger so it stays the first combo item.
        ''' </summary>
        Private Sub Rb_Ledger_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledger.Click, Rb_Ledger.CheckedChanged
            If Rb_Ledger.Checked = True Then
                Grp_Equal.Visible = True
                Cbo_LedgerName.Items.Clear()
                Chk_SelectLedger.Items.Clear()
                Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
                Call LoadValidLedger()
                Grp_Grouped.Visible = False
                Grp_Containing.Visible = False
            End If
        End Sub

        ''' <summary>
        ''' Clears the previous search text and results, then calls EmpRow; the list is filled only
        ''' when Btn_LoadLedger is pressed.
        ''' </summary>
        Private Sub Rb_Containing_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Containing.Click
            If Rb_Containing.Checked = True Then
                Grp_Containing.Visible = True
                Txt_Containing.Text = ""
                Chk_Containing.Items.Clear()
                Grp_Grouped.Visible = False
                Grp_Equal.Visible = False
                Call EmpRow()
            End If
        End Sub

        ''' <summary>
        ''' Any failure in LoadContainsLedger is swallowed, leaving Chk_Containing as it was.
        ''' </summary>
        Private Sub Btn_LoadLedger_Click(sender As Object, e As EventArgs) Handles Btn_LoadLedger.Click
            Try
                Call LoadContainsLedger()
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Each change of group selection reloads the ledgers for that group.
        ''' </summary>
        Private Sub Cbo_LoadGroup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LoadGroup.SelectedIndexChanged
            Try
                LoadValidLedgerGroup()
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' For example, 3 checked items uncheck and disable Chk_DlyBrkUp, 1 enables it, and 256
        ''' show GroupBox6.
        ''' </summary>
        Private Sub Chk_Grpledger_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Chk_Grpledger.SelectedIndexChanged
            If Chk_Grpledger.CheckedItems.Count > 1 Then
                Chk_DlyBrkUp.Enabled = False
                Chk_DlyBrkUp.Checked = False
            ElseIf Chk_Grpledger.CheckedItems.Count = 1 Then
                Chk_DlyBrkUp.Enabled = True
            End If
            If Chk_Grpledger.CheckedItems.Count > 255 Then
                GroupBox6.Visible = True
            Else
                GroupBox6.Visible = False
            End If
        End Sub

        ''' <summary>
        ''' Exactly one item after select-all unchecks Chk_Ledgerwise. After unselect-all, GroupBox6
        ''' is hidden outright, and a count of 0 or 1 also unchecks Chk_Ledgerwise; more than one
        ''' leaves it alone.
        ''' </summary>
        Private Sub Chk_GrpSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GrpSelectAll.CheckedChanged
            If Chk_GrpSelectAll.Checked = True Then

                GlobalVariable1.SelectAll(Chk_Grpledger)

                If Chk_Grpledger.CheckedItems.Count > 1 Then
                ElseIf Chk_Grpledger.CheckedItems.Count = 1 Then
                    Chk_Ledgerwise.Checked = False
                End If

                If Chk_Grpledger.CheckedItems.Count > 255 Then
                    GroupBox6.Visible = True
                Else
                    GroupBox6.Visible = False
                End If
            Else
                GlobalVariable1.UnSelectAll(Chk_Grpledger)
                GroupBox6.Visible = False
                If Chk_Grpledger.CheckedItems.Count > 1 Then
                ElseIf Chk_Grpledger.CheckedItems.Count = 1 Then
                    Chk_Ledgerwise.Checked = False
                ElseIf Chk_Grpledger.CheckedItems.Count = 0 Then
                    Chk_Ledgerwise.Checked = False
                End If
            End If
        End Sub

        ''' <summary>
        ''' Checks and selects every list item whose text equals the chosen combo entry. With no
        ''' selection, ToString throws and the catch leaves the list unchanged; the placeholder
        ''' entry matches no item unless the list holds the same text.
        ''' </summary>
        Private Sub Cbo_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName.SelectedIndexChanged
            Try
                Dim str As String
                str = Cbo_LedgerName.SelectedItem.ToString
                For a As Integer = 0 To Chk_SelectLedger.Items.Count - 1
                    If str = Chk_SelectLedger.Items(a).ToString Then
                        Chk_SelectLedger.SetItemCheckState(a, CheckState.Checked)
                        Chk_SelectLedger.SetSelected(a, True)
                    End If
                Next
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Same count rules as Chk_Grpledger, applied to the exact-name list.
        ''' </summary>
        Private Sub Chk_SelectLedger_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Chk_SelectLedger.SelectedIndexChanged
            If Chk_SelectLedger.CheckedItems.Count > 1 Then
                Chk_DlyBrkUp.Enabled = False
                Chk_DlyBrkUp.Checked = False
            ElseIf Chk_SelectLedger.CheckedItems.Count = 1 Then
                Chk_DlyBrkUp.Enabled = True
            End If
            If Chk_SelectLedger.CheckedItems.Count > 255 Then
                GroupBox6.Visible = True
            Else
                GroupBox6.Visible = False
            End If
        End Sub

        ''' <summary>
        ''' Same select-all rules as Chk_GrpSelectAll, applied to Chk_SelectLedger.
        ''' </summary>
        Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
            If Chk_SelectAll.Checked = True Then

                GlobalVariable1.SelectAll(Chk_SelectLedger)
                If Chk_SelectLedger.CheckedItems.Count > 1 Then
                ElseIf Chk_SelectLedger.CheckedItems.Count = 1 Then
                    Chk_Ledgerwise.Checked = False
                End If
                If Chk_SelectLedger.CheckedItems.Count > 255 Then
                    GroupBox6.Visible = True
                Else
                    GroupBox6.Visible = False
                End If
            Else
                GlobalVariable1.UnSelectAll(Chk_SelectLedger)
                GroupBox6.Visible = False
                If Chk_SelectLedger.CheckedItems.Count > 1 Then
                ElseIf Chk_SelectLedger.CheckedItems.Count = 1 Then
                    Chk_Ledgerwise.Checked = False
                ElseIf Chk_SelectLedger.CheckedItems.Count = 0 Then
                    Chk_Ledgerwise.Checked = False
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same count rules, applied to the list of ledgers matching the search text.
        ''' </summary>
        Private Sub Chk_Containing_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Chk_Containing.SelectedIndexChanged
            If Chk_Containing.CheckedItems.Count > 1 Then
                Chk_DlyBrkUp.Enabled = False
                Chk_DlyBrkUp.Checked = False
            ElseIf Chk_Containing.CheckedItems.Count = 1 Then
                Chk_DlyBrkUp.Enabled = True
            End If
            If Chk_Containing.CheckedItems.Count > 255 Then
                GroupBox6.Visible = True
            Else
                GroupBox6.Visible = False
            End If

        End Sub

        ''' <summary>
        ''' Same select-all rules, applied to Chk_Containing.
        ''' </summary>
        Private Sub Chk_Con_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Con_SelectAll.CheckedChanged
            If Chk_Con_SelectAll.Checked = True Then
                GlobalVariable1.SelectAll(Chk_Containing)
                If Chk_Containing.CheckedItems.Count > 1 Then
                ElseIf Chk_Containing.CheckedItems.Count = 1 Then
                    Chk_Ledgerwise.Checked = False
                End If
                If Chk_Containing.CheckedItems.Count > 255 Then
                    GroupBox6.Visible = True
                Else
                    GroupBox6.Visible = False
                End If
            Else
                GlobalVariable1.UnSelectAll(Chk_Containing)
                GroupBox6.Visible = False
                If Chk_Containing.CheckedItems.Count > 1 Then
                ElseIf Chk_Containing.CheckedItems.Count = 1 Then
                    Chk_Ledgerwise.Checked = False
                ElseIf Chk_Containing.CheckedItems.Count = 0 Then
                    Chk_Ledgerwise.Checked = False
                End If
            End If
        End Sub

        ''' <summary>
        ''' Removes every item from the monthwise group ledger list, not just the checked ones.
        ''' </summary>
        Private Sub Btn_Mon_Par_Clear_Click(sender As Object, e As EventArgs) Handles Btn_Mon_Par_Clear.Click
            Try
                Chk_Grpledger2.Items.Clear()
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Removes every item from the extract tab's group ledger list.
        ''' </summary>
        Private Sub Btn_Ext_Par_Clear_Click(sender As Object, e As EventArgs) Handles Btn_Ext_Par_Clear.Click
            Try
                Chk_Grpledger.Items.Clear()
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Only the tab named "Monthwise" triggers the check; EducationalMode sets EduMode, and
        ''' "Yes" closes the whole form.
        ''' </summary>
        Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
            Try
                If CType(TabControl1, TabControl).SelectedTab.Name = "Monthwise" Then
                    Call EducationalMode()
                    If EduMode = "Yes" Then
                        EndProgressBar()
                        MessageBox.Show("This function cannot be performed when Tally is in Educational Mode.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Close()
                        Exit Sub
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Sends a function export request for $$LicenseInfo with parameter IsEducationalMode,
        ''' cleans the reply, parses it and stores each BODY/DATA/RESULT text in EduMode. If the
        ''' request or parsing fails, EduMode keeps its earlier value.
        ''' </summary>
        Private Sub EducationalMode()
            Try
                Dim XMLResponse_String As String = Nothing
                ' RequestXML is shared state; Response_TallyRequest takes no argument, so it must
                ' be set before that call.
                RequestXML = Nothing
                Try
                    RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Function</TYPE><ID>$$LicenseInfo</ID>" & "</HEADER>" & "<BODY><DESC><FUNCPARAMLIST><PARAM>IsEducationalMode</PARAM></FUNCPARAMLIST></DESC></BODY>" & "</ENVELOPE>"
                    XMLResponse_String = Nothing
                    XMLResponse_String = Response_TallyRequest()
                    Try
                        ' Removes every "?" from the reply before parsing.
                        XMLResponse_String = XMLResponse_String.Replace("?", "")
                    Catch ex4 As Exception
                    End Try
                    Try
                        HttpReplace()
                    Catch ex2 As Exception
                    End Try
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                ' In Visual Basic, comparing a String with = Nothing is also true for an empty
                ' string, so both a null and an empty reply stop here without touching EduMode.
                If XMLResponse_String = Nothing Then
                    EndProgressBar()
                    Exit Sub
                End If
                Try
                    Dim str As String = XMLResponse_String
                    ' Removes encoded CR/LF and quote entities, so values such as RESULT are read
                    ' without them.
                    Dim reg As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                    Dim dest As String = reg.Replace(str, "")
                    XMLResponse_String = dest
                Catch ex1 As Exception
                End Try
                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow, so
                    ' XmlDocument.Load would reject the text unless it is replaced.
                    XMLResponse_String = XMLResponse_String.Replace(Chr(5), " ")
                Catch ex1 As Exception
                End Try
                Try
                    Dim xml As New XmlDocument
                    xml.Load(New IO.StringReader(XMLResponse_String))
                    ' Every DATA node under every BODY overwrites EduMode, so the last RESULT read
                    ' wins; a DATA node without RESULT throws inside the inner Try and is skipped.
                    Dim Envelopes As XmlNodeList = xml.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                    For Each Envelope As XmlNode In Envelopes
                        Dim Vouchers As XmlNodeList = Envelope.SelectNodes("DATA")
                        For Each Voucher As XmlNode In Vouchers
                            Try
                                EduMode = CStr(Voucher.SelectSingleNode("RESULT").InnerText)
                            Catch ex As Exception
                            End Try
                        Next
                    Next
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                EndProgressBar()
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' The criteria dialog leaves its query in GlobalVariable1.Ext_Qry, which is copied into
        ''' the text box once the modal dialog closes, whatever it then holds.
        ''' </summary>
        Private Sub Btn_criteria_Click(sender As Object, e As EventArgs) Handles Btn_criteria.Click
            Dim loading As New Frm_DayBookcriteria
            loading.ShowDialog()
            Txt_Criteria.Text = GlobalVariable1.Ext_Qry
        End Sub

        ''' <summary>
        ''' Same as Btn_criteria, but fills the second criteria box.
        ''' </summary>
        Private Sub Btn_criteria2_Click(sender As Object, e As EventArgs) Handles Btn_criteria2.Click
            Dim loading As New Frm_DayBookcriteria
            loading.ShowDialog()
            Txt_Criteria2.Text = GlobalVariable1.Ext_Qry
        End Sub

        Private Sub Btn_Clear_Click(sender As Object, e As EventArgs) Handles Btn_Clear.Click
            Txt_Criteria.Text = ""
        End Sub

        Private Sub Btn_Clear2_Click(sender As Object, e As EventArgs) Handles Btn_Clear2.Click
            Txt_Criteria2.Text = ""
        End Sub

        ''' <summary>
        ''' When checked, Chk_OBCB becomes the opposite of Chk_DlyBrkUp, both option boxes are
        ''' enabled, and Chk_IndexSheet is checked. When unchecked, Chk_OBCB is cleared and both
        ''' option boxes are disabled. For example, with daily breakup off and the dates equal to
        ''' the period, Chk_OBCB ends up checked.
        ''' </summary>
        Private Sub Chk_Ledgerwise_CheckedChanged_1(sender As Object, e As EventArgs) Handles Chk_Ledgerwise.CheckedChanged
            If Chk_Ledgerwise.Checked = True Then
            If Chk_DlyBrkUp.Checked = True Then
                Chk_OBCB.Checked = False
            Else
                Chk_OBCB.Checked = True
            End If

            Chk_InvTrans.Enabled = True
            Chk_DlyBrkUp.Enabled = True

            Try
                ' The flags are strings compared with "True"; Or evaluates both sides, and either
                ' match disables daily breakup and inventory transactions again.
                If TCAAT_AuditSummariesSalesReg_Ledgers = "True" Or TCAAT_AuditSummariesPurcReg_Ledgers = "True" Then
                    Chk_DlyBrkUp.Checked = False
                    Chk_DlyBrkUp.Enabled = False

                    Chk_InvTrans.Checked = False
                    Chk_InvTrans.Enabled = False
                End If
            Catch ex As Exception

            End Try

            Chk_IndexSheet.Checked = True
        ElseIf Chk_Ledgerwise.Checked = False Then
            If Chk_DlyBrkUp.Checked = True Then
                Chk_OBCB.Checked = False
            Else
                Chk_OBCB.Checked = False
            End If
            Chk_InvTrans.Enabled = False
            Chk_DlyBrkUp.Enabled = False
        End If
            ' Runs in both branches and may clear Chk_OBCB even after the checked branch set it.
            Try
                ' If the period text is not a valid date, CDate throws and Chk_OBCB keeps whatever
                ' the branches above set.
                If Ext_StrDate.Value = CDate(Txt_StartingPeriod.Text) And Ext_EndDate.Value = CDate(Txt_EndingPeriod.Text) Then

                Else
                    Chk_OBCB.Checked = False
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Chk_OpBalClsBal1 stays usable only while both input pickers equal the period boxes.
        ''' Value is compared as a full DateTime, so the picker's time of day must also equal the
        ''' midnight that CDate gives for a date-only text.
        ''' </summary>
        Private Sub Input_StrDate_ValueChanged(sender As Object, e As EventArgs) Handles Input_StrDate.ValueChanged
            Try
                If Input_StrDate.Value = CDate(Txt_StartingPeriod1.Text) And Input_EndDate.Value = CDate(Txt_EndingPeriod1.Text) Then
                    Chk_OpBalClsBal1.Enabled = True
                Else
                    Chk_OpBalClsBal1.Checked = False
                    Chk_OpBalClsBal1.Enabled = False
                End If

            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Same rule as Input_StrDate_ValueChanged, so a change to either end rechecks both.
        ''' </summary>
        Private Sub Input_EndDate_ValueChanged(sender As Object, e As EventArgs) Handles Input_EndDate.ValueChanged
            Try
                If Input_StrDate.Value = CDate(Txt_StartingPeriod1.Text) And Input_EndDate.Value = CDate(Txt_EndingPeriod1.Text) Then
                    Chk_OpBalClsBal1.Enabled = True
                Else
                    Chk_OpBalClsBal1.Checked = False
                    Chk_OpBalClsBal1.Enabled = False
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Only clears Chk_OBCB on a mismatch; returning to the period dates does not check it
        ''' again.
        ''' </summary>
        Private Sub Ext_StrDate_ValueChanged(sender As Object, e As EventArgs) Handles Ext_StrDate.ValueChanged
            Try
                If Ext_StrDate.Value = CDate(Txt_StartingPeriod.Text) And Ext_EndDate.Value = CDate(Txt_EndingPeriod.Text) Then

                Else
                    Chk_OBCB.Checked = False
                End If
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Same rule as Ext_StrDate_ValueChanged.
        ''' </summary>
        Private Sub Ext_EndDate_ValueChanged(sender As Object, e As EventArgs) Handles Ext_EndDate.ValueChanged
            Try
                If Ext_StrDate.Value = CDate(Txt_StartingPeriod.Text) And Ext_EndDate.Value = CDate(Txt_EndingPeriod.Text) Then

                Else
                    Chk_OBCB.Checked = False
                End If
            Catch ex As Exception

            End Try

        End Sub


    ''' <summary>
    ''' Counts down from the used column count to 1, so deleting a column never shifts a column
    ''' still to be checked. For example, with columns 2 and 4 blank out of 5, column 4 goes first
    ''' and column 2 stays at index 2.
    ''' </summary>
    Private Sub TL_DeleteColumn()
        Try
            For s As Long = CLng(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count) To (1) Step -1
                If (Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(s)) = 0) Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(s).EntireColumn.Delete()
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
End Class
