' Finds ledgers whose party GSTIN is shared with at least one other ledger and shows them on a
' result sheet. GST4Duplicates first writes a temporary sheet and leaves its name in
' ActShtName4GSTIN. The workbook is then saved, and FrmResultsEarlyBinding runs a grouped query
' over that sheet into cDs. Matching rows go out through FrmNavigate's load and export; an empty
' result gets a "No Records Found" sheet instead. Finally the temporary sheet is deleted and the
' result sheet is renamed.
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    Private Sub DebtorsCreditors4DuplicateGSTIN()
        ' Cleared so the check after GST4Duplicates can tell whether it actually produced a sheet.
        ActShtName4GSTIN = vbNullString
        Dim ActveShtName4Debtors As String
        ActveShtName4Debtors = vbNullString
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            GST4Duplicates()
        Catch ex As Exception
        End Try
        ' GST4Duplicates reports its own failures; without its sheet there is nothing to query.
        If ActShtName4GSTIN = vbNullString Then Exit Sub
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            STartProgressBar()
            GFName = "MasterInfo_LM_Duplicates"
            ' The correlated subquery keeps a row only when its PartyGSTIN occurs more than once
            ' in the sheet. For example, GSTINs X, X and Y return just the two X rows, and the
            ' ordering puts the duplicates next to each other.
            Dim strqry As String = "Select a.[LedgerName],a.[Parent],a.[PartyGSTIN] From [" & ActShtName4GSTIN & "$] As a Where [PartyGSTIN] In (Select [PartyGSTIN] From [" & ActShtName4GSTIN & "$] As Tmp Group By [PartyGSTIN] Having Count(*) > 1 And [PartyGSTIN] = a.[PartyGSTIN]) Order By [PartyGSTIN]"
            ' The query and the workbook path in s are left in shared fields rather than passed as
            ' arguments.
            gREQryStr = strqry
            ' The query reads the workbook's file, so the sheet just written is saved first.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim loader = New FrmNavigate()
            With loader
                If FrmResultsEarlyBinding() Then
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        Try
                            ' With Type.Missing as Before, the new sheet is added after the active
                            ' sheet and becomes active.
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Name = "DupGSTIN4DebCrtrs"
                            Catch ex As Exception
                                ' If the fixed name is taken, ListOfSheetNames is given a name
                                ' carrying the current second.
                                Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("DupGSTIN4DebCrtrs_" & Now.Second)
                            End Try
                            ActveShtName4Debtors = Globals.ThisAddIn.Application.ActiveSheet.Name
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents()
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                            ' Selection is still the whole-sheet range chosen above, so every
                            ' cell, A1 included, is made bold.
                            Globals.ThisAddIn.Application.Selection.Font.Bold = True
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.Sheets("" & ActShtName4GSTIN & "").Delete
                            Globals.ThisAddIn.Application.Sheets(ActveShtName4Debtors).Select()
                        End Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.Sheets("" & ActShtName4GSTIN & "").Delete
                        Globals.ThisAddIn.Application.Sheets(ActveShtName4Debtors).Select()
                        ' Leaving here skips the shared cleanup below; the progress bar was
                        ' already ended above.
                        Exit Sub
                    Else
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                    End If
                    ' Loading comes before exporting, and the export leaves its sheet active so
                    ' its name can be captured for the cleanup.
                    .LoadClassify()
                    .ExportToExcel()
                    ActveShtName4Debtors = Globals.ThisAddIn.Application.ActiveSheet.Name
                End If
            End With
        Catch exp As Exception
            MsgBox(exp.Message)
        End Try
        ' All cleanup steps share one Try, so a failed delete or select silently skips the
        ' renaming that follows.
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' DisplayAlerts is off so Excel deletes the temporary sheet without asking for
            ' confirmation.
            Globals.ThisAddIn.Application.Sheets("" & ActShtName4GSTIN & "").Delete
            Globals.ThisAddIn.Application.Sheets(ActveShtName4Debtors).Select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "DupGSTIN4DebCrtrs"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("DupGSTIN4DebCrtrs_" & Now.Second)
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        ' Ends the progress bar started before the query on the paths that reach this point.
        EndProgressBar()
    End Sub
End Class
