Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Sub LM_DuplicateOfPAN()
        ' Cleared so a sheet name from an earlier call is not carried into this run.
        ActShtName4PAN = Nothing
        Dim ActiveShtName As String = Nothing
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Alerts are off so Delete on the source sheet runs without a confirmation prompt.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Any exception here is swallowed. LM_PAN4Duplicates shows its own message when Tally
            ' cannot be read, and without its sheet the run stops below.
            LM_PAN4Duplicates() '## Check duplicates of PAN for within the workbook
        Catch ex As Exception
        End Try
        If ActShtName4PAN Is Nothing Then Exit Sub
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            '## Before enter the macro progress bar begin.. 
            STartProgressBar()
            GFName = "MasterInfo_LM_Duplicates"
            ' Correlated subquery: a row is kept only when its own PAN occurs more than once.
            ' Example: rows with PANs X, X, Y, X return the three X rows, sorted by PAN. The "$"
            ' suffix addresses the worksheet as a table.
            Dim Qry = "Select a.[LedgerName],a.[PANNumber],a.[PANStatus],a.[NameonPAN],a.[PANApplicableFrom] From [" & ActShtName4PAN & "$] As a Where [PANNumber] In (Select [PANNumber] From [" & ActShtName4PAN & "$] As Tmp Group By [PANNumber] Having Count(*) > 1 And [PANNumber] = a.[PANNumber]) Order By [PANNumber]"
            gREQryStr = Qry
            ' The query reads the workbook's file, so the sheet just written is saved first.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim FrmNav1 As New FrmNavigate, ObjFrmNav As FrmNavigate
            ObjFrmNav = FrmNav1
            If FrmResultsEarlyBinding() Then
                ' Zero rows means no duplicates: write a placeholder sheet instead of exporting.
                If cDs.Tables(0).Rows.Count() = 0 Then
                    EndProgressBar()
                    Try
                        ' The new sheet goes after the active sheet and becomes active, so the
                        ' ActiveSheet calls below refer to it.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                        '## Renaming the new sheet
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_DuplicatePAN"
                        Catch es As Exception
                            ' The name is already taken, so the current second (0 to 59) is
                            ' appended, e.g. Mst_DuplicatePAN_37.
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_DuplicatePAN_" & Now.Second
                        End Try
                        ActiveShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        '## Clear the contents of All cells in the Active Worksheet
                        Globals.ThisAddIn.Application.ActiveSheet.RAnge("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        '## Assign No record found on A1(1)
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        ' The selection is still the whole sheet, so bold applies to every cell.
                        Globals.ThisAddIn.Application.Selection.Font.Bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Catch ex As Exception
                        ' The source sheet is removed even when building the placeholder sheet
                        ' fails.
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        '## Delete the Actual sheet.
                        Globals.ThisAddIn.Application.Sheets(ActShtName4PAN & "").Delete()
                        '## Select the Output sheet
                        Globals.ThisAddIn.Application.Sheets(ActiveShtName).Select()
                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    '## Delete the Actual sheet.
                    Globals.ThisAddIn.Application.Sheets(ActShtName4PAN & "").Delete()
                    '## Select the Output sheet.
                    Globals.ThisAddIn.Application.Sheets(ActiveShtName).Select()
                    ' Exit Sub skips the cleanup block below; the progress bar was already ended
                    ' before the sheet was added.
                    Exit Sub
                Else
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ' Classify before export; the sheet left active afterwards is taken as the
                    ' output.
                    FrmNav1.LoadClassify()
                    FrmNav1.ExportToExcel()
                    '## Store the sheet name for active worksheet.
                    ActiveShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End If
            End If
            ObjFrmNav = Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Try
            ' Runs on the export path and after errors: drops the source sheet, then selects and
            ' renames the output sheet.
            Globals.ThisAddIn.Application.DisplayAlerts = False '## Delete the Actual sheet.
            Globals.ThisAddIn.Application.Sheets(ActShtName4PAN & "").Delete()
            '## Select the Output sheet.
            Globals.ThisAddIn.Application.Sheets(ActiveShtName).Select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_DuplicatePAN"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_DuplicatePAN_" & Now.Second
            End Try
            Globals.ThisAddIn.Application.Range("A1").Select()
        Catch ex As Exception
            '## Do nothing...
        End Try
        EndProgressBar()
    End Sub

    Sub LM_DuplicateOfGSTIN()
        ' Cleared so a sheet name from an earlier call is not carried into this run.
        ActShtName4GSTIN = Nothing
        Dim ActiveShtName As String = Nothing
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Any exception here is swallowed. LM_GST4Duplicates shows its own message when Tally
            ' cannot be read, and without its sheet the run stops below.
            LM_GST4Duplicates() '## Check duplicates of GST for within the workbook
        Catch ex As Exception
        End Try
        If ActShtName4GSTIN Is Nothing Then Exit Sub
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            '## Before enter the macro progress bar begin.. 
            STartProgressBar()
            GFName = "MasterInfo_LM_Duplicates"
            ' Same correlated duplicate filter as the PAN check, keyed on PartyGSTIN. Example:
            ' GSTINs A, B, A return both A rows.
            Dim Qry = "Select a.[LedgerName],a.[GSTApplicable],a.[GSTType],a.[GSTRegistrationType],a.[PartyGSTIN],a.[GSTTypeofSupply],a.[StateName],a.[HSNDescription], a.[HSNCode],a.[IGST],a.[CGST],a.[SGST],a.[Cess] From [" & ActShtName4GSTIN & "$] As a Where [PartyGSTIN] In (Select [PartyGSTIN] From [" & ActShtName4GSTIN & "$] As Tmp Group By [PartyGSTIN] Having Count(*) > 1 And [PartyGSTIN] = a.[PartyGSTIN]) Order By [PartyGSTIN]"
            gREQryStr = Qry
            ' The query reads the workbook's file, so the sheet just written is saved first.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim FrmNav1 As New FrmNavigate, ObjFrmNav As FrmNavigate
            ObjFrmNav = FrmNav1
            If FrmResultsEarlyBinding() Then
                ' Zero rows means no duplicates: write a placeholder sheet instead of exporting.
                If cDs.Tables(0).Rows.Count() = 0 Then
                    EndProgressBar()
                    Try
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                        '## Renaming the new sheet
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_DuplicateGSTIN"
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_DuplicateGSTIN" & Now.Second
                        End Try
                        ActiveShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        '## Clear the contents of All cells in the Active Worksheet
                        Globals.ThisAddIn.Application.ActiveSheet.RAnge("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        '## Assign No record found on A1(1)
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.Selection.Font.Bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        '## Delete the Actual sheet.
                        Globals.ThisAddIn.Application.Sheets(ActShtName4GSTIN & "").Delete()
                        '## Select the Output sheet
                        Globals.ThisAddIn.Application.Sheets(ActiveShtName).Select()
                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    '## Delete the Actual sheet.
                    Globals.ThisAddIn.Application.Sheets(ActShtName4GSTIN & "").Delete()
                    '## Select the Output sheet.
                    Globals.ThisAddIn.Application.Sheets(ActiveShtName).Select()
                    ' Exit Sub skips the cleanup block below; the progress bar was already ended
                    ' before the sheet was added.
                    Exit Sub
                Else
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    FrmNav1.LoadClassify()
                    FrmNav1.ExportToExcel()
                    '## Store the sheet name for active worksheet.
                    ActiveShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End If
            End If
            ObjFrmNav = Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Try
            ' Runs on the export path and after errors: drops the source sheet, then selects and
            ' renames the output sheet.
            Globals.ThisAddIn.Application.DisplayAlerts = False '## Delete the Actual sheet.
            Globals.ThisAddIn.Application.Sheets(ActShtName4GSTIN & "").Delete()
            '## Select the Output sheet.
            Globals.ThisAddIn.Application.Sheets(ActiveShtName).Select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_DuplicateGSTIN"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_DuplicateGSTIN_" & Now.Second
            End Try
            Globals.ThisAddIn.Application.Range("A1").Select()
        Catch ex As Exception
            '## Do nothing...
        End Try
        EndProgressBar()
    End Sub
End Class
