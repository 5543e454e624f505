' Handles the button that opens Excel template workbooks for the user. Four template kinds (delete
' ledgers, parents of ledgers, delete stock items, stock groups for stock items) each have a
' workbook on disk under the user's Templates folder. For those, the handler asks whether to start
' fresh or reuse the saved copy, writes the embedded resource when no copy is on disk, opens the
' workbook in the add-in's Excel instance and records its name in openfilenametoactivate. Any
' other choice instead fills the shared fields emptyTemp, SampleData and selectedModules from the
' form's controls. It then changes several Excel application settings and calls
' ImportTemplates_Open or UpdateTemplates_Open, which run after that state is set.
Imports System.IO
Imports System.Xml.Serialization
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Management

Partial Public Class Frm_SelectIntegrated
    Inherits System.Windows.Forms.Form

    Private Sub btn_GetTemplates_Click(sender As Object, e As EventArgs) Handles btn_OpenTemplates.Click
        ' The shared fields are reset on every click, so values from an earlier run never reach
        ' the openers. The four direct-workbook branches leave them cleared and False.
        selectedModules.Clear()
        emptyTemp = False
        SampleData = False
        ' Both data-type radio buttons unchecked means no template type was chosen. The message is
        ' shown, and because Me.Close sits inside the Else, the form stays open for another try.
        If rb_SampleData.Checked = False And rb_ReadyToFill.Checked = False Then
            MessageBox.Show("Please select atleast one type of Template to be downloaded.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' Only the final Else of the chain below sets this flag. Each direct-workbook branch
            ' leaves it False, so the generic module path after the Try is skipped for them.
            Dim openModuleTemplates As Boolean = False
            ' The template radio buttons are tested in this order, and the first checked one wins.
            ' An exception that escapes the inner handlers is caught here with no message, and
            ' execution still reaches Me.Close.
            Try
                If Rb_DeleteLedgers.Checked Then
                    If rb_SampleData.Checked Then
                        Try
                            ' Yes discards the saved copy so a fresh one is written from
                            ' resources. No keeps whatever copy is on disk. Cancel leaves the
                            ' handler entirely. The result is held as Object and compared
                            ' late-bound against the DialogResult values.
                            Dim resultTS As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbCrLf & " Click ""Yes"" to load fresh sample data." & vbCrLf & " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                            If (resultTS = DialogResult.Yes) Then
                                ' Deleting here is what forces a fresh copy. Trace of Yes with a
                                ' saved copy: delete, the next Exists is False, SavefromResources
                                ' writes the file, the last Exists is True, and the workbook
                                ' opens.
                                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_DeleteLedgers.xlsx") Then
                                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_DeleteLedgers.xlsx")
                                End If
                            ElseIf (resultTS = DialogResult.No) Then
                            ElseIf (resultTS = DialogResult.Cancel) Then
                                ' Returning here skips Me.Close, so the form stays open after
                                ' Cancel. The field resets at the top of the handler have already
                                ' happened.
                                Return
                            End If
                            ' The resource is written only when no file exists, so choosing No
                            ' keeps any edits saved in the existing copy. Choosing No when no copy
                            ' exists still yields a fresh copy, the same as Yes.
                            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_DeleteLedgers.xlsx") Then

                            Else
                                ' SavefromResources receives the target path and the embedded
                                ' workbook resource with the matching name. The path and resource
                                ' name must stay in step.
                                SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_DeleteLedgers.xlsx", My.Resources.E2T_Accounting_Masters_DeleteLedgers)
                            End If
                            ' Existence is checked again after the write attempt. If the file is
                            ' still missing, nothing is opened and no message is shown.
                            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_DeleteLedgers.xlsx") Then

                                ' The workbook opens in the Excel application that hosts the
                                ' add-in. If Open throws, control jumps to the Catch and
                                ' openfilenametoactivate is not updated.
                                Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_DeleteLedgers.xlsx")
                                ' The stored name has no extension. It is set only after a
                                ' successful Open.
                                openfilenametoactivate = "E2T_Accounting_Masters_DeleteLedgers"
                            Else

                            End If
                        Catch ex As Exception
                            ' After this message, execution continues past the chain:
                            ' openModuleTemplates is still False and the form closes.
                            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    ElseIf rb_ReadyToFill.Checked Then
                        Try
                            ' This is the same prompt, delete, restore and open sequence as the
                            ' sample-data branch. It uses the _ReadyToFill workbook and resource,
                            ' and the prompt text is identical.
                            Dim resultTS As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbCrLf & " Click ""Yes"" to load fresh sample data." & vbCrLf & " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                            If (resultTS = DialogResult.Yes) Then
                                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_DeleteLedgers_ReadyToFill.xlsx") Then
                                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_DeleteLedgers_ReadyToFill.xlsx")
                                End If
                            ElseIf (resultTS = DialogResult.No) Then
                            ElseIf (resultTS = DialogResult.Cancel) Then
                                ' Cancel again returns before Me.Close, keeping the form open.
                                Return
                            End If
                            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_DeleteLedgers_ReadyToFill.xlsx") Then

                            Else
                                ' The ReadyToFill resource is written only when no saved
                                ' ReadyToFill copy exists.
                                SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_DeleteLedgers_ReadyToFill.xlsx", My.Resources.E2T_Accounting_Masters_DeleteLedgers_ReadyToFill)
                            End If
                            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_DeleteLedgers_ReadyToFill.xlsx") Then

                                Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_DeleteLedgers_ReadyToFill.xlsx")
                                ' The recorded name matches the opened file name without ".xlsx".
                                openfilenametoactivate = "E2T_Accounting_Masters_DeleteLedgers_ReadyToFill"
                            Else

                            End If
                        Catch ex As Exception
                            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If

                ElseIf Rb_ParentsOfLedgers.Checked Then
                    ' This branch is for the parents-of-ledgers workbook and follows the same
                    ' pattern: prompt, optional delete, restore if missing, then open.
                    If rb_SampleData.Checked Then
                        Try
                            Dim resultTS As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbCrLf & " Click ""Yes"" to load fresh sample data." & vbCrLf & " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                            If (resultTS = DialogResult.Yes) Then
                                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_ParentsOfLedgers.xlsx") Then
                                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_ParentsOfLedgers.xlsx")
                                End If
                            ElseIf (resultTS = DialogResult.No) Then
                            ElseIf (resultTS = DialogResult.Cancel) Then
                                ' Cancel exits without closing the form.
                                Return
                            End If
                            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_ParentsOfLedgers.xlsx") Then

                            Else
                                ' The resource is restored only when the file is absent after the
                                ' prompt.
                                SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_ParentsOfLedgers.xlsx", My.Resources.E2T_Accounting_Masters_ParentsOfLedgers)
                            End If
                            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_ParentsOfLedgers.xlsx") Then

                                Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_ParentsOfLedgers.xlsx")
                                ' The name is recorded only after Open succeeds.
                                openfilenametoactivate = "E2T_Accounting_Masters_ParentsOfLedgers"
                            Else

                            End If
                        Catch ex As Exception
                            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    ElseIf rb_ReadyToFill.Checked Then
                        Try
                            ' This is the ReadyToFill variant for parents of ledgers, with its own
                            ' file and resource name.
                            Dim resultTS As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbCrLf & " Click ""Yes"" to load fresh sample data." & vbCrLf & " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                            If (resultTS = DialogResult.Yes) Then
                                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_ParentsOfLedgers_ReadyToFill.xlsx") Then
                                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_ParentsOfLedgers_ReadyToFill.xlsx")
                                End If
                            ElseIf (resultTS = DialogResult.No) Then
                            ElseIf (resultTS = DialogResult.Cancel) Then
                                Return
                            End If
                            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_ParentsOfLedgers_ReadyToFill.xlsx") Then

                            Else
                                ' The ReadyToFill resource is written when no saved copy exists.
                                SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_ParentsOfLedgers_ReadyToFill.xlsx", My.Resources.E2T_Accounting_Masters_ParentsOfLedgers_ReadyToFill)
                            End If
                            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_ParentsOfLedgers_ReadyToFill.xlsx") Then

                                Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_ParentsOfLedgers_ReadyToFill.xlsx")
                                openfilenametoactivate = "E2T_Accounting_Masters_ParentsOfLedgers_ReadyToFill"
                            Else

                            End If
                        Catch ex As Exception
                            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If

                ElseIf Rb_DeleteStockItems.Checked Then
                    ' This branch is for deleting stock items. Its file and resource names have no
                    ' "Masters" segment, unlike the other three kinds, so path and resource must
                    ' be kept matching here.
                    If rb_SampleData.Checked Then
                        Try
                            Dim resultTS As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbCrLf & " Click ""Yes"" to load fresh sample data." & vbCrLf & " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                            If (resultTS = DialogResult.Yes) Then
                                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_DeleteStockItems.xlsx") Then
                                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_DeleteStockItems.xlsx")
                                End If
                            ElseIf (resultTS = DialogResult.No) Then
                            ElseIf (resultTS = DialogResult.Cancel) Then
                                ' Cancel exits without closing the form.
                                Return
                            End If
                            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_DeleteStockItems.xlsx") Then

                            Else
                                ' The embedded copy is restored only when the file is missing.
                                SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_DeleteStockItems.xlsx", My.Resources.E2T_Accounting_DeleteStockItems)
                            End If
                            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_DeleteStockItems.xlsx") Then

                                Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_DeleteStockItems.xlsx")
                                ' The recorded name follows the same no-extension form.
                                openfilenametoactivate = "E2T_Accounting_DeleteStockItems"
                            Else

                            End If
                        Catch ex As Exception
                            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    ElseIf rb_ReadyToFill.Checked Then
                        Try
                            ' This is the ReadyToFill variant for deleting stock items.
                            Dim resultTS As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbCrLf & " Click ""Yes"" to load fresh sample data." & vbCrLf & " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                            If (resultTS = DialogResult.Yes) Then
                                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_DeleteStockItems_ReadyToFill.xlsx") Then
                                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_DeleteStockItems_ReadyToFill.xlsx")
                                End If
                            ElseIf (resultTS = DialogResult.No) Then
                            ElseIf (resultTS = DialogResult.Cancel) Then
                                Return
                            End If
                            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_DeleteStockItems_ReadyToFill.xlsx") Then

                            Else
                                ' The ReadyToFill resource is written only when no copy is on
                                ' disk.
                                SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_DeleteStockItems_ReadyToFill.xlsx", My.Resources.E2T_Accounting_DeleteStockItems_ReadyToFill)
                            End If
                            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_DeleteStockItems_ReadyToFill.xlsx") Then

                                Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_DeleteStockItems_ReadyToFill.xlsx")
                                openfilenametoactivate = "E2T_Accounting_DeleteStockItems_ReadyToFill"
                            Else

                            End If
                        Catch ex As Exception
                            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If

                ElseIf Rb_AlterStockGrp4StockItems.Checked Then
                    ' This branch is for stock groups for stock items, again using the prompt,
                    ' optional delete, restore and open sequence.
                    If rb_SampleData.Checked Then
                        Try
                            Dim resultTS As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbCrLf & " Click ""Yes"" to load fresh sample data." & vbCrLf & " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                            If (resultTS = DialogResult.Yes) Then
                                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_StockGrp4StockItems.xlsx") Then
                                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_StockGrp4StockItems.xlsx")
                                End If
                            ElseIf (resultTS = DialogResult.No) Then
                            ElseIf (resultTS = DialogResult.Cancel) Then
                                ' Cancel exits without closing the form.
                                Return
                            End If
                            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_StockGrp4StockItems.xlsx") Then

                            Else
                                ' The resource is restored only when the file is absent.
                                SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_StockGrp4StockItems.xlsx", My.Resources.E2T_Accounting_Masters_StockGrp4StockItems)
                            End If
                            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_StockGrp4StockItems.xlsx") Then

                                Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_StockGrp4StockItems.xlsx")
                                ' The name is recorded only after Open succeeds.
                                openfilenametoactivate = "E2T_Accounting_Masters_StockGrp4StockItems"
                            Else

                            End If
                        Catch ex As Exception
                            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    ElseIf rb_ReadyToFill.Checked Then
                        Try
                            ' This is the ReadyToFill variant for stock groups for stock items.
                            Dim resultTS As Object = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbCrLf & " Click ""Yes"" to load fresh sample data." & vbCrLf & " Click ""No"" to load saved sample data.", "T-CAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                            If (resultTS = DialogResult.Yes) Then
                                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_StockGrp4StockItems_ReadyToFill.xlsx") Then
                                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_StockGrp4StockItems_ReadyToFill.xlsx")
                                End If
                            ElseIf (resultTS = DialogResult.No) Then
                            ElseIf (resultTS = DialogResult.Cancel) Then
                                Return
                            End If
                            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_StockGrp4StockItems_ReadyToFill.xlsx") Then

                            Else
                                ' The ReadyToFill resource is written only when no copy exists.
                                SavefromResources(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_StockGrp4StockItems_ReadyToFill.xlsx", My.Resources.E2T_Accounting_Masters_StockGrp4StockItems_ReadyToFill)
                            End If
                            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_StockGrp4StockItems_ReadyToFill.xlsx") Then

                                Globals.ThisAddIn.Application.Workbooks.Open(pfFolderPath & "\WINCER\T_CAAT\" & Environment.UserName & "\Templates\E2T_Accounting_Masters_StockGrp4StockItems_ReadyToFill.xlsx")
                                openfilenametoactivate = "E2T_Accounting_Masters_StockGrp4StockItems_ReadyToFill"
                            Else

                            End If
                        Catch ex As Exception
                            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If

                Else
                    ' None of the four direct-workbook options is checked, so the generic
                    ' module-template path below runs instead.
                    openModuleTemplates = True
                End If
            Catch ex As Exception

            End Try

            ' Reaching this block means no direct workbook was handled. The shared fields are
            ' filled here before the openers are called.
            If openModuleTemplates Then
                ' emptyTemp simply mirrors the ReadyToFill radio button. The ElseIf on False
                ' covers every remaining case, so it acts as an Else.
                If rb_ReadyToFill.Checked Then
                    emptyTemp = True
                ElseIf rb_ReadyToFill.Checked = False Then
                    emptyTemp = False
                End If

                ' SampleData mirrors the SampleData radio button in the same way.
                If rb_SampleData.Checked Then
                    SampleData = True
                ElseIf rb_SampleData.Checked = False Then
                    SampleData = False
                End If

                ' Only "Masters" and "Vouchers" add modules. For any other TypeOfTemplates value,
                ' selectedModules stays empty when the opener is called.
                If TypeOfTemplates = "Masters" Then
                    ' Accounting and Inventories are exclusive through the ElseIf. Cost Centres is
                    ' added independently of them. Example: Masters with Accounting, Cost Centres,
                    ' Import and Bill-Wise checked gives the list Accounting, Cost Centres,
                    ' Bill-Wise.
                    If rb_Accounting.Checked Then

                        selectedModules.Add("Accounting")
                    ElseIf rb_Inventories.Checked Then

                        selectedModules.Add("Inventories")
                    End If
                    If chk_CostCentres.Checked Then

                        selectedModules.Add("Cost Centres")
                    End If
                    ' Bill-Wise is added only when importing. With Update chosen, the Bill-Wise
                    ' checkbox is ignored.
                    If rb_Import.Checked Then
                        If chk_BillWise.Checked Then

                            selectedModules.Add("Bill-Wise")
                        End If
                    End If
                ElseIf TypeOfTemplates = "Vouchers" Then
                    ' Updating vouchers adds a single "All" entry and ignores the module radio
                    ' buttons and checkboxes. Example: Vouchers with Update checked gives just
                    ' All.
                    If rb_Update.Checked Then

                        selectedModules.Add("All")
                    Else

                        ' When importing vouchers, modules are chosen by the same rules as for
                        ' masters.
                        If rb_Accounting.Checked Then

                            selectedModules.Add("Accounting")
                        ElseIf rb_Inventories.Checked Then

                            selectedModules.Add("Inventories")
                        End If
                        If chk_CostCentres.Checked Then

                            selectedModules.Add("Cost Centres")
                        End If
                        ' Bill-Wise again depends on Import being checked as well as its own
                        ' checkbox.
                        If rb_Import.Checked Then
                            If chk_BillWise.Checked Then

                                selectedModules.Add("Bill-Wise")
                            End If
                        End If
                    End If

                End If

                ' These settings apply to the whole Excel application, not just one workbook.
                ' Link-update prompts are suppressed, while alerts and screen drawing are turned
                ' on before the templates open.
                Globals.ThisAddIn.Application.AskToUpdateLinks = False
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The current AutomationSecurity is saved in lSecurity before macros are
                ' force-disabled for workbooks opened after this point. The saved value is the
                ' only record of the user's prior setting.
                lSecurity = Globals.ThisAddIn.Application.AutomationSecurity
                Globals.ThisAddIn.Application.AutomationSecurity = Microsoft.Office.Core.MsoAutomationSecurity.msoAutomationSecurityForceDisable

                ' The Import radio button decides which opener runs. Both openers run after
                ' emptyTemp, SampleData and selectedModules have been set above.
                If rb_Import.Checked Then
                    ImportTemplates_Open()
                Else
                    UpdateTemplates_Open()
                End If
            End If

            ' The form closes after every path that reaches here: a workbook opened, an error
            ' message shown, or the generic openers called. Only the validation message and Cancel
            ' keep it open.
            Me.Close()
        End If

    End Sub


End Class
