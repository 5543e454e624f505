' Copies Excel workbooks stored in the add-in's resources into the folder held in selectedPath and
' opens each one in the running Excel instance. Which workbooks it copies depends on form state:
' TypeOfTemplates, the module names in selectedModules, the chk_Attendance box, and the emptyTemp
' and SampleData flags. Every chosen workbook goes through the same steps: delete any file of that
' name, write the resource with SavefromResources, then open it through
' Globals.ThisAddIn.Application. openfilenametoactivate is overwritten with each template's name,
' without extension, as it is reached, so after a run it holds the last one attempted. On some
' paths the form disposes itself at the end, so it must not be used after the call on those paths.
Imports System.IO
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools

Partial Public Class Frm_SelectIntegrated

    ''' <summary>
    ''' Writes each chosen built-in template from the resources into selectedPath and opens it in
    ''' Excel. Each file has its own Try, so a failure on one template is shown as an error and the
    ''' next one is still attempted.
    ''' </summary>
    Protected Sub UpdateTemplates_Download()

        ' Only "Masters" and "Vouchers" are handled. Any other value of TypeOfTemplates writes
        ' nothing, changes no Excel setting and leaves the form undisposed.
        If TypeOfTemplates = "Masters" Then
            ' The If/ElseIf conditions below pick at most one template family. They use And, not
            ' AndAlso, so every Contains call is evaluated even after one returns False. A
            ' selection holding both "Accounting" and "Inventories" matches none of the
            ' conditions, so no Accounting or Inventories workbook is written. The Attendance
            ' block further down still runs on its own.
            If selectedModules.Contains("Accounting") And Not selectedModules.Contains("Cost Centres") And Not selectedModules.Contains("Inventories") Then
                ' emptyTemp and SampleData are tested separately. With both set, two workbooks are
                ' written and opened, the empty template first.
                If emptyTemp Then
                    Try
                        ' In this block the name is assigned inside the Try, while most blocks
                        ' assign it before. Either way it is set before any file work, so it
                        ' changes even when the delete, write or open then fails.
                        openfilenametoactivate = "E2T_Accounting_Masters_Update_Empty_Template"
                        ' The path is built by plain concatenation with a leading backslash. With
                        ' selectedPath "C:\Temp" the target is
                        ' "C:\Temp\E2T_Accounting_Masters_Update_Empty_Template.xlsx". Both
                        ' branches end with the same save and open; the Exists test only decides
                        ' whether the old copy is deleted first.
                        If File.Exists(selectedPath & "\E2T_Accounting_Masters_Update_Empty_Template.xlsx") Then
                            ' If the existing file is still open in Excel, File.Delete throws an
                            ' IOException and control jumps to the Catch. The old file is then
                            ' neither replaced nor reopened.
                            File.Delete(selectedPath & "\E2T_Accounting_Masters_Update_Empty_Template.xlsx")
                            ' The file name in the path literals and the My.Resources property
                            ' name are separate spellings of the same template. When templates are
                            ' added or renamed, both must be changed together.
                            SavefromResources(selectedPath & "\E2T_Accounting_Masters_Update_Empty_Template.xlsx", My.Resources.E2T_Accounting_Masters_Update_Empty_Template)
                            ' Workbooks.Open runs only after SavefromResources returns. If the
                            ' write throws, the open is skipped and the write's exception is the
                            ' one reported.
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Masters_Update_Empty_Template.xlsx")
                        Else
                            SavefromResources(selectedPath & "\E2T_Accounting_Masters_Update_Empty_Template.xlsx", My.Resources.E2T_Accounting_Masters_Update_Empty_Template)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Masters_Update_Empty_Template.xlsx")
                        End If
                    Catch ex As System.Exception
                        ' The message box shows the exception's own text under the caption
                        ' "T-CAAT". Execution then carries on to the next template check instead
                        ' of leaving the method.
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
                ' Runs even when the empty-template block above failed, because that failure was
                ' caught inside its own Try.
                If SampleData Then
                    ' Assigned before the Try. When both flags are on, this name replaces the
                    ' empty-template name set just above.
                    openfilenametoactivate = "E2T_Accounting_Masters_Update_SampleData"
                    Try
                        If File.Exists(selectedPath & "\E2T_Accounting_Masters_Update_SampleData.xlsx") Then
                            File.Delete(selectedPath & "\E2T_Accounting_Masters_Update_SampleData.xlsx")
                            SavefromResources(selectedPath & "\E2T_Accounting_Masters_Update_SampleData.xlsx", My.Resources.E2T_Accounting_Masters_Update_SampleData)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Masters_Update_SampleData.xlsx")
                        Else
                            SavefromResources(selectedPath & "\E2T_Accounting_Masters_Update_SampleData.xlsx", My.Resources.E2T_Accounting_Masters_Update_SampleData)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Masters_Update_SampleData.xlsx")
                        End If
                    Catch ex As System.Exception
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
            ElseIf selectedModules.Contains("Accounting") And selectedModules.Contains("Cost Centres") And Not selectedModules.Contains("Inventories") Then
                ' Chosen when "Accounting" and "Cost Centres" are present without "Inventories".
                ' It writes the combined cost-centre workbooks instead of the plain Accounting
                ' ones, never both.
                If emptyTemp Then
                    Try
                        openfilenametoactivate = "E2T_Accounting_CostCentres_Masters_Update_Empty_Template"
                        If File.Exists(selectedPath & "\E2T_Accounting_CostCentres_Masters_Update_Empty_Template.xlsx") Then
                            File.Delete(selectedPath & "\E2T_Accounting_CostCentres_Masters_Update_Empty_Template.xlsx")
                            SavefromResources(selectedPath & "\E2T_Accounting_CostCentres_Masters_Update_Empty_Template.xlsx", My.Resources.E2T_Accounting_CostCentres_Masters_Update_Empty_Template)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_CostCentres_Masters_Update_Empty_Template.xlsx")

                        Else
                            SavefromResources(selectedPath & "\E2T_Accounting_CostCentres_Masters_Update_Empty_Template.xlsx", My.Resources.E2T_Accounting_CostCentres_Masters_Update_Empty_Template)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_CostCentres_Masters_Update_Empty_Template.xlsx")
                        End If
                    Catch ex As System.Exception
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If

                If SampleData Then
                    openfilenametoactivate = "E2T_Accounting_CostCentres_Masters_Update_SampleData"
                    Try
                        If File.Exists(selectedPath & "\E2T_Accounting_CostCentres_Masters_Update_SampleData.xlsx") Then
                            File.Delete(selectedPath & "\E2T_Accounting_CostCentres_Masters_Update_SampleData.xlsx")
                            SavefromResources(selectedPath & "\E2T_Accounting_CostCentres_Masters_Update_SampleData.xlsx", My.Resources.E2T_Accounting_CostCentres_Masters_Update_SampleData)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_CostCentres_Masters_Update_SampleData.xlsx")

                        Else
                            SavefromResources(selectedPath & "\E2T_Accounting_CostCentres_Masters_Update_SampleData.xlsx", My.Resources.E2T_Accounting_CostCentres_Masters_Update_SampleData)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_CostCentres_Masters_Update_SampleData.xlsx")
                        End If
                    Catch ex As System.Exception
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try

                End If
            ElseIf selectedModules.Contains("Inventories") And Not selectedModules.Contains("Cost Centres") And Not selectedModules.Contains("Accounting") Then
                If emptyTemp Then
                    ' Unlike its siblings, this empty template's name has no "Update" segment. The
                    ' string here, the path literals and the resource property all share that
                    ' spelling, so a rename must change all of them.
                    openfilenametoactivate = "E2T_Inventories_Masters_Empty_Template"
                    Try
                        If File.Exists(selectedPath & "\E2T_Inventories_Masters_Empty_Template.xlsx") Then
                            File.Delete(selectedPath & "\E2T_Inventories_Masters_Empty_Template.xlsx")
                            SavefromResources(selectedPath & "\E2T_Inventories_Masters_Empty_Template.xlsx", My.Resources.E2T_Inventories_Masters_Empty_Template)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_Masters_Empty_Template.xlsx")
                        Else
                            SavefromResources(selectedPath & "\E2T_Inventories_Masters_Empty_Template.xlsx", My.Resources.E2T_Inventories_Masters_Empty_Template)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_Masters_Empty_Template.xlsx")
                        End If
                    Catch ex As System.Exception
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
                ' This Inventories sample workbook does carry "Update" in its name, so the two
                ' Inventories files in this branch follow different naming.
                If SampleData Then
                    openfilenametoactivate = "E2T_Inventories_Masters_Update_SampleData"
                    Try
                        If File.Exists(selectedPath & "\E2T_Inventories_Masters_Update_SampleData.xlsx") Then
                            File.Delete(selectedPath & "\E2T_Inventories_Masters_Update_SampleData.xlsx")
                            SavefromResources(selectedPath & "\E2T_Inventories_Masters_Update_SampleData.xlsx", My.Resources.E2T_Inventories_Masters_Update_SampleData)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_Masters_Update_SampleData.xlsx")
                        Else
                            SavefromResources(selectedPath & "\E2T_Inventories_Masters_Update_SampleData.xlsx", My.Resources.E2T_Inventories_Masters_Update_SampleData)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_Masters_Update_SampleData.xlsx")
                        End If
                    Catch ex As System.Exception
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If

            ElseIf selectedModules.Contains("Inventories") And selectedModules.Contains("Cost Centres") And Not selectedModules.Contains("Accounting") Then
                ' Requires "Inventories" with "Cost Centres" and no "Accounting". Because both
                ' Inventories conditions require "Inventories", a selection of only "Cost Centres"
                ' matches no branch and writes nothing here.
                If emptyTemp Then
                    openfilenametoactivate = "E2T_Inventories_CostCentres_Masters_Update_Empty_Template"
                    Try
                        If File.Exists(selectedPath & "\E2T_Inventories_CostCentres_Masters_Update_Empty_Template.xlsx") Then
                            File.Delete(selectedPath & "\E2T_Inventories_CostCentres_Masters_Update_Empty_Template.xlsx")
                            SavefromResources(selectedPath & "\E2T_Inventories_CostCentres_Masters_Update_Empty_Template.xlsx", My.Resources.E2T_Inventories_CostCentres_Masters_Update_Empty_Template)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_CostCentres_Masters_Update_Empty_Template.xlsx")

                        Else
                            SavefromResources(selectedPath & "\E2T_Inventories_CostCentres_Masters_Update_Empty_Template.xlsx", My.Resources.E2T_Inventories_CostCentres_Masters_Update_Empty_Template)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_CostCentres_Masters_Update_Empty_Template.xlsx")
                        End If
                    Catch ex As System.Exception
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
                If SampleData Then
                    openfilenametoactivate = "E2T_Inventories_CostCentres_Masters_Update_SampleData"
                    Try
                        If File.Exists(selectedPath & "\E2T_Inventories_CostCentres_Masters_Update_SampleData.xlsx") Then
                            File.Delete(selectedPath & "\E2T_Inventories_CostCentres_Masters_Update_SampleData.xlsx")
                            SavefromResources(selectedPath & "\E2T_Inventories_CostCentres_Masters_Update_SampleData.xlsx", My.Resources.E2T_Inventories_CostCentres_Masters_Update_SampleData)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_CostCentres_Masters_Update_SampleData.xlsx")

                        Else
                            SavefromResources(selectedPath & "\E2T_Inventories_CostCentres_Masters_Update_SampleData.xlsx", My.Resources.E2T_Inventories_CostCentres_Masters_Update_SampleData)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_CostCentres_Masters_Update_SampleData.xlsx")
                        End If
                    Catch ex As System.Exception
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
            End If

            ' Attendance is driven by the checkbox, not by selectedModules, and sits outside the
            ' If/ElseIf chain above. Its workbooks are therefore written in addition to, and
            ' after, whichever module family was chosen.
            If chk_Attendance.Checked Then
                If emptyTemp Then
                    openfilenametoactivate = "E2T_Attendance_Masters_Update_Empty_Template"
                    Try
                        If File.Exists(selectedPath & "\E2T_Attendance_Masters_Update_Empty_Template.xlsx") Then
                            File.Delete(selectedPath & "\E2T_Attendance_Masters_Update_Empty_Template.xlsx")
                            SavefromResources(selectedPath & "\E2T_Attendance_Masters_Update_Empty_Template.xlsx", My.Resources.E2T_Attendance_Masters_Update_Empty_Template)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Attendance_Masters_Update_Empty_Template.xlsx")

                        Else
                            SavefromResources(selectedPath & "\E2T_Attendance_Masters_Update_Empty_Template.xlsx", My.Resources.E2T_Attendance_Masters_Update_Empty_Template)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Attendance_Masters_Update_Empty_Template.xlsx")
                        End If
                    Catch ex As System.Exception
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
                ' This file name ends in "Sample_Data", with an underscore, unlike the
                ' "SampleData" spelling of the other Masters sample files. The literals and the
                ' resource property must match this exact spelling.
                If SampleData Then
                    openfilenametoactivate = "E2T_Attendance_Masters_Update_Sample_Data"
                    Try
                        If File.Exists(selectedPath & "\E2T_Attendance_Masters_Update_Sample_Data.xlsx") Then
                            File.Delete(selectedPath & "\E2T_Attendance_Masters_Update_Sample_Data.xlsx")
                            SavefromResources(selectedPath & "\E2T_Attendance_Masters_Update_Sample_Data.xlsx", My.Resources.E2T_Attendance_Masters_Update_Sample_Data)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Attendance_Masters_Update_Sample_Data.xlsx")

                        Else
                            SavefromResources(selectedPath & "\E2T_Attendance_Masters_Update_Sample_Data.xlsx", My.Resources.E2T_Attendance_Masters_Update_Sample_Data)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Attendance_Masters_Update_Sample_Data.xlsx")
                        End If
                    Catch ex As System.Exception
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
                ' Within Masters, the form is disposed only on this path. When chk_Attendance is
                ' unchecked the method returns with the form still alive. Disposal comes after
                ' every Masters and Attendance write attempt, so nothing after it in this branch
                ' touches the form.
                Me.Dispose()
            End If

        ElseIf TypeOfTemplates = "Vouchers" Then
            ' For vouchers only the "All" selection is handled, and only its sample workbook. No
            ' empty voucher template is written, and any other selection leaves the files, the
            ' Excel settings below and the form untouched.
            If selectedModules.Contains("All") Then
                If SampleData Then
                    ' As in the Masters blocks, this is set before the Try, so it names this
                    ' workbook even if the write or open fails.
                    openfilenametoactivate = "E2T_All_Vouchers_Mandatory_Fields_Sample_Data"
                    Try
                        If File.Exists(selectedPath & "\E2T_All_Vouchers_Mandatory_Fields_Sample_Data.xlsx") Then
                            File.Delete(selectedPath & "\E2T_All_Vouchers_Mandatory_Fields_Sample_Data.xlsx")
                            SavefromResources(selectedPath & "\E2T_All_Vouchers_Mandatory_Fields_Sample_Data.xlsx", My.Resources.E2T_All_Vouchers_Mandatory_Fields_Sample_Data)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_All_Vouchers_Mandatory_Fields_Sample_Data.xlsx")
                        Else
                            SavefromResources(selectedPath & "\E2T_All_Vouchers_Mandatory_Fields_Sample_Data.xlsx", My.Resources.E2T_All_Vouchers_Mandatory_Fields_Sample_Data)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_All_Vouchers_Mandatory_Fields_Sample_Data.xlsx")
                        End If
                    Catch ex As System.Exception
                        MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
                ' DisplayAlerts and ScreenUpdating are set back to True whether or not the write
                ' above succeeded, because the Catch does not leave this block. The Masters path
                ' has no such step, so there Excel keeps whatever alert and screen settings it had
                ' when the method was entered.
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' Disposal comes after the Excel settings are restored. As in the Masters case, it
                ' happens only inside this "All" branch, so the form survives when "All" is
                ' absent.
                Me.Dispose()
            End If
        End If

    End Sub


End Class
