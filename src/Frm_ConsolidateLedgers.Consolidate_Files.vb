' Merges the ledger rows of several worksheets in the active Excel workbook into one Access table,
' then builds a query that totals debits and credits per ledger. Consolidate_Files takes the sheet
' names from AppendSecTblList and picks the columns from the form's check boxes and radio buttons.
' It creates the Consolidate table from the first sheet and appends each later sheet, tagging
' every row with its sheet name. It then stores the query, report name and audit-log values in
' shared globals and closes the form. Unless eCTemp is "Yes", it calls FrmResultsEarlyBinding and
' loads the results into Excel.
Imports System.Data.OleDb

Partial Public Class Frm_ConsolidateLedgers
    Inherits System.Windows.Forms.Form

    ' Sub to Consolidate the Sheets
    Private Sub Consolidate_Files()
        WINCER_PF.processThread.Show("Consolidating the Results...Please wait...")

        ' Alerts and screen updating are switched off for the whole run, so Excel shows no prompts
        ' or redraws while the sheets are read.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try

            EmptyGlobalVariables() ' Empty All Global Variables

            ' Empty AuditLog Variables
            EmptyAuditLogVariables()

            Try
                Dim cmdTemp As String
                Dim FieldList As String
                Dim i As Integer
                Dim j As Integer

                Consolidate_SelSecSht = New ArrayList

                '' Change Selected Summary Field
                Consolidate_SelSumFld = New ArrayList

                ' The order of AppendSecTblList is kept. Index 0 later creates the table, so at
                ' least one sheet name must be present.
                For i = 0 To AppendSecTblList.Count - 1
                    Consolidate_SelSecSht.Add(AppendSecTblList.Item(i).ToString)
                Next

                Consolidate_SelSumFld.Add("Debit")
                Consolidate_SelSumFld.Add("Credit")

                gReCondtoDisp = Nothing
                gReActualcond = Nothing

                ' Change the group to ledger
                gReGroupBy = "LedgerName"

                cmdTemp = Nothing
                Dim FinalTb As String = Nothing
                Dim FinalTbSel As String = Nothing

                ' With Debit and Credit this builds FinalTb as "[Debit],[Credit]," and FinalTbSel
                ' as "Count([Debit]) as [Cnt_Debit], Sum([Debit]) as [SumOfDebit],Count([Credit])
                ' as [Cnt_Credit], Sum([Credit]) as [SumOfCredit],". The trailing commas are
                ' trimmed below.
                For j = 0 To Consolidate_SelSumFld.Count - 1
                    FinalTb = FinalTb & "[" & Consolidate_SelSumFld.Item(j) & "],"
                    FinalTbSel = FinalTbSel & "Count([" & Consolidate_SelSumFld.Item(j) & "]) as [Cnt_" & Consolidate_SelSumFld.Item(j) & "], Sum([" & Consolidate_SelSumFld.Item(j) & "]) as [SumOf" & Consolidate_SelSumFld.Item(j) & "],"
                Next

                ' gReSecFld is copied before the trim, so it keeps the trailing comma.
                gReSecFld = FinalTb  ' For Header caption in Report

                FinalTb = FinalTb.TrimEnd(",")

                FinalTbSel = FinalTbSel.TrimEnd(",")

                ' SELECT ... INTO below creates the table, and that fails if a Consolidate table
                ' is still there from an earlier run.
                DropIfExists("Consolidate")

                FieldList = Nothing

                ' Parent and Primary Group both selected
                If Chk_Ext_Parent.Checked = True And Chk_Ext_PriGrp.Checked = True Then

                    ' The two check boxes add parent and primary-group columns, and the radio
                    ' buttons decide between day-book and ledger-voucher column names. These names
                    ' must match the header row of every selected sheet.
                    If Rb_DayBookVouchers.Checked = True Then
                        FieldList = "[Date],[LedgerName],[VchType],[VchNumber],[Debit],[Credit],[Narration]," &
        "[Parent],[PrimaryGroup]"
                    ElseIf Rb_LedgerVoucher.Checked = True Then
                        FieldList = "[Date],[LedgerName],[Led_Parent],[Led_PrimaryGroup],[CorrLedgerName],[CorLed_Parent]," &
        "[CorLed_PrimaryGroup],[VchType],[VchNumber],[Debit],[Credit]"
                    End If

                ElseIf Chk_Ext_Parent.Checked = True And Chk_Ext_PriGrp.Checked = False Then

                    If Rb_DayBookVouchers.Checked = True Then
                        FieldList = "[Date],[LedgerName],[VchType],[VchNumber],[Debit],[Credit],[Narration]," &
        "[Parent]"
                    ElseIf Rb_LedgerVoucher.Checked = True Then
                        FieldList = "[Date],[LedgerName],[Led_Parent],[CorrLedgerName],[CorLed_Parent],[VchType]," &
        "[VchNumber],[Debit],[Credit]"
                    End If

                ElseIf Chk_Ext_Parent.Checked = False And Chk_Ext_PriGrp.Checked = True Then

                    If Rb_DayBookVouchers.Checked = True Then
                        FieldList = "[Date],[LedgerName],[VchType],[VchNumber],[Debit],[Credit],[Narration]," &
        "[PrimaryGroup]"
                    ElseIf Rb_LedgerVoucher.Checked = True Then
                        FieldList = "[Date],[LedgerName],[Led_PrimaryGroup],[CorrLedgerName],[CorLed_PrimaryGroup]," &
        "[VchType],[VchNumber],[Debit],[Credit]"
                    End If

                Else

                    If Rb_DayBookVouchers.Checked = True Then
                        FieldList = "[Date],[LedgerName],[VchType],[VchNumber],[Debit],[Credit],[Narration]"
                    ElseIf Rb_LedgerVoucher.Checked = True Then
                        FieldList = "[Date],[LedgerName],[CorrLedgerName],[VchType],[VchNumber],[Debit],[Credit]"
                    End If

                End If

                s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                Try

                    ' HDR=YES makes the first row of each sheet supply the column names used in
                    ' FieldList. The provider reads the workbook file at FullName.
                    Dim cn As OleDbConnection = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;" & "Data Source=" & s & ";" & "Extended Properties=" & Chr(34) & "Excel 12.0;HDR=YES;" & Chr(34))
                    Dim cmd As OleDbCommand = Nothing
                    Dim da As OleDbDataAdapter = Nothing

                    cn.Open()

                    ' Create Vouchers Table by adding first Sheet
                    cmdTemp = "Select " & FieldList & ",'" & Consolidate_SelSecSht(0).ToString.Replace("'", "''") & "' as [SheetName] into " & _
                   "[;database=C:\ProgramData\WINCER\T_CAAT\Wincer.mdb].[Consolidate] from [" & Consolidate_SelSecSht(0).ToString & "$] "

                    ' The first sheet's rows create the Consolidate table. A single quote in a
                    ' sheet name is doubled for the SheetName literal, so O'Neil becomes
                    ' 'O''Neil'.
                    cmd = New OleDbCommand(cmdTemp, cn)
                    cmd.ExecuteNonQuery()
                    cmd.Cancel()

                    gReintFld = Nothing
                    ' Index 0 was already copied, so only the later sheets are appended. Their
                    ' names are also collected in gReintFld, for example "B,C," for sheets A, B
                    ' and C.
                    For j = 0 To Consolidate_SelSecSht.Count - 1
                        If j = 0 Then
                            Continue For
                        Else
                            gReintFld = gReintFld & Consolidate_SelSecSht.Item(j).ToString & ","

                            ' Append Tables to Consolidate Table
                            cmdTemp = "Insert into [;database=C:\ProgramData\WINCER\T_CAAT\Wincer.mdb].[Consolidate] (" & FieldList & ",[SheetName]) " & _
                                    "select " & FieldList & ",'" & Consolidate_SelSecSht(j).ToString.Replace("'", "''") & "' as [SheetName] " & _
                                    "from [" & Consolidate_SelSecSht(j).ToString & "$]"

                            ' Command to Append Tables
                            cmd = New OleDbCommand(cmdTemp, cn)
                            cmd.ExecuteNonQuery()
                            cmd.Cancel()

                        End If
                    Next

                    cn.Close()

                Catch ex As Exception
                    ' Any failure while copying ends the copy step, and the method carries on to
                    ' build the report query.
                    Exit Try
                End Try

                If gReintFld IsNot Nothing Then
                    gReintFld = gReintFld.TrimEnd(",")
                End If

                ' gReActualcond was set to Nothing above, so it adds no text. The result is
                ' "Select [LedgerName],Count(...)... From [Consolidate] a  Group By
                ' a.[LedgerName]".
                gREQryStr = "Select [" & gReGroupBy & "]," & FinalTbSel & " From [Consolidate] a " &
                            gReActualcond & " Group By a.[" & gReGroupBy & "]"

                GFName = "Consolidate Report"

                ' The form closes here, but the rest of this method still runs.
                Close()

                ' Empty AuditLog Variables
                EmptyAuditLogVariables()

                ' The audit-log fields are cleared first and then filled from the report globals.
                ' The period type comes from setabname and the chosen column list goes into
                ' AlgUpperBound.
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld
                ALgReMinVal = gReMinVal
                ALgRePeriodType = setabname
                ALgReIncrVal = gReIncrVal
                ALgReActualcond = gReActualcond
                ALgReCondtoDisp = gReCondtoDisp
                ALgReRngFrom = gReRngFrom
                ALgReRngTo = gReRngTo
                ALgReTblNo = gReTblNo
                AlgUpperBound = FieldList

                ' When eCTemp is "Yes", the query and audit values are only stored, and control
                ' skips to the final EndProgressBar.
                If eCTemp = "Yes" Then
                    Exit Try
                End If

                Dim FrmNavigate_Obj As New FrmNavigate

                STartProgressBar()

                With FrmNavigate_Obj

                    If FrmResultsEarlyBinding() = True Then

                        ' Both early exits call EndProgressBar themselves because Exit Sub
                        ' bypasses the call at the end.
                        If cDs.Tables(0).Rows.Count = 0 Then
                            EndProgressBar()
                            MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If

                        Load_to_Excel_Sheet() ' If results found then load to Excel
                    Else
                        MessageBox.Show(WINCER_Err_Msg, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        EndProgressBar()
                        Exit Sub
                    End If

                    EndProgressBar()

                End With

            Catch ex As Exception
                Exit Try
            End Try

        Catch ex As Exception
            Exit Try
        End Try

        EndProgressBar()

    End Sub

End Class
