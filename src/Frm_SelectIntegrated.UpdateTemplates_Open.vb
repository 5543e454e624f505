' Opens Excel workbooks that serve as import templates, choosing them from the form's
' TypeOfTemplates, selectedModules, chk_Attendance, emptyTemp and SampleData state. Each template
' is a file in a per-user Templates folder under pfFolderPath, backed by an embedded resource of
' the same base name that SavefromResources writes out whenever the file is missing. Every
' candidate goes through the same steps in order: compare it with Excel's active workbook, ask for
' fresh or saved data, delete and re-extract on Yes, then open it in the host Excel application.
' The base name of the last workbook handled stays in openfilenametoactivate. The form disposes
' itself at the end of the Masters path, and of the Vouchers path when "All" is selected, unless
' an Exit Sub ended the method first.
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Word

Partial Public Class Frm_SelectIntegrated
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the import templates chosen by TypeOfTemplates, selectedModules, chk_Attendance and
    ''' the emptyTemp/SampleData flags, from the per-user Templates folder. Every block follows the
    ''' same order: detect an already active copy, ask fresh or saved, delete on Yes, extract if
    ''' missing, open, record openfilenametoactivate.
    ''' </summary>
    Protected Sub UpdateTemplates_Open()

        ' TypeOfTemplates is matched against exact strings. Any value other than "Masters" or
        ' "Vouchers" opens nothing and leaves the form undisposed.
        If TypeOfTemplates = "Masters" Then

            ' Exactly one masters set is chosen from the module mix: Accounting alone, Accounting
            ' with Cost Centres, Inventories alone, or Inventories with Cost Centres. Any other
            ' mix, such as Accounting with Inventories or Cost Centres alone, opens no workbook in
            ' this chain.
            If selectedModules.Contains("Accounting") And Not selectedModules.Contains("Cost Centres") And Not selectedModules.Contains("Inventories") Then
                ' emptyTemp and SampleData are tested independently. When both are set, the empty
                ' template is handled first and the sample block then prompts again, unless an
                ' Exit Sub fired.
                If emptyTemp Then
                    ' Detection and prompting sit in two separate Try blocks. An exception while
                    ' reading the active workbook is absorbed by this first block, and the second
                    ' block still runs; only a successful match stops the flow early.
                    Try
                        ' Declared inside the Try, so the value is scoped to this check and each
                        ' block starts from Nothing rather than from a name left by an earlier
                        ' block.
                        Dim currentlyopenedfilename As String = Nothing
                        ' When no workbook is active, ActiveWorkbook is Nothing and reading
                        ' FullName throws. The empty Catch treats that as "not already open", and
                        ' the flow goes on to the prompt.
                        currentlyopenedfilename = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                        ' The match is on the full path, including folder, user name and .xlsx
                        ' extension. A workbook with the same file name opened from another folder
                        ' does not match, and neither does this template when it is open but not
                        ' the active workbook; in both cases the flow continues to the prompt.
                        If currentlyopenedfilename = pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Update_Empty_Template.xlsx" Then
                            ' The matched workbook is already the active one, so only its name is
                            ' recorded.
                            openfilenametoactivate = "E2T_Accounting_Masters_Update_Empty_Template"
                            ' A template that was already active and one that was just opened
                            ' leave the same base name in openfilenametoactivate, so the
                            ' variable's value does not tell the two cases apart.
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Exit Sub leaves the whole method, not just this block. A following
                            ' SampleData or Attendance block does not run, and the form is not
                            ' disposed.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' Dim result takes its type, DialogResult, from MessageBox.Show, and the
                    ' dialog blocks until the user answers. On a YesNoCancel box, closing the
                    ' window with its title-bar button returns Cancel, so it ends the method just
                    ' as the Cancel button does.
                    Try
                        ' This prompt is shown for each template, empty ones included. Yes
                        ' restores from resources, No keeps the saved copy, and Cancel aborts the
                        ' rest of the method.
                        Dim result = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbNewLine & " Click ""Yes"" to load fresh sample data." & vbNewLine & " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        ' No falls through with the saved copy left as it is, and the missing-file
                        ' check below decides whether extraction is still needed.
                        If result = DialogResult.Yes Then
                            ' On first use no saved copy exists, so Yes skips the delete and then
                            ' behaves exactly like No: the missing-file check below extracts the
                            ' template from resources.
                            If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Update_Empty_Template.xlsx")) Then
                                ' Yes removes the saved copy and any edits the user made in it, so
                                ' the missing-file check below extracts a fresh one from the
                                ' resources. If the file is open in Excel and locked, Delete
                                ' throws and the Catch shows the error and skips opening.
                                IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Update_Empty_Template.xlsx")
                            End If
                        ElseIf result = DialogResult.No Then

                        ElseIf result = DialogResult.Cancel Then
                            ' Cancel ends the method, so no later template is offered and the form
                            ' is not disposed.
                            Exit Sub
                        End If

                        ' This runs for Yes after the delete. It also runs for No when no saved
                        ' copy exists yet, so No on first use still yields a fresh template.
                        If Not (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Update_Empty_Template.xlsx")) Then
                            ' Each path is paired with the resource of the same name. A mismatch
                            ' would put one template's content under another template's file name.
                            SavefromResources(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Update_Empty_Template.xlsx", My.Resources.E2T_Accounting_Masters_Update_Empty_Template)
                        End If

                        ' The file is checked again rather than assumed, so Open is tried only
                        ' when a file is actually present after extraction.
                        If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Update_Empty_Template.xlsx")) Then
                            ' Open receives the same full path that the detection step compares
                            ' against, so a workbook opened here is recognised by that step on a
                            ' later call, but only while it is the active one.
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Update_Empty_Template.xlsx")
                            ' Assigned only after Open returns, so when Open throws,
                            ' openfilenametoactivate keeps whatever an earlier block or call
                            ' stored. Example: with emptyTemp and SampleData both set and both
                            ' opens succeeding, the variable ends with the SampleData base name,
                            ' because that block runs second.
                            openfilenametoactivate = "E2T_Accounting_Masters_Update_Empty_Template"
                        End If
                    Catch ex As Exception
                        ' This Catch covers the delete, the extraction and the Open alike. After
                        ' the message, the method goes on to the next selected block, whereas
                        ' Cancel stops it.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If

                ' Uses the same sequence as the empty-template block, with the sample-data file
                ' and resource.
                If SampleData Then
                    ' This block runs only if the empty-template block above neither cancelled nor
                    ' found its own file already active.
                    Try
                        Dim currentlyopenedfilename As String = Nothing
                        ' The active workbook here may be the empty template the block above just
                        ' opened. Its path differs from the sample path, so it does not count as a
                        ' match and the sample prompt is still shown.
                        currentlyopenedfilename = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                        ' A match exits before the prompt is shown, so a Yes answer from this
                        ' block never reaches the delete while this sample workbook is the active
                        ' one.
                        If currentlyopenedfilename = pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Update_SampleData.xlsx" Then
                            openfilenametoactivate = "E2T_Accounting_Masters_Update_SampleData"
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    ' A new prompt appears even if the user has just answered the empty-template
                    ' prompt. The two answers are independent, so Yes for one and No for the other
                    ' is possible.
                    Try
                        Dim result = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbNewLine & " Click ""Yes"" to load fresh sample data." & vbNewLine & " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        If result = DialogResult.Yes Then
                            If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Update_SampleData.xlsx")) Then
                                ' Only the sample file is removed; the empty template file in the
                                ' same folder is left as it is.
                                IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Update_SampleData.xlsx")
                            End If
                        ElseIf result = DialogResult.No Then

                        ElseIf result = DialogResult.Cancel Then
                            ' Cancel here leaves any empty template opened above still open in
                            ' Excel. Only this sample file and the later Attendance blocks are
                            ' skipped.
                            Exit Sub
                        End If

                        If Not (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Update_SampleData.xlsx")) Then
                            ' The Exists check that follows is what confirms a file was actually
                            ' produced before Open is attempted. If no file results and nothing is
                            ' thrown, Open is skipped without any message.
                            SavefromResources(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Update_SampleData.xlsx", My.Resources.E2T_Accounting_Masters_Update_SampleData)
                        End If

                        If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Update_SampleData.xlsx")) Then
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_Update_SampleData.xlsx")
                            openfilenametoactivate = "E2T_Accounting_Masters_Update_SampleData"
                        End If
                    Catch ex As Exception
                        ' The user sees only the exception's message text. The exception is not
                        ' rethrown, so the caller of this method is not told that the open failed.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If

            ElseIf selectedModules.Contains("Accounting") And selectedModules.Contains("Cost Centres") And Not selectedModules.Contains("Inventories") Then
                ' Accounting with Cost Centres uses its own combined workbook and resource, not
                ' the Accounting-only one.
                If emptyTemp Then
                    ' Example: selectedModules holding Accounting and Cost Centres fails the first
                    ' condition on Not Contains("Cost Centres") and lands here. Adding Inventories
                    ' to that mix fails this branch and both Inventories branches too, so no
                    ' module workbook opens.
                    Try
                        Dim currentlyopenedfilename As String = Nothing
                        ' FullName is read from the live Excel application each time, so it
                        ' reflects whatever workbook the user has activated since the form was
                        ' shown.
                        currentlyopenedfilename = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                        ' Only this combined file counts as already open here. An active
                        ' Accounting-only template does not stop the prompt, because its path
                        ' differs.
                        If currentlyopenedfilename = pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentres_Masters_Update_Empty_Template.xlsx" Then
                            openfilenametoactivate = "E2T_Accounting_CostCentres_Masters_Update_Empty_Template"
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' Answering No when the combined file already exists opens it with the
                        ' data the user saved in it last time.
                        Dim result = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbNewLine & " Click ""Yes"" to load fresh sample data." & vbNewLine & " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        If result = DialogResult.Yes Then
                            If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentres_Masters_Update_Empty_Template.xlsx")) Then
                                ' File.Delete removes the file permanently rather than sending it
                                ' to the Recycle Bin, so edits saved in the combined template
                                ' cannot be recovered from here.
                                IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentres_Masters_Update_Empty_Template.xlsx")
                            End If
                        ElseIf result = DialogResult.No Then

                        ElseIf result = DialogResult.Cancel Then
                            Exit Sub
                        End If

                        If Not (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentres_Masters_Update_Empty_Template.xlsx")) Then
                            ' The combined resource is written only when the file is absent, which
                            ' means after a Yes or on first use.
                            SavefromResources(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentres_Masters_Update_Empty_Template.xlsx", My.Resources.E2T_Accounting_CostCentres_Masters_Update_Empty_Template)
                        End If

                        If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentres_Masters_Update_Empty_Template.xlsx")) Then
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentres_Masters_Update_Empty_Template.xlsx")
                            ' The stored name leaves out both the folder and the .xlsx extension,
                            ' which the path comparisons above include.
                            openfilenametoactivate = "E2T_Accounting_CostCentres_Masters_Update_Empty_Template"
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If

                ' For Accounting with Cost Centres and both flags set, up to two combined
                ' workbooks open in one call, the empty one first.
                If SampleData Then
                    Try
                        Dim currentlyopenedfilename As String = Nothing
                        currentlyopenedfilename = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                        ' The comparison is against the combined sample path only, so an active
                        ' combined empty template opened just above does not stop this prompt.
                        If currentlyopenedfilename = pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentres_Masters_Update_SampleData.xlsx" Then
                            openfilenametoactivate = "E2T_Accounting_CostCentres_Masters_Update_SampleData"
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        Dim result = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbNewLine & " Click ""Yes"" to load fresh sample data." & vbNewLine & " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        If result = DialogResult.Yes Then
                            If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentres_Masters_Update_SampleData.xlsx")) Then
                                IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentres_Masters_Update_SampleData.xlsx")
                            End If
                        ElseIf result = DialogResult.No Then

                        ElseIf result = DialogResult.Cancel Then
                            ' Cancel at this second prompt keeps the combined empty template, if
                            ' one was opened, and skips the Attendance step.
                            Exit Sub
                        End If

                        If Not (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentres_Masters_Update_SampleData.xlsx")) Then
                            SavefromResources(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentres_Masters_Update_SampleData.xlsx", My.Resources.E2T_Accounting_CostCentres_Masters_Update_SampleData)
                        End If

                        If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentres_Masters_Update_SampleData.xlsx")) Then
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_CostCentres_Masters_Update_SampleData.xlsx")
                            ' When both blocks succeed, this later assignment replaces the empty
                            ' template's name written a few lines earlier.
                            openfilenametoactivate = "E2T_Accounting_CostCentres_Masters_Update_SampleData"
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If


            ElseIf selectedModules.Contains("Inventories") And Not selectedModules.Contains("Cost Centres") And Not selectedModules.Contains("Accounting") Then
                ' This branch also requires Accounting to be absent, so selecting Inventories
                ' together with Accounting does not reach it.
                If emptyTemp Then
                    ' Example: selectedModules holding only Inventories fails the two Accounting
                    ' branches on Contains("Accounting") and reaches this branch.
                    Try
                        Dim currentlyopenedfilename As String = Nothing
                        currentlyopenedfilename = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                        If currentlyopenedfilename = pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Update_Empty_Template.xlsx" Then
                            openfilenametoactivate = "E2T_Inventories_Masters_Update_Empty_Template"
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Exiting here means the Inventories sample block and any Attendance
                            ' template are not offered in this call; the next call starts again
                            ' from the top.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        Dim result = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbNewLine & " Click ""Yes"" to load fresh sample data." & vbNewLine & " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        If result = DialogResult.Yes Then
                            If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Update_Empty_Template.xlsx")) Then
                                ' Deletion touches only the Inventories empty template. The
                                ' Accounting templates in the same folder are never changed by
                                ' this branch.
                                IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Update_Empty_Template.xlsx")
                            End If
                        ElseIf result = DialogResult.No Then

                        ElseIf result = DialogResult.Cancel Then
                            Exit Sub
                        End If

                        If Not (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Update_Empty_Template.xlsx")) Then
                            ' This extraction writes the Inventories empty-template resource,
                            ' whose base name matches the path passed alongside it.
                            SavefromResources(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Update_Empty_Template.xlsx", My.Resources.E2T_Inventories_Masters_Update_Empty_Template)
                        End If

                        If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Update_Empty_Template.xlsx")) Then
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Update_Empty_Template.xlsx")
                            openfilenametoactivate = "E2T_Inventories_Masters_Update_Empty_Template"
                        End If
                    Catch ex As Exception
                        ' A failure here still lets the SampleData block and the Attendance step
                        ' run afterwards, because the exception is caught inside this block.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If

                If SampleData Then
                    Try
                        Dim currentlyopenedfilename As String = Nothing
                        currentlyopenedfilename = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                        ' An active Inventories empty template opened just above does not match
                        ' this sample path, so the prompt follows.
                        If currentlyopenedfilename = pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Update_SampleData.xlsx" Then
                            openfilenametoactivate = "E2T_Inventories_Masters_Update_SampleData"
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        Dim result = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbNewLine & " Click ""Yes"" to load fresh sample data." & vbNewLine & " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        If result = DialogResult.Yes Then
                            If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Update_SampleData.xlsx")) Then
                                ' Yes removes only the Inventories sample file. No keeps it, and
                                ' it is extracted again only if it is missing.
                                IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Update_SampleData.xlsx")
                            End If
                        ElseIf result = DialogResult.No Then

                        ElseIf result = DialogResult.Cancel Then
                            Exit Sub
                        End If

                        If Not (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Update_SampleData.xlsx")) Then
                            SavefromResources(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Update_SampleData.xlsx", My.Resources.E2T_Inventories_Masters_Update_SampleData)
                        End If

                        If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Update_SampleData.xlsx")) Then
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_Masters_Update_SampleData.xlsx")
                            ' The Inventories sample name replaces the empty-template name written
                            ' earlier in this call when both blocks succeed.
                            openfilenametoactivate = "E2T_Inventories_Masters_Update_SampleData"
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If

            ElseIf selectedModules.Contains("Inventories") And selectedModules.Contains("Cost Centres") And Not selectedModules.Contains("Accounting") Then
                ' Inventories with Cost Centres likewise has its own combined workbook and
                ' resource.
                If emptyTemp Then
                    ' Example: Inventories and Cost Centres without Accounting fails the third
                    ' branch on Not Contains("Cost Centres") and is matched here.
                    Try
                        Dim currentlyopenedfilename As String = Nothing
                        currentlyopenedfilename = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                        If currentlyopenedfilename = pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Update_Empty_Template.xlsx" Then
                            openfilenametoactivate = "E2T_Inventories_CostCentres_Masters_Update_Empty_Template"
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        Dim result = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbNewLine & " Click ""Yes"" to load fresh sample data." & vbNewLine & " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        If result = DialogResult.Yes Then
                            If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Update_Empty_Template.xlsx")) Then
                                ' Only the Inventories with Cost Centres empty file is deleted;
                                ' the plain Inventories files are separate and stay as they are.
                                IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Update_Empty_Template.xlsx")
                            End If
                        ElseIf result = DialogResult.No Then

                        ElseIf result = DialogResult.Cancel Then
                            Exit Sub
                        End If

                        If Not (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Update_Empty_Template.xlsx")) Then
                            ' The file is extracted only when absent, so answering No with an
                            ' existing file reopens it exactly as it was last saved.
                            SavefromResources(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Update_Empty_Template.xlsx", My.Resources.E2T_Inventories_CostCentres_Masters_Update_Empty_Template)
                        End If

                        If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Update_Empty_Template.xlsx")) Then
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Update_Empty_Template.xlsx")
                            openfilenametoactivate = "E2T_Inventories_CostCentres_Masters_Update_Empty_Template"
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If

                If SampleData Then
                    Try
                        Dim currentlyopenedfilename As String = Nothing
                        currentlyopenedfilename = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                        If currentlyopenedfilename = pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Update_SampleData.xlsx" Then
                            openfilenametoactivate = "E2T_Inventories_CostCentres_Masters_Update_SampleData"
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Leaving here skips the Attendance step for this call even when
                            ' chk_Attendance is checked, and it also skips the Dispose that
                            ' follows the Attendance step.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        Dim result = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbNewLine & " Click ""Yes"" to load fresh sample data." & vbNewLine & " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        If result = DialogResult.Yes Then
                            If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Update_SampleData.xlsx")) Then
                                ' This delete targets the combined Inventories sample file, which
                                ' stays separate from the combined empty template handled above.
                                IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Update_SampleData.xlsx")
                            End If
                        ElseIf result = DialogResult.No Then

                        ElseIf result = DialogResult.Cancel Then
                            Exit Sub
                        End If

                        If Not (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Update_SampleData.xlsx")) Then
                            SavefromResources(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Update_SampleData.xlsx", My.Resources.E2T_Inventories_CostCentres_Masters_Update_SampleData)
                        End If

                        If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Update_SampleData.xlsx")) Then
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Inventories_CostCentres_Masters_Update_SampleData.xlsx")
                            openfilenametoactivate = "E2T_Inventories_CostCentres_Masters_Update_SampleData"
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If
            End If

            ' Attendance follows the check box, not selectedModules, and runs after the module
            ' chain. It can therefore open in addition to an Accounting or Inventories template.
            If chk_Attendance.Checked Then
                ' Attendance uses the same detect, prompt, extract and open sequence as
                ' the module templates, under its own file names.
                If emptyTemp Then
                    ' Example: Accounting only, Attendance checked and only emptyTemp set gives
                    ' two prompts in turn, first the Accounting empty template and then the
                    ' Attendance empty template. Each opens its own workbook, and
                    ' openfilenametoactivate ends with the Attendance name.
                    Try
                        Dim currentlyopenedfilename As String = Nothing
                        currentlyopenedfilename = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                        ' The module template opened just before may now be the active workbook.
                        ' Its path differs from this one, so this check falls through to the
                        ' prompt.
                        If currentlyopenedfilename = pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Update_Empty_Template.xlsx" Then
                            openfilenametoactivate = "E2T_Attendance_Masters_Update_Empty_Template"
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        Dim result = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbNewLine & " Click ""Yes"" to load fresh sample data." & vbNewLine & " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        If result = DialogResult.Yes Then
                            If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Update_Empty_Template.xlsx")) Then
                                IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Update_Empty_Template.xlsx")
                            End If
                        ElseIf result = DialogResult.No Then

                        ElseIf result = DialogResult.Cancel Then
                            ' Cancel at this point leaves any module template already opened in
                            ' this call open in Excel.
                            Exit Sub
                        End If

                        If Not (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Update_Empty_Template.xlsx")) Then
                            ' When no module branch matched, for example with Accounting together
                            ' with Inventories, the Attendance template can still be the only
                            ' workbook this method opens.
                            SavefromResources(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Update_Empty_Template.xlsx", My.Resources.E2T_Attendance_Masters_Update_Empty_Template)
                        End If

                        If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Update_Empty_Template.xlsx")) Then
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Update_Empty_Template.xlsx")
                            openfilenametoactivate = "E2T_Attendance_Masters_Update_Empty_Template"
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If

                If SampleData Then
                    Try
                        Dim currentlyopenedfilename As String = Nothing
                        currentlyopenedfilename = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                        ' This file name is spelled Sample_Data, unlike SampleData in the other
                        ' masters templates. The path and the resource must keep the same
                        ' spelling.
                        If currentlyopenedfilename = pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Update_Sample_Data.xlsx" Then
                            openfilenametoactivate = "E2T_Attendance_Masters_Update_Sample_Data"
                            MessageBox.Show("Masters template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        Dim result = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbNewLine & " Click ""Yes"" to load fresh sample data." & vbNewLine & " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        If result = DialogResult.Yes Then
                            If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Update_Sample_Data.xlsx")) Then
                                ' Only the Sample_Data file is removed, so the Attendance empty
                                ' template stays in the folder as it is.
                                IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Update_Sample_Data.xlsx")
                            End If
                        ElseIf result = DialogResult.No Then

                        ElseIf result = DialogResult.Cancel Then
                            Exit Sub
                        End If

                        If Not (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Update_Sample_Data.xlsx")) Then
                            SavefromResources(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Update_Sample_Data.xlsx", My.Resources.E2T_Attendance_Masters_Update_Sample_Data)
                        End If

                        If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Update_Sample_Data.xlsx")) Then
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_Attendance_Masters_Update_Sample_Data.xlsx")
                            ' When both Attendance blocks run, this is the last assignment on the
                            ' Masters path, so the Attendance sample name is what remains.
                            openfilenametoactivate = "E2T_Attendance_Masters_Update_Sample_Data"
                        End If
                    Catch ex As Exception
                        ' After this message, control falls out of the Attendance step and reaches
                        ' the Dispose below, so the form closes even when this open failed.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If
            End If
            ' For Masters, the form is disposed here, whether or not Attendance is checked.
            ' When an earlier Exit Sub fired, the dialog is not disposed by this method.
            Me.Dispose()


        ElseIf TypeOfTemplates = "Vouchers" Then

            ' Vouchers offers only the "All" set, and only with sample data. emptyTemp has no
            ' effect in this branch.
            If selectedModules.Contains("All") Then
                ' The already-open check, prompt and extraction follow the masters pattern, but
                ' the message names Vouchers.
                If SampleData Then
                    ' chk_Attendance plays no part in the Vouchers branch; only selectedModules
                    ' and SampleData decide whether this workbook is offered.
                    Try
                        Dim currentlyopenedfilename As String = Nothing
                        currentlyopenedfilename = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                        ' The Vouchers file uses the Sample_Data spelling, as the Attendance
                        ' sample file does, and the path and the resource name below use that same
                        ' spelling.
                        If currentlyopenedfilename = pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_All_Vouchers_Mandatory_Fields_Sample_Data.xlsx" Then
                            openfilenametoactivate = "E2T_All_Vouchers_Mandatory_Fields_Sample_Data"
                            MessageBox.Show("Vouchers template already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Exit Sub here also skips the Dispose at the end of this branch, so
                            ' the form stays alive while the message is acknowledged.
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        Dim result = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbNewLine & " Click ""Yes"" to load fresh sample data." & vbNewLine & " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                        If result = DialogResult.Yes Then
                            If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_All_Vouchers_Mandatory_Fields_Sample_Data.xlsx")) Then
                                ' Yes discards the user's saved vouchers data in this file; the
                                ' fresh copy comes from the resource on the next line.
                                IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_All_Vouchers_Mandatory_Fields_Sample_Data.xlsx")
                            End If
                        ElseIf result = DialogResult.No Then

                        ElseIf result = DialogResult.Cancel Then
                            ' Cancel likewise skips the Dispose below, leaving the form open for
                            ' another choice.
                            Exit Sub
                        End If

                        If Not (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_All_Vouchers_Mandatory_Fields_Sample_Data.xlsx")) Then
                            ' The resource name matches the path's base name, so the extracted
                            ' file is the vouchers sample data and not one of the masters
                            ' templates.
                            SavefromResources(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_All_Vouchers_Mandatory_Fields_Sample_Data.xlsx", My.Resources.E2T_All_Vouchers_Mandatory_Fields_Sample_Data)
                        End If

                        If (IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_All_Vouchers_Mandatory_Fields_Sample_Data.xlsx")) Then
                            Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates\E2T_All_Vouchers_Mandatory_Fields_Sample_Data.xlsx")
                            ' openfilenametoactivate is written only in this one place in the
                            ' Vouchers branch, apart from the already-open case above.
                            openfilenametoactivate = "E2T_All_Vouchers_Mandatory_Fields_Sample_Data"
                        End If
                    Catch ex As Exception
                        ' After the error message, control still reaches the Dispose below, so the
                        ' form closes even though no workbook was opened.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try

                End If
                ' This is reached whenever "All" is selected and no Exit Sub fired, even when
                ' SampleData is False and nothing was opened.
                Me.Dispose()
            End If
        End If
    End Sub

End Class
