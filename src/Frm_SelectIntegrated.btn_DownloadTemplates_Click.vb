' Handles the template-download button in an Excel add-in form. It checks that a template kind
' (ready-to-fill or sample) is chosen and asks for a target folder. If one of four special options
' is checked, it writes the matching workbook from embedded resources, opens it in Excel and jumps
' to L0. The options are tried in a fixed order, so only the first checked one is handled.
' Otherwise it stores the template kind and chosen modules in fields, turns off macros and calls
' the import or update download routine. Excel settings are reset at L0.
Imports Microsoft.Office.Core
Imports System.Reflection
Imports System.IO

Partial Public Class Frm_SelectIntegrated
    Inherits System.Windows.Forms.Form

    Private Sub btn_DownloadTemplates_Click(sender As Object, e As EventArgs) Handles btn_DownloadTemplates.Click
        ' Cleared first so a name set by an earlier click does not survive. The module-download
        ' path never assigns it in this handler.
        openfilenametoactivate = Nothing
        'Resume Manual Steps 
        selectedModules.Clear()
        selectedPath = ""
        ' At least one kind must be chosen. If both were checked, each special block below takes
        ' the sample branch, because it tests rb_SampleData before rb_ReadyToFill.
        If rb_ReadyToFill.Checked = False And rb_SampleData.Checked = False Then
            MessageBox.Show("Please select atleast one type of Template to be downloaded.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Cancelling ends the handler before any file is touched or any Excel setting is changed.
        ' In that case selectedPath stays empty.
        If FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            selectedPath = FolderBrowserDialog1.SelectedPath
        Else
            Exit Sub
        End If

        'Check and Delete if any template with same name is available
        Try
            ' If any step in this block throws, the error is shown and execution goes to L0, so
            ' the module recording below is not reached.
            If Rb_DeleteLedgers.Checked = True Then
                ' An existing file is deleted before the resource is written, so the new workbook
                ' replaces it. Both branches then write and open the same path. For example,
                ' folder C:\Out with sample data gives
                ' C:\Out\E2T_Accounting_Masters_DeleteLedgers.xlsx.
                If rb_SampleData.Checked Then
                    ' Holds the workbook name without the .xlsx extension.
                    openfilenametoactivate = "E2T_Accounting_Masters_DeleteLedgers"
                    If File.Exists(selectedPath & "\E2T_Accounting_Masters_DeleteLedgers.xlsx") Then
                        File.Delete(selectedPath & "\E2T_Accounting_Masters_DeleteLedgers.xlsx")
                        SavefromResources(selectedPath & "\E2T_Accounting_Masters_DeleteLedgers.xlsx", My.Resources.E2T_Accounting_Masters_DeleteLedgers)
                        ' Opens the freshly written copy in the host Excel application.
                        Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Masters_DeleteLedgers.xlsx")
                    Else
                        SavefromResources(selectedPath & "\E2T_Accounting_Masters_DeleteLedgers.xlsx", My.Resources.E2T_Accounting_Masters_DeleteLedgers)
                        Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Masters_DeleteLedgers.xlsx")
                    End If

                ElseIf rb_ReadyToFill.Checked = True Then
                    openfilenametoactivate = "E2T_Accounting_Masters_DeleteLedgers_ReadyToFill"
                    If File.Exists(selectedPath & "\E2T_Accounting_Masters_DeleteLedgers_ReadyToFill.xlsx") Then
                        File.Delete(selectedPath & "\E2T_Accounting_Masters_DeleteLedgers_ReadyToFill.xlsx")
                        SavefromResources(selectedPath & "\E2T_Accounting_Masters_DeleteLedgers_ReadyToFill.xlsx", My.Resources.E2T_Accounting_Masters_DeleteLedgers_ReadyToFill)
                        Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Masters_DeleteLedgers_ReadyToFill.xlsx")
                    Else
                        SavefromResources(selectedPath & "\E2T_Accounting_Masters_DeleteLedgers_ReadyToFill.xlsx", My.Resources.E2T_Accounting_Masters_DeleteLedgers_ReadyToFill)
                        Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Masters_DeleteLedgers_ReadyToFill.xlsx")
                    End If
                End If
                ' Jumping to L0 skips the remaining special options and the module download.
                GoTo L0
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' A failure also goes to L0, so an error in one special block never falls through to
            ' the next option.
            GoTo L0
        End Try


        Try
            ' Reached only when Rb_DeleteLedgers is unchecked. It uses the same delete, write and
            ' open steps with the parents-of-ledgers workbooks.
            If Rb_ParentsOfLedgers.Checked = True Then
                If rb_SampleData.Checked Then
                    openfilenametoactivate = "E2T_Accounting_Masters_ParentsOfLedgers"
                    If File.Exists(selectedPath & "\E2T_Accounting_Masters_ParentsOfLedgers.xlsx") Then
                        File.Delete(selectedPath & "\E2T_Accounting_Masters_ParentsOfLedgers.xlsx")
                        SavefromResources(selectedPath & "\E2T_Accounting_Masters_ParentsOfLedgers.xlsx", My.Resources.E2T_Accounting_Masters_ParentsOfLedgers)
                        Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Masters_ParentsOfLedgers.xlsx")
                    Else
                        SavefromResources(selectedPath & "\E2T_Accounting_Masters_ParentsOfLedgers.xlsx", My.Resources.E2T_Accounting_Masters_ParentsOfLedgers)
                        Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Masters_ParentsOfLedgers.xlsx")
                    End If

                ElseIf rb_ReadyToFill.Checked = True Then
                    openfilenametoactivate = "E2T_Accounting_Masters_ParentsOfLedgers_ReadyToFill"
                    If File.Exists(selectedPath & "\E2T_Accounting_Masters_ParentsOfLedgers_ReadyToFill.xlsx") Then
                        File.Delete(selectedPath & "\E2T_Accounting_Masters_ParentsOfLedgers_ReadyToFill.xlsx")
                        SavefromResources(selectedPath & "\E2T_Accounting_Masters_ParentsOfLedgers_ReadyToFill.xlsx", My.Resources.E2T_Accounting_Masters_ParentsOfLedgers_ReadyToFill)
                        Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Masters_ParentsOfLedgers_ReadyToFill.xlsx")
                    Else
                        SavefromResources(selectedPath & "\E2T_Accounting_Masters_ParentsOfLedgers_ReadyToFill.xlsx", My.Resources.E2T_Accounting_Masters_ParentsOfLedgers_ReadyToFill)
                        Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Masters_ParentsOfLedgers_ReadyToFill.xlsx")
                    End If
                End If
                GoTo L0
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo L0
        End Try


        Try
            ' Checked only after both ledger options are unchecked. It follows the same pattern
            ' for the stock-item deletion workbooks.
            If Rb_DeleteStockItems.Checked = True Then
                If rb_SampleData.Checked Then
                    openfilenametoactivate = "E2T_Accounting_DeleteStockItems"
                    If File.Exists(selectedPath & "\E2T_Accounting_DeleteStockItems.xlsx") Then
                        File.Delete(selectedPath & "\E2T_Accounting_DeleteStockItems.xlsx")
                        SavefromResources(selectedPath & "\E2T_Accounting_DeleteStockItems.xlsx", My.Resources.E2T_Accounting_DeleteStockItems)
                        Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_DeleteStockItems.xlsx")
                    Else
                        SavefromResources(selectedPath & "\E2T_Accounting_DeleteStockItems.xlsx", My.Resources.E2T_Accounting_DeleteStockItems)
                        Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_DeleteStockItems.xlsx")
                    End If

                ElseIf rb_ReadyToFill.Checked = True Then
                    openfilenametoactivate = "E2T_Accounting_DeleteStockItems_ReadyToFill"
                    If File.Exists(selectedPath & "\E2T_Accounting_DeleteStockItems_ReadyToFill.xlsx") Then
                        File.Delete(selectedPath & "\E2T_Accounting_DeleteStockItems_ReadyToFill.xlsx")
                        SavefromResources(selectedPath & "\E2T_Accounting_DeleteStockItems_ReadyToFill.xlsx", My.Resources.E2T_Accounting_DeleteStockItems_ReadyToFill)
                        Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_DeleteStockItems_ReadyToFill.xlsx")
                    Else
                        SavefromResources(selectedPath & "\E2T_Accounting_DeleteStockItems_ReadyToFill.xlsx", My.Resources.E2T_Accounting_DeleteStockItems_ReadyToFill)
                        Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_DeleteStockItems_ReadyToFill.xlsx")
                    End If
                End If
                GoTo L0
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo L0
        End Try


        Try
            ' This is the last special option. If it is unchecked too, control reaches the
            ' module-download path below.
            If Rb_AlterStockGrp4StockItems.Checked = True Then
                If rb_SampleData.Checked Then
                    openfilenametoactivate = "E2T_Accounting_Masters_StockGrp4StockItems"
                    If File.Exists(selectedPath & "\E2T_Accounting_Masters_StockGrp4StockItems.xlsx") Then
                        File.Delete(selectedPath & "\E2T_Accounting_Masters_StockGrp4StockItems.xlsx")
                        SavefromResources(selectedPath & "\E2T_Accounting_Masters_StockGrp4StockItems.xlsx", My.Resources.E2T_Accounting_Masters_StockGrp4StockItems)
                        Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Masters_StockGrp4StockItems.xlsx")
                    Else
                        SavefromResources(selectedPath & "\E2T_Accounting_Masters_StockGrp4StockItems.xlsx", My.Resources.E2T_Accounting_Masters_StockGrp4StockItems)
                        Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Masters_StockGrp4StockItems.xlsx")
                    End If

                ElseIf rb_ReadyToFill.Checked = True Then
                    openfilenametoactivate = "E2T_Accounting_Masters_StockGrp4StockItems_ReadyToFill"
                    If File.Exists(selectedPath & "\E2T_Accounting_Masters_StockGrp4StockItems_ReadyToFill.xlsx") Then
                        File.Delete(selectedPath & "\E2T_Accounting_Masters_StockGrp4StockItems_ReadyToFill.xlsx")
                        SavefromResources(selectedPath & "\E2T_Accounting_Masters_StockGrp4StockItems_ReadyToFill.xlsx", My.Resources.E2T_Accounting_Masters_StockGrp4StockItems_ReadyToFill)
                        Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Masters_StockGrp4StockItems_ReadyToFill.xlsx")
                    Else
                        SavefromResources(selectedPath & "\E2T_Accounting_Masters_StockGrp4StockItems_ReadyToFill.xlsx", My.Resources.E2T_Accounting_Masters_StockGrp4StockItems_ReadyToFill)
                        Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Masters_StockGrp4StockItems_ReadyToFill.xlsx")
                    End If
                End If
                GoTo L0
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo L0
        End Try


        ' Reaching this line means none of the four special options was checked. The flags mirror
        ' the two radio buttons and are fields, so they are already set when the download routines
        ' below run.
        emptyTemp = False : SampleData = False
        'Identify the Templates to be downloaded. 
        If rb_ReadyToFill.Checked = True Then
            emptyTemp = True
        ElseIf rb_ReadyToFill.Checked = False Then
            emptyTemp = False
        End If

        If rb_SampleData.Checked = True Then
            SampleData = True
        ElseIf rb_SampleData.Checked = False Then
            SampleData = False
        End If

        ' Builds selectedModules from the form. For example, Masters with Accounting, Cost
        ' Centres, Import and Bill-Wise checked gives Accounting, Cost Centres, Bill-Wise in that
        ' order. Any value other than Masters or Vouchers leaves the list empty.
        If TypeOfTemplates = "Masters" Then
            'Module
            If rb_Accounting.Checked = True Then
                selectedModules.Add("Accounting")
            ElseIf rb_Inventories.Checked = True Then
                selectedModules.Add("Inventories")
            End If
            If chk_CostCentres.Checked = True Then
                selectedModules.Add("Cost Centres")
            End If
            ' Bill-Wise is added only when Import is selected. With Update, chk_BillWise is
            ' ignored.
            If rb_Import.Checked = True Then
                If Me.chk_BillWise.Checked = True Then
                    selectedModules.Add("Bill-Wise")
                End If
            End If
        ElseIf TypeOfTemplates = "Vouchers" Then
            ' For Vouchers, Update adds the single entry All and skips the per-module checks.
            If rb_Update.Checked = True Then
                selectedModules.Add("All")
            Else
                'Module
                If rb_Accounting.Checked = True Then
                    selectedModules.Add("Accounting")
                ElseIf rb_Inventories.Checked = True Then
                    selectedModules.Add("Inventories")
                End If

                If chk_CostCentres.Checked = True Then
                    selectedModules.Add("Cost Centres")
                End If

                If rb_Import.Checked = True Then
                    If Me.chk_BillWise.Checked = True Then
                        selectedModules.Add("Bill-Wise")
                    End If
                End If
            End If

        End If

        Me.Dispose()
        ' Alerts, link prompts and screen updating are switched on before the download runs.
        Globals.ThisAddIn.Application.AskToUpdateLinks = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        'Disabled
        lSecurity = Globals.ThisAddIn.Application.AutomationSecurity
        Globals.ThisAddIn.Application.AutomationSecurity = MsoAutomationSecurity.msoAutomationSecurityForceDisable

        ' Finally restores the saved security level even if a download routine throws. The
        ' exception itself is not caught here and still propagates.
        Try
            ' Import calls the import download routine. Any other choice calls the update download
            ' routine.
            If rb_Import.Checked = True Then
                ImportTemplates_Download()

            Else
                UpdateTemplates_Download()
            End If
        Finally
            Globals.ThisAddIn.Application.AutomationSecurity = lSecurity
        End Try

' Both the special-template path and the module path end here. The three Excel settings are
' switched on again, and AutomationSecurity is set to lSecurity, which on the module path repeats
' the Finally restore.
L0:     'Resume Manual Step
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.AskToUpdateLinks = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.AutomationSecurity = lSecurity

    End Sub


End Class
