' Copies bundled Excel workbooks from the project resources into the folder held in selectedPath
' and opens each one in the Excel instance hosting the add-in. The files are chosen from
' GlobalVariable1.TypeOfTemplates, the module names in selectedModules, the chk_Attendance
' checkbox and the emptyTemp and SampleData flags. Control runs down a single path: the template
' kind picks the Masters or Vouchers half, an exact-match ElseIf chain picks at most one module
' combination, the two flags pick the empty and sample variants in that order, and the Attendance
' step comes last. Each flag block repeats the same steps: store the base name in
' GlobalVariable1.openfilenametoactivate, delete any older copy, call SavefromResources, then call
' Workbooks.Open. selectedPath, selectedModules and both flags are read but not set here, so they
' must already hold the user's choices when the method is called.
Imports System.IO

Partial Public Class Frm_SelectIntegrated
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes each bundled workbook that matches the template type, the module selection and the
    ''' emptyTemp and SampleData flags into selectedPath, then opens it in the Excel instance
    ''' hosting the add-in. Each file has its own Try, so a failure on one file does not stop the
    ''' files after it, and its Catch shows the error. A TypeOfTemplates value other than "Masters"
    ''' or "Vouchers" writes nothing and leaves the form open.
    ''' </summary>
    Protected Sub ImportTemplates_Download()
        ' Masters path: one module workbook from the exact-match chain, then an optional
        ' Attendance workbook.
        If GlobalVariable1.TypeOfTemplates = "Masters" Then
            ' The four module checks form an exact match: every branch fixes each of Accounting,
            ' Cost Centres, Bill-Wise and Inventories as present or absent, so at most one branch
            ' can match and the order of the ElseIf arms does not matter. Each branch needs
            ' exactly one of Accounting or Inventories. A selection with both, or with neither,
            ' matches no arm, and only the Attendance step below can then write a file.
            If selectedModules.Contains("Accounting") And Not selectedModules.Contains("Cost Centres") And Not selectedModules.Contains("Bill-Wise") And Not selectedModules.Contains("Inventories") Then
                ' emptyTemp and SampleData are tested independently. When both are true, two
                ' workbooks are written and opened, empty template first and sample data second.
                If emptyTemp = True Then
                    ' The Catch covers the delete, the write and the open together. Any
                    ' exception from them is shown in a message, and execution moves on to the next block.
                    Try
                        ' The global holds the base name without ".xlsx". It is set before the
                        ' write, so it names this file even when the write or open then fails.
                        ' Every later block that runs overwrites it, so only the last assignment
                        ' survives.
                        GlobalVariable1.openfilenametoactivate = "E2T_Accounting_Masters_Empty_Template"
                        ' The existing copy is deleted first so the bundled resource replaces it,
                        ' and any edits the user saved in that file are lost. If the delete
                        ' throws, for example because the workbook is still open in Excel and the
                        ' file is locked, control jumps to the Catch. Nothing is written or
                        ' opened, and the error message is shown.
                        If File.Exists(selectedPath & "\E2T_Accounting_Masters_Empty_Template.xlsx") Then
                            ' File.Delete also throws for a read-only file, not only for a locked
                            ' one. In either case the Catch below reports the error, and the older
                            ' workbook stays in the folder unchanged.
                            IO.File.Delete(selectedPath & "\E2T_Accounting_Masters_Empty_Template.xlsx")

                            ' The target path is plain concatenation with a backslash. Example:
                            ' selectedPath "C:\Out" gives
                            ' "C:\Out\E2T_Accounting_Masters_Empty_Template.xlsx". The file name,
                            ' the global name and the My.Resources property name must stay in
                            ' step; a resource property that does not exist fails at compile time.
                            SavefromResources(selectedPath & "\E2T_Accounting_Masters_Empty_Template.xlsx", My.Resources.E2T_Accounting_Masters_Empty_Template)

                            ' The open follows the write so Excel loads the freshly written copy.
                            ' Each call adds another open workbook to the host Excel instance.
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Masters_Empty_Template.xlsx")

                        Else

                            ' No earlier file exists on this arm, so the write and open are the
                            ' same as above without the delete.
                            SavefromResources(selectedPath & "\E2T_Accounting_Masters_Empty_Template.xlsx", My.Resources.E2T_Accounting_Masters_Empty_Template)

                            ' Both arms end with the same SavefromResources and Open pair. Any
                            ' change to the path or the resource name must be made in both arms,
                            ' or the result will depend on whether a copy already existed.
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Masters_Empty_Template.xlsx")

                        End If
                    Catch ex5 As Exception
                        ' Only the exception's Message text is shown, with an OK button and the
                        ' Error icon. Once it is dismissed, the method goes on to the SampleData
                        ' test, so a failed empty template does not block its sample-data sibling.
                        MessageBox.Show(ex5.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
                ' This runs after the empty-template block. When both flags are set, the
                ' sample-data name is the one left in openfilenametoactivate.
                If SampleData = True Then
                    ' Worked case: Masters, only Accounting ticked, emptyTemp and SampleData both
                    ' True, Attendance unchecked. The global is first set to the empty-template
                    ' name, then replaced here, and ends as E2T_Accounting_Masters_Sample_Data.
                    GlobalVariable1.openfilenametoactivate = "E2T_Accounting_Masters_Sample_Data"
                    ' This Try is separate from the empty-template Try. A failure there does not
                    ' skip this workbook, and a failure here does not undo the empty template that
                    ' is already open.
                    Try
                        ' File.Exists returns False, rather than throwing, when the path is
                        ' malformed or cannot be checked. Such a path falls to the Else arm, where
                        ' the write or the open raises the error that the Catch shows.
                        If File.Exists(selectedPath & "\E2T_Accounting_Masters_Sample_Data.xlsx") Then
                            ' Deleting before the write means the copy left in the folder comes
                            ' from the bundled resource, not from an earlier run or from edits
                            ' saved by the user.
                            IO.File.Delete(selectedPath & "\E2T_Accounting_Masters_Sample_Data.xlsx")

                            ' The resource property is evaluated as an argument inside the Try, so
                            ' an exception while loading the resource is caught by the same Catch
                            ' as a failed write.
                            SavefromResources(selectedPath & "\E2T_Accounting_Masters_Sample_Data.xlsx", My.Resources.E2T_Accounting_Masters_Sample_Data)

                            ' Workbooks.Open returns the opened Workbook, but the return value is
                            ' discarded. Nothing in this method keeps a reference to the workbook
                            ' after the call.
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Masters_Sample_Data.xlsx")

                        Else

                            ' This arm runs when no copy exists yet, for example on the first
                            ' download into a new folder. It performs the same write and open as
                            ' the Exists arm, without the delete.
                            SavefromResources(selectedPath & "\E2T_Accounting_Masters_Sample_Data.xlsx", My.Resources.E2T_Accounting_Masters_Sample_Data)

                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Masters_Sample_Data.xlsx")

                        End If
                    Catch ex5 As Exception
                        ' The catch variable names repeat from block to block. Each name is scoped
                        ' to its own Catch, so reusing ex5 here does not clash with the ex5 in the
                        ' empty-template block.
                        MessageBox.Show(ex5.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If
            ElseIf selectedModules.Contains("Accounting") And selectedModules.Contains("Cost Centres") And Not selectedModules.Contains("Bill-Wise") And Not selectedModules.Contains("Inventories") Then
                ' Worked case: selectedModules holds Accounting and Cost Centres only. VB's And
                ' does not short-circuit, so all four Contains calls are evaluated. The arm
                ' matches only because Bill-Wise and Inventories are both absent.
                If emptyTemp = True Then
                    Try
                        ' The Accounting file and resource names use the singular "CostCentre".
                        ' The Inventories names further down use the plural "CostCentres", so the
                        ' two cannot share one string pattern.
                        GlobalVariable1.openfilenametoactivate = "E2T_Accounting_CostCentre_Masters_Empty_Template"
                        ' The same file name appears in full in the Exists, Delete,
                        ' SavefromResources and Open calls. Renaming the workbook means editing
                        ' all four, plus the global and the resource name.
                        If File.Exists(selectedPath & "\E2T_Accounting_CostCentre_Masters_Empty_Template.xlsx") Then

                            IO.File.Delete(selectedPath & "\E2T_Accounting_CostCentre_Masters_Empty_Template.xlsx")

                            ' The target file name and the resource property name share the same
                            ' base text. Keeping them in step is what lets the folder copy and the
                            ' global name refer to the same workbook.
                            SavefromResources(selectedPath & "\E2T_Accounting_CostCentre_Masters_Empty_Template.xlsx", My.Resources.E2T_Accounting_CostCentre_Masters_Empty_Template)

                            ' Workbooks.Open makes the new workbook the active one in Excel. When
                            ' both flags are set, the sample-data workbook opened later in this
                            ' arm takes that place.
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_CostCentre_Masters_Empty_Template.xlsx")

                        Else

                            SavefromResources(selectedPath & "\E2T_Accounting_CostCentre_Masters_Empty_Template.xlsx", My.Resources.E2T_Accounting_CostCentre_Masters_Empty_Template)

                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_CostCentre_Masters_Empty_Template.xlsx")

                        End If
                    Catch ex6 As Exception
                        ' After this message the SampleData block still runs. The user can
                        ' therefore see two error boxes for one arm when both flags are set and
                        ' both files fail, for example because the folder is read-only.
                        MessageBox.Show(ex6.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If
                If SampleData = True Then
                    ' With emptyTemp False and SampleData True, this is the only workbook written
                    ' by the arm and the only assignment to the global before the Attendance step.
                    GlobalVariable1.openfilenametoactivate = "E2T_Accounting_CostCentre_Masters_Sample_Data"
                    Try
                        ' The Exists test only decides whether a delete happens first. Both arms
                        ' then write and open the same path, so the final state after success does
                        ' not depend on the result of this check.
                        If File.Exists(selectedPath & "\E2T_Accounting_CostCentre_Masters_Sample_Data.xlsx") Then
                            IO.File.Delete(selectedPath & "\E2T_Accounting_CostCentre_Masters_Sample_Data.xlsx")

                            ' The resource name here is
                            ' E2T_Accounting_CostCentre_Masters_Sample_Data. It uses the same
                            ' singular CostCentre as the empty-template resource above.
                            SavefromResources(selectedPath & "\E2T_Accounting_CostCentre_Masters_Sample_Data.xlsx", My.Resources.E2T_Accounting_CostCentre_Masters_Sample_Data)

                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_CostCentre_Masters_Sample_Data.xlsx")

                        Else

                            SavefromResources(selectedPath & "\E2T_Accounting_CostCentre_Masters_Sample_Data.xlsx", My.Resources.E2T_Accounting_CostCentre_Masters_Sample_Data)

                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_CostCentre_Masters_Sample_Data.xlsx")

                        End If
                    Catch ex6 As Exception
                        ' Like every Catch in this method, the error is shown and not rethrown, so
                        ' the caller does not learn that this workbook failed.
                        MessageBox.Show(ex6.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If
            ElseIf selectedModules.Contains("Accounting") And Not selectedModules.Contains("Cost Centres") And selectedModules.Contains("Bill-Wise") And Not selectedModules.Contains("Inventories") Then
                ' This arm matches Accounting plus Bill-Wise without Cost Centres. Adding Cost
                ' Centres to the same selection sends it to the three-module Accounting arm
                ' further down instead.
                If emptyTemp = True Then
                    ' The global is assigned outside the Try here. An assignment to it cannot
                    ' reach the Catch, so its placement inside or outside the Try changes nothing.
                    GlobalVariable1.openfilenametoactivate = "E2T_Accounting_BillWise_Masters_Empty_Template"
                    Try
                        ' Checks for the file E2T_Accounting_BillWise_Masters_Empty_Template.xlsx
                        ' in selectedPath. This is the same base name stored in the global on the
                        ' line above, plus the .xlsx extension.
                        If File.Exists(selectedPath & "\E2T_Accounting_BillWise_Masters_Empty_Template.xlsx") Then
                            IO.File.Delete(selectedPath & "\E2T_Accounting_BillWise_Masters_Empty_Template.xlsx")

                            ' The file name, the global's value and the resource property all use
                            ' BillWise without the hyphen. The hyphenated Bill-Wise spelling
                            ' appears only in the selectedModules tests.
                            SavefromResources(selectedPath & "\E2T_Accounting_BillWise_Masters_Empty_Template.xlsx", My.Resources.E2T_Accounting_BillWise_Masters_Empty_Template)

                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_BillWise_Masters_Empty_Template.xlsx")

                        Else

                            SavefromResources(selectedPath & "\E2T_Accounting_BillWise_Masters_Empty_Template.xlsx", My.Resources.E2T_Accounting_BillWise_Masters_Empty_Template)

                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_BillWise_Masters_Empty_Template.xlsx")

                        End If
                    Catch ex7 As Exception
                        ' Shows the error and continues, so a BillWise empty-template failure
                        ' still leaves the SampleData block free to run.
                        MessageBox.Show(ex7.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If
                If SampleData = True Then
                    ' If the empty-template block above failed, this line still replaces the
                    ' global. The final value then names this sample file even though the empty
                    ' template was never opened.
                    GlobalVariable1.openfilenametoactivate = "E2T_Accounting_BillWise_Masters_Sample_Data"
                    Try
                        If File.Exists(selectedPath & "\E2T_Accounting_BillWise_Masters_Sample_Data.xlsx") Then
                            ' Deleting first means that a file that cannot be removed stops this
                            ' block before SavefromResources runs. The older copy then stays in
                            ' the folder as it was.
                            IO.File.Delete(selectedPath & "\E2T_Accounting_BillWise_Masters_Sample_Data.xlsx")

                            SavefromResources(selectedPath & "\E2T_Accounting_BillWise_Masters_Sample_Data.xlsx", My.Resources.E2T_Accounting_BillWise_Masters_Sample_Data)
                            ' Open sits directly under the save here, but the control flow is the
                            ' same as in the other blocks: Open runs only if SavefromResources
                            ' returned without throwing.
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_BillWise_Masters_Sample_Data.xlsx")

                        Else

                            SavefromResources(selectedPath & "\E2T_Accounting_BillWise_Masters_Sample_Data.xlsx", My.Resources.E2T_Accounting_BillWise_Masters_Sample_Data)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_BillWise_Masters_Sample_Data.xlsx")

                        End If
                    Catch ex7 As Exception
                        ' The user sees the exception's Message only. Which workbook failed can be
                        ' worked out from the file name only when the message itself contains the
                        ' path.
                        MessageBox.Show(ex7.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If
            ElseIf selectedModules.Contains("Accounting") And selectedModules.Contains("Cost Centres") And selectedModules.Contains("Bill-Wise") And Not selectedModules.Contains("Inventories") Then
                ' Worked case: Accounting, Cost Centres and Bill-Wise ticked. This selection fails
                ' the first arm on the Cost Centres test, the second on the Not Bill-Wise test and
                ' the third on the Not Cost Centres test, then matches here.
                If emptyTemp = True Then
                    ' This branch matches only with all three of Accounting, Cost Centres and
                    ' Bill-Wise, and Inventories absent.
                    GlobalVariable1.openfilenametoactivate = "E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template"
                    Try
                        If File.Exists(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template.xlsx") Then
                            IO.File.Delete(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template.xlsx")

                            ' The longest Accounting name,
                            ' E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template, lists the
                            ' modules in the fixed order Accounting, CostCentre, BillWise,
                            ' whatever order they were ticked in.
                            SavefromResources(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template.xlsx", My.Resources.E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template)

                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template.xlsx")

                        Else

                            SavefromResources(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template.xlsx", My.Resources.E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template)

                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Masters_Empty_Template.xlsx")

                        End If
                    Catch ex8 As Exception
                        ' After this message the sample-data block for the same combination is
                        ' still attempted.
                        MessageBox.Show(ex8.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If
                If SampleData = True Then
                    ' With both flags True, this value replaces the empty-template name stored
                    ' above. It is then itself replaced if chk_Attendance is checked.
                    GlobalVariable1.openfilenametoactivate = "E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data"
                    Try
                        If File.Exists(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data.xlsx") Then
                            IO.File.Delete(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data.xlsx")

                            SavefromResources(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data.xlsx", My.Resources.E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data)

                            ' Opens the three-module sample workbook. If it was already open in
                            ' Excel under this path, the Delete above would normally have failed
                            ' first and sent control to the Catch.
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data.xlsx")

                        Else

                            SavefromResources(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data.xlsx", My.Resources.E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data)

                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Masters_Sample_Data.xlsx")

                        End If
                    Catch ex8 As Exception
                        ' Handles a failure on this sample-data file only. The Attendance step
                        ' after the module chain runs next, whether or not this file succeeded.
                        MessageBox.Show(ex8.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If
                '*************INVENTORIES**********************
            ElseIf selectedModules.Contains("Inventories") And Not selectedModules.Contains("Cost Centres") And Not selectedModules.Contains("Bill-Wise") And Not selectedModules.Contains("Accounting") Then
                ' Worked case: Inventories alone matches here. The files written are
                ' E2T_Inventories_Masters_Empty_Template and E2T_Inventories_Masters_Sample_Data,
                ' depending on the two flags.
                If emptyTemp = True Then
                    ' The Inventories arms all require Accounting to be absent. Ticking Accounting
                    ' as well sends the selection past every arm.
                    GlobalVariable1.openfilenametoactivate = "E2T_Inventories_Masters_Empty_Template"
                    Try
                        ' Same Exists, Delete, write and open steps as the Accounting arms. Only
                        ' the Inventories part of the name differs.
                        If File.Exists(selectedPath & "\E2T_Inventories_Masters_Empty_Template.xlsx") Then
                            IO.File.Delete(selectedPath & "\E2T_Inventories_Masters_Empty_Template.xlsx")

                            ' The resource property must exist under exactly this name. A renamed
                            ' or missing resource stops the build rather than failing at run time.
                            SavefromResources(selectedPath & "\E2T_Inventories_Masters_Empty_Template.xlsx", My.Resources.E2T_Inventories_Masters_Empty_Template)

                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_Masters_Empty_Template.xlsx")

                        Else

                            SavefromResources(selectedPath & "\E2T_Inventories_Masters_Empty_Template.xlsx", My.Resources.E2T_Inventories_Masters_Empty_Template)

                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_Masters_Empty_Template.xlsx")

                        End If
                    Catch ex10 As Exception
                        ' The Catch covers only this Inventories empty-template block.
                        MessageBox.Show(ex10.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If
                If SampleData = True Then
                    ' This name stays in the global unless the Attendance step below assigns a
                    ' later one.
                    GlobalVariable1.openfilenametoactivate = "E2T_Inventories_Masters_Sample_Data"
                    Try
                        If File.Exists(selectedPath & "\E2T_Inventories_Masters_Sample_Data.xlsx") Then
                            ' If the sample file is read-only or held open, this Delete throws and
                            ' the sample workbook is neither rewritten nor opened.
                            IO.File.Delete(selectedPath & "\E2T_Inventories_Masters_Sample_Data.xlsx")

                            SavefromResources(selectedPath & "\E2T_Inventories_Masters_Sample_Data.xlsx", My.Resources.E2T_Inventories_Masters_Sample_Data)
                            ' Opens the freshly written Inventories sample workbook, which becomes
                            ' the active workbook in Excel.
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_Masters_Sample_Data.xlsx")
                        Else
                            SavefromResources(selectedPath & "\E2T_Inventories_Masters_Sample_Data.xlsx", My.Resources.E2T_Inventories_Masters_Sample_Data)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_Masters_Sample_Data.xlsx")
                        End If
                    Catch ex10 As Exception
                        ' Shows the failure and falls through to the Attendance test after the
                        ' chain.
                        MessageBox.Show(ex10.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If
            ElseIf selectedModules.Contains("Inventories") And selectedModules.Contains("Cost Centres") And Not selectedModules.Contains("Bill-Wise") And Not selectedModules.Contains("Accounting") Then
                ' Worked case: Inventories and Cost Centres, no Bill-Wise and no Accounting. The
                ' files written are E2T_Inventories_CostCentres_Masters_Empty_Template and its
                ' Sample_Data sibling.
                If emptyTemp = True Then
                    ' The plural "CostCentres" here matches the Inventories resource names. The
                    ' Accounting arms use the singular form.
                    GlobalVariable1.openfilenametoactivate = "E2T_Inventories_CostCentres_Masters_Empty_Template"
                    Try
                        ' The plural CostCentres in this path must match the plural in the global
                        ' on the line above and in the resource property used below.
                        If File.Exists(selectedPath & "\E2T_Inventories_CostCentres_Masters_Empty_Template.xlsx") Then
                            IO.File.Delete(selectedPath & "\E2T_Inventories_CostCentres_Masters_Empty_Template.xlsx")

                            ' Writes the Inventories and Cost Centres empty template from its
                            ' resource. An exception here skips the Open on the next line and goes
                            ' to the Catch.
                            SavefromResources(selectedPath & "\E2T_Inventories_CostCentres_Masters_Empty_Template.xlsx", My.Resources.E2T_Inventories_CostCentres_Masters_Empty_Template)

                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_CostCentres_Masters_Empty_Template.xlsx")

                        Else

                            SavefromResources(selectedPath & "\E2T_Inventories_CostCentres_Masters_Empty_Template.xlsx", My.Resources.E2T_Inventories_CostCentres_Masters_Empty_Template)

                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_CostCentres_Masters_Empty_Template.xlsx")

                        End If
                    Catch ex11 As Exception
                        ' Shows the error; the SampleData block for this arm is still tried.
                        MessageBox.Show(ex11.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If
                If SampleData = True Then
                    ' Replaces the empty-template name when both flags are set.
                    GlobalVariable1.openfilenametoactivate = "E2T_Inventories_CostCentres_Masters_Sample_Data"
                    Try
                        If File.Exists(selectedPath & "\E2T_Inventories_CostCentres_Masters_Sample_Data.xlsx") Then
                            IO.File.Delete(selectedPath & "\E2T_Inventories_CostCentres_Masters_Sample_Data.xlsx")
                            ' The delete, write and open here sit on consecutive lines. Any one of
                            ' them throwing skips the rest and goes to the Catch.
                            SavefromResources(selectedPath & "\E2T_Inventories_CostCentres_Masters_Sample_Data.xlsx", My.Resources.E2T_Inventories_CostCentres_Masters_Sample_Data)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_CostCentres_Masters_Sample_Data.xlsx")

                        Else
                            SavefromResources(selectedPath & "\E2T_Inventories_CostCentres_Masters_Sample_Data.xlsx", My.Resources.E2T_Inventories_CostCentres_Masters_Sample_Data)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_CostCentres_Masters_Sample_Data.xlsx")

                        End If
                    Catch ex11 As Exception
                        ' Shows the sample-data error for the Inventories and Cost Centres arm.
                        MessageBox.Show(ex11.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If
            ElseIf selectedModules.Contains("Inventories") And Not selectedModules.Contains("Cost Centres") And selectedModules.Contains("Bill-Wise") And Not selectedModules.Contains("Accounting") Then
                ' Worked case: Inventories and Bill-Wise, with Cost Centres and Accounting absent.
                ' The base names are E2T_Inventories_BillWise_Masters_Empty_Template and
                ' E2T_Inventories_BillWise_Masters_Sample_Data.
                If emptyTemp = True Then
                    GlobalVariable1.openfilenametoactivate = "E2T_Inventories_BillWise_Masters_Empty_Template"
                    Try
                        If File.Exists(selectedPath & "\E2T_Inventories_BillWise_Masters_Empty_Template.xlsx") Then
                            ' Removes the older BillWise empty template so that the resource copy
                            ' replaces it.
                            IO.File.Delete(selectedPath & "\E2T_Inventories_BillWise_Masters_Empty_Template.xlsx")

                            ' Writes E2T_Inventories_BillWise_Masters_Empty_Template.xlsx into
                            ' selectedPath from the resource of the same name.
                            SavefromResources(selectedPath & "\E2T_Inventories_BillWise_Masters_Empty_Template.xlsx", My.Resources.E2T_Inventories_BillWise_Masters_Empty_Template)

                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_BillWise_Masters_Empty_Template.xlsx")
                        Else
                            SavefromResources(selectedPath & "\E2T_Inventories_BillWise_Masters_Empty_Template.xlsx", My.Resources.E2T_Inventories_BillWise_Masters_Empty_Template)

                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_BillWise_Masters_Empty_Template.xlsx")

                        End If
                    Catch ex12 As Exception
                        ' Shows only this block's error and moves on to the SampleData test.
                        MessageBox.Show(ex12.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If
                If SampleData = True Then
                    ' The Try opens before the global is assigned, the same layout used later in
                    ' the Vouchers Inventories BillWise sample block.
                    Try
                        ' Here the assignment sits inside the Try. It has the same effect as in
                        ' the other blocks, because the assignment cannot throw into the Catch.
                        GlobalVariable1.openfilenametoactivate = "E2T_Inventories_BillWise_Masters_Sample_Data"
                        ' Tests the Inventories BillWise sample file. An unreadable or invalid
                        ' path makes this test False, so the Else arm attempts the write.
                        If File.Exists(selectedPath & "\E2T_Inventories_BillWise_Masters_Sample_Data.xlsx") Then
                            IO.File.Delete(selectedPath & "\E2T_Inventories_BillWise_Masters_Sample_Data.xlsx")

                            SavefromResources(selectedPath & "\E2T_Inventories_BillWise_Masters_Sample_Data.xlsx", My.Resources.E2T_Inventories_BillWise_Masters_Sample_Data)
                            ' Opens the sample workbook only after the write succeeded.
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_BillWise_Masters_Sample_Data.xlsx")
                        Else
                            SavefromResources(selectedPath & "\E2T_Inventories_BillWise_Masters_Sample_Data.xlsx", My.Resources.E2T_Inventories_BillWise_Masters_Sample_Data)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_BillWise_Masters_Sample_Data.xlsx")

                        End If
                    Catch ex12 As Exception
                        ' Shows the sample-data error for the Inventories BillWise arm.
                        MessageBox.Show(ex12.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If
            ElseIf selectedModules.Contains("Inventories") And selectedModules.Contains("Cost Centres") And selectedModules.Contains("Bill-Wise") And Not selectedModules.Contains("Accounting") Then
                ' Worked case: Inventories, Cost Centres and Bill-Wise all ticked and Accounting
                ' not ticked. It fails the three earlier Inventories arms on their Not Cost
                ' Centres or Not Bill-Wise tests and matches here.
                If emptyTemp = True Then
                    ' This branch matches only with Inventories, Cost Centres and Bill-Wise, and
                    ' Accounting absent.
                    GlobalVariable1.openfilenametoactivate = "E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template"
                    Try
                        If File.Exists(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template.xlsx") Then
                            IO.File.Delete(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template.xlsx")
                            ' Writes the three-module Inventories empty template after the older
                            ' copy was removed on the line above.
                            SavefromResources(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template.xlsx", My.Resources.E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template.xlsx")
                        Else

                            SavefromResources(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template.xlsx", My.Resources.E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Masters_Empty_Template.xlsx")

                        End If
                    Catch ex13 As Exception
                        ' Shows the error; the sample-data block for the same combination is still
                        ' tried.
                        MessageBox.Show(ex13.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If
                If SampleData = True Then
                    ' This value replaces the empty-template name when both flags are set, and is
                    ' replaced in turn by the Attendance step when it runs.
                    GlobalVariable1.openfilenametoactivate = "E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data"
                    Try
                        If File.Exists(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data.xlsx") Then
                            IO.File.Delete(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data.xlsx")

                            SavefromResources(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data.xlsx", My.Resources.E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data)
                            ' Opens the three-module Inventories sample workbook, the last module
                            ' workbook this chain can open.
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data.xlsx")
                        Else
                            SavefromResources(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data.xlsx", My.Resources.E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Masters_Sample_Data.xlsx")

                        End If
                    Catch ex13 As Exception
                        ' Ends the Masters module chain's error handling; control now reaches the
                        ' Attendance test.
                        MessageBox.Show(ex13.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If
            End If

            ' Attendance is read from the checkbox, not from selectedModules, and runs whether or
            ' not a module branch above matched. It runs after the module workbook, so its name is
            ' the last one left in openfilenametoactivate. Example: Masters with Accounting and
            ' Cost Centres, both emptyTemp and SampleData true, and Attendance checked, opens four
            ' workbooks in this order. The global ends as "E2T_Attendance_Masters_Sample_Data".
            If chk_Attendance.Checked Then
                ' Runs whatever the module chain did. Worked case: Masters with both Accounting
                ' and Inventories ticked matches no arm, yet with Attendance checked and emptyTemp
                ' True the Attendance empty template is still written and the form is then
                ' disposed.
                If emptyTemp = True Then
                    ' The Attendance workbooks exist in both Masters and Vouchers forms, and each
                    ' has an empty and a sample variant chosen by the same two flags.
                    GlobalVariable1.openfilenametoactivate = "E2T_Attendance_Masters_Empty_Template"
                    ' The Attendance blocks use the same delete, write and open steps as the
                    ' module blocks, with their own Try and Catch.
                    Try
                        If File.Exists(selectedPath & "\E2T_Attendance_Masters_Empty_Template.xlsx") Then
                            ' Removes an older Attendance Masters empty template so that the
                            ' resource version replaces it.
                            IO.File.Delete(selectedPath & "\E2T_Attendance_Masters_Empty_Template.xlsx")

                            ' Writes the Attendance Masters empty template from its resource into
                            ' selectedPath.
                            SavefromResources(selectedPath & "\E2T_Attendance_Masters_Empty_Template.xlsx", My.Resources.E2T_Attendance_Masters_Empty_Template)

                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Attendance_Masters_Empty_Template.xlsx")

                        Else
                            SavefromResources(selectedPath & "\E2T_Attendance_Masters_Empty_Template.xlsx", My.Resources.E2T_Attendance_Masters_Empty_Template)

                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Attendance_Masters_Empty_Template.xlsx")

                        End If
                    Catch ex4 As Exception
                        ' Shows the Attendance error. The Dispose below still runs, so the form
                        ' closes even after a failed write.
                        MessageBox.Show(ex4.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If
                ' When emptyTemp is also true, this is the last workbook opened on the Masters
                ' path, and its name is what remains in the global.
                If SampleData = True Then
                    GlobalVariable1.openfilenametoactivate = "E2T_Attendance_Masters_Sample_Data"
                    ' This Try is independent of the Attendance empty-template Try above.
                    Try
                        If File.Exists(selectedPath & "\E2T_Attendance_Masters_Sample_Data.xlsx") Then
                            IO.File.Delete(selectedPath & "\E2T_Attendance_Masters_Sample_Data.xlsx")

                            ' Writes the Attendance Masters sample workbook after the older copy
                            ' was deleted.
                            SavefromResources(selectedPath & "\E2T_Attendance_Masters_Sample_Data.xlsx", My.Resources.E2T_Attendance_Masters_Sample_Data)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Attendance_Masters_Sample_Data.xlsx")

                        Else
                            SavefromResources(selectedPath & "\E2T_Attendance_Masters_Sample_Data.xlsx", My.Resources.E2T_Attendance_Masters_Sample_Data)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Attendance_Masters_Sample_Data.xlsx")

                        End If
                    Catch ex5 As Exception
                        ' Handles the last possible failure on the Masters path before the form is
                        ' disposed.
                        MessageBox.Show(ex5.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End Try
                End If
                ' The form is disposed only when Attendance is checked. With Attendance unchecked,
                ' the Masters path writes its files and leaves the form open. Dispose comes after
                ' every Open call, so no control is read from a disposed form.
                Dispose()
            End If


        ElseIf GlobalVariable1.TypeOfTemplates = "Vouchers" Then
            ' On the "All" path only the sample-data workbook is produced; emptyTemp is not
            ' consulted. The Attendance block sits in the Else arm, so it is never reached when
            ' "All" is selected, whatever the checkbox says.
            If selectedModules.Contains("All") Then
                ' When SampleData is False on the All path, nothing is written or opened, the
                ' global keeps the value it held before the call, and the form is still disposed
                ' below.
                If SampleData = True Then
                    ' The "All" workbook covers every voucher type in one file; there is no
                    ' empty-template variant for it on this path.
                    GlobalVariable1.openfilenametoactivate = "E2T_All_Vouchers_Mandatory_Fields_Sample_Data"
                    ' Covers the delete, write and open of the All-vouchers sample workbook
                    ' together.
                    Try
                        If File.Exists(selectedPath & "\E2T_All_Vouchers_Mandatory_Fields_Sample_Data.xlsx") Then
                            ' Removes an older All-vouchers sample copy so that the resource
                            ' version replaces it.
                            IO.File.Delete(selectedPath & "\E2T_All_Vouchers_Mandatory_Fields_Sample_Data.xlsx")

                            ' Writes E2T_All_Vouchers_Mandatory_Fields_Sample_Data.xlsx from the
                            ' resource of the same name.
                            SavefromResources(selectedPath & "\E2T_All_Vouchers_Mandatory_Fields_Sample_Data.xlsx", My.Resources.E2T_All_Vouchers_Mandatory_Fields_Sample_Data)
                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_All_Vouchers_Mandatory_Fields_Sample_Data.xlsx")

                        Else
                            SavefromResources(selectedPath & "\E2T_All_Vouchers_Mandatory_Fields_Sample_Data.xlsx", My.Resources.E2T_All_Vouchers_Mandatory_Fields_Sample_Data)

                            Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_All_Vouchers_Mandatory_Fields_Sample_Data.xlsx")

                        End If
                    Catch ex3 As Exception
                        ' After this message, control still reaches the two application settings
                        ' and the Dispose below.
                        MessageBox.Show(ex3.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If

                ' Excel prompts and screen redraw are switched back on only on the "All" path.
                ' None of the other branches of this method touch these two settings.
                Globals.ThisAddIn.Application.DisplayAlerts = True
                ' Both settings are restored even when the sample workbook failed, because the Try
                ' above has already handled that error.
                Globals.ThisAddIn.Application.ScreenUpdating = True

                ' Unlike the other Vouchers selections, the "All" path always disposes the form,
                ' whether or not the sample-data workbook was written.
                Dispose()
            Else
                ' Vouchers path for a specific selection: the same exact-match rules as the
                ' Masters chain, with "Vouchers" in place of "Masters" in every name.
                If selectedModules.Contains("Accounting") And Not selectedModules.Contains("Cost Centres") And Not selectedModules.Contains("Bill-Wise") And Not selectedModules.Contains("Inventories") Then
                    ' This chain runs only when selectedModules has no All entry. A selection
                    ' holding All alongside specific modules takes the All path and none of these
                    ' arms.
                    If emptyTemp = True Then
                        ' The names follow the pattern
                        ' E2T_<modules>_Vouchers_<Empty_Template|Sample_Data>, with the module
                        ' order fixed as Accounting or Inventories, then CostCentre(s), then
                        ' BillWise.
                        GlobalVariable1.openfilenametoactivate = "E2T_Accounting_Vouchers_Empty_Template"
                        ' Each Vouchers block keeps the Masters layout: one Try around the Exists
                        ' test, the delete, the write and the open.
                        Try
                            If File.Exists(selectedPath & "\E2T_Accounting_Vouchers_Empty_Template.xlsx") Then
                                IO.File.Delete(selectedPath & "\E2T_Accounting_Vouchers_Empty_Template.xlsx")

                                ' Writes the Accounting vouchers empty template from the resource
                                ' E2T_Accounting_Vouchers_Empty_Template.
                                SavefromResources(selectedPath & "\E2T_Accounting_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Accounting_Vouchers_Empty_Template)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Vouchers_Empty_Template.xlsx")

                            Else
                                SavefromResources(selectedPath & "\E2T_Accounting_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Accounting_Vouchers_Empty_Template)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Vouchers_Empty_Template.xlsx")

                            End If
                        Catch ex3 As Exception
                            ' Shows the error; the SampleData block for Accounting vouchers still
                            ' runs.
                            MessageBox.Show(ex3.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If
                    If SampleData = True Then
                        ' With both flags set, this sample name replaces the empty-template name
                        ' stored above.
                        GlobalVariable1.openfilenametoactivate = "E2T_Accounting_Vouchers_Sample_Data"
                        Try
                            If File.Exists(selectedPath & "\E2T_Accounting_Vouchers_Sample_Data.xlsx") Then
                                IO.File.Delete(selectedPath & "\E2T_Accounting_Vouchers_Sample_Data.xlsx")

                                SavefromResources(selectedPath & "\E2T_Accounting_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Accounting_Vouchers_Sample_Data)

                                ' Opens the Accounting vouchers sample workbook after it has been
                                ' written.
                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Vouchers_Sample_Data.xlsx")
                            Else
                                SavefromResources(selectedPath & "\E2T_Accounting_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Accounting_Vouchers_Sample_Data)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_Vouchers_Sample_Data.xlsx")

                            End If
                        Catch ex3 As Exception
                            ' Unlike the All path, this path does not restore DisplayAlerts or
                            ' ScreenUpdating after an error or a success.
                            MessageBox.Show(ex3.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If
                ElseIf selectedModules.Contains("Accounting") And selectedModules.Contains("Cost Centres") And Not selectedModules.Contains("Bill-Wise") And Not selectedModules.Contains("Inventories") Then
                    ' Worked case: Accounting and Cost Centres, no Bill-Wise and no Inventories,
                    ' gives E2T_Accounting_CostCentre_Vouchers_Empty_Template and its Sample_Data
                    ' sibling.
                    If emptyTemp = True Then
                        ' Singular "CostCentre", as in the Accounting Masters names.
                        GlobalVariable1.openfilenametoactivate = "E2T_Accounting_CostCentre_Vouchers_Empty_Template"
                        Try
                            If File.Exists(selectedPath & "\E2T_Accounting_CostCentre_Vouchers_Empty_Template.xlsx") Then
                                IO.File.Delete(selectedPath & "\E2T_Accounting_CostCentre_Vouchers_Empty_Template.xlsx")

                                ' Writes the Accounting and CostCentre vouchers empty template
                                ' after the older copy was removed.
                                SavefromResources(selectedPath & "\E2T_Accounting_CostCentre_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Accounting_CostCentre_Vouchers_Empty_Template)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_CostCentre_Vouchers_Empty_Template.xlsx")

                            Else
                                SavefromResources(selectedPath & "\E2T_Accounting_CostCentre_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Accounting_CostCentre_Vouchers_Empty_Template)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_CostCentre_Vouchers_Empty_Template.xlsx")

                            End If
                        Catch ex3 As Exception
                            ' Shows the error and continues with the SampleData test.
                            MessageBox.Show(ex3.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If
                    If SampleData = True Then
                        ' Replaces the global with the sample-data name for this arm.
                        GlobalVariable1.openfilenametoactivate = "E2T_Accounting_CostCentre_Vouchers_Sample_Data"
                        Try
                            If File.Exists(selectedPath & "\E2T_Accounting_CostCentre_Vouchers_Sample_Data.xlsx") Then
                                IO.File.Delete(selectedPath & "\E2T_Accounting_CostCentre_Vouchers_Sample_Data.xlsx")

                                SavefromResources(selectedPath & "\E2T_Accounting_CostCentre_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Accounting_CostCentre_Vouchers_Sample_Data)

                                ' Opens the written Accounting and CostCentre vouchers sample
                                ' workbook.
                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_CostCentre_Vouchers_Sample_Data.xlsx")

                            Else
                                SavefromResources(selectedPath & "\E2T_Accounting_CostCentre_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Accounting_CostCentre_Vouchers_Sample_Data)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_CostCentre_Vouchers_Sample_Data.xlsx")

                            End If
                        Catch ex3 As Exception
                            ' Reports this sample-data failure; the Attendance step after the
                            ' chain is still reached.
                            MessageBox.Show(ex3.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If
                ElseIf selectedModules.Contains("Accounting") And Not selectedModules.Contains("Cost Centres") And selectedModules.Contains("Bill-Wise") And Not selectedModules.Contains("Inventories") Then
                    ' Worked case: Accounting and Bill-Wise ticked, Cost Centres and Inventories
                    ' not ticked. The names use BillWise without the hyphen.
                    If emptyTemp = True Then
                        GlobalVariable1.openfilenametoactivate = "E2T_Accounting_BillWise_Vouchers_Empty_Template"
                        Try
                            If File.Exists(selectedPath & "\E2T_Accounting_BillWise_Vouchers_Empty_Template.xlsx") Then
                                IO.File.Delete(selectedPath & "\E2T_Accounting_BillWise_Vouchers_Empty_Template.xlsx")

                                ' Writes E2T_Accounting_BillWise_Vouchers_Empty_Template.xlsx from
                                ' the resource of the same name.
                                SavefromResources(selectedPath & "\E2T_Accounting_BillWise_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Accounting_BillWise_Vouchers_Empty_Template)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_BillWise_Vouchers_Empty_Template.xlsx")

                            Else
                                SavefromResources(selectedPath & "\E2T_Accounting_BillWise_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Accounting_BillWise_Vouchers_Empty_Template)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_BillWise_Vouchers_Empty_Template.xlsx")

                            End If
                        Catch ex4 As Exception
                            ' Shows the error; the SampleData block for this arm is still tried.
                            MessageBox.Show(ex4.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If
                    If SampleData = True Then
                        ' This sample name replaces the empty-template name when both flags are
                        ' True.
                        GlobalVariable1.openfilenametoactivate = "E2T_Accounting_BillWise_Vouchers_Sample_Data"
                        Try
                            If File.Exists(selectedPath & "\E2T_Accounting_BillWise_Vouchers_Sample_Data.xlsx") Then
                                IO.File.Delete(selectedPath & "\E2T_Accounting_BillWise_Vouchers_Sample_Data.xlsx")

                                SavefromResources(selectedPath & "\E2T_Accounting_BillWise_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Accounting_BillWise_Vouchers_Sample_Data)

                                ' Opens the Accounting BillWise vouchers sample workbook after the
                                ' write.
                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_BillWise_Vouchers_Sample_Data.xlsx")

                            Else
                                SavefromResources(selectedPath & "\E2T_Accounting_BillWise_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Accounting_BillWise_Vouchers_Sample_Data)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_BillWise_Vouchers_Sample_Data.xlsx")

                            End If

                        Catch ex4 As Exception
                            ' Reports the sample-data failure and moves on to the Attendance test.
                            MessageBox.Show(ex4.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If
                ElseIf selectedModules.Contains("Accounting") And selectedModules.Contains("Cost Centres") And selectedModules.Contains("Bill-Wise") And Not selectedModules.Contains("Inventories") Then

                    ' All three Accounting modules are ticked, so the names carry CostCentre and
                    ' BillWise after Accounting, in that fixed order.
                    If emptyTemp = True Then
                        ' This branch matches only with all three of Accounting, Cost Centres and
                        ' Bill-Wise, and Inventories absent.
                        GlobalVariable1.openfilenametoactivate = "E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template"
                        Try
                            If File.Exists(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template.xlsx") Then
                                IO.File.Delete(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template.xlsx")

                                ' Writes the three-module Accounting vouchers empty template from
                                ' the matching resource.
                                SavefromResources(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template.xlsx")

                            Else

                                SavefromResources(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Vouchers_Empty_Template.xlsx")

                            End If
                        Catch ex5 As Exception
                            ' Shows the error; the sample-data block for the same selection still
                            ' runs.
                            MessageBox.Show(ex5.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If
                    If SampleData = True Then
                        ' Stores the three-module Accounting vouchers sample name, replacing the
                        ' empty-template name if that block ran.
                        GlobalVariable1.openfilenametoactivate = "E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data"
                        Try
                            If File.Exists(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data.xlsx") Then
                                IO.File.Delete(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data.xlsx")

                                SavefromResources(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data)

                                ' Opens the three-module Accounting vouchers sample workbook.
                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data.xlsx")

                            Else

                                SavefromResources(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Accounting_CostCentre_BillWise_Vouchers_Sample_Data.xlsx")

                            End If
                        Catch ex5 As Exception
                            ' Reports the failure; control continues past the Accounting arms to
                            ' the Attendance test.
                            MessageBox.Show(ex5.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If
                    '*************INVENTORIES**********************
                ElseIf selectedModules.Contains("Inventories") And Not selectedModules.Contains("Cost Centres") And Not selectedModules.Contains("Bill-Wise") And Not selectedModules.Contains("Accounting") Then
                    ' Worked case: Inventories alone gives E2T_Inventories_Vouchers_Empty_Template
                    ' and E2T_Inventories_Vouchers_Sample_Data.
                    If emptyTemp = True Then
                        ' The Inventories arms require Accounting to be absent, as on the Masters
                        ' path.
                        GlobalVariable1.openfilenametoactivate = "E2T_Inventories_Vouchers_Empty_Template"
                        Try
                            If File.Exists(selectedPath & "\E2T_Inventories_Vouchers_Empty_Template.xlsx") Then
                                IO.File.Delete(selectedPath & "\E2T_Inventories_Vouchers_Empty_Template.xlsx")

                                ' Writes the Inventories vouchers empty template after removing
                                ' the older copy.
                                SavefromResources(selectedPath & "\E2T_Inventories_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Inventories_Vouchers_Empty_Template)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_Vouchers_Empty_Template.xlsx")

                            Else

                                SavefromResources(selectedPath & "\E2T_Inventories_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Inventories_Vouchers_Empty_Template)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_Vouchers_Empty_Template.xlsx")

                            End If
                        Catch ex6 As Exception
                            ' Shows the error; the SampleData block still runs.
                            MessageBox.Show(ex6.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If
                    If SampleData = True Then
                        ' Replaces the global with the Inventories vouchers sample name.
                        GlobalVariable1.openfilenametoactivate = "E2T_Inventories_Vouchers_Sample_Data"

                        Try
                            If File.Exists(selectedPath & "\E2T_Inventories_Vouchers_Sample_Data.xlsx") Then
                                IO.File.Delete(selectedPath & "\E2T_Inventories_Vouchers_Sample_Data.xlsx")

                                SavefromResources(selectedPath & "\E2T_Inventories_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Inventories_Vouchers_Sample_Data)

                                ' Opens the Inventories vouchers sample workbook once it has been
                                ' written.
                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_Vouchers_Sample_Data.xlsx")
                            Else

                                SavefromResources(selectedPath & "\E2T_Inventories_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Inventories_Vouchers_Sample_Data)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_Vouchers_Sample_Data.xlsx")
                            End If
                        Catch ex6 As Exception
                            ' Reports this failure and carries on to the Attendance test.
                            MessageBox.Show(ex6.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If
                ElseIf selectedModules.Contains("Inventories") And selectedModules.Contains("Cost Centres") And Not selectedModules.Contains("Bill-Wise") And Not selectedModules.Contains("Accounting") Then
                    ' Worked case: Inventories and Cost Centres, without Bill-Wise or Accounting,
                    ' gives E2T_Inventories_CostCentres_Vouchers_Empty_Template and its
                    ' Sample_Data sibling.
                    If emptyTemp = True Then
                        ' Plural "CostCentres", as in the Inventories Masters names.
                        GlobalVariable1.openfilenametoactivate = "E2T_Inventories_CostCentres_Vouchers_Empty_Template"
                        Try
                            If File.Exists(selectedPath & "\E2T_Inventories_CostCentres_Vouchers_Empty_Template.xlsx") Then
                                IO.File.Delete(selectedPath & "\E2T_Inventories_CostCentres_Vouchers_Empty_Template.xlsx")

                                ' Writes the Inventories CostCentres vouchers empty template from
                                ' its resource.
                                SavefromResources(selectedPath & "\E2T_Inventories_CostCentres_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Inventories_CostCentres_Vouchers_Empty_Template)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_CostCentres_Vouchers_Empty_Template.xlsx")

                            Else
                                SavefromResources(selectedPath & "\E2T_Inventories_CostCentres_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Inventories_CostCentres_Vouchers_Empty_Template)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_CostCentres_Vouchers_Empty_Template.xlsx")

                            End If
                        Catch ex7 As Exception
                            ' Shows the error; the sample-data block for this arm is still
                            ' attempted.
                            MessageBox.Show(ex7.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If
                    If SampleData = True Then
                        ' Stores the Inventories CostCentres vouchers sample name in the global.
                        GlobalVariable1.openfilenametoactivate = "E2T_Inventories_CostCentres_Vouchers_Sample_Data"
                        Try
                            If File.Exists(selectedPath & "\E2T_Inventories_CostCentres_Vouchers_Sample_Data.xlsx") Then
                                IO.File.Delete(selectedPath & "\E2T_Inventories_CostCentres_Vouchers_Sample_Data.xlsx")

                                SavefromResources(selectedPath & "\E2T_Inventories_CostCentres_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Inventories_CostCentres_Vouchers_Sample_Data)

                                ' Opens the Inventories CostCentres vouchers sample workbook.
                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_CostCentres_Vouchers_Sample_Data.xlsx")
                            Else
                                SavefromResources(selectedPath & "\E2T_Inventories_CostCentres_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Inventories_CostCentres_Vouchers_Sample_Data)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_CostCentres_Vouchers_Sample_Data.xlsx")

                            End If
                        Catch ex8 As Exception
                            ' Reports the sample-data failure for this arm.
                            MessageBox.Show(ex8.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If

                ElseIf selectedModules.Contains("Inventories") And Not selectedModules.Contains("Cost Centres") And selectedModules.Contains("Bill-Wise") And Not selectedModules.Contains("Accounting") Then
                    ' Worked case: Inventories and Bill-Wise, with Cost Centres and Accounting
                    ' absent, gives E2T_Inventories_BillWise_Vouchers_Empty_Template.
                    If emptyTemp = True Then
                        GlobalVariable1.openfilenametoactivate = "E2T_Inventories_BillWise_Vouchers_Empty_Template"
                        Try
                            If File.Exists(selectedPath & "\E2T_Inventories_BillWise_Vouchers_Empty_Template.xlsx") Then
                                IO.File.Delete(selectedPath & "\E2T_Inventories_BillWise_Vouchers_Empty_Template.xlsx")

                                ' Writes the Inventories BillWise vouchers empty template after
                                ' the older copy was deleted.
                                SavefromResources(selectedPath & "\E2T_Inventories_BillWise_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Inventories_BillWise_Vouchers_Empty_Template)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_BillWise_Vouchers_Empty_Template.xlsx")

                            Else

                                SavefromResources(selectedPath & "\E2T_Inventories_BillWise_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Inventories_BillWise_Vouchers_Empty_Template)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_BillWise_Vouchers_Empty_Template.xlsx")

                            End If
                        Catch ex9 As Exception
                            ' Shows the error and moves on to the SampleData test.
                            MessageBox.Show(ex9.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If
                    If SampleData = True Then
                        Try
                            ' The assignment inside the Try has the same effect as elsewhere.
                            GlobalVariable1.openfilenametoactivate = "E2T_Inventories_BillWise_Vouchers_Sample_Data"
                            If File.Exists(selectedPath & "\E2T_Inventories_BillWise_Vouchers_Sample_Data.xlsx") Then
                                IO.File.Delete(selectedPath & "\E2T_Inventories_BillWise_Vouchers_Sample_Data.xlsx")

                                SavefromResources(selectedPath & "\E2T_Inventories_BillWise_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Inventories_BillWise_Vouchers_Sample_Data)

                                ' Opens the Inventories BillWise vouchers sample workbook once it
                                ' has been written.
                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_BillWise_Vouchers_Sample_Data.xlsx")

                            Else

                                SavefromResources(selectedPath & "\E2T_Inventories_BillWise_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Inventories_BillWise_Vouchers_Sample_Data)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_BillWise_Vouchers_Sample_Data.xlsx")

                            End If
                        Catch ex9 As Exception
                            ' Reports this failure; the Attendance test follows after the chain.
                            MessageBox.Show(ex9.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If
                ElseIf selectedModules.Contains("Inventories") And selectedModules.Contains("Cost Centres") And selectedModules.Contains("Bill-Wise") And Not selectedModules.Contains("Accounting") Then
                    ' Worked case: Inventories, Cost Centres and Bill-Wise without Accounting
                    ' fails the three earlier Inventories voucher arms and matches only here.
                    If emptyTemp = True Then
                        ' This branch matches only with Inventories, Cost Centres and Bill-Wise,
                        ' and Accounting absent.
                        GlobalVariable1.openfilenametoactivate = "E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template"
                        Try
                            If File.Exists(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template.xlsx") Then
                                IO.File.Delete(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template.xlsx")

                                ' Writes the three-module Inventories vouchers empty template from
                                ' its resource.
                                SavefromResources(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template.xlsx")
                            Else

                                SavefromResources(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Vouchers_Empty_Template.xlsx")

                            End If
                        Catch ex10 As Exception
                            ' Shows the error; the SampleData block for this selection still runs.
                            MessageBox.Show(ex10.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If
                    If SampleData = True Then
                        ' With both flags True, this is the last module name stored before the
                        ' Attendance step.
                        GlobalVariable1.openfilenametoactivate = "E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data"
                        Try
                            If File.Exists(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data.xlsx") Then
                                IO.File.Delete(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data.xlsx")

                                SavefromResources(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data)

                                ' Opens the three-module Inventories vouchers sample workbook.
                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data.xlsx")
                            Else

                                SavefromResources(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Inventories_CostCentres_BillWise_Vouchers_Sample_Data.xlsx")

                            End If
                        Catch ex10 As Exception
                            ' Reports the failure and ends the Vouchers module chain.
                            MessageBox.Show(ex10.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If
                End If

                ' The Attendance voucher workbooks are handled only for a specific selection, not
                ' for "All". This block runs even when no module arm above matched.
                If chk_Attendance.Checked Then
                    ' Worked case: Vouchers with Inventories and Cost Centres, emptyTemp True
                    ' only, Attendance checked.
                    ' E2T_Inventories_CostCentres_Vouchers_Empty_Template is written first, then
                    ' E2T_Attendance_Vouchers_Empty_Template, and the global ends as the
                    ' Attendance name.
                    If emptyTemp = True Then
                        ' This name replaces any module name stored earlier in the Vouchers chain.
                        GlobalVariable1.openfilenametoactivate = "E2T_Attendance_Vouchers_Empty_Template"
                        Try
                            If File.Exists(selectedPath & "\E2T_Attendance_Vouchers_Empty_Template.xlsx") Then
                                IO.File.Delete(selectedPath & "\E2T_Attendance_Vouchers_Empty_Template.xlsx")

                                ' Writes the Attendance vouchers empty template after removing the
                                ' older copy.
                                SavefromResources(selectedPath & "\E2T_Attendance_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Attendance_Vouchers_Empty_Template)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Attendance_Vouchers_Empty_Template.xlsx")

                            Else
                                SavefromResources(selectedPath & "\E2T_Attendance_Vouchers_Empty_Template.xlsx", My.Resources.E2T_Attendance_Vouchers_Empty_Template)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Attendance_Vouchers_Empty_Template.xlsx")

                            End If
                        Catch ex5 As Exception
                            ' Shows the error. The Dispose below still runs, so the form closes
                            ' even if this file failed.
                            MessageBox.Show(ex5.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If
                    ' With both flags set, this sample-data name is the final value of the global
                    ' on the Vouchers path.
                    If SampleData = True Then
                        ' Stores the Attendance vouchers sample name in the global, replacing the
                        ' empty-template name when both flags are set.
                        GlobalVariable1.openfilenametoactivate = "E2T_Attendance_Vouchers_Sample_Data"
                        Try
                            If File.Exists(selectedPath & "\E2T_Attendance_Vouchers_Sample_Data.xlsx") Then
                                IO.File.Delete(selectedPath & "\E2T_Attendance_Vouchers_Sample_Data.xlsx")

                                ' Writes the Attendance vouchers sample workbook after deleting
                                ' the older copy.
                                SavefromResources(selectedPath & "\E2T_Attendance_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Attendance_Vouchers_Sample_Data)

                                ' Opens the Attendance vouchers sample workbook, the last file
                                ' this path can open.
                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Attendance_Vouchers_Sample_Data.xlsx")

                            Else

                                SavefromResources(selectedPath & "\E2T_Attendance_Vouchers_Sample_Data.xlsx", My.Resources.E2T_Attendance_Vouchers_Sample_Data)

                                Globals.ThisAddIn.Application.Workbooks.Open(selectedPath & "\E2T_Attendance_Vouchers_Sample_Data.xlsx")

                            End If
                        Catch ex6 As Exception
                            ' Handles the final possible failure on the Vouchers path before the
                            ' form is disposed.
                            MessageBox.Show(ex6.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End Try
                    End If
                    ' As on the Masters path, the form is disposed only when Attendance is
                    ' checked, and only after all workbooks have been opened.
                    Dispose()
                End If
            End If

        End If
    End Sub
End Class
