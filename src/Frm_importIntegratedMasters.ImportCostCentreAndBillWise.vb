' Imports masters from the worksheets ticked in chkl_ModulesMasters, either as cost category or
' cost centre data or as bill-wise ledger data. Each routine visits the ticked sheets one at a
' time and deletes fully blank rows. It then runs ValidateMandatoryField and checks the shared
' exitsub flag. Finally it scans the header row to pick the import form to run. Both routines
' share the form's ShtName field, the rb_XML and rb_Import choices and the txt_FolderPath output
' folder.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Threading
Imports PRISAREX_PF

Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    Protected Sub ImportCostCentreMasters()

        processThread.Show("Importing Costcentre Masters...Please wait.")

        ' Each ticked item is used as a worksheet name. The sheets are processed in the order they
        ' appear among the checked items.
        For a = 0 To chkl_ModulesMasters.CheckedItems.Count - 1
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(chkl_ModulesMasters.CheckedItems.Item(a).ToString()).Select()

            Dim colNo As Integer = 1
            ' The used-range column count limits the header scan below. A sheet with headers in
            ' columns A to F gives colNo = 6.
            colNo = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtName).Select()

            ' Any error while removing blank rows is reported and stops the import before
            ' validation.
            Try

                'Removing Blank rows
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
                Dim rng As Excel.Range = Globals.ThisAddIn.Application.Selection
                If Not rng Is Nothing Then
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Dim l As Integer
                    l = 0
                    Dim i, r As Integer
                    r = rng.Rows.Count
                    ' Rows are walked from the bottom up, so a deletion never shifts a row that
                    ' has yet to be checked. For example, if rows 3 and 4 are blank, row 4 is
                    ' deleted first and row 3 is still at index 3 when it is reached.
                    For i = r To 1 Step -1
                        Dim y As Excel.Range = rng.Cells(i, 1).EntireRow
                        ' CountA returns zero only when no cell in the entire row holds a value,
                        ' so a row that holds even one value is kept.
                        If Globals.ThisAddIn.Application.WorksheetFunction.CountA(y) = 0 Then
                            l = l + 1
                            ' The counter l makes the blank-row message and its two-second pause
                            ' appear once per sheet, on the first blank row found.
                            If l = 1 Then
                                processThread.Show("Blank rows are being deleted...Please wait")
                                Thread.Sleep(2000)
                            End If
                            y.Delete()
                        End If
                    Next i

                    EndPrb()
                End If
            Catch ex As Exception
                EndPrb()
                System.Windows.Forms.MessageBox.Show("Blank rows could not be removed from sheet " & ShtName & ": " & ex.Message)
                ' Leaving the Sub here also abandons every ticked sheet that has not been
                ' processed yet.
                Exit Sub
            End Try

            ValidateMandatoryField()
            ' If validation sets exitsub, the whole import stops, including the remaining sheets.
            If (exitsub = True) Then
                Exit Sub
            End If

            ' Row 1 is scanned left to right for a recognised header. The first matching column
            ' decides which form runs, and Exit For ensures only one form runs per sheet.
            For i = 1 To colNo

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtName).Select()

                ' Cell value of active Cell of the Row after row selection.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Cost Category Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "New Cost Category Name" Then
                    'Set cost category Forms

                    Dim trfrm As New Frm_ImportCostCategory
                    ' In XML mode the target form is given the chosen folder as its save path.
                    If rb_XML.Checked = True Then
                        trfrm.AsXMlData = True
                        trfrm.savePAth = txt_FolderPath.Text
                    End If
                    ' The Import option maps to ActionType "Import". Any other choice maps to
                    ' "Update".
                    If rb_Import.Checked = True Then
                        trfrm.ActionType = "Import"
                    Else
                        trfrm.ActionType = "Update"
                    End If

                    trfrm.PerformFunction()
                    Exit For
                ElseIf Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Cost Centre Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "New Cost Centre Name" Then

                    'Set cost Centres Forms
                    Dim trfrmCC As New Frm_ImportCostCentres
                    If rb_XML.Checked = True Then
                        trfrmCC.AsXMlData = True
                        trfrmCC.savePAth = txt_FolderPath.Text
                    End If
                    If rb_Import.Checked = True Then
                        trfrmCC.ActionType = "Import"
                    Else
                        trfrmCC.ActionType = "Update"
                    End If

                    trfrmCC.PerformFunction()
                    Exit For
                End If
            Next

        Next

    End Sub
    Protected Sub ImportBillWiseMasters()
        processThread.Show("Importing Bill-Wise ledgers...Please wait.")
        For a = 0 To chkl_ModulesMasters.CheckedItems.Count - 1
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(chkl_ModulesMasters.CheckedItems.Item(a).ToString()).Select()

            Dim colNo As Integer = 1
            colNo = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtName).Select()

            Try

                'Removing Blank rows
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
                Dim rng As Excel.Range = Globals.ThisAddIn.Application.Selection
                If Not rng Is Nothing Then
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Dim l As Integer
                    l = 0
                    Dim i, r As Integer
                    r = rng.Rows.Count
                    For i = r To 1 Step -1
                        Dim x As Excel.Range = rng.Cells(i, 1).EntireRow
                        If Globals.ThisAddIn.Application.WorksheetFunction.CountA(x) = 0 Then
                            l = l + 1
                            If l = 1 Then
                                processThread.Show("Blank rows are being deleted...Please wait")
                                Thread.Sleep(2000)
                            End If
                            x.Delete()
                        End If
                    Next i

                    EndPrb()
                End If
            Catch ex As Exception
                EndPrb()
                System.Windows.Forms.MessageBox.Show("Blank rows could not be removed from sheet " & ShtName & ": " & ex.Message)
                Exit Sub
            End Try

            ValidateMandatoryField()
            If (exitsub = True) Then
                Exit Sub
            End If

            For i = 1 To colNo

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtName).Select()

                ' Cell value of active Cell of the Row after row selection.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Ledger Name" And Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 3).Value = "IsBillWiseOn" Then
                    'Set bill-wise ledger Forms

                    Dim BillPenfrm As New Frm_BillWiseUpdateLedgers
                    ' No ActionType is set for the bill-wise form. Only the XML output options are
                    ' passed to it.
                    If rb_XML.Checked = True Then
                        BillPenfrm.AsXMlData = True
                        BillPenfrm.savePAth = txt_FolderPath.Text
                    End If
                    BillPenfrm.PerformFunction()
                    Exit For
                End If
            Next

        Next
        ' EndPrb runs here only when every sheet finishes without an early exit.
        EndPrb()
    End Sub
End Class
