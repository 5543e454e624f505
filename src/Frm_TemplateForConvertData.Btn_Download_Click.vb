' Writes Excel template workbooks that are embedded in the add-in's resources to disk and opens
' each one in the running Excel, recording its name in GlobalVariable1.openfilenametoactivate.
' Btn_Open_Click sets the OpenInTempFolder field and hands control to Btn_Download_Click. That
' method settles the folder, disposes the form, changes Excel application settings and then runs
' one independent If block per transaction type. Each block either does the exists, delete, save
' and open steps itself or passes a name and resource to OpenTemplate, which does the same steps.
' The blocks share the folder path, the two flags and the global name, so their order decides
' which name is left in the global.
Partial Public Class Frm_TemplateForConvertData
    Inherits Form

    ''' <summary>
    ''' Writes the template workbook for the chosen transaction type and layout into a folder the
    ''' user picks, then opens it in Excel. Each type block is a separate If, not an ElseIf, so
    ''' every block whose control is checked runs in turn. The last block to run sets the final
    ''' value of openfilenametoactivate. A selection with no matching layout writes nothing and
    ''' opens nothing.
    ''' </summary>
    Private Sub Btn_Download_Click(sender As Object, e As EventArgs) Handles Btn_Download.Click
        ' Cleared first so that a cancelled folder dialog, or a selection that matches no
        ' template, leaves it Nothing rather than holding a name from an earlier run.
        GlobalVariable1.openfilenametoactivate = Nothing

        ' The two flags copy rb_ReadyToFill and rb_SampleData. They are tested separately below,
        ' not as either/or. If both were True, both workbooks would be written and opened, and the
        ' sample name, set second, is the one left in openfilenametoactivate.
        Dim ReadytoFill = False, SampleData = False

        ' Assigns True only when rb_ReadyToFill is checked. With the next line, ReadytoFill ends
        ' equal to rb_ReadyToFill.Checked: checked gives True, unchecked gives False.
        If rb_ReadyToFill.Checked = True Then ReadytoFill = True
        ' An unchecked button leaves the flag False, its declared value, so every ready-to-fill
        ' test below is skipped.
        If rb_ReadyToFill.Checked = False Then ReadytoFill = False

        ' The sample flag is copied the same way. It is read once here, and every block below
        ' tests this local copy rather than the control.
        If rb_SampleData.Checked = True Then SampleData = True
        ' With rb_SampleData unchecked, no block that tests SampleData runs. The Map Vouchers line
        ' near the end tests neither flag, so it still writes its workbook.
        If rb_SampleData.Checked = False Then SampleData = False


        ' Stays Nothing only on the cancelled-dialog path, which exits at once. Every later use
        ' joins it as path, a backslash, the file name and ".xlsx".
        Dim path As String = Nothing
        ' Cancelling returns before the form is disposed and before any Excel application setting
        ' is changed, so nothing needs putting back on that path. Open (OpenInTempFolder) skips
        ' the folder choice and writes the template to the temporary folder.
        If OpenInTempFolder Then
            ' GetTempPath ends with a separator, and TrimEnd removes it so the joined name has a
            ' single backslash. For example, C:\Temp\ becomes C:\Temp and the file becomes
            ' C:\Temp\Salaries.xlsx. Each use of Open writes to the same temporary folder, so an
            ' earlier copy there is deleted and replaced.
            path = System.IO.Path.GetTempPath().TrimEnd(System.IO.Path.DirectorySeparatorChar)
        ElseIf FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then   'Select Path 
            ' The dialog is shown only when OpenInTempFolder is False. Its SelectedPath is used as
            ' the dialog returns it and joined with a backslash and the file name.
            path = FolderBrowserDialog1.SelectedPath
        Else
            ' The form stays open and no Excel setting has changed, so the user can pick another
            ' folder or type and press Download again.
            Exit Sub
        End If
        ' The form is disposed here, before any file is written or opened in Excel.
        Me.Dispose()

        ' These three are set to True here and again at the end, not saved and restored. After a
        ' confirmed folder choice they are left True whatever they were before.
        Globals.ThisAddIn.Application.AskToUpdateLinks = True
        ' With DisplayAlerts True, any prompt Excel raises while a workbook opens below is shown
        ' to the user instead of being answered with its default response.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        ' With ScreenUpdating True, each workbook appears as it opens. When both flags are on, the
        ' user sees the ready-to-fill workbook open and then the sample one.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        ' The current value is kept so it can be put back at the end. It is the only setting
        ' restored, and only if the method reaches its last line.
        Dim securitySettings As Long = Globals.ThisAddIn.Application.AutomationSecurity
        ' msoAutomationSecurityLow is the Office setting that enables macros in files opened
        ' through automation. It stays in force for every Workbooks.Open below.
        Globals.ThisAddIn.Application.AutomationSecurity = Microsoft.Office.Core.MsoAutomationSecurity.msoAutomationSecurityLow

        ' Bank statements: the amount layout comes from rb_SingleAmountCol, rb_DebitCreditCol or
        ' RB_BnkStmt_MultipleOpt. With none checked, this block writes nothing.
        If rb_Bank.Checked = True Then
            ' The three bank layouts form an ElseIf chain tested in the order single amount, debit
            ' and credit, multiple. Only the first checked layout writes anything.
            If rb_SingleAmountCol.Checked = True Then
                ' In every block, the ready-to-fill workbook is written and opened before the
                ' sample workbook of the same layout, so the sample workbook is opened last when
                ' both run.
                If ReadytoFill = True Then
                    ' Any exception from the existence check, delete, save or open is caught and
                    ' discarded. No message is shown, and the method goes on to the next block.
                    Try
                        ' The name is assigned before any file work, so it is set even when the
                        ' save or open later fails. In every block it equals the saved file's name
                        ' without ".xlsx". Keep the two in step when adding or renaming a
                        ' template.
                        GlobalVariable1.openfilenametoactivate = "BankStatement_SingleAmountColumn_ReadytoFill"
                        ' An existing file of the same name is deleted and replaced with the
                        ' embedded copy, so edits made to an earlier download at this path are
                        ' lost. If the delete throws, for example because that workbook is still
                        ' open in Excel, the Catch skips both the save and the open.
                        If System.IO.File.Exists(path & "\BankStatement_SingleAmountColumn_ReadytoFill.xlsx") = True Then
                            ' Reached only when the file exists. The delete and the save use the
                            ' identical path string, for example
                            ' C:\Work\BankStatement_SingleAmountColumn_ReadytoFill.xlsx when path
                            ' is C:\Work.
                            System.IO.File.Delete(path & "\BankStatement_SingleAmountColumn_ReadytoFill.xlsx")
                            ' Writes the embedded workbook from My.Resources to the path just
                            ' cleared. The save has to finish before Workbooks.Open, which reads
                            ' that same file.
                            SavefromResources(path & "\BankStatement_SingleAmountColumn_ReadytoFill.xlsx", My.Resources.BankStatement_SingleAmountColumn_ReadytoFill)
                            ' The Workbook that Open returns is not kept. The name placed in the
                            ' global is the only handle this method leaves behind.
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\BankStatement_SingleAmountColumn_ReadytoFill.xlsx")
                        Else
                            ' With no earlier file there is nothing to delete, so this branch goes
                            ' straight to the save. Both branches end with the same save and open.
                            SavefromResources(path & "\BankStatement_SingleAmountColumn_ReadytoFill.xlsx", My.Resources.BankStatement_SingleAmountColumn_ReadytoFill)
                            ' Opens the newly written file. Any exception Open throws is swallowed
                            ' by the Catch below, and the global keeps the name already assigned.
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\BankStatement_SingleAmountColumn_ReadytoFill.xlsx")
                        End If
                    Catch ex As Exception
                    End Try
                End If
                ' Here the name is assigned outside the Try. The effect is the same as in the
                ' ready-to-fill block, since the assignment still comes before any file work.
                If SampleData = True Then
                    ' When the ready-to-fill block above also ran, this replaces its name. For
                    ' example, BankStatement_SingleAmountColumn_ReadytoFill becomes
                    ' BankStatement_SingleAmountColumn.
                    GlobalVariable1.openfilenametoactivate = "BankStatement_SingleAmountColumn"
                    ' The Try opens after the name is set, so an exception anywhere in the file
                    ' steps leaves the global naming a workbook that may not have been written or
                    ' opened.
                    Try
                        ' Same exists, delete, save and open steps as the ready-to-fill block,
                        ' applied to the sample file BankStatement_SingleAmountColumn.xlsx.
                        If System.IO.File.Exists(path & "\BankStatement_SingleAmountColumn.xlsx") = True Then
                            System.IO.File.Delete(path & "\BankStatement_SingleAmountColumn.xlsx")
                            SavefromResources(path & "\BankStatement_SingleAmountColumn.xlsx", My.Resources.BankStatement_SingleAmountColumn)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\BankStatement_SingleAmountColumn.xlsx")
                        Else
                            SavefromResources(path & "\BankStatement_SingleAmountColumn.xlsx", My.Resources.BankStatement_SingleAmountColumn)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\BankStatement_SingleAmountColumn.xlsx")
                        End If
                    Catch ex As Exception
                    End Try
                End If
            ElseIf rb_DebitCreditCol.Checked = True Then
                ' The debit and credit column layout follows the same delete, save and open steps
                ' as the single-amount layout, with its own file names.
                If ReadytoFill = True Then
                    ' Failures in this Try are swallowed, as in the single-amount blocks. The
                    ' sample block below therefore still runs after a failed ready-to-fill write.
                    Try
                        ' The name equals the file written below without its extension:
                        ' BankStatement_DebitAndCreditAmountColumn_ReadytoFill.
                        GlobalVariable1.openfilenametoactivate = "BankStatement_DebitAndCreditAmountColumn_ReadytoFill"
                        ' File.Exists returns False, rather than throwing, for a path it cannot
                        ' check. In that case the Else branch tries the save, and any exception
                        ' the save throws is caught below.
                        If System.IO.File.Exists(path & "\BankStatement_DebitAndCreditAmountColumn_ReadytoFill.xlsx") = True Then
                            System.IO.File.Delete(path & "\BankStatement_DebitAndCreditAmountColumn_ReadytoFill.xlsx")
                            SavefromResources(path & "\BankStatement_DebitAndCreditAmountColumn_ReadytoFill.xlsx", My.Resources.BankStatement_DebitAndCreditAmountColumn_ReadytoFill)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\BankStatement_DebitAndCreditAmountColumn_ReadytoFill.xlsx")
                        Else
                            SavefromResources(path & "\BankStatement_DebitAndCreditAmountColumn_ReadytoFill.xlsx", My.Resources.BankStatement_DebitAndCreditAmountColumn_ReadytoFill)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\BankStatement_DebitAndCreditAmountColumn_ReadytoFill.xlsx")
                        End If
                    Catch ex As Exception
                    End Try
                End If

                ' Runs whatever the outcome of the ready-to-fill Try above, because that Try's
                ' Catch is empty and lets no exception out.
                If SampleData = True Then
                    GlobalVariable1.openfilenametoactivate = "BankStatement_DebitAndCreditAmountColumn"
                    Try
                        ' File.Delete throws for a read-only file as well as for one held open.
                        ' Either way the Catch skips the save and the open, and the old file stays
                        ' in place.
                        If System.IO.File.Exists(path & "\BankStatement_DebitAndCreditAmountColumn.xlsx") = True Then
                            System.IO.File.Delete(path & "\BankStatement_DebitAndCreditAmountColumn.xlsx")
                            SavefromResources(path & "\BankStatement_DebitAndCreditAmountColumn.xlsx", My.Resources.BankStatement_DebitAndCreditAmountColumn)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\BankStatement_DebitAndCreditAmountColumn.xlsx")
                        Else
                            SavefromResources(path & "\BankStatement_DebitAndCreditAmountColumn.xlsx", My.Resources.BankStatement_DebitAndCreditAmountColumn)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\BankStatement_DebitAndCreditAmountColumn.xlsx")
                        End If
                    Catch ex As Exception
                    End Try
                End If

            ElseIf RB_BnkStmt_MultipleOpt.Checked = True Then
                ' One statement a sheet, each with the same headings.
                If ReadytoFill = True Then OpenTemplate(path, "BankStatement_DebitAndCreditAmountMultiple_ReadytoFill", My.Resources.BankStatement_DebitAndCreditAmountMultiple_ReadytoFill)
                ' OpenTemplate carries out the same steps as the inline blocks. The name passed is
                ' both the file stem and the value put in the global, for example
                ' BankStatement_DebitAndCreditAmountMultiple.xlsx.
                If SampleData = True Then OpenTemplate(path, "BankStatement_DebitAndCreditAmountMultiple", My.Resources.BankStatement_DebitAndCreditAmountMultiple)
            End If
        End If

        ' Sales: rb_SingleRateCol with rb_MultiRows gives the Sales_SingleRateCol workbooks.
        ' rb_SingleRateCol with Rb_MultiCols gives the Sales_SingleRate_WithColumnLedgerName
        ' workbooks, RB_Sales_Purchase and RB_Sales_Return the single-sheet ones. The same row and
        ' column controls are tested again inside the rb_MultuRateCol branch.
        If rb_Sales.Checked = True Then
            ' Single rate and multiple rate form an ElseIf pair. If neither is checked, the sales
            ' block writes nothing.
            If rb_SingleRateCol.Checked = True Then
                ' Under single rate the tests run in the order rows, columns, purchases in one
                ' sheet, returns in one sheet, and only the first checked one writes anything.
                If rb_MultiRows.Checked = True Then
                    If ReadytoFill = True Then
                        Try
                            GlobalVariable1.openfilenametoactivate = "Sales_SingleRateCol_ReadytoFill"
                            If System.IO.File.Exists(path & "\Sales_SingleRateCol_ReadytoFill.xlsx") = True Then
                                ' Deletes the earlier Sales_SingleRateCol_ReadytoFill.xlsx in this
                                ' folder, so the workbook then opened always holds the embedded
                                ' content rather than earlier edits.
                                System.IO.File.Delete(path & "\Sales_SingleRateCol_ReadytoFill.xlsx")
                                SavefromResources(path & "\Sales_SingleRateCol_ReadytoFill.xlsx", My.Resources.Sales_SingleRateCol_ReadytoFill)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Sales_SingleRateCol_ReadytoFill.xlsx")
                            Else
                                SavefromResources(path & "\Sales_SingleRateCol_ReadytoFill.xlsx", My.Resources.Sales_SingleRateCol_ReadytoFill)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Sales_SingleRateCol_ReadytoFill.xlsx")
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    ' Sample counterpart, Sales_SingleRateCol.xlsx. With path C:\Work, Open reads
                    ' C:\Work\Sales_SingleRateCol.xlsx.
                    If SampleData = True Then
                        GlobalVariable1.openfilenametoactivate = "Sales_SingleRateCol"
                        Try
                            If System.IO.File.Exists(path & "\Sales_SingleRateCol.xlsx") = True Then
                                System.IO.File.Delete(path & "\Sales_SingleRateCol.xlsx")
                                SavefromResources(path & "\Sales_SingleRateCol.xlsx", My.Resources.Sales_SingleRateCol)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Sales_SingleRateCol.xlsx")
                            Else
                                SavefromResources(path & "\Sales_SingleRateCol.xlsx", My.Resources.Sales_SingleRateCol)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Sales_SingleRateCol.xlsx")
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                ElseIf Rb_MultiCols.Checked = True Then
                    ' Reached only when rb_MultiRows is not checked and Rb_MultiCols is.
                    If ReadytoFill = True Then
                        Try
                            ' This file name and its global use "ReadyToFill" with a capital T,
                            ' matching the resource name. Other sales files use "ReadytoFill".
                            GlobalVariable1.openfilenametoactivate = "Sales_SingleRate_WithColumnLedgerName_ReadyToFill"
                            ' The exists test, delete, save and open all use the capital-T
                            ' spelling, so the file written, the file opened and the global all
                            ' name the same workbook.
                            If System.IO.File.Exists(path & "\Sales_SingleRate_WithColumnLedgerName_ReadyToFill.xlsx") = True Then
                                System.IO.File.Delete(path & "\Sales_SingleRate_WithColumnLedgerName_ReadyToFill.xlsx")
                                SavefromResources(path & "\Sales_SingleRate_WithColumnLedgerName_ReadyToFill.xlsx", My.Resources.Sales_SingleRate_WithColumnLedgerName_ReadyToFill)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Sales_SingleRate_WithColumnLedgerName_ReadyToFill.xlsx")
                            Else
                                SavefromResources(path & "\Sales_SingleRate_WithColumnLedgerName_ReadyToFill.xlsx", My.Resources.Sales_SingleRate_WithColumnLedgerName_ReadyToFill)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Sales_SingleRate_WithColumnLedgerName_ReadyToFill.xlsx")

                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    ' Sample workbook for the column-ledger-name layout. Its name has no
                    ' ready-to-fill suffix, so the spelling question does not arise.
                    If SampleData = True Then
                        GlobalVariable1.openfilenametoactivate = "Sales_SingleRate_WithColumnLedgerName"
                        Try
                            If System.IO.File.Exists(path & "\Sales_SingleRate_WithColumnLedgerName.xlsx") = True Then
                                System.IO.File.Delete(path & "\Sales_SingleRate_WithColumnLedgerName.xlsx")
                                SavefromResources(path & "\Sales_SingleRate_WithColumnLedgerName.xlsx", My.Resources.Sales_SingleRate_WithColumnLedgerName)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Sales_SingleRate_WithColumnLedgerName.xlsx")
                            Else
                                SavefromResources(path & "\Sales_SingleRate_WithColumnLedgerName.xlsx", My.Resources.Sales_SingleRate_WithColumnLedgerName)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Sales_SingleRate_WithColumnLedgerName.xlsx")
                            End If
                        Catch ex As Exception
                        End Try
                    End If

                ElseIf RB_Sales_Purchase.Checked = True Then
                    ' The single-sheet sales and purchases layout is offered only under single
                    ' rate. Under rb_MultuRateCol, a checked RB_Sales_Purchase matches no branch
                    ' and nothing is written.
                    If ReadytoFill = True Then OpenTemplate(path, "Sales_PurchasesinSingleSheet_ReadytoFill", My.Resources.Sales_PurchasesinSingleSheet_ReadytoFill)
                    If SampleData = True Then OpenTemplate(path, "Sales_PurchasesinSingleSheet", My.Resources.Sales_PurchasesinSingleSheet)
                ElseIf RB_Sales_Return.Checked = True Then
                    ' The single-sheet sales-returns layout likewise exists only here. Both lines
                    ' call OpenTemplate, which swallows its own failures, so a failed first call
                    ' does not stop the second.
                    If ReadytoFill = True Then OpenTemplate(path, "Sales_SalesReturnsinSingleSheet_ReadytoFill", My.Resources.Sales_SalesReturnsinSingleSheet_ReadytoFill)
                    If SampleData = True Then OpenTemplate(path, "Sales_SalesReturnsinSingleSheet", My.Resources.Sales_SalesReturnsinSingleSheet)
                End If
            ElseIf rb_MultuRateCol.Checked = True Then
                ' Multiple rate tests only rows and columns. RB_Sales_Purchase and RB_Sales_Return
                ' are not consulted on this branch.
                If rb_MultiRows.Checked = True Then
                    If ReadytoFill = True Then
                        Try
                            ' Sets Sales_MultipleRateInRows_ReadytoFill before touching the disk,
                            ' matching the file name used in the calls below.
                            GlobalVariable1.openfilenametoactivate = "Sales_MultipleRateInRows_ReadytoFill"
                            If System.IO.File.Exists(path & "\Sales_MultipleRateInRows_ReadytoFill.xlsx") = True Then
                                System.IO.File.Delete(path & "\Sales_MultipleRateInRows_ReadytoFill.xlsx")
                                SavefromResources(path & "\Sales_MultipleRateInRows_ReadytoFill.xlsx", My.Resources.Sales_MultipleRateInRows_ReadytoFill)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Sales_MultipleRateInRows_ReadytoFill.xlsx")
                            Else
                                SavefromResources(path & "\Sales_MultipleRateInRows_ReadytoFill.xlsx", My.Resources.Sales_MultipleRateInRows_ReadytoFill)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Sales_MultipleRateInRows_ReadytoFill.xlsx")

                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    ' Sample workbook Sales_MultipleRateInRows.xlsx, written after the
                    ' ready-to-fill one when both flags are True.
                    If SampleData = True Then
                        GlobalVariable1.openfilenametoactivate = "Sales_MultipleRateInRows"
                        Try
                            If System.IO.File.Exists(path & "\Sales_MultipleRateInRows.xlsx") = True Then
                                System.IO.File.Delete(path & "\Sales_MultipleRateInRows.xlsx")
                                SavefromResources(path & "\Sales_MultipleRateInRows.xlsx", My.Resources.Sales_MultipleRateInRows)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Sales_MultipleRateInRows.xlsx")
                            Else

                                ' Else branch for the rows sample: no earlier file exists, so the
                                ' save creates it and Open reads it straight away.
                                SavefromResources(path & "\Sales_MultipleRateInRows.xlsx", My.Resources.Sales_MultipleRateInRows)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Sales_MultipleRateInRows.xlsx")
                            End If
                        Catch ex As Exception
                        End Try
                    End If

                ElseIf Rb_MultiCols.Checked = True Then
                    ' Columns variant of multiple rate. As in the rows variant, the ready-to-fill
                    ' name uses a lower-case t.
                    If ReadytoFill = True Then
                        Try
                            GlobalVariable1.openfilenametoactivate = "Sales_MultipleRateInColumns_ReadytoFill"
                            If System.IO.File.Exists(path & "\Sales_MultipleRateInColumns_ReadytoFill.xlsx") = True Then
                                System.IO.File.Delete(path & "\Sales_MultipleRateInColumns_ReadytoFill.xlsx")
                                SavefromResources(path & "\Sales_MultipleRateInColumns_ReadytoFill.xlsx", My.Resources.Sales_MultipleRateInColumns_ReadytoFill)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Sales_MultipleRateInColumns_ReadytoFill.xlsx")
                            Else
                                SavefromResources(path & "\Sales_MultipleRateInColumns_ReadytoFill.xlsx", My.Resources.Sales_MultipleRateInColumns_ReadytoFill)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Sales_MultipleRateInColumns_ReadytoFill.xlsx")

                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    ' Sample file Sales_MultipleRateInColumns.xlsx. Its name replaces the
                    ' ready-to-fill name when both were written.
                    If SampleData = True Then
                        GlobalVariable1.openfilenametoactivate = "Sales_MultipleRateInColumns"
                        Try
                            If System.IO.File.Exists(path & "\Sales_MultipleRateInColumns.xlsx") = True Then
                                System.IO.File.Delete(path & "\Sales_MultipleRateInColumns.xlsx")
                                SavefromResources(path & "\Sales_MultipleRateInColumns.xlsx", My.Resources.Sales_MultipleRateInColumns)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Sales_MultipleRateInColumns.xlsx")
                            Else
                                SavefromResources(path & "\Sales_MultipleRateInColumns.xlsx", My.Resources.Sales_MultipleRateInColumns)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Sales_MultipleRateInColumns.xlsx")
                            End If
                        Catch ex As Exception
                        End Try
                    End If



                End If
            End If

        End If
        ' Sales returns: the same layouts as sales, in the SalesReturns_ workbooks.
        If rb_SalesReturns.Checked = True Then
            ' Sales returns test single rate before multiple rate, and rows before columns, as
            ' sales does, but have no single-sheet layouts.
            If rb_SingleRateCol.Checked = True Then
                If rb_MultiRows.Checked = True Then
                    ' Each line is one OpenTemplate call. For example, the name
                    ' SalesReturns_SingleRateCol_ReadytoFill gives
                    ' path\SalesReturns_SingleRateCol_ReadytoFill.xlsx and the same string in the
                    ' global.
                    If ReadytoFill = True Then OpenTemplate(path, "SalesReturns_SingleRateCol_ReadytoFill", My.Resources.SalesReturns_SingleRateCol_ReadytoFill)
                    If SampleData = True Then OpenTemplate(path, "SalesReturns_SingleRateCol", My.Resources.SalesReturns_SingleRateCol)
                ElseIf Rb_MultiCols.Checked = True Then
                    ' Column ledger names with a single rate. This ready-to-fill name uses the
                    ' capital-T ReadyToFill spelling, as the sales equivalent does.
                    If ReadytoFill = True Then OpenTemplate(path, "SalesReturns_SingleRate_WithColumnLedgerName_ReadyToFill", My.Resources.SalesReturns_SingleRate_WithColumnLedgerName_ReadyToFill)
                    If SampleData = True Then OpenTemplate(path, "SalesReturns_SingleRate_WithColumnLedgerName", My.Resources.SalesReturns_SingleRate_WithColumnLedgerName)
                End If
            ElseIf rb_MultuRateCol.Checked = True Then
                ' With multiple rate checked and neither rows nor columns checked, sales returns
                ' write nothing.
                If rb_MultiRows.Checked = True Then
                    If ReadytoFill = True Then OpenTemplate(path, "SalesReturns_MultipleRateInRows_ReadytoFill", My.Resources.SalesReturns_MultipleRateInRows_ReadytoFill)
                    If SampleData = True Then OpenTemplate(path, "SalesReturns_MultipleRateInRows", My.Resources.SalesReturns_MultipleRateInRows)
                ElseIf Rb_MultiCols.Checked = True Then
                    If ReadytoFill = True Then OpenTemplate(path, "SalesReturns_MultipleRateInColumns_ReadytoFill", My.Resources.SalesReturns_MultipleRateInColumns_ReadytoFill)
                    If SampleData = True Then OpenTemplate(path, "SalesReturns_MultipleRateInColumns", My.Resources.SalesReturns_MultipleRateInColumns)
                End If
            End If
        End If
        ' Purchases use the same control tests as sales. File names and resources begin with
        ' "Purchases_" (plural), while the control is rb_Purchase.
        If rb_Purchase.Checked = True Then
            ' Purchases have only rows and columns under single rate. Unlike sales, there is no
            ' single-sheet branch here.
            If rb_SingleRateCol.Checked = True Then
                If rb_MultiRows.Checked = True Then
                    If ReadytoFill = True Then
                        Try
                            ' The name Purchases_SingleRateCol_ReadytoFill matches the file path
                            ' used in the calls below.
                            GlobalVariable1.openfilenametoactivate = "Purchases_SingleRateCol_ReadytoFill"
                            If System.IO.File.Exists(path & "\Purchases_SingleRateCol_ReadytoFill.xlsx") = True Then
                                System.IO.File.Delete(path & "\Purchases_SingleRateCol_ReadytoFill.xlsx")
                                SavefromResources(path & "\Purchases_SingleRateCol_ReadytoFill.xlsx", My.Resources.Purchases_SingleRateCol_ReadytoFill)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Purchases_SingleRateCol_ReadytoFill.xlsx")
                            Else
                                SavefromResources(path & "\Purchases_SingleRateCol_ReadytoFill.xlsx", My.Resources.Purchases_SingleRateCol_ReadytoFill)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Purchases_SingleRateCol_ReadytoFill.xlsx")
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    If SampleData = True Then
                        GlobalVariable1.openfilenametoactivate = "Purchases_SingleRateCol"
                        Try
                            If System.IO.File.Exists(path & "\Purchases_SingleRateCol.xlsx") = True Then
                                System.IO.File.Delete(path & "\Purchases_SingleRateCol.xlsx")
                                SavefromResources(path & "\Purchases_SingleRateCol.xlsx", My.Resources.Purchases_SingleRateCol)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Purchases_SingleRateCol.xlsx")
                            Else
                                SavefromResources(path & "\Purchases_SingleRateCol.xlsx", My.Resources.Purchases_SingleRateCol)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Purchases_SingleRateCol.xlsx")
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                ElseIf Rb_MultiCols.Checked = True Then
                    If ReadytoFill = True Then
                        Try
                            ' Capital-T ReadyToFill again, used the same way in the name, the path
                            ' and the resource.
                            GlobalVariable1.openfilenametoactivate = "Purchases_SingleRate_WithColumnLedgerName_ReadyToFill"
                            If System.IO.File.Exists(path & "\Purchases_SingleRate_WithColumnLedgerName_ReadyToFill.xlsx") = True Then
                                System.IO.File.Delete(path & "\Purchases_SingleRate_WithColumnLedgerName_ReadyToFill.xlsx")
                                SavefromResources(path & "\Purchases_SingleRate_WithColumnLedgerName_ReadyToFill.xlsx", My.Resources.Purchases_SingleRate_WithColumnLedgerName_ReadyToFill)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Purchases_SingleRate_WithColumnLedgerName_ReadyToFill.xlsx")
                            Else
                                SavefromResources(path & "\Purchases_SingleRate_WithColumnLedgerName_ReadyToFill.xlsx", My.Resources.Purchases_SingleRate_WithColumnLedgerName_ReadyToFill)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Purchases_SingleRate_WithColumnLedgerName_ReadyToFill.xlsx")
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    If SampleData = True Then
                        GlobalVariable1.openfilenametoactivate = "Purchases_SingleRate_WithColumnLedgerName"
                        Try
                            If System.IO.File.Exists(path & "\Purchases_SingleRate_WithColumnLedgerName.xlsx") = True Then
                                System.IO.File.Delete(path & "\Purchases_SingleRate_WithColumnLedgerName.xlsx")
                                SavefromResources(path & "\Purchases_SingleRate_WithColumnLedgerName.xlsx", My.Resources.Purchases_SingleRate_WithColumnLedgerName)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Purchases_SingleRate_WithColumnLedgerName.xlsx")
                            Else
                                SavefromResources(path & "\Purchases_SingleRate_WithColumnLedgerName.xlsx", My.Resources.Purchases_SingleRate_WithColumnLedgerName)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Purchases_SingleRate_WithColumnLedgerName.xlsx")
                            End If
                        Catch ex As Exception
                        End Try
                    End If

                End If
            ElseIf rb_MultuRateCol.Checked = True Then
                ' Multiple-rate purchases test rows before columns. If neither is checked, the
                ' purchase block ends with nothing written.
                If rb_MultiRows.Checked = True Then
                    If ReadytoFill = True Then
                        Try
                            GlobalVariable1.openfilenametoactivate = "Purchases_MultipleRateInRows_ReadytoFill"
                            If System.IO.File.Exists(path & "\Purchases_MultipleRateInRows_ReadytoFill.xlsx") = True Then
                                System.IO.File.Delete(path & "\Purchases_MultipleRateInRows_ReadytoFill.xlsx")
                                SavefromResources(path & "\Purchases_MultipleRateInRows_ReadytoFill.xlsx", My.Resources.Purchases_MultipleRateInRows_ReadytoFill)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Purchases_MultipleRateInRows_ReadytoFill.xlsx")
                            Else
                                SavefromResources(path & "\Purchases_MultipleRateInRows_ReadytoFill.xlsx", My.Resources.Purchases_MultipleRateInRows_ReadytoFill)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Purchases_MultipleRateInRows_ReadytoFill.xlsx")
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    ' Sample rows workbook, Purchases_MultipleRateInRows.xlsx, written with the
                    ' same delete, save and open order.
                    If SampleData = True Then
                        GlobalVariable1.openfilenametoactivate = "Purchases_MultipleRateInRows"
                        Try
                            If System.IO.File.Exists(path & "\Purchases_MultipleRateInRows.xlsx") = True Then
                                System.IO.File.Delete(path & "\Purchases_MultipleRateInRows.xlsx")
                                SavefromResources(path & "\Purchases_MultipleRateInRows.xlsx", My.Resources.Purchases_MultipleRateInRows)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Purchases_MultipleRateInRows.xlsx")
                            Else
                                SavefromResources(path & "\Purchases_MultipleRateInRows.xlsx", My.Resources.Purchases_MultipleRateInRows)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Purchases_MultipleRateInRows.xlsx")
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                ElseIf Rb_MultiCols.Checked = True Then
                    ' Columns variant. Its ready-to-fill and sample blocks follow the same steps
                    ' as the rows variant.
                    If ReadytoFill = True Then
                        Try
                            GlobalVariable1.openfilenametoactivate = "Purchases_MultipleRateInColumns_ReadytoFill"
                            If System.IO.File.Exists(path & "\Purchases_MultipleRateInColumns_ReadytoFill.xlsx") = True Then
                                System.IO.File.Delete(path & "\Purchases_MultipleRateInColumns_ReadytoFill.xlsx")
                                SavefromResources(path & "\Purchases_MultipleRateInColumns_ReadytoFill.xlsx", My.Resources.Purchases_MultipleRateInColumns_ReadytoFill)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Purchases_MultipleRateInColumns_ReadytoFill.xlsx")
                            Else
                                SavefromResources(path & "\Purchases_MultipleRateInColumns_ReadytoFill.xlsx", My.Resources.Purchases_MultipleRateInColumns_ReadytoFill)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Purchases_MultipleRateInColumns_ReadytoFill.xlsx")
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    ' Written and opened after the ready-to-fill columns workbook when both flags
                    ' are True, so its name is the one kept in the global.
                    If SampleData = True Then
                        GlobalVariable1.openfilenametoactivate = "Purchases_MultipleRateInColumns"
                        Try
                            If System.IO.File.Exists(path & "\Purchases_MultipleRateInColumns.xlsx") = True Then
                                System.IO.File.Delete(path & "\Purchases_MultipleRateInColumns.xlsx")
                                SavefromResources(path & "\Purchases_MultipleRateInColumns.xlsx", My.Resources.Purchases_MultipleRateInColumns)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Purchases_MultipleRateInColumns.xlsx")
                            Else
                                SavefromResources(path & "\Purchases_MultipleRateInColumns.xlsx", My.Resources.Purchases_MultipleRateInColumns)
                                Globals.ThisAddIn.Application.Workbooks.Open(path & "\Purchases_MultipleRateInColumns.xlsx")
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If
        End If
        ' Purchase returns: the same layouts as purchases, in the PurchaseReturns_ workbooks.
        If rb_Purchase_Returns.Checked = True Then
            ' Purchase returns mirror sales returns: OpenTemplate calls under single or multiple
            ' rate, for rows or columns, with no single-sheet layouts.
            If rb_SingleRateCol.Checked = True Then
                If rb_MultiRows.Checked = True Then
                    If ReadytoFill = True Then OpenTemplate(path, "PurchaseReturns_SingleRateCol_ReadytoFill", My.Resources.PurchaseReturns_SingleRateCol_ReadytoFill)
                    If SampleData = True Then OpenTemplate(path, "PurchaseReturns_SingleRateCol", My.Resources.PurchaseReturns_SingleRateCol)
                ElseIf Rb_MultiCols.Checked = True Then
                    ' Capital-T ReadyToFill here as well, passed unchanged to OpenTemplate as both
                    ' the file stem and the global value.
                    If ReadytoFill = True Then OpenTemplate(path, "PurchaseReturns_SingleRate_WithColumnLedgerName_ReadyToFill", My.Resources.PurchaseReturns_SingleRate_WithColumnLedgerName_ReadyToFill)
                    If SampleData = True Then OpenTemplate(path, "PurchaseReturns_SingleRate_WithColumnLedgerName", My.Resources.PurchaseReturns_SingleRate_WithColumnLedgerName)
                End If
            ElseIf rb_MultuRateCol.Checked = True Then
                If rb_MultiRows.Checked = True Then
                    If ReadytoFill = True Then OpenTemplate(path, "PurchaseReturns_MultipleRateInRows_ReadytoFill", My.Resources.PurchaseReturns_MultipleRateInRows_ReadytoFill)
                    If SampleData = True Then OpenTemplate(path, "PurchaseReturns_MultipleRateInRows", My.Resources.PurchaseReturns_MultipleRateInRows)
                ElseIf Rb_MultiCols.Checked = True Then
                    If ReadytoFill = True Then OpenTemplate(path, "PurchaseReturns_MultipleRateInColumns_ReadytoFill", My.Resources.PurchaseReturns_MultipleRateInColumns_ReadytoFill)
                    If SampleData = True Then OpenTemplate(path, "PurchaseReturns_MultipleRateInColumns", My.Resources.PurchaseReturns_MultipleRateInColumns)
                End If
            End If
        End If

        ' Receipts and payments: combined, payments only or receipts only.
        If rb_RctPmt.Checked = True Then
            ' The three choices form an ElseIf chain tested in the order combined, then payments
            ' only, then receipts only.
            If rb_RctPymt.Checked = True Then
                If ReadytoFill = True Then
                    Try
                        GlobalVariable1.openfilenametoactivate = "ReceiptsAndPayments_ReadytoFill"
                        If System.IO.File.Exists(path & "\ReceiptsAndPayments_ReadytoFill.xlsx") = True Then
                            System.IO.File.Delete(path & "\ReceiptsAndPayments_ReadytoFill.xlsx")
                            SavefromResources(path & "\ReceiptsAndPayments_ReadytoFill.xlsx", My.Resources.ReceiptsAndPayments_ReadytoFill)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\ReceiptsAndPayments_ReadytoFill.xlsx")
                        Else
                            SavefromResources(path & "\ReceiptsAndPayments_ReadytoFill.xlsx", My.Resources.ReceiptsAndPayments_ReadytoFill)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\ReceiptsAndPayments_ReadytoFill.xlsx")
                        End If
                    Catch ex As Exception
                    End Try
                End If
                ' Sample combined workbook. The name and the file stem are both
                ' ReceiptsAndPayments.
                If SampleData = True Then
                    GlobalVariable1.openfilenametoactivate = "ReceiptsAndPayments"
                    Try
                        If System.IO.File.Exists(path & "\ReceiptsAndPayments.xlsx") = True Then
                            System.IO.File.Delete(path & "\ReceiptsAndPayments.xlsx")
                            SavefromResources(path & "\ReceiptsAndPayments.xlsx", My.Resources.ReceiptsAndPayments)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\ReceiptsAndPayments.xlsx")
                        Else
                            SavefromResources(path & "\ReceiptsAndPayments.xlsx", My.Resources.ReceiptsAndPayments)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\ReceiptsAndPayments.xlsx")
                        End If
                    Catch ex As Exception
                    End Try
                End If
            ElseIf rb_Pymt.Checked = True Then
                ' Payments only, reached when rb_RctPymt is not checked.
                If ReadytoFill = True Then
                    Try
                        ' File name and global both spell the suffix "Readytofill" in lower case,
                        ' matching the resource name.
                        GlobalVariable1.openfilenametoactivate = "Payments_Readytofill"
                        ' The exists test and every later call use the lower-case
                        ' Payments_Readytofill spelling, so they name the same file as the global.
                        If System.IO.File.Exists(path & "\Payments_Readytofill.xlsx") = True Then
                            System.IO.File.Delete(path & "\Payments_Readytofill.xlsx")
                            SavefromResources(path & "\Payments_Readytofill.xlsx", My.Resources.Payments_Readytofill)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\Payments_Readytofill.xlsx")
                        Else
                            SavefromResources(path & "\Payments_Readytofill.xlsx", My.Resources.Payments_Readytofill)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\Payments_Readytofill.xlsx")
                        End If
                    Catch ex As Exception
                    End Try
                End If
                ' Sample payments workbook, Payments.xlsx, written with the same steps.
                If SampleData = True Then
                    GlobalVariable1.openfilenametoactivate = "Payments"
                    Try
                        If System.IO.File.Exists(path & "\Payments.xlsx") = True Then
                            System.IO.File.Delete(path & "\Payments.xlsx")
                            SavefromResources(path & "\Payments.xlsx", My.Resources.Payments)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\Payments.xlsx")
                        Else
                            SavefromResources(path & "\Payments.xlsx", My.Resources.Payments)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\Payments.xlsx")
                        End If
                    Catch ex As Exception
                    End Try
                End If
            ElseIf rb_Rct.Checked = True Then
                ' Receipts only. With none of the three choices checked, the receipts and payments
                ' block writes nothing.
                If ReadytoFill = True Then
                    Try
                        GlobalVariable1.openfilenametoactivate = "Receipts_ReadytoFill"
                        If System.IO.File.Exists(path & "\Receipts_ReadytoFill.xlsx") = True Then
                            System.IO.File.Delete(path & "\Receipts_ReadytoFill.xlsx")
                            SavefromResources(path & "\Receipts_ReadytoFill.xlsx", My.Resources.Receipts_ReadytoFill)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\Receipts_ReadytoFill.xlsx")
                        Else
                            SavefromResources(path & "\Receipts_ReadytoFill.xlsx", My.Resources.Receipts_ReadytoFill)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\Receipts_ReadytoFill.xlsx")
                        End If
                    Catch ex As Exception
                    End Try
                End If

                If SampleData = True Then
                    GlobalVariable1.openfilenametoactivate = "Receipts"
                    Try
                        If System.IO.File.Exists(path & "\Receipts.xlsx") = True Then
                            System.IO.File.Delete(path & "\Receipts.xlsx")
                            SavefromResources(path & "\Receipts.xlsx", My.Resources.Receipts)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\Receipts.xlsx")
                        Else
                            SavefromResources(path & "\Receipts.xlsx", My.Resources.Receipts)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\Receipts.xlsx")
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
        End If

        ' Salaries has a single layout, so only the ready-to-fill and sample flags decide what is
        ' written.
        If rb_Salaries.Checked = True Then
            ' The salary blocks depend only on the two flags. For example, both True writes
            ' Salaries_ReadytoFill.xlsx and then Salaries.xlsx, and leaves Salaries in the global.
            If ReadytoFill = True Then
                Try
                    GlobalVariable1.openfilenametoactivate = "Salaries_ReadytoFill"
                    ' The exists test decides only whether the delete runs. The save and the open
                    ' happen on both branches.
                    If System.IO.File.Exists(path & "\Salaries_ReadytoFill.xlsx") = True Then
                        System.IO.File.Delete(path & "\Salaries_ReadytoFill.xlsx")
                        SavefromResources(path & "\Salaries_ReadytoFill.xlsx", My.Resources.Salaries_ReadytoFill)
                        Globals.ThisAddIn.Application.Workbooks.Open(path & "\Salaries_ReadytoFill.xlsx")
                    Else
                        SavefromResources(path & "\Salaries_ReadytoFill.xlsx", My.Resources.Salaries_ReadytoFill)
                        Globals.ThisAddIn.Application.Workbooks.Open(path & "\Salaries_ReadytoFill.xlsx")
                    End If
                Catch ex As Exception
                End Try
            End If

            If SampleData = True Then
                GlobalVariable1.openfilenametoactivate = "Salaries"
                Try
                    If System.IO.File.Exists(path & "\Salaries.xlsx") = True Then
                        System.IO.File.Delete(path & "\Salaries.xlsx")
                        SavefromResources(path & "\Salaries.xlsx", My.Resources.Salaries)
                        Globals.ThisAddIn.Application.Workbooks.Open(path & "\Salaries.xlsx")
                    Else
                        SavefromResources(path & "\Salaries.xlsx", My.Resources.Salaries)
                        Globals.ThisAddIn.Application.Workbooks.Open(path & "\Salaries.xlsx")
                    End If
                Catch ex As Exception
                End Try
            End If
        End If

        ' Services layout comes from rb_Format1, rb_Format2, rb_Format3, RB_JVwithAddLedger or
        ' RB_Dr_Cr_InSingleRow, tested in that order.
        ' Only the first checked format is used.
        If rb_Services.Checked = True Then
            If rb_Format1.Checked = True Then
                If ReadytoFill = True Then
                    Try
                        GlobalVariable1.openfilenametoactivate = "Services_Format1_ReadytoFill"
                        If System.IO.File.Exists(path & "\Services_Format1_ReadytoFill.xlsx") = True Then
                            System.IO.File.Delete(path & "\Services_Format1_ReadytoFill.xlsx")
                            ' The resource is named Services_Format1_ReadyToFill, while the file
                            ' and the global use "ReadytoFill". The global still matches the file
                            ' written.
                            SavefromResources(path & "\Services_Format1_ReadytoFill.xlsx", My.Resources.Services_Format1_ReadyToFill)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\Services_Format1_ReadytoFill.xlsx")
                        Else
                            ' The Else branch also reads the resource spelled ReadyToFill while
                            ' writing the file spelled ReadytoFill.
                            SavefromResources(path & "\Services_Format1_ReadytoFill.xlsx", My.Resources.Services_Format1_ReadyToFill)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\Services_Format1_ReadytoFill.xlsx")
                        End If
                    Catch ex As Exception
                    End Try
                End If

                ' Sample Format1 workbook. Its name has no suffix, so the file, the resource and
                ' the global share one spelling.
                If SampleData = True Then
                    GlobalVariable1.openfilenametoactivate = "Services_Format1"
                    Try
                        If System.IO.File.Exists(path & "\Services_Format1.xlsx") = True Then
                            System.IO.File.Delete(path & "\Services_Format1.xlsx")
                            SavefromResources(path & "\Services_Format1.xlsx", My.Resources.Services_Format1)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\Services_Format1.xlsx")
                        Else
                            SavefromResources(path & "\Services_Format1.xlsx", My.Resources.Services_Format1)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\Services_Format1.xlsx")
                        End If
                    Catch ex As Exception
                    End Try
                End If
            ElseIf rb_Format2.Checked = True Then
                If ReadytoFill = True Then
                    Try
                        ' Format2 spells "ReadyToFill" in the file name and global, unlike Format1
                        ' and Format3.
                        GlobalVariable1.openfilenametoactivate = "Services_Format2_ReadyToFill"
                        ' The exists test, delete, save and open all use the same capital-T path
                        ' as the global.
                        If System.IO.File.Exists(path & "\Services_Format2_ReadyToFill.xlsx") = True Then
                            System.IO.File.Delete(path & "\Services_Format2_ReadyToFill.xlsx")
                            SavefromResources(path & "\Services_Format2_ReadyToFill.xlsx", My.Resources.Services_Format2_ReadyToFill)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\Services_Format2_ReadyToFill.xlsx")
                        Else
                            SavefromResources(path & "\Services_Format2_ReadyToFill.xlsx", My.Resources.Services_Format2_ReadyToFill)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\Services_Format2_ReadyToFill.xlsx")
                        End If
                    Catch ex As Exception
                    End Try
                End If

                If SampleData = True Then
                    GlobalVariable1.openfilenametoactivate = "Services_Format2"
                    Try
                        If System.IO.File.Exists(path & "\Services_Format2.xlsx") = True Then
                            System.IO.File.Delete(path & "\Services_Format2.xlsx")
                            SavefromResources(path & "\Services_Format2.xlsx", My.Resources.Services_Format2)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\Services_Format2.xlsx")
                        Else
                            SavefromResources(path & "\Services_Format2.xlsx", My.Resources.Services_Format2)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\Services_Format2.xlsx")
                        End If
                    Catch ex As Exception
                    End Try
                End If
            ElseIf rb_Format3.Checked = True Then
                ' The Format3 ready-to-fill file and global use a lower-case t but read the
                ' capital-T resource, as Format1 does.
                If ReadytoFill = True Then
                    Try
                        GlobalVariable1.openfilenametoactivate = "Services_Format3_ReadytoFill"
                        If System.IO.File.Exists(path & "\Services_Format3_ReadytoFill.xlsx") = True Then
                            System.IO.File.Delete(path & "\Services_Format3_ReadytoFill.xlsx")
                            SavefromResources(path & "\Services_Format3_ReadytoFill.xlsx", My.Resources.Services_Format3_ReadyToFill)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\Services_Format3_ReadytoFill.xlsx")
                        Else
                            SavefromResources(path & "\Services_Format3_ReadytoFill.xlsx", My.Resources.Services_Format3_ReadyToFill)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\Services_Format3_ReadytoFill.xlsx")
                        End If
                    Catch ex As Exception
                    End Try
                End If
                If SampleData = True Then
                    GlobalVariable1.openfilenametoactivate = "Services_Format3"
                    Try
                        If System.IO.File.Exists(path & "\Services_Format3.xlsx") = True Then
                            System.IO.File.Delete(path & "\Services_Format3.xlsx")
                            SavefromResources(path & "\Services_Format3.xlsx", My.Resources.Services_Format3)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\Services_Format3.xlsx")
                        Else
                            SavefromResources(path & "\Services_Format3.xlsx", My.Resources.Services_Format3)
                            Globals.ThisAddIn.Application.Workbooks.Open(path & "\Services_Format3.xlsx")
                        End If
                    Catch ex As Exception
                    End Try
                End If
            ElseIf RB_JVwithAddLedger.Checked = True Then
                ' The JV ready-to-fill and sample names have different stems,
                ' SalesJV_with_AdditionalLedgers_ReadytoFill and SaleswithAdditionalLedger. Each
                ' is both the file OpenTemplate writes and the value it leaves in the global.
                If ReadytoFill = True Then OpenTemplate(path, "SalesJV_with_AdditionalLedgers_ReadytoFill", My.Resources.SalesJV_with_AdditionalLedgers_ReadytoFill)
                If SampleData = True Then OpenTemplate(path, "SaleswithAdditionalLedger", My.Resources.SaleswithAdditionalLedger)
            ElseIf RB_Dr_Cr_InSingleRow.Checked = True Then
                ' Fifth services layout, reached only when none of the four layouts above is
                ' checked.
                If ReadytoFill = True Then OpenTemplate(path, "Debit_Credit_in_Single_Rows_ReadytoFill", My.Resources.Debit_Credit_in_Single_Rows_ReadytoFill)
                If SampleData = True Then OpenTemplate(path, "Debit_Credit_in_Single_Rows", My.Resources.Debit_Credit_in_Single_Rows)
            End If
        End If


        ' Delivery, receipt, debit and credit notes use "E2T_" names with a "Ready2Fill" or
        ' "_Sample_Data" suffix. The file name written and the name in the global must stay the
        ' same string.
        If Rb_DeliveryNote.Checked = True Then
            ' The note blocks are separate Ifs. If more than one note type were checked, each
            ' would be written in the order delivery, receipt, debit, credit.
            If ReadytoFill = True Then
                Try
                    GlobalVariable1.openfilenametoactivate = "E2T_DeliveryNote_Ready2Fill"
                    If System.IO.File.Exists(path & "\E2T_DeliveryNote_Ready2Fill.xlsx") = True Then
                        System.IO.File.Delete(path & "\E2T_DeliveryNote_Ready2Fill.xlsx")
                        SavefromResources(path & "\E2T_DeliveryNote_Ready2Fill.xlsx", My.Resources.E2T_DeliveryNote_Ready2Fill)
                        Globals.ThisAddIn.Application.Workbooks.Open(path & "\E2T_DeliveryNote_Ready2Fill.xlsx")
                    Else
                        SavefromResources(path & "\E2T_DeliveryNote_Ready2Fill.xlsx", My.Resources.E2T_DeliveryNote_Ready2Fill)
                        Globals.ThisAddIn.Application.Workbooks.Open(path & "\E2T_DeliveryNote_Ready2Fill.xlsx")
                    End If
                Catch ex As Exception
                End Try
            End If

            ' The sample name ends in _Sample_Data. With both flags True, it replaces
            ' E2T_DeliveryNote_Ready2Fill in the global.
            If SampleData = True Then
                GlobalVariable1.openfilenametoactivate = "E2T_DeliveryNote_Sample_Data"
                Try
                    If System.IO.File.Exists(path & "\E2T_DeliveryNote_Sample_Data.xlsx") = True Then
                        System.IO.File.Delete(path & "\E2T_DeliveryNote_Sample_Data.xlsx")
                        SavefromResources(path & "\E2T_DeliveryNote_Sample_Data.xlsx", My.Resources.E2T_DeliveryNote_Sample_Data)
                        Globals.ThisAddIn.Application.Workbooks.Open(path & "\E2T_DeliveryNote_Sample_Data.xlsx")
                    Else
                        SavefromResources(path & "\E2T_DeliveryNote_Sample_Data.xlsx", My.Resources.E2T_DeliveryNote_Sample_Data)
                        Globals.ThisAddIn.Application.Workbooks.Open(path & "\E2T_DeliveryNote_Sample_Data.xlsx")
                    End If
                Catch ex As Exception
                End Try
            End If

        End If

        ' The receipt note uses the same Ready2Fill and _Sample_Data naming as the delivery note.
        If Rb_ReceiptNote.Checked = True Then
            If ReadytoFill = True Then
                Try
                    GlobalVariable1.openfilenametoactivate = "E2T_ReceiptNote_Ready2Fill"
                    If System.IO.File.Exists(path & "\E2T_ReceiptNote_Ready2Fill.xlsx") = True Then
                        System.IO.File.Delete(path & "\E2T_ReceiptNote_Ready2Fill.xlsx")
                        SavefromResources(path & "\E2T_ReceiptNote_Ready2Fill.xlsx", My.Resources.E2T_ReceiptNote_Ready2Fill)
                        Globals.ThisAddIn.Application.Workbooks.Open(path & "\E2T_ReceiptNote_Ready2Fill.xlsx")
                    Else
                        SavefromResources(path & "\E2T_ReceiptNote_Ready2Fill.xlsx", My.Resources.E2T_ReceiptNote_Ready2Fill)
                        Globals.ThisAddIn.Application.Workbooks.Open(path & "\E2T_ReceiptNote_Ready2Fill.xlsx")
                    End If
                Catch ex As Exception
                End Try
            End If

            If SampleData = True Then
                GlobalVariable1.openfilenametoactivate = "E2T_ReceiptNote_Sample_Data"
                Try
                    If System.IO.File.Exists(path & "\E2T_ReceiptNote_Sample_Data.xlsx") = True Then
                        System.IO.File.Delete(path & "\E2T_ReceiptNote_Sample_Data.xlsx")
                        SavefromResources(path & "\E2T_ReceiptNote_Sample_Data.xlsx", My.Resources.E2T_ReceiptNote_Sample_Data)
                        Globals.ThisAddIn.Application.Workbooks.Open(path & "\E2T_ReceiptNote_Sample_Data.xlsx")
                    Else
                        SavefromResources(path & "\E2T_ReceiptNote_Sample_Data.xlsx", My.Resources.E2T_ReceiptNote_Sample_Data)
                        Globals.ThisAddIn.Application.Workbooks.Open(path & "\E2T_ReceiptNote_Sample_Data.xlsx")
                    End If
                Catch ex As Exception
                End Try
            End If

        End If

        ' The debit note follows the same steps, with the files E2T_DebitNote_Ready2Fill.xlsx and
        ' E2T_DebitNote_Sample_Data.xlsx.
        If Rb_DebitNote.Checked = True Then
            If ReadytoFill = True Then
                Try
                    GlobalVariable1.openfilenametoactivate = "E2T_DebitNote_Ready2Fill"
                    If System.IO.File.Exists(path & "\E2T_DebitNote_Ready2Fill.xlsx") = True Then
                        System.IO.File.Delete(path & "\E2T_DebitNote_Ready2Fill.xlsx")
                        SavefromResources(path & "\E2T_DebitNote_Ready2Fill.xlsx", My.Resources.E2T_DebitNote_Ready2Fill)
                        Globals.ThisAddIn.Application.Workbooks.Open(path & "\E2T_DebitNote_Ready2Fill.xlsx")
                    Else
                        SavefromResources(path & "\E2T_DebitNote_Ready2Fill.xlsx", My.Resources.E2T_DebitNote_Ready2Fill)
                        Globals.ThisAddIn.Application.Workbooks.Open(path & "\E2T_DebitNote_Ready2Fill.xlsx")
                    End If
                Catch ex As Exception
                End Try
            End If

            If SampleData = True Then
                GlobalVariable1.openfilenametoactivate = "E2T_DebitNote_Sample_Data"
                Try
                    If System.IO.File.Exists(path & "\E2T_DebitNote_Sample_Data.xlsx") = True Then
                        System.IO.File.Delete(path & "\E2T_DebitNote_Sample_Data.xlsx")
                        SavefromResources(path & "\E2T_DebitNote_Sample_Data.xlsx", My.Resources.E2T_DebitNote_Sample_Data)
                        Globals.ThisAddIn.Application.Workbooks.Open(path & "\E2T_DebitNote_Sample_Data.xlsx")
                    Else
                        SavefromResources(path & "\E2T_DebitNote_Sample_Data.xlsx", My.Resources.E2T_DebitNote_Sample_Data)
                        Globals.ThisAddIn.Application.Workbooks.Open(path & "\E2T_DebitNote_Sample_Data.xlsx")
                    End If
                Catch ex As Exception

                End Try
            End If

        End If

        ' The credit note block runs last of the note blocks, so its name is the one left in the
        ' global when several note blocks run.
        If Rb_CreditNote.Checked = True Then
            If ReadytoFill = True Then
                Try
                    ' The credit note ready-to-fill file carries an extra "_Data" suffix, unlike
                    ' the other three note types.
                    GlobalVariable1.openfilenametoactivate = "E2T_CreditNote_Ready2Fill_Data"
                    ' The _Data suffix appears in the file path, the resource and the global
                    ' alike, so all three still agree.
                    If System.IO.File.Exists(path & "\E2T_CreditNote_Ready2Fill_Data.xlsx") = True Then
                        System.IO.File.Delete(path & "\E2T_CreditNote_Ready2Fill_Data.xlsx")
                        SavefromResources(path & "\E2T_CreditNote_Ready2Fill_Data.xlsx", My.Resources.E2T_CreditNote_Ready2Fill_Data)
                        Globals.ThisAddIn.Application.Workbooks.Open(path & "\E2T_CreditNote_Ready2Fill_Data.xlsx")
                    Else
                        SavefromResources(path & "\E2T_CreditNote_Ready2Fill_Data.xlsx", My.Resources.E2T_CreditNote_Ready2Fill_Data)
                        Globals.ThisAddIn.Application.Workbooks.Open(path & "\E2T_CreditNote_Ready2Fill_Data.xlsx")
                    End If
                Catch ex As Exception

                End Try
            End If

            ' Sample credit note, E2T_CreditNote_Sample_Data.xlsx, written after the ready-to-fill
            ' one when both flags are True.
            If SampleData = True Then
                GlobalVariable1.openfilenametoactivate = "E2T_CreditNote_Sample_Data"
                Try
                    If System.IO.File.Exists(path & "\E2T_CreditNote_Sample_Data.xlsx") = True Then
                        System.IO.File.Delete(path & "\E2T_CreditNote_Sample_Data.xlsx")
                        SavefromResources(path & "\E2T_CreditNote_Sample_Data.xlsx", My.Resources.E2T_CreditNote_Sample_Data)
                        Globals.ThisAddIn.Application.Workbooks.Open(path & "\E2T_CreditNote_Sample_Data.xlsx")
                    Else
                        SavefromResources(path & "\E2T_CreditNote_Sample_Data.xlsx", My.Resources.E2T_CreditNote_Sample_Data)
                        Globals.ThisAddIn.Application.Workbooks.Open(path & "\E2T_CreditNote_Sample_Data.xlsx")
                    End If
                Catch ex As Exception
                End Try
            End If
        End If

        ' Map Vouchers has only a sample workbook, written for either choice.
        If rb_MapData.Checked = True Then OpenTemplate(path, "Map_Vouchers_Sample_data", My.Resources.Map_Vouchers_Sample_data)

        ' These three are re-asserted after all the opens and left True. They are not returned to
        ' the values held before this method ran.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        ' With AskToUpdateLinks True, Excel asks before updating external links when a workbook
        ' that has them is opened.
        Globals.ThisAddIn.Application.AskToUpdateLinks = True
        ' Alerts were already on from the start of the method, so every workbook above opened with
        ' alerts on. This line leaves them on for whatever the user does next in Excel.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        ' Puts back the automation security captured before the downloads. Only the file blocks
        ' are inside Try, so this line is reached only when no exception escapes outside them.
        Globals.ThisAddIn.Application.AutomationSecurity = securitySettings
    End Sub

    ''' <summary>
    ''' Writes the template resource to name.xlsx in the folder, over an earlier copy, opens it and
    ''' names it in openfilenametoactivate, as each layout's block above does.
    ''' </summary>
    Private Sub OpenTemplate(path As String, name As String, resource As Object)
        ' Set outside the Try, as in the inline sample blocks, so a failed write or open still
        ' leaves this name in the global.
        GlobalVariable1.openfilenametoactivate = name
        ' Any exception from the exists test, delete, save or open is swallowed. The caller's next
        ' line always runs, with no message shown.
        Try
            ' Deletes only when the file exists. For example, path C:\Templates and name Salaries
            ' give C:\Templates\Salaries.xlsx.
            If System.IO.File.Exists(path & "\" & name & ".xlsx") = True Then System.IO.File.Delete(path & "\" & name & ".xlsx")
            ' The resource is typed Object and passed straight to SavefromResources. Callers give
            ' the matching My.Resources member for the name.
            SavefromResources(path & "\" & name & ".xlsx", resource)
            ' Opens the file just written. Its path is built from the same parts as the delete and
            ' the save, so all three refer to one file.
            Globals.ThisAddIn.Application.Workbooks.Open(path & "\" & name & ".xlsx")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Read only in Btn_Download_Click, and set only by Btn_Open_Click. It belongs to this form
    ''' instance, which Btn_Download_Click disposes once the folder is settled.
    ''' </summary>
    Private OpenInTempFolder As Boolean = False

    ''' <summary>
    ''' Opens the chosen template in Excel straight away: the same template Download writes, kept in
    ''' the temporary folder instead of a folder the user picks.
    ''' </summary>
    Private Sub Btn_Open_Click(sender As Object, e As EventArgs) Handles Btn_Open.Click
        ' Set before the call so the folder step takes the temporary path. The folder dialog is
        ' then never shown, and the cancel exit cannot be reached.
        OpenInTempFolder = True
        ' sender and e are passed through unchanged. Btn_Download_Click does not read either of
        ' them.
        Btn_Download_Click(sender, e)
    End Sub

End Class
