Partial Public Class Frm_SelectIntegrated
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the template workbook that matches TypeOfTemplates, the modules in selectedModules,
    ''' the emptyTemp and SampleData flags and the attendance check box. A failure to delete,
    ''' write or open a template is shown in a message, and that block opens nothing.
    ''' </summary>
    Protected Sub ImportTemplates_Open()

        ' Only "Masters" and "Vouchers" are handled. Any other value returns without opening
        ' anything or disposing the form.
        If TypeOfTemplates = "Masters" Then
            ' Each module branch requires the modules it does not name to be absent. If Accounting
            ' and Inventories are both selected, no branch matches and only the attendance block
            ' below can open anything. The same holds when only Cost Centres or Bill-Wise is
            ' selected.
            If selectedModules.Contains("Accounting") = True And selectedModules.Contains("Cost Centres") = False And selectedModules.Contains("Bill-Wise") = False And selectedModules.Contains("Inventories") = False Then        '---Accounting Open Masters Empty Template

                ' emptyTemp and SampleData are tested separately. When both are True, the user is
                ' asked twice and two workbooks are opened in turn.
                If emptyTemp = True Then
                    ' Anything thrown in this Try is swallowed. That covers a missing active
                    ' workbook and any other COM failure while the path is read, and in each case
                    ' control passes to the prompt block as if the template were not open.
                    Try
                        ' Starts as Nothing, so a failed read of FullName leaves nothing that
                        ' could match the target path.
                        Dim path As String = Nothing
                        ' If no workbook is active, ActiveWorkbook is Nothing and reading FullName
                        ' throws. The empty Catch below then lets the open steps run as though the
                        ' template were not open.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Empty_Template.xlsx" Then
                            ' Only the name is recorded in this branch. The window is not
                            ' activated here, so the workbook stays where it is behind the
                            ' message.
                            openfilenametoactivate = "E2T_Accounting_Masters_Empty_Template"
                            ' Shown after the check succeeds. The method then stops without asking
                            ' about fresh or saved data.
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Exit Sub leaves the whole method, not just this block. The
                            ' sample-data block and the attendance block below are skipped, and
                            ' the form is not disposed.
                            Exit Sub
                        End If
                    Catch ex As Exception
                    End Try

                    ' The prompt, the delete, the write and the open share this one Try. The first
                    ' exception skips the rest of this block and lands in the Catch below, while
                    ' the later blocks of the method still run.
                    Try
                        ' The answer is kept in an Object, so the comparisons below with
                        ' DialogResult values are resolved at run time rather than checked at
                        ' compile time.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes removes the stored copy so that the existence check below finds
                        ' nothing and writes a fresh one from resources. Any edits the user saved
                        ' in the old copy are lost.
                        If Tempdialogs = DialogResult.Yes Then
                            ' File.Exists returns False rather than throwing for a missing file,
                            ' an invalid path or a file the user cannot see. So on a first run,
                            ' Yes and No lead to the same steps from here on.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Empty_Template.xlsx") = True Then
                                ' If the file is open in Excel, the delete throws. The Catch then
                                ' shows the error and ends this block, so neither a fresh copy nor
                                ' the old one is opened.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Empty_Template.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel leaves the whole method, so no later block runs, including
                            ' attendance.
                            Exit Sub
                        End If

                        ' The resource copy is written only when the file is missing. This is how
                        ' "No" keeps the user's previously saved workbook, and how the first run
                        ' creates the file.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Empty_Template.xlsx") = True Then
                        Else
                            ' The path passed here and the resource passed with it must name the
                            ' same template. Mixing them would store one template under another's
                            ' file name.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Empty_Template.xlsx", My.Resources.E2T_Accounting_Masters_Empty_Template)
                        End If
                        ' Checked again because the write from resources may not have produced the
                        ' file. Workbooks.Open is attempted only on a path that exists.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Empty_Template.xlsx") = False Then
                        Else
                            ' Opening makes the new workbook the active one. On the next call, the
                            ' already-open check above can then recognise it by its full path.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Empty_Template.xlsx")
                            ' Recorded only after Open returns, so a failed open leaves the field
                            ' with whatever an earlier block or call stored. The value is the file
                            ' name without folder or .xlsx, the same string the already-open check
                            ' stores.
                            openfilenametoactivate = "E2T_Accounting_Masters_Empty_Template"
                        End If
                    Catch ex As Exception
                        ' The method carries on after this message. With SampleData also True, the
                        ' sample block below still prompts and opens, and then the attendance
                        ' check and the closing Me.Dispose follow.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If

                ' Same sequence as the empty template above, but for the stored sample-data
                ' workbook of the accounting-only masters.
                If SampleData = True Then
                    ' With both flags set, the empty template opened just above is now the active
                    ' workbook. This check compares its path with the sample path, finds no match
                    ' and moves on to the prompt.
                    Try
                        ' Declared inside this Try, so it is a new local for this check and
                        ' carries nothing over from the empty-template check.
                        Dim path As String = Nothing
                        ' Only the active workbook is read. If this sample file is open in a
                        ' window behind another one, it is not seen here and the flow continues to
                        ' the prompt.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target is E2T_Accounting_Masters_Sample_Data.xlsx in the same
                        ' per-user Templates folder the empty template uses. Only the file name
                        ' differs between the two checks.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Sample_Data.xlsx" Then
                            ' Set before the message, so the field names this sample workbook even
                            ' though nothing is opened.
                            openfilenametoactivate = "E2T_Accounting_Masters_Sample_Data"
                            ' The same text is used for empty and sample workbooks, so the message
                            ' does not tell the user which of the two was found.
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves the whole method, so the attendance block does not run in
                            ' this call.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' This Try is separate from the check's Try. An exception swallowed there does
                    ' not stop this prompt, and an exception raised here is reported rather than
                    ' swallowed.
                    Try
                        ' For a YesNoCancel box, closing the window or pressing Esc returns
                        ' Cancel, so dismissing the prompt also ends the method.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes discards the stored sample workbook so that the unmodified copy from
                        ' resources is written below.
                        If Tempdialogs = DialogResult.Yes Then
                            ' On Yes with no stored file, nothing is deleted and the write below
                            ' creates the first copy, which is the same result a No answer gives.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Sample_Data.xlsx") = True Then
                                ' Throws if the workbook is open in Excel. The Catch then skips
                                ' the open steps for this block.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Sample_Data.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel stops all further work in this call.
                            Exit Sub
                        End If

                        ' No, or a missing file, falls through to here. The resource copy is
                        ' written only when nothing exists at the path.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Sample_Data.xlsx") = True Then
                        Else
                            ' Trace for Yes: the old sample file is deleted and File.Exists is now
                            ' False. This call then receives the sample path and
                            ' My.Resources.E2T_Accounting_Masters_Sample_Data, and the test after
                            ' it finds the file again.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Sample_Data.xlsx", My.Resources.E2T_Accounting_Masters_Sample_Data)
                        End If
                        ' Guards the open against a write from resources that produced no file.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Sample_Data.xlsx") = False Then
                        Else
                            ' Opening here makes the sample workbook active. After a call with
                            ' both flags set, the sample workbook, not the empty template, is the
                            ' one in front.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Sample_Data.xlsx")
                            ' When both workbooks open in one call, this later assignment replaces
                            ' the empty template's name, so the field ends naming the sample
                            ' workbook.
                            openfilenametoactivate = "E2T_Accounting_Masters_Sample_Data"
                        End If
                    Catch ex As Exception
                        ' A failure here leaves any empty template opened by the block above still
                        ' open. The attendance check and the masters Me.Dispose still follow.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If

            ElseIf selectedModules.Contains("Accounting") = True And selectedModules.Contains("Cost Centres") = True And selectedModules.Contains("Bill-Wise") = False And selectedModules.Contains("Inventories") = False Then      '--Accounting && Cost Centre Open Masters Empty Template
                ' Accounting with cost centres, without bill-wise and inventories. The empty
                ' template is handled first, then the sample data.
                If emptyTemp = True Then
                    ' Reached only when selectedModules holds Accounting and Cost Centres but
                    ' neither Bill-Wise nor Inventories. Example: Accounting plus Cost Centres
                    ' lands here, while adding Bill-Wise moves the selection to the combined
                    ' branch further down.
                    Try
                        ' Nothing never equals the built path, so if the read below throws, no
                        ' leftover value can produce a match.
                        Dim path As String = Nothing
                        ' No active workbook makes this read throw. The Catch lets the template be
                        ' opened normally.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The accounting branches spell the file name with the singular
                        ' "CostCentre", so the target here is
                        ' E2T_Accounting_CostCentre_Masters_Empty_Template.xlsx.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Masters_Empty_Template.xlsx" Then
                            ' Holds the same base name that the open step below records, so after
                            ' either route the field names this template.
                            openfilenametoactivate = "E2T_Accounting_CostCentre_Masters_Empty_Template"
                            ' Reached only on a match with the active workbook. The same template
                            ' open but not active is not detected here.
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves the method entirely. The sample and attendance blocks are
                            ' skipped.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Runs whether the check above found nothing or threw, since that Try ends in
                    ' an empty Catch.
                    Try
                        ' The answer is read once and drives all three cases below.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes forces a fresh copy by deleting the stored one first.
                        If Tempdialogs = DialogResult.Yes Then
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Masters_Empty_Template.xlsx") = True Then
                                ' File.Delete throws for a file Excel holds open or for a
                                ' read-only file. The Catch then reports it and this block opens
                                ' nothing, leaving the old file on disk.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Masters_Empty_Template.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the whole method.
                            Exit Sub
                        End If

                        ' Writing only when the file is absent preserves the saved workbook after
                        ' a "No" answer.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Masters_Empty_Template.xlsx") = True Then
                        Else
                            ' The resource property carries the same base name as the target file.
                            ' Every block keeps this pairing between path and resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Masters_Empty_Template.xlsx", My.Resources.E2T_Accounting_CostCentre_Masters_Empty_Template)
                        End If
                        ' The open is attempted only when the file is present.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Masters_Empty_Template.xlsx") = False Then
                        Else
                            ' An exception from Excel here, for example for a damaged file, skips
                            ' the assignment below and goes to the Catch.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Masters_Empty_Template.xlsx")
                            ' Updated only after a successful open, without folder or extension.
                            openfilenametoactivate = "E2T_Accounting_CostCentre_Masters_Empty_Template"
                        End If
                    Catch ex As Exception
                        ' When SampleData is True, the cost-centre sample block below still runs
                        ' after this message, followed by the attendance check.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If

                ' Sample-data workbook for accounting with cost centres. It runs even if the
                ' empty-template block above opened a workbook.
                If SampleData = True Then
                    ' With only SampleData set, this check sees whatever workbook was active
                    ' before the method was called. With both flags set, it sees the empty
                    ' template opened just above.
                    Try
                        ' A new local for this check only.
                        Dim path As String = Nothing
                        ' An unsaved new workbook has a FullName that is just its name with no
                        ' folder, so it never equals the built path.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' Compared against the active workbook only, by exact path string.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Masters_Sample_Data.xlsx" Then
                            ' Stored before returning, so the field names this sample workbook
                            ' even though it was opened earlier.
                            openfilenametoactivate = "E2T_Accounting_CostCentre_Masters_Sample_Data"
                            ' After this message nothing is deleted, written or opened.
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves the method, so neither the attendance check nor the masters
                            ' Me.Dispose is reached.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' A new Try, so an exception swallowed by the check above does not stop the
                    ' prompt.
                    Try
                        ' Every block shares this wording. Which file is affected is set only by
                        ' the paths in the lines below.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes deletes the stored sample copy so that the resource version replaces
                        ' it.
                        If Tempdialogs = DialogResult.Yes Then
                            ' Yes on a missing file deletes nothing, and the flow matches a first
                            ' run.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Masters_Sample_Data.xlsx") = True Then
                                ' If this delete succeeds and a later step throws, the stored copy
                                ' is gone. The next call then finds no file and writes a new one
                                ' whatever the answer is.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Masters_Sample_Data.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel here also prevents the attendance block from running.
                            Exit Sub
                        End If

                        ' The stored copy is kept when it exists, so earlier edits survive a "No"
                        ' answer.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Masters_Sample_Data.xlsx") = True Then
                        Else
                            ' Pairs the accounting cost-centre sample path with the resource of
                            ' the same base name.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Masters_Sample_Data.xlsx", My.Resources.E2T_Accounting_CostCentre_Masters_Sample_Data)
                        End If
                        ' No open is attempted if the file is still missing after the write.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Masters_Sample_Data.xlsx") = False Then
                        Else
                            ' Excel opens the per-user copy, so edits the user saves there are
                            ' what a later No answer reopens.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Masters_Sample_Data.xlsx")
                            ' This is the last assignment in the branch, so when both flags are
                            ' set the field ends naming this sample workbook.
                            openfilenametoactivate = "E2T_Accounting_CostCentre_Masters_Sample_Data"
                        End If
                    Catch ex As Exception
                        ' The error is only reported and control flow is unchanged, so the
                        ' attendance check and the masters Me.Dispose still run.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If

            ElseIf selectedModules.Contains("Accounting") = True And selectedModules.Contains("Cost Centres") = False And selectedModules.Contains("Bill-Wise") = True And selectedModules.Contains("Inventories") = False Then     '--Accounting && Bill Wise Open Masters Empty Template
                ' Accounting with bill-wise, without cost centres and inventories.
                If emptyTemp = True Then
                    ' Chosen for Accounting with Bill-Wise, with Cost Centres and Inventories
                    ' absent. Example: Accounting, Bill-Wise and Inventories together match no
                    ' masters branch, because every branch needs either Accounting or Inventories
                    ' to be missing.
                    Try
                        ' Local to this check.
                        Dim path As String = Nothing
                        ' With no active workbook this read throws, and the empty Catch treats the
                        ' template as not open.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target is E2T_Accounting_BillWise_Masters_Empty_Template.xlsx in the
                        ' per-user Templates folder, compared as a whole path.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Masters_Empty_Template.xlsx" Then
                            ' Base name only, the same form the open step records.
                            openfilenametoactivate = "E2T_Accounting_BillWise_Masters_Empty_Template"
                            ' Shown as information, and no Yes/No/Cancel prompt follows it.
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Exit Sub ends the whole method at this point.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' All file work for this template happens inside this one Try.
                    Try
                        ' Yes, No and Cancel are the only results this box returns, and each is
                        ' handled below.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' A fresh copy is produced only by deleting the stored file first.
                        If Tempdialogs = DialogResult.Yes Then
                            ' Tested first so that Delete is called only on a file File.Exists can
                            ' see.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Masters_Empty_Template.xlsx") = True Then
                                ' Deleting first is the only way this block replaces a stored
                                ' file, because the write below is skipped whenever a file exists.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Masters_Empty_Template.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel returns from the method without opening anything.
                            Exit Sub
                        End If

                        ' The resource copy is written only for a missing file.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Masters_Empty_Template.xlsx") = True Then
                        Else
                            ' Reached on a first call or after Yes. Hands the bill-wise
                            ' empty-template path and its resource to SavefromResources.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Masters_Empty_Template.xlsx", My.Resources.E2T_Accounting_BillWise_Masters_Empty_Template)
                        End If
                        ' The open depends on the file existing after the write.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Masters_Empty_Template.xlsx") = False Then
                        Else
                            ' If Excel throws here, the assignment below is skipped and the Catch
                            ' shows the message.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Masters_Empty_Template.xlsx")
                            ' Updated only after Open has returned.
                            openfilenametoactivate = "E2T_Accounting_BillWise_Masters_Empty_Template"
                        End If
                    Catch ex As Exception
                        ' When SampleData is True, the bill-wise sample block still runs after
                        ' this message.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If


                ' Sample data for accounting with bill-wise.
                If SampleData = True Then
                    ' The same check as for the empty template, now made against
                    ' E2T_Accounting_BillWise_Masters_Sample_Data.xlsx.
                    Try
                        Dim path As String = Nothing
                        ' Only Excel's active workbook is read.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' Exact full-path match against the active workbook only.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Masters_Sample_Data.xlsx" Then
                            ' Set even though nothing is opened, so the field names the sample
                            ' file already in front.
                            openfilenametoactivate = "E2T_Accounting_BillWise_Masters_Sample_Data"
                            ' No prompt follows this message.
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves the whole method, so no attendance workbook is opened in this
                            ' call even if chk_Attendance is checked.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors from here on are reported in the Catch, unlike the silent check
                    ' above.
                    Try
                        ' Closing the box returns Cancel, which ends the method.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes replaces the stored sample workbook with the resource version.
                        If Tempdialogs = DialogResult.Yes Then
                            ' When no stored file exists, Yes changes nothing and a new copy is
                            ' written below.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Masters_Sample_Data.xlsx") = True Then
                                ' A locked or read-only file makes Delete throw. The Catch reports
                                ' it and neither copy is opened.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Masters_Sample_Data.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel stops this and every later block.
                            Exit Sub
                        End If

                        ' Keeps an existing file untouched.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Masters_Sample_Data.xlsx") = True Then
                        Else
                            ' Hands the bill-wise sample path and the resource of the same base
                            ' name to SavefromResources.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Masters_Sample_Data.xlsx", My.Resources.E2T_Accounting_BillWise_Masters_Sample_Data)
                        End If
                        ' Guards the open against a missing file.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Masters_Sample_Data.xlsx") = False Then
                        Else
                            ' Opens from the per-user folder, so saved edits stay there until a
                            ' later Yes deletes them.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Masters_Sample_Data.xlsx")
                            ' With both flags set, this is the last value written in this branch.
                            openfilenametoactivate = "E2T_Accounting_BillWise_Masters_Sample_Data"
                        End If
                    Catch ex As Exception
                        ' The attendance check and the masters Me.Dispose still follow this
                        ' message.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If


            ElseIf selectedModules.Contains("Accounting") = True And selectedModules.Contains("Cost Centres") = True And selectedModules.Contains("Bill-Wise") = True And selectedModules.Contains("Inventories") = False Then   '--Accounting && Cost Center && Bill Wise Open Masters Empty Template
                ' Accounting with both cost centres and bill-wise, without inventories.
                If emptyTemp = True Then
                    ' Chosen when Accounting, Cost Centres and Bill-Wise are all selected and
                    ' Inventories is not. Only membership is tested, so the order in which the
                    ' modules were picked does not matter.
                    Try
                        Dim path As String = Nothing
                        ' Throws when Excel has no active workbook, and the Catch below swallows
                        ' it.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target is
                        ' E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template.xlsx, with
                        ' "CostCentre" before "BillWise" in the name.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template.xlsx" Then
                            ' The same base name the open step below stores.
                            openfilenametoactivate = "E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template"
                            ' Information only; nothing on disk changes.
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves the method, skipping the sample and attendance blocks.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Prompt, delete, write and open all stop at the first exception in this Try.
                    Try
                        ' This single answer decides whether the stored copy is deleted, kept or
                        ' the method ends.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes deletes the stored copy so that the resource version is written
                        ' below.
                        If Tempdialogs = DialogResult.Yes Then
                            ' Only a file File.Exists can see is deleted.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template.xlsx") = True Then
                                ' Throws for a locked or read-only file. The old copy then stays
                                ' and this block opens nothing.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method.
                            Exit Sub
                        End If

                        ' Writes from resources only when the file is absent.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template.xlsx") = True Then
                        Else
                            ' Pairs this combined empty-template path with its resource of the
                            ' same base name.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template.xlsx", My.Resources.E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template)
                        End If
                        ' The open runs only if the file now exists.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template.xlsx") = False Then
                        Else
                            ' Makes this workbook active, and the sample block below then compares
                            ' against it.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template.xlsx")
                            ' Set only after a successful open.
                            openfilenametoactivate = "E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template"
                        End If
                    Catch ex As Exception
                        ' When SampleData is True, the combined sample block still follows.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If

                ' Sample data for accounting with cost centres and bill-wise.
                If SampleData = True Then
                    ' With both flags set, the combined empty template opened above is active
                    ' here, so this check does not match and the prompt follows.
                    Try
                        Dim path As String = Nothing
                        ' Reads the active workbook's full path, or throws when there is none.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target is
                        ' E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data.xlsx in the
                        ' per-user folder.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data.xlsx" Then
                            ' The field names this workbook even though it is not reopened.
                            openfilenametoactivate = "E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data"
                            ' No prompt and no file change follow.
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves the method, so the attendance check and the masters
                            ' Me.Dispose are skipped.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Reports its own errors, unlike the check above.
                    Try
                        ' Esc or the close button gives Cancel.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes discards saved edits in the stored sample copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' A missing file makes Yes behave like No.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data.xlsx") = True Then
                                ' Throws for a locked or read-only file, and the Catch then skips
                                ' the open.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method.
                            Exit Sub
                        End If

                        ' An existing file is reused as is.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data.xlsx") = True Then
                        Else
                            ' Pairs the combined sample path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data.xlsx", My.Resources.E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data)
                        End If
                        ' No file means no open.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data.xlsx") = False Then
                        Else
                            ' Any Excel error here skips the assignment below.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data.xlsx")
                            ' The last value written by this branch when both flags are set.
                            openfilenametoactivate = "E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data"
                        End If
                    Catch ex As Exception
                        ' Execution continues with the attendance check.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If


            ElseIf selectedModules.Contains("Inventories") = True And selectedModules.Contains("Cost Centres") = False And selectedModules.Contains("Bill-Wise") = False And selectedModules.Contains("Accounting") = False Then        '--Inventory Only open Masters Empty Template
                ' Inventories alone, with no accounting, cost centres or bill-wise.
                If emptyTemp = True Then
                    ' Chosen when Inventories is the only one of the four modules selected. Adding
                    ' Accounting to that selection makes it match no masters branch, while adding
                    ' Cost Centres or Bill-Wise moves it to the inventory branches below.
                    Try
                        Dim path As String = Nothing
                        ' A read with no active workbook throws and is swallowed.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target is E2T_Inventories_Masters_Empty_Template.xlsx. Every
                        ' inventory file name starts with "E2T_Inventories_".
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Empty_Template.xlsx" Then
                            ' The same base name the open step stores.
                            openfilenametoactivate = "E2T_Inventories_Masters_Empty_Template"
                            ' Information only; the method ends right after it.
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Stops the whole method.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors from the prompt onwards are reported by this Try's Catch.
                    Try
                        ' The answer is read once.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes forces a fresh copy from resources.
                        If Tempdialogs = DialogResult.Yes Then
                            ' Delete is tried only on a file File.Exists can see.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Empty_Template.xlsx") = True Then
                                ' Throws if Excel holds the file open or the file is read-only.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Empty_Template.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method.
                            Exit Sub
                        End If

                        ' The resource copy is written only if no file exists.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Empty_Template.xlsx") = True Then
                        Else
                            ' Reached on a first call or after Yes, with the inventory
                            ' empty-template path and its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Empty_Template.xlsx", My.Resources.E2T_Inventories_Masters_Empty_Template)
                        End If
                        ' The open is guarded by the file's existence.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Empty_Template.xlsx") = False Then
                        Else
                            ' Any Excel error here skips the assignment below.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Empty_Template.xlsx")
                            ' Updated only after a successful open.
                            openfilenametoactivate = "E2T_Inventories_Masters_Empty_Template"
                        End If
                    Catch ex As Exception
                        ' When SampleData is True, the inventory sample block still runs.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If


                ' Sample data for inventories alone.
                If SampleData = True Then
                    ' With both flags set, the inventory empty template opened above is active, so
                    ' no match is found and the prompt follows.
                    Try
                        Dim path As String = Nothing
                        ' Throws when there is no active workbook, and the empty Catch swallows
                        ' it.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' Exact path match against the active workbook.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Sample_Data.xlsx" Then
                            ' Set even though the workbook is not reopened.
                            openfilenametoactivate = "E2T_Inventories_Masters_Sample_Data"
                            ' No prompt follows.
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves the method, so the attendance check and the masters
                            ' Me.Dispose are skipped.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Reports failures, unlike the silent check.
                    Try
                        ' Closing the box counts as Cancel.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes replaces the stored sample copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' A missing file makes Yes act like No.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Sample_Data.xlsx") = True Then
                                ' A locked or read-only file makes this throw, and this block then
                                ' opens nothing.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Sample_Data.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method.
                            Exit Sub
                        End If

                        ' An existing file is kept.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Sample_Data.xlsx") = True Then
                        Else
                            ' Pairs the inventory sample path with the resource of the same base
                            ' name.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Sample_Data.xlsx", My.Resources.E2T_Inventories_Masters_Sample_Data)
                        End If
                        ' The open is skipped when the file is missing.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Sample_Data.xlsx") = False Then
                        Else
                            ' Opens the per-user copy that a later No answer reuses.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Sample_Data.xlsx")
                            ' When both flags are set, this ends as the branch's last value.
                            openfilenametoactivate = "E2T_Inventories_Masters_Sample_Data"
                        End If
                    Catch ex As Exception
                        ' The attendance check and the masters Me.Dispose still follow.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If


            ElseIf selectedModules.Contains("Inventories") = True And selectedModules.Contains("Cost Centres") = True And selectedModules.Contains("Bill-Wise") = False And selectedModules.Contains("Accounting") = False Then    '--Inventory && Cost Centre open Masters Empty Template
                ' Inventories with cost centres. The inventory file names use the plural
                ' "CostCentres".
                If emptyTemp = True Then
                    ' Chosen for Inventories with Cost Centres, with Bill-Wise and Accounting
                    ' absent.
                    Try
                        Dim path As String = Nothing
                        ' Reads the active workbook only; a throw here is swallowed.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target is E2T_Inventories_CostCentres_Masters_Empty_Template.xlsx.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Empty_Template.xlsx" Then
                            ' The same base name the open step stores.
                            openfilenametoactivate = "E2T_Inventories_CostCentres_Masters_Empty_Template"
                            ' Information only.
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves the method entirely.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' The prompt and file steps stop at the first exception.
                    Try
                        ' The answer is read once.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes deletes the stored copy first.
                        If Tempdialogs = DialogResult.Yes Then
                            ' Only an existing file is deleted.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Empty_Template.xlsx") = True Then
                                ' Throws for a file locked by Excel or a read-only file.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Empty_Template.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method.
                            Exit Sub
                        End If

                        ' Writes from resources only when the file is absent.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Empty_Template.xlsx") = True Then
                        Else
                            ' The resource name uses the plural "CostCentres", like the file name
                            ' it is paired with.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Empty_Template.xlsx", My.Resources.E2T_Inventories_CostCentres_Masters_Empty_Template)
                        End If
                        ' The open runs only if the file exists.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Empty_Template.xlsx") = False Then
                        Else
                            ' An Excel error here skips the assignment below.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Empty_Template.xlsx")
                            ' Set only after a successful open.
                            openfilenametoactivate = "E2T_Inventories_CostCentres_Masters_Empty_Template"
                        End If
                    Catch ex As Exception
                        ' When SampleData is True, the sample block still runs.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If

                ' Sample data for inventories with cost centres.
                If SampleData = True Then
                    ' With both flags set, the empty template opened above is the active workbook
                    ' during this check.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                        ' Only the active workbook's full path is compared.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Sample_Data.xlsx" Then
                            ' Set even though nothing is opened.
                            openfilenametoactivate = "E2T_Inventories_CostCentres_Masters_Sample_Data"
                            ' No prompt follows.
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves the method before the attendance check and the masters
                            ' Me.Dispose.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try
                    ' Follows the check's Try directly, and its errors are reported.
                    Try
                        ' Closing the box gives Cancel.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes discards the stored sample copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' With no file, Yes and No take the same steps.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Sample_Data.xlsx") = True Then
                                ' Throws for a locked or read-only file.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Sample_Data.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method.
                            Exit Sub
                        End If

                        ' An existing copy is reused.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Sample_Data.xlsx") = True Then
                        Else
                            ' Pairs the plural cost-centres sample path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Sample_Data.xlsx", My.Resources.E2T_Inventories_CostCentres_Masters_Sample_Data)
                        End If
                        ' Guards the open.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Sample_Data.xlsx") = False Then
                        Else
                            ' Opens the per-user copy, so saved edits return on a later No.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Sample_Data.xlsx")
                            ' The last value written in this branch.
                            openfilenametoactivate = "E2T_Inventories_CostCentres_Masters_Sample_Data"
                        End If
                    Catch ex As Exception
                        ' Continues to the attendance check after the message.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If

            ElseIf selectedModules.Contains("Inventories") = True And selectedModules.Contains("Cost Centres") = False And selectedModules.Contains("Bill-Wise") = True And selectedModules.Contains("Accounting") = False Then    '--Inventory && Bill Wise open Masters Empty Template
                ' Inventories with bill-wise, without cost centres.
                If emptyTemp = True Then
                    ' Chosen for Inventories with Bill-Wise, without Cost Centres or Accounting.
                    ' This branch also disposes the form before the attendance check runs.
                    Try
                        Dim path As String = Nothing
                        ' Throws when there is no active workbook, and the Catch swallows it.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target is E2T_Inventories_BillWise_Masters_Empty_Template.xlsx.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Masters_Empty_Template.xlsx" Then
                            ' The same base name the open step stores.
                            openfilenametoactivate = "E2T_Inventories_BillWise_Masters_Empty_Template"
                            ' Information only.
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Exit Sub here also skips the Me.Dispose() at the end of this branch.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors from here on are reported.
                    Try
                        ' The answer is read once.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes forces a fresh copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' Delete runs only when File.Exists sees the file.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Masters_Empty_Template.xlsx") = True Then
                                ' Throws for a locked or read-only file.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Masters_Empty_Template.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method without disposing the form.
                            Exit Sub
                        End If

                        ' The resource copy is written only for a missing file.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Masters_Empty_Template.xlsx") = True Then
                        Else
                            ' Pairs the inventory bill-wise path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Masters_Empty_Template.xlsx", My.Resources.E2T_Inventories_BillWise_Masters_Empty_Template)
                        End If
                        ' The open depends on the file existing.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Masters_Empty_Template.xlsx") = False Then
                        Else
                            ' Excel errors here skip the assignment below.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Masters_Empty_Template.xlsx")
                            ' Set after a successful open.
                            openfilenametoactivate = "E2T_Inventories_BillWise_Masters_Empty_Template"
                        End If
                    Catch ex As Exception
                        ' The sample block, the branch's Me.Dispose and the attendance check still
                        ' follow.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If

                ' Sample data for inventories with bill-wise.
                If SampleData = True Then
                    ' With both flags set, the empty template just opened is the active workbook
                    ' here.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                        ' Exact full-path match.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Masters_Sample_Data.xlsx" Then
                            ' Set even though nothing is opened.
                            openfilenametoactivate = "E2T_Inventories_BillWise_Masters_Sample_Data"
                            ' No prompt follows.
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves before the branch's Me.Dispose, so this method does not
                            ' dispose the form.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors here are reported.
                    Try
                        ' Closing the box counts as Cancel.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes replaces the stored sample copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' With no file, Yes acts like No.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Masters_Sample_Data.xlsx") = True Then
                                ' A locked or read-only file makes this throw.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Masters_Sample_Data.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method.
                            Exit Sub
                        End If

                        ' An existing file is kept.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Masters_Sample_Data.xlsx") = True Then
                        Else
                            ' Pairs this sample path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Masters_Sample_Data.xlsx", My.Resources.E2T_Inventories_BillWise_Masters_Sample_Data)
                        End If
                        ' Guards the open.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Masters_Sample_Data.xlsx") = False Then
                        Else
                            ' Opens the per-user copy.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Masters_Sample_Data.xlsx")
                            ' The last value before the branch's Me.Dispose, unless the attendance
                            ' block opens another workbook afterwards.
                            openfilenametoactivate = "E2T_Inventories_BillWise_Masters_Sample_Data"
                        End If
                    Catch ex As Exception
                        ' After this, the branch disposes the form and goes on to the attendance
                        ' check.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
                ' The form is disposed once both flag blocks have run for this combination.
                ' Execution still continues to the attendance check below in the same call.
                Me.Dispose()
            ElseIf selectedModules.Contains("Inventories") = True And selectedModules.Contains("Cost Centres") = True And selectedModules.Contains("Bill-Wise") = True And selectedModules.Contains("Accounting") = False Then   '--Inventory && Bill Wise && Cost Centre open Masters Empty Template
                ' Inventories with cost centres and bill-wise, without accounting.
                If emptyTemp = True Then
                    ' Chosen when Inventories, Cost Centres and Bill-Wise are selected and
                    ' Accounting is not. Like the inventory bill-wise branch, it disposes the form
                    ' before the attendance check, and the masters Me.Dispose after attendance
                    ' then runs again in the same call.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target has "CostCentres" followed by "BillWise" in its name.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template.xlsx" Then
                            ' The same base name the open step stores.
                            openfilenametoactivate = "E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template"
                            ' Information only.
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves the method before the dispose below.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors from here on are reported.
                    Try
                        ' The answer is read once.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes deletes the stored copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' Only a visible file is deleted.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template.xlsx") = True Then
                                ' Throws for a locked or read-only file.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method.
                            Exit Sub
                        End If

                        ' Writes only when the file is absent.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template.xlsx") = True Then
                        Else
                            ' Pairs this combined path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template.xlsx", My.Resources.E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template)
                        End If
                        ' The open runs only if the file exists.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template.xlsx") = False Then
                        Else
                            ' Excel errors skip the assignment below.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template.xlsx")
                            ' Set after a successful open.
                            openfilenametoactivate = "E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template"
                        End If
                    Catch ex As Exception
                        ' The sample block and the branch's Me.Dispose still follow.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If


                ' Sample data for inventories with cost centres and bill-wise.
                If SampleData = True Then
                    ' With both flags set, the empty template just opened is active here.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                        ' Only the active workbook is compared.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data.xlsx" Then
                            ' Set even though nothing is opened.
                            openfilenametoactivate = "E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data"
                            ' No prompt follows.
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves before both Me.Dispose calls on this path.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors here are reported.
                    Try
                        ' Closing the box gives Cancel.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes replaces the stored sample copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' With no file, Yes acts like No.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data.xlsx") = True Then
                                ' A locked or read-only file makes this throw.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method.
                            Exit Sub
                        End If

                        ' An existing file is reused.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data.xlsx") = True Then
                        Else
                            ' Pairs the combined sample path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data.xlsx", My.Resources.E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data)
                        End If
                        ' Guards the open.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data.xlsx") = False Then
                        Else
                            ' Opens the per-user copy.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data.xlsx")
                            ' The last value written by this branch.
                            openfilenametoactivate = "E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data"
                        End If
                    Catch ex As Exception
                        ' The branch's Me.Dispose and the attendance check follow.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
                ' Disposes the form after this combination. The attendance check still runs
                ' afterwards in this call.
                Me.Dispose()


            End If
            ' Attendance is checked independently of the module branches above. It can open a
            ' second workbook in the same call, unless one of the blocks above has already left
            ' the method with Exit Sub.
            If chk_Attendance.Checked = True Then   '--Attendance on Masters Empty Template
                ' Empty attendance masters template.
                If emptyTemp = True Then
                    ' Runs after any module branch, or after none. Example: Accounting and
                    ' Inventories both selected with chk_Attendance checked match no module
                    ' branch, so this block opens only E2T_Attendance_Masters_Empty_Template.
                    Try
                        Dim path As String = Nothing
                        ' The active workbook here may be one that a module block opened moments
                        ' ago in this same call.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target is E2T_Attendance_Masters_Empty_Template.xlsx.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Empty_Template.xlsx" Then
                            ' The same base name as the open step records.
                            openfilenametoactivate = "E2T_Attendance_Masters_Empty_Template"
                            ' Information only.
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves the method, so the sample block and the dispose below do not
                            ' run.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' When a module workbook was already opened above, this is a second prompt in
                    ' the same call.
                    Try
                        ' Closing the box ends the method and leaves any module workbook opened
                        ' above in place.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes forces a fresh attendance copy from resources.
                        If Tempdialogs = DialogResult.Yes Then
                            ' Only a visible file is deleted.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Empty_Template.xlsx") = True Then
                                ' Throws for a locked or read-only file.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Empty_Template.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method.
                            Exit Sub
                        End If

                        ' The resource copy is written only if the file is missing.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Empty_Template.xlsx") = True Then
                        Else
                            ' Pairs the attendance empty-template path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Empty_Template.xlsx", My.Resources.E2T_Attendance_Masters_Empty_Template)
                        End If
                        ' The open is guarded by the file's existence.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Empty_Template.xlsx") = False Then
                        Else
                            ' Becomes the active workbook, after any module workbook opened
                            ' earlier in the call.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Empty_Template.xlsx")
                            ' Overwrites a module workbook's name, so the field ends naming the
                            ' attendance template.
                            openfilenametoactivate = "E2T_Attendance_Masters_Empty_Template"
                        End If
                    Catch ex As Exception
                        ' The attendance sample block and the masters Me.Dispose still follow.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If


                ' Sample attendance data for masters.
                If SampleData = True Then

                    ' With both flags set, the attendance empty template opened above is active
                    ' here.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                        ' Exact path match against the active workbook.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Sample_Data.xlsx" Then
                            ' Set even though nothing is opened.
                            openfilenametoactivate = "E2T_Attendance_Masters_Sample_Data"
                            ' Uses the masters wording.
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves the method, so the masters Me.Dispose after this block is
                            ' skipped.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors here are reported.
                    Try
                        ' Closing the box gives Cancel.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes replaces the stored attendance sample.
                        If Tempdialogs = DialogResult.Yes Then
                            ' With no file, Yes acts like No.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Sample_Data.xlsx") = True Then
                                ' A locked or read-only file makes this throw.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Sample_Data.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method.
                            Exit Sub
                        End If

                        ' An existing file is kept.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Sample_Data.xlsx") = True Then
                        Else
                            ' Pairs the attendance sample path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Sample_Data.xlsx", My.Resources.E2T_Attendance_Masters_Sample_Data)
                        End If
                        ' Guards the open.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Sample_Data.xlsx") = False Then
                        Else
                            ' Opens the per-user copy.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Sample_Data.xlsx")
                            ' When this open succeeds, this is the last value set in a masters
                            ' call.
                            openfilenametoactivate = "E2T_Attendance_Masters_Sample_Data"
                        End If
                    Catch ex As Exception
                        ' Only the masters Me.Dispose remains after this message.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
            End If
            ' The form is disposed after the attendance blocks, whether or not the attendance box
            ' is checked. When an earlier Exit Sub fired, it is not disposed by this method.
            Me.Dispose()

        ElseIf TypeOfTemplates = "Vouchers" Then
            ' Vouchers use the same module rules as masters. Selecting both Accounting and
            ' Inventories matches no branch here either.
            If selectedModules.Contains("Accounting") = True And selectedModules.Contains("Cost Centres") = False And selectedModules.Contains("Bill-Wise") = False And selectedModules.Contains("Inventories") = False Then  '--Accounting Open Vouchers Empty Template
                ' Empty accounting vouchers template.
                If emptyTemp = True Then
                    ' The voucher branches test the same module combinations as masters, but
                    ' target names containing "_Vouchers_" and report "Vouchers template already
                    ' opened." Example: Accounting alone opens
                    ' E2T_Accounting_Vouchers_Empty_Template.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target is E2T_Accounting_Vouchers_Empty_Template.xlsx.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Vouchers_Empty_Template.xlsx" Then
                            ' The same base name the open step stores.
                            openfilenametoactivate = "E2T_Accounting_Vouchers_Empty_Template"
                            ' Information only.
                            MessageBox.Show("Vouchers template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves the method; the dispose and attendance blocks are skipped.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors from here on are reported.
                    Try
                        ' The answer is read once.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes deletes the stored copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' Only a visible file is deleted.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Vouchers_Empty_Template.xlsx") = True Then
                                ' Throws for a locked or read-only file.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Vouchers_Empty_Template.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method.
                            Exit Sub
                        End If

                        ' Writes from resources only when the file is absent.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Vouchers_Empty_Template.xlsx") = True Then
                        Else
                            ' Pairs the accounting voucher empty-template path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Accounting_Vouchers_Empty_Template)
                        End If
                        ' The open runs only if the file exists.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Vouchers_Empty_Template.xlsx") = False Then
                        Else
                            ' Excel errors skip the assignment below.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Vouchers_Empty_Template.xlsx")
                            ' Set after a successful open.
                            openfilenametoactivate = "E2T_Accounting_Vouchers_Empty_Template"
                        End If
                    Catch ex As Exception
                        ' The sample block, the branch's Me.Dispose and the attendance check still
                        ' follow.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If


                ' Sample accounting vouchers.
                If SampleData = True Then
                    ' With both flags set, the empty voucher template opened above is active here.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' Exact full-path match.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Vouchers_Sample_Data.xlsx" Then
                            ' Set even though nothing is opened.
                            openfilenametoactivate = "E2T_Accounting_Vouchers_Sample_Data"
                            ' Uses the voucher wording.
                            MessageBox.Show("Vouchers template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves before the branch's Me.Dispose, so this method does not
                            ' dispose the form.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors here are reported.
                    Try
                        ' Closing the box gives Cancel.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes replaces the stored sample copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' With no file, Yes acts like No.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Vouchers_Sample_Data.xlsx") = True Then
                                ' A locked or read-only file makes this throw.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Vouchers_Sample_Data.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method.
                            Exit Sub
                        End If

                        ' An existing file is kept.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Vouchers_Sample_Data.xlsx") = True Then
                        Else
                            ' Pairs the voucher sample path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Accounting_Vouchers_Sample_Data)
                        End If
                        ' Guards the open.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Vouchers_Sample_Data.xlsx") = False Then
                        Else
                            ' Opens the per-user copy.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Vouchers_Sample_Data.xlsx")
                            ' The last value in this call unless the attendance block opens
                            ' another workbook.
                            openfilenametoactivate = "E2T_Accounting_Vouchers_Sample_Data"
                        End If
                    Catch ex As Exception
                        ' The branch's Me.Dispose and the attendance check follow.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
                ' The form is disposed here. The attendance voucher check below still runs.
                Me.Dispose()
            ElseIf selectedModules.Contains("Accounting") = True And selectedModules.Contains("Cost Centres") = True And selectedModules.Contains("Bill-Wise") = False And selectedModules.Contains("Inventories") = False Then   '--Accounting && Cost Centre Open Vouchers Empty Template
                ' Accounting vouchers with cost centres.
                If emptyTemp = True Then
                    ' Voucher branch for Accounting with Cost Centres, without Bill-Wise or
                    ' Inventories.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target uses the singular "CostCentre", like the accounting masters
                        ' names.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Vouchers_Empty_Template.xlsx" Then
                            ' The same base name the open step stores.
                            openfilenametoactivate = "E2T_Accounting_CostCentre_Vouchers_Empty_Template"
                            ' Uses the voucher wording.
                            MessageBox.Show("Vouchers template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves before the branch's Me.Dispose and the attendance check.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors from here on are reported.
                    Try
                        ' The answer is read once.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes forces a fresh copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' Only a visible file is deleted.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Vouchers_Empty_Template.xlsx") = True Then
                                ' Throws for a locked or read-only file.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Vouchers_Empty_Template.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method.
                            Exit Sub
                        End If

                        ' The resource copy is written only for a missing file.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Vouchers_Empty_Template.xlsx") = True Then
                        Else
                            ' Pairs the cost-centre voucher path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Accounting_CostCentre_Vouchers_Empty_Template)
                        End If
                        ' The open depends on the file existing.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Vouchers_Empty_Template.xlsx") = False Then
                        Else
                            ' Excel errors skip the assignment below.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Vouchers_Empty_Template.xlsx")
                            ' Set after a successful open.
                            openfilenametoactivate = "E2T_Accounting_CostCentre_Vouchers_Empty_Template"
                        End If
                    Catch ex As Exception
                        ' When SampleData is True, the sample block follows.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If


                ' Sample data for accounting vouchers with cost centres.
                If SampleData = True Then
                    ' With both flags set, the empty template opened above is active here.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target is E2T_Accounting_CostCentre_Vouchers_Sample_Data.xlsx.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Vouchers_Sample_Data.xlsx" Then
                            ' Set even though nothing is opened.
                            openfilenametoactivate = "E2T_Accounting_CostCentre_Vouchers_Sample_Data"
                            ' Uses the voucher wording.
                            MessageBox.Show("Vouchers template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves the method before the branch's Me.Dispose.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors here are reported.
                    Try
                        ' Closing the box gives Cancel.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes replaces the stored sample copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' With no file, Yes acts like No.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Vouchers_Sample_Data.xlsx") = True Then
                                ' A locked or read-only file makes this throw.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Vouchers_Sample_Data.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel here ends the method before the branch's Me.Dispose, so a
                            ' voucher call ended this way leaves the form undisposed by this
                            ' method.
                            Exit Sub
                        End If

                        ' An existing file is reused.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Vouchers_Sample_Data.xlsx") = True Then
                        Else
                            ' Pairs the cost-centre voucher sample path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Accounting_CostCentre_Vouchers_Sample_Data)
                        End If
                        ' Tested again so that only a file that now exists is opened.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Vouchers_Sample_Data.xlsx") = False Then
                        Else
                            ' Opens the per-user copy.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_Vouchers_Sample_Data.xlsx")
                            ' The last value in this branch.
                            openfilenametoactivate = "E2T_Accounting_CostCentre_Vouchers_Sample_Data"
                        End If
                    Catch ex As Exception
                        ' The branch's Me.Dispose and the attendance check follow.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
                ' Disposes the form before the attendance check.
                Me.Dispose()
            ElseIf selectedModules.Contains("Accounting") = True And selectedModules.Contains("Cost Centres") = False And selectedModules.Contains("Bill-Wise") = True And selectedModules.Contains("Inventories") = False Then    '--Accounting && bill wise open Vouchers Empty Template
                ' Accounting vouchers with bill-wise.
                If emptyTemp = True Then
                    ' Voucher branch for Accounting with Bill-Wise, without Cost Centres or
                    ' Inventories.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target is E2T_Accounting_BillWise_Vouchers_Empty_Template.xlsx.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Vouchers_Empty_Template.xlsx" Then
                            ' The same base name the open step stores.
                            openfilenametoactivate = "E2T_Accounting_BillWise_Vouchers_Empty_Template"
                            ' Uses the voucher wording.
                            MessageBox.Show("Vouchers template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves before the branch's Me.Dispose and the attendance check.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors from here on are reported.
                    Try
                        ' The answer is read once.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes deletes the stored copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' Only a visible file is deleted.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Vouchers_Empty_Template.xlsx") = True Then
                                ' Throws for a locked or read-only file.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Vouchers_Empty_Template.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method with no file changed.
                            Exit Sub
                        End If

                        ' Writes only when the file is absent.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Vouchers_Empty_Template.xlsx") = True Then
                        Else
                            ' Pairs the bill-wise voucher path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Accounting_BillWise_Vouchers_Empty_Template)
                        End If
                        ' Tested again so that only an existing file is opened.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Vouchers_Empty_Template.xlsx") = False Then
                        Else
                            ' Excel errors skip the assignment below.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Vouchers_Empty_Template.xlsx")
                            ' Set after a successful open.
                            openfilenametoactivate = "E2T_Accounting_BillWise_Vouchers_Empty_Template"
                        End If
                    Catch ex As Exception
                        ' When SampleData is True, the sample block follows.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If


                ' Sample data for accounting vouchers with bill-wise.
                If SampleData = True Then
                    ' With both flags set, the empty template opened above is active here.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target is E2T_Accounting_BillWise_Vouchers_Sample_Data.xlsx.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Vouchers_Sample_Data.xlsx" Then
                            ' Set even though nothing is opened.
                            openfilenametoactivate = "E2T_Accounting_BillWise_Vouchers_Sample_Data"
                            ' Uses the voucher wording.
                            MessageBox.Show("Vouchers template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves before the branch's Me.Dispose.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors here are reported.
                    Try
                        ' Closing the box gives Cancel.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes replaces the stored sample copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' With no file, Yes acts like No.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Vouchers_Sample_Data.xlsx") = True Then
                                ' A locked or read-only file makes this throw.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Vouchers_Sample_Data.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method, and any empty template opened above stays
                            ' open.
                            Exit Sub
                        End If

                        ' An existing file means a No answer keeps the user's saved sample.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Vouchers_Sample_Data.xlsx") = True Then
                        Else
                            ' Pairs the bill-wise voucher sample path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Accounting_BillWise_Vouchers_Sample_Data)
                        End If
                        ' Tested again so that only an existing file is opened.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Vouchers_Sample_Data.xlsx") = False Then
                        Else
                            ' Opens the per-user copy.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_BillWise_Vouchers_Sample_Data.xlsx")
                            ' The last value in this branch.
                            openfilenametoactivate = "E2T_Accounting_BillWise_Vouchers_Sample_Data"
                        End If
                    Catch ex As Exception
                        ' The branch's Me.Dispose and the attendance check follow.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
                ' Disposes the form before the attendance check.
                Me.Dispose()
            ElseIf selectedModules.Contains("Accounting") = True And selectedModules.Contains("Cost Centres") = True And selectedModules.Contains("Bill-Wise") = True And selectedModules.Contains("Inventories") = False Then   '--Accounting && Cost && Bill wise open Vouchers Empty Template
                ' Accounting vouchers with cost centres and bill-wise.
                If emptyTemp = True Then
                    ' Voucher branch for Accounting, Cost Centres and Bill-Wise together, without
                    ' Inventories.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target is
                        ' E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template.xlsx.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template.xlsx" Then
                            ' The same base name the open step stores.
                            openfilenametoactivate = "E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template"
                            ' Uses the voucher wording.
                            MessageBox.Show("Vouchers template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves before the branch's Me.Dispose.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors from here on are reported.
                    Try
                        ' The answer is read once.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes forces a fresh copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' Only a visible file is deleted.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template.xlsx") = True Then
                                ' Throws for a locked or read-only file.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method with no file changed.
                            Exit Sub
                        End If

                        ' The resource copy is written only for a missing file.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template.xlsx") = True Then
                        Else
                            ' Pairs the combined voucher path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template)
                        End If
                        ' Tested again so that only an existing file is opened.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template.xlsx") = False Then
                        Else
                            ' Excel errors skip the assignment below.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template.xlsx")
                            ' Set after a successful open.
                            openfilenametoactivate = "E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template"
                        End If
                    Catch ex As Exception
                        ' When SampleData is True, the sample block follows.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If

                ' Sample data for this combination.
                If SampleData = True Then
                    ' With both flags set, the empty template opened above is active here.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target is
                        ' E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data.xlsx.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data.xlsx" Then
                            ' Set even though nothing is opened.
                            openfilenametoactivate = "E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data"
                            ' Uses the voucher wording.
                            MessageBox.Show("Vouchers template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves before the branch's Me.Dispose.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors here are reported.
                    Try
                        ' Closing the box gives Cancel.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes replaces the stored sample copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' With no file, Yes acts like No.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data.xlsx") = True Then
                                ' A locked or read-only file makes this throw.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method before the branch's Me.Dispose.
                            Exit Sub
                        End If

                        ' An existing file is opened as it stands, with the user's saved edits.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data.xlsx") = True Then
                        Else
                            ' Pairs the combined voucher sample path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data)
                        End If
                        ' Tested again so that only an existing file is opened.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data.xlsx") = False Then
                        Else
                            ' Opens the per-user copy.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data.xlsx")
                            ' The last value in this branch.
                            openfilenametoactivate = "E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data"
                        End If
                    Catch ex As Exception
                        ' The branch's Me.Dispose and the attendance check follow.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
                ' Disposes the form before the attendance check.
                Me.Dispose()
            ElseIf selectedModules.Contains("Inventories") = True And selectedModules.Contains("Cost Centres") = False And selectedModules.Contains("Bill-Wise") = False And selectedModules.Contains("Accounting") = False Then   '--Inventory Opne Vouchers Empty Template
                ' Inventory vouchers alone.
                If emptyTemp = True Then
                    ' Voucher branch for Inventories alone, with Accounting, Cost Centres and
                    ' Bill-Wise absent.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target is E2T_Inventories_Vouchers_Empty_Template.xlsx.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Vouchers_Empty_Template.xlsx" Then
                            ' The same base name the open step stores.
                            openfilenametoactivate = "E2T_Inventories_Vouchers_Empty_Template"
                            ' Uses the voucher wording.
                            MessageBox.Show("Vouchers template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves before the branch's Me.Dispose and the attendance check.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors from here on are reported.
                    Try
                        ' The answer is read once.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes deletes the stored copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' Only a visible file is deleted.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Vouchers_Empty_Template.xlsx") = True Then
                                ' Throws for a locked or read-only file.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Vouchers_Empty_Template.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method with no file changed.
                            Exit Sub
                        End If

                        ' Writes only when the file is absent.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Vouchers_Empty_Template.xlsx") = True Then
                        Else
                            ' Pairs the inventory voucher path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Inventories_Vouchers_Empty_Template)
                        End If
                        ' Tested again so that only an existing file is opened.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Vouchers_Empty_Template.xlsx") = False Then
                        Else
                            ' Excel errors skip the assignment below.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Vouchers_Empty_Template.xlsx")
                            ' Set after a successful open.
                            openfilenametoactivate = "E2T_Inventories_Vouchers_Empty_Template"
                        End If
                    Catch ex As Exception
                        ' When SampleData is True, the sample block follows.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If


                ' Sample inventory vouchers.
                If SampleData = True Then
                    ' With both flags set, the empty template opened above is active here.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target is E2T_Inventories_Vouchers_Sample_Data.xlsx.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Vouchers_Sample_Data.xlsx" Then
                            ' Set even though nothing is opened.
                            openfilenametoactivate = "E2T_Inventories_Vouchers_Sample_Data"
                            ' Uses the voucher wording.
                            MessageBox.Show("Vouchers template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves before the branch's Me.Dispose.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors here are reported.
                    Try
                        ' Closing the box gives Cancel.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes replaces the stored sample copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' With no file, Yes acts like No.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Vouchers_Sample_Data.xlsx") = True Then
                                ' A locked or read-only file makes this throw.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Vouchers_Sample_Data.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method before the branch's Me.Dispose.
                            Exit Sub
                        End If

                        ' An existing file is kept and opened.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Vouchers_Sample_Data.xlsx") = True Then
                        Else
                            ' Pairs the inventory voucher sample path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Inventories_Vouchers_Sample_Data)
                        End If
                        ' Tested again so that only an existing file is opened.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Vouchers_Sample_Data.xlsx") = False Then
                        Else
                            ' Opens the per-user copy.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Vouchers_Sample_Data.xlsx")
                            ' The last value in this branch.
                            openfilenametoactivate = "E2T_Inventories_Vouchers_Sample_Data"
                        End If
                    Catch ex As Exception
                        ' The branch's Me.Dispose and the attendance check follow.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
                ' Disposes the form before the attendance check.
                Me.Dispose()
            ElseIf selectedModules.Contains("Inventories") = True And selectedModules.Contains("Cost Centres") = True And selectedModules.Contains("Bill-Wise") = False And selectedModules.Contains("Accounting") = False Then    '--Inventory && cost centre open Voucher Empty Template
                ' Inventory vouchers with cost centres.
                If emptyTemp = True Then
                    ' Voucher branch for Inventories with Cost Centres; the file names use the
                    ' plural "CostCentres".
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target is E2T_Inventories_CostCentres_Vouchers_Empty_Template.xlsx.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Vouchers_Empty_Template.xlsx" Then
                            ' The same base name the open step stores.
                            openfilenametoactivate = "E2T_Inventories_CostCentres_Vouchers_Empty_Template"
                            ' Uses the voucher wording.
                            MessageBox.Show("Vouchers template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves before the branch's Me.Dispose.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors from here on are reported.
                    Try
                        ' The answer is read once.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes forces a fresh copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' Only a visible file is deleted.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Vouchers_Empty_Template.xlsx") = True Then
                                ' Throws for a locked or read-only file.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Vouchers_Empty_Template.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method with no file changed.
                            Exit Sub
                        End If

                        ' An existing file is kept, which is how a No answer reopens saved work.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Vouchers_Empty_Template.xlsx") = True Then
                        Else
                            ' Pairs the plural cost-centres voucher path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Inventories_CostCentres_Vouchers_Empty_Template)
                        End If
                        ' Tested again so that only an existing file is opened.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Vouchers_Empty_Template.xlsx") = False Then
                        Else
                            ' Excel errors skip the assignment below.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Vouchers_Empty_Template.xlsx")
                            ' Set after a successful open.
                            openfilenametoactivate = "E2T_Inventories_CostCentres_Vouchers_Empty_Template"
                        End If
                    Catch ex As Exception
                        ' When SampleData is True, the sample block follows.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If


                ' Sample data for inventory vouchers with cost centres.
                If SampleData = True Then
                    ' With both flags set, the empty template opened above is active here.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                        ' The target is E2T_Inventories_CostCentres_Vouchers_Sample_Data.xlsx.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Vouchers_Sample_Data.xlsx" Then
                            ' Set even though nothing is opened.
                            openfilenametoactivate = "E2T_Inventories_CostCentres_Vouchers_Sample_Data"
                            ' Uses the voucher wording.
                            MessageBox.Show("Vouchers template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves before the branch's Me.Dispose.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors here are reported.
                    Try
                        ' Closing the box gives Cancel.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes replaces the stored sample copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' With no file, Yes acts like No.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Vouchers_Sample_Data.xlsx") = True Then
                                ' A locked or read-only file makes this throw.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Vouchers_Sample_Data.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method before the branch's Me.Dispose.
                            Exit Sub
                        End If

                        ' An existing file is kept and opened.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Vouchers_Sample_Data.xlsx") = True Then
                        Else
                            ' Pairs the cost-centres voucher sample path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Inventories_CostCentres_Vouchers_Sample_Data)
                        End If
                        ' Tested again so that only an existing file is opened.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Vouchers_Sample_Data.xlsx") = False Then
                        Else
                            ' Opens the per-user copy.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Vouchers_Sample_Data.xlsx")
                            ' The last value in this branch.
                            openfilenametoactivate = "E2T_Inventories_CostCentres_Vouchers_Sample_Data"
                        End If
                    Catch ex As Exception
                        ' The branch's Me.Dispose and the attendance check follow.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
                ' Disposes the form before the attendance check.
                Me.Dispose()
            ElseIf selectedModules.Contains("Inventories") = True And selectedModules.Contains("Cost Centres") = False And selectedModules.Contains("Bill-Wise") = True And selectedModules.Contains("Accounting") = False Then  '--Inventory && Bill open Voucher Empty Template
                ' Inventory vouchers with bill-wise.
                If emptyTemp = True Then
                    ' Voucher branch for Inventories with Bill-Wise, without Cost Centres or
                    ' Accounting.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target is E2T_Inventories_BillWise_Vouchers_Empty_Template.xlsx.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Vouchers_Empty_Template.xlsx" Then
                            ' The same base name the open step stores.
                            openfilenametoactivate = "E2T_Inventories_BillWise_Vouchers_Empty_Template"
                            ' Uses the voucher wording.
                            MessageBox.Show("Vouchers template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves before the branch's Me.Dispose.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors from here on are reported.
                    Try
                        ' The answer is read once.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes deletes the stored copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' Only a visible file is deleted.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Vouchers_Empty_Template.xlsx") = True Then
                                ' Throws for a locked or read-only file.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Vouchers_Empty_Template.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method with no file changed.
                            Exit Sub
                        End If

                        ' An existing file is kept.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Vouchers_Empty_Template.xlsx") = True Then
                        Else
                            ' Pairs the inventory bill-wise voucher path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Inventories_BillWise_Vouchers_Empty_Template)
                        End If
                        ' Tested again so that only an existing file is opened.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Vouchers_Empty_Template.xlsx") = False Then
                        Else
                            ' Excel errors skip the assignment below.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Vouchers_Empty_Template.xlsx")
                            ' Set after a successful open.
                            openfilenametoactivate = "E2T_Inventories_BillWise_Vouchers_Empty_Template"
                        End If
                    Catch ex As Exception
                        ' When SampleData is True, the sample block follows.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If

                ' Sample data for inventory vouchers with bill-wise.
                If SampleData = True Then
                    ' With both flags set, the empty template opened above is active here.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                        ' The target is E2T_Inventories_BillWise_Vouchers_Sample_Data.xlsx.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Vouchers_Sample_Data.xlsx" Then
                            ' Set even though nothing is opened.
                            openfilenametoactivate = "E2T_Inventories_BillWise_Vouchers_Sample_Data"
                            ' Uses the voucher wording.
                            MessageBox.Show("Vouchers template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves before the branch's Me.Dispose.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors here are reported.
                    Try
                        ' Closing the box gives Cancel.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes replaces the stored sample copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' With no file, Yes acts like No.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Vouchers_Sample_Data.xlsx") = True Then
                                ' A locked or read-only file makes this throw.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Vouchers_Sample_Data.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method before the branch's Me.Dispose.
                            Exit Sub
                        End If

                        ' An existing file is kept and opened.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Vouchers_Sample_Data.xlsx") = True Then
                        Else
                            ' Pairs the inventory bill-wise voucher sample path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Inventories_BillWise_Vouchers_Sample_Data)
                        End If
                        ' Tested again so that only an existing file is opened.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Vouchers_Sample_Data.xlsx") = False Then
                        Else
                            ' Opens the per-user copy.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_BillWise_Vouchers_Sample_Data.xlsx")
                            ' The last value in this branch.
                            openfilenametoactivate = "E2T_Inventories_BillWise_Vouchers_Sample_Data"
                        End If
                    Catch ex As Exception
                        ' The branch's Me.Dispose and the attendance check follow.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try

                End If
                ' Disposes the form before the attendance check.
                Me.Dispose()
            ElseIf selectedModules.Contains("Inventories") = True And selectedModules.Contains("Cost Centres") = True And selectedModules.Contains("Bill-Wise") = True And selectedModules.Contains("Accounting") = False Then  '--Inventory  Cost,Bill  open Voucher Empty Template
                ' Inventory vouchers with cost centres and bill-wise.
                If emptyTemp = True Then
                    ' Voucher branch for Inventories, Cost Centres and Bill-Wise without
                    ' Accounting. It ends by restoring Excel settings instead of disposing the
                    ' form, so in this case the form is disposed in this call only if the
                    ' attendance box is checked.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target is
                        ' E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template.xlsx.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template.xlsx" Then
                            ' The same base name the open step stores.
                            openfilenametoactivate = "E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template"
                            ' Information only.
                            MessageBox.Show("Vouchers template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Exit Sub here also skips the settings restore at the end of this
                            ' branch.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors from here on are reported.
                    Try
                        ' The answer is read once.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes forces a fresh copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' Only a visible file is deleted.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template.xlsx") = True Then
                                ' Throws for a locked or read-only file.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel leaves before the Excel settings below are restored.
                            Exit Sub
                        End If

                        ' An existing file is kept.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template.xlsx") = True Then
                        Else
                            ' Pairs the combined inventory voucher path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template)
                        End If
                        ' Tested again so that only an existing file is opened.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template.xlsx") = False Then
                        Else
                            ' Excel errors skip the assignment below.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template.xlsx")
                            ' Set after a successful open.
                            openfilenametoactivate = "E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template"
                        End If
                    Catch ex As Exception
                        ' After this message the sample block runs, and then Excel's settings are
                        ' restored.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If


                ' Sample data for this combination.
                If SampleData = True Then
                    ' With both flags set, the empty template opened above is active here.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                        ' The target is
                        ' E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data.xlsx.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data.xlsx" Then
                            ' Set even though nothing is opened.
                            openfilenametoactivate = "E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data"
                            ' Uses the voucher wording.
                            MessageBox.Show("Vouchers template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves before the Excel settings below are restored.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors here are reported.
                    Try
                        ' Closing the box gives Cancel.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes replaces the stored sample copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' With no file, Yes acts like No.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data.xlsx") = True Then
                                ' A locked or read-only file makes this throw.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel also skips the settings restore below.
                            Exit Sub
                        End If

                        ' An existing file is kept and opened.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data.xlsx") = True Then
                        Else
                            ' Pairs the combined voucher sample path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data)
                        End If
                        ' Tested again so that only an existing file is opened.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data.xlsx") = False Then
                        Else
                            ' Opens the per-user copy.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data.xlsx")
                            ' The last value in this branch.
                            openfilenametoactivate = "E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data"
                        End If
                    Catch ex As Exception
                        ' The settings restore and the attendance check follow.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try

                End If
                ' Puts Excel's macro security back to the value held in lSecurity and turns screen
                ' updating, link-update prompts and alerts back on. This runs only after the
                ' inventories, cost centres and bill-wise vouchers combination.
                Globals.ThisAddIn.Application.AutomationSecurity = lSecurity
                ' Set to True outright rather than to a saved value, unlike AutomationSecurity, so
                ' Excel redraws normally after this branch whatever ScreenUpdating was before.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' With AskToUpdateLinks True, Excel asks before updating external links when a
                ' workbook that has them is opened later.
                Globals.ThisAddIn.Application.AskToUpdateLinks = True
                ' DisplayAlerts True brings back Excel's confirmation prompts, such as the save
                ' prompt when a changed workbook is closed.
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End If
            ' Attendance vouchers are checked after any module branch. This check runs even when a
            ' branch above has already disposed the form.
            If chk_Attendance.Checked = True Then  '--open attendance vouchers Empty Template
                ' Runs after any voucher branch or none, and in the inventory, cost-centre and
                ' bill-wise case it runs after the settings restore. Example: with Accounting and
                ' Inventories both selected, only attendance vouchers can open in this call.
                If emptyTemp = True Then
                    ' The active workbook here may be one that a voucher module block opened just
                    ' before.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' The target is E2T_Attendance_Vouchers_Empty_Template.xlsx.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Vouchers_Empty_Template.xlsx" Then
                            ' The same base name the open step stores.
                            openfilenametoactivate = "E2T_Attendance_Vouchers_Empty_Template"
                            ' Uses the voucher wording.
                            MessageBox.Show("Vouchers template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves the method before the dispose below.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' When a module workbook was already opened above, this is a second prompt in
                    ' the same call.
                    Try
                        ' Closing the box ends the method, so the Me.Dispose at the end of this
                        ' attendance block is skipped.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes forces a fresh attendance copy.
                        If Tempdialogs = DialogResult.Yes Then
                            ' Only a visible file is deleted.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Vouchers_Empty_Template.xlsx") = True Then
                                ' Throws for a locked or read-only file.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Vouchers_Empty_Template.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method.
                            Exit Sub
                        End If

                        ' The resource copy is written only for a missing file.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Vouchers_Empty_Template.xlsx") = True Then
                        Else
                            ' Pairs the attendance voucher path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Attendance_Vouchers_Empty_Template)
                        End If
                        ' The open depends on the file existing.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Vouchers_Empty_Template.xlsx") = False Then
                        Else
                            ' Becomes the active workbook, after any module workbook opened
                            ' earlier in the call.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Vouchers_Empty_Template.xlsx")
                            ' Overwrites a module workbook's name, so the field ends naming this
                            ' attendance template.
                            openfilenametoactivate = "E2T_Attendance_Vouchers_Empty_Template"
                        End If
                    Catch ex As Exception
                        ' The attendance sample block and this block's Me.Dispose still follow.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If


                ' Sample attendance vouchers.
                If SampleData = True Then

                    ' With both flags set, the attendance empty template opened above is active
                    ' here.
                    Try
                        Dim path As String = Nothing
                        ' Swallowed if it throws.
                        path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                        ' Exact full-path match against the active workbook.
                        If path = pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Vouchers_Sample_Data.xlsx" Then
                            ' Set even though nothing is opened.
                            openfilenametoactivate = "E2T_Attendance_Vouchers_Sample_Data"
                            ' Uses the voucher wording.
                            MessageBox.Show("Vouchers template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaves before the Me.Dispose that closes this attendance block.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Errors here are reported.
                    Try
                        ' Closing the box gives Cancel.
                        Dim Tempdialogs As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & Chr(13) & Chr(10) &
                                                                    " Click ""Yes"" to load fresh sample data." & Chr(13) & Chr(10) &
                                                                    " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' Yes replaces the stored attendance sample.
                        If Tempdialogs = DialogResult.Yes Then
                            ' With no file, Yes acts like No.
                            If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Vouchers_Sample_Data.xlsx") = True Then
                                ' A locked or read-only file makes this throw.
                                IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Vouchers_Sample_Data.xlsx")
                            End If

                        ElseIf Tempdialogs = DialogResult.No Then
                        ElseIf Tempdialogs = DialogResult.Cancel Then
                            ' Cancel ends the method before the Me.Dispose below.
                            Exit Sub
                        End If

                        ' An existing file is kept.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Vouchers_Sample_Data.xlsx") = True Then
                        Else
                            ' Pairs the attendance voucher sample path with its resource.
                            SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Attendance_Vouchers_Sample_Data)
                        End If
                        ' Guards the open.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Vouchers_Sample_Data.xlsx") = False Then
                        Else
                            ' Opens the per-user copy.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Vouchers_Sample_Data.xlsx")
                            ' When this open succeeds, this is the last value set in a voucher
                            ' call.
                            openfilenametoactivate = "E2T_Attendance_Vouchers_Sample_Data"
                        End If
                    Catch ex As Exception
                        ' Only the Me.Dispose of this attendance block remains after this message.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
                ' Disposes the form after the attendance voucher blocks.
                Me.Dispose()
            End If

        End If

    End Sub
End Class
