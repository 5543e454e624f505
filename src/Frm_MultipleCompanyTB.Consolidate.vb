' Gathers the active workbook's non-empty worksheets into one Access table, then builds a grouped
' Count/Sum report query over it and hands that query on for display. The first qualifying sheet
' is the primary sheet and creates the Consolidate table with SELECT INTO. Every other qualifying
' sheet is appended to that table, and each row is tagged with its source sheet name. The summary
' fields come from the layout radio buttons and the option checkboxes. The query goes into
' gREQryStr for FrmResultsEarlyBinding, whose rows Load_to_Excel_Sheet writes back to Excel, and
' screen updating and alerts are restored in Finally.
Imports System.Data.OleDb
Partial Public Class Frm_MultipleCompanyTB
    Inherits System.Windows.Forms.Form

#Region "    Consolidate  "
    Private Sub Consolidate()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        StartMTB_Consolidate()
        Try
            GFName = "TrialBalance_OpTr"
            ChkLB_AppendFiles.Items.Clear()
            Consolidate_SelSecSht = New ArrayList()
            Consolidate_SelSumFld = New ArrayList()

            '_________________________________Code for listing out Sheets_______________________________
            Dim ss_sheets As New ArrayList
            Dim ss_sheet As String = Nothing
            Dim ss_shtcount As Integer = 0
            Dim sSourceSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            For Each sh In Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets
                ' Sheets whose used range has at most one cell are skipped, so empty sheets never
                ' reach the query.
                If Convert.ToInt64(sh.UsedRange.CountLarge) <= 1 Then Continue For
                ss_sheet = sh.Name
                ' The match is case-sensitive, so only names containing exactly "Append" are left
                ' out.
                If ss_sheet.Contains("Append") Then Continue For
                ChkLB_AppendFiles.Items.Add(ss_sheet)
                ss_sheets.Add(ss_sheet)
            Next
            For rowsel As Integer = 0 To ChkLB_AppendFiles.Items.Count - 1
                ' The "$" suffix turns a sheet name into the table name the ACE Excel provider
                ' expects, such as [Sheet1$].
                Dim secsht As String = ChkLB_AppendFiles.Items(rowsel).ToString & "$"
                Consolidate_SelSecSht.Add(secsht)
            Next
            ' This throws when no sheet qualified, and the outer Catch then shows the message. For
            ' sheets A, B and C, A is the primary sheet and "B$" and "C$" stay as secondary
            ' sheets.
            Dim sFlexSht As String = ss_sheets(0).ToString & "$"
            Globals.ThisAddIn.Application.Sheets(ss_sheets(0).ToString).Activate()
            ' The primary sheet is removed so its rows are not inserted a second time.
            Consolidate_SelSecSht.Remove(sFlexSht)
            If Consolidate_SelSecSht.Count = 0 Then
                MessageBox.Show("Please select the Secondary sheet.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Globals.ThisAddIn.Application.ScreenUpdating = False
            LoadGlobalVariables()
            '________________________________Code for listing out flex fields__________________________
            Try
                ' The ledger-wise and grouped layouts use Opening_/Closing_ column names, while
                ' the ledger-with-group layout uses Op_/Cls_. These must match the sheet headers,
                ' or the SELECT fails.
                If Rb_LedgerWise.Checked Or Rb_Grouped.Checked Then
                    If Chk_ShowOpBal.Checked = True Then
                        OrderedFields.Add("Opening_Debit")
                        OrderedFields.Add("Opening_Credit")
                    End If
                    If Chk_ShowTrans.Checked = True Then
                        OrderedFields.Add("Trans_Debit")
                        OrderedFields.Add("Trans_Credit")
                    End If
                    If Chk_ShowPerc.Checked = True Then
                        OrderedFields.Add("Trans_Debit_Perc")
                        OrderedFields.Add("Trans_Credit_Perc")
                    End If
                    If Chk_ShowClBal.Checked = True Then
                        OrderedFields.Add("Closing_Debit")
                        OrderedFields.Add("Closing_Credit")
                    End If
                ElseIf Rb_LedgerwithGroup.Checked = True Then
                    If Chk_ShowOpBal.Checked = True Then
                        OrderedFields.Add("Op_Debit")
                        OrderedFields.Add("Op_Credit")
                    End If
                    If Chk_ShowTrans.Checked = True Then
                        OrderedFields.Add("Trans_Debit")
                        OrderedFields.Add("Trans_Credit")
                    End If
                    If Chk_ShowPerc.Checked = True Then
                        OrderedFields.Add("Trans_Debit_Perc")
                        OrderedFields.Add("Trans_Credit_Perc")
                    End If
                    If Chk_ShowClBal.Checked = True Then
                        OrderedFields.Add("Cls_Debit")
                        OrderedFields.Add("Cls_Credit")
                    End If
                End If
            Catch ex As Exception
            End Try
            For i As Integer = 0 To OrderedFields.Count - 1
                Chlb_SummaryFld.Items.Add(OrderedFields(i).ToString)
            Next
            ' Every listed field is taken, whether or not its box is checked.
            For selsum As Integer = 0 To Chlb_SummaryFld.Items.Count - 1
                Consolidate_SelSumFld.Add(Chlb_SummaryFld.Items(selsum).ToString)
            Next
            ' This stops the run when none of the option checkboxes produced a field.
            If Consolidate_SelSumFld.Count = 0 Then
                MessageBox.Show("Please select the Summary field.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If Rb_LedgerwithGroup.Checked = True Then
                gReGroupBy = "[Ledger_Name],[Parent],[Primary_Group]"
            Else
                gReGroupBy = "[Ledger_Name]"
            End If
            Dim sCreateQry As String = Nothing
            Dim sd_sSumWhere As String = Nothing
            Dim ssumflds As String = Nothing
            ' For Trans_Debit and Trans_Credit this builds "[Trans_Debit],[Trans_Credit]," and,
            ' for each field, a "Count(...) as [Cnt_x]" and a "Sum(...) as [Sum_x]" column.
            For allcon As Integer = 0 To Consolidate_SelSumFld.Count - 1
                sd_sSumWhere = sd_sSumWhere & "[" & Consolidate_SelSumFld(allcon) & "],"
                ssumflds = ssumflds & "Count([" & Consolidate_SelSumFld(allcon) & "]) as [Cnt_" & Consolidate_SelSumFld(allcon) & "], Sum(" & "[" & Consolidate_SelSumFld(allcon) & "]) as [Sum_" & Consolidate_SelSumFld(allcon) & "],"
            Next
            ' This is assigned before the trim, so gReSecFld keeps its trailing comma.
            gReSecFld = sd_sSumWhere
            sd_sSumWhere = sd_sSumWhere.TrimEnd(",")
            ssumflds = ssumflds.TrimEnd(",")
            ' SELECT INTO fails if the target table already exists, so any earlier Consolidate
            ' table is dropped first.
            DropIfExists("Consolidate", "C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb")
            ' Field names are appended onto whatever gCFAllPriField already holds.
            For alfldcon As Integer = 0 To gCFAllFields.Count - 1
                gCFAllPriField = gCFAllPriField & "[" & gCFAllFields(alfldcon) & "],"
            Next
            gCFAllPriField = gCFAllPriField.TrimEnd(",")
            ' HDR=YES makes the first row of each sheet supply the column names used in the
            ' bracketed field list.
            Using cn As New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
                Dim cmd As OleDbCommand = Nothing
                Dim da As OleDbDataAdapter = Nothing
                cn.Open()
                ' The [;database=...] prefix makes ACE create the table inside the .mdb file.
                ' Single quotes are doubled so that a sheet name containing an apostrophe stays a
                ' valid string literal.
                sCreateQry = "Select " & gCFAllPriField & ",'" & ss_sheets(0).ToString.Replace("'", "''") & "' as [SheetName] into [;database=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb].[Consolidate] from [" & ss_sheets(0).ToString & "$] "
                cmd = New OleDbCommand(sCreateQry, cn)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
                ' If any insert fails, the error goes on to the outer Catch, and the run ends
                ' with a message.
                For i = 0 To Consolidate_SelSecSht.Count - 1
                    ' Each secondary sheet must contain every column in gCFAllPriField, or the
                    ' insert raises an error.
                    sCreateQry = "Insert into [;database=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb].[Consolidate] (" & gCFAllPriField & ",[SheetName]) select " & gCFAllPriField & ",'" & Consolidate_SelSecSht(i).ToString.Replace("'", "''") & "' as [SheetName] from [" & Consolidate_SelSecSht(i).ToString & "]"
                    cmd = New OleDbCommand(sCreateQry, cn)
                    cmd.ExecuteNonQuery()
                    cmd.Cancel()
                Next
                cn.Close()
            End Using
            ' Only the first group-by column gets the "a." prefix. For ledger-with-group this
            ' yields "group by a.[Ledger_Name],[Parent],[Primary_Group]".
            gREQryStr = "Select " & gReGroupBy & ", " & ssumflds & " from [Consolidate] a group by a." & gReGroupBy & ""
            GFName = "Consolidate Report"

            ' The form is closed before the results run, so the code below depends only on globals
            ' and not on control state.
            Me.Close()
            Dim g_Navigate As New FrmNavigate
            StartMTB_Consolidate()
            With g_Navigate
                ' A failure shows PRISAREX_Err_Msg, and an empty first table of cDs shows "No
                ' Records Found". Only rows are written to Excel.
                If FrmResultsEarlyBinding() Then
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    Else
                        Load_to_Excel_Sheet()
                    End If
                Else
                    MessageBox.Show(PRISAREX_Err_Msg, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    EndProgressBar()
                    Exit Sub
                End If
                EndProgressBar()
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Finally runs even after Exit Sub, so on every path the progress bar is ended and
            ' Excel's settings are restored.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

    End Sub

#End Region

End Class
