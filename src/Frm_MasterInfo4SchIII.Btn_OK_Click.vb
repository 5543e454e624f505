' Lets the user choose which master data sets to import into the workbook, then runs one import
' routine for each ticked box. OK first checks that at least one of eight boxes is ticked. It then
' probes the ODBC source by opening a connection, with the DSN chosen by process bitness, and
' running a throwaway query against the income-tax classification table. Any failure in that probe
' shows a message and returns before any import runs. Screen updating and alerts of the host
' application stay off during the work and are switched back on along each exit path.
Partial Public Class Frm_MasterInfo4SchIII
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Empties the twenty shared TCAAT_DisplayFldList collections so entries from earlier use are
    ''' not carried over; QuickTip gets the same text whichever way GSTCAAT_SelectState is set.
    ''' </summary>
    Private Sub Frm_MasterInfo4SchIII_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If GSTCAAT_SelectState = True Then
            QuickTip = "Master Info"
        Else
            QuickTip = "Master Info"
        End If

        TCAAT_DisplayFldList.Clear()
        TCAAT_DisplayFldList1.Clear()
        TCAAT_DisplayFldList2.Clear()
        TCAAT_DisplayFldList3.Clear()
        TCAAT_DisplayFldList4.Clear()
        TCAAT_DisplayFldList5.Clear()
        TCAAT_DisplayFldList6.Clear()
        TCAAT_DisplayFldList7.Clear()
        TCAAT_DisplayFldList8.Clear()
        TCAAT_DisplayFldList9.Clear()
        TCAAT_DisplayFldList10.Clear()
        TCAAT_DisplayFldList11.Clear()
        TCAAT_DisplayFldList12.Clear()
        TCAAT_DisplayFldList13.Clear()
        TCAAT_DisplayFldList14.Clear()
        TCAAT_DisplayFldList15.Clear()
        TCAAT_DisplayFldList16.Clear()
        TCAAT_DisplayFldList17.Clear()
        TCAAT_DisplayFldList18.Clear()
        TCAAT_DisplayFldList19.Clear()
        TCAAT_DisplayFldList20.Clear()
    End Sub

    ''' <summary>
    ''' Closes the form, then turns screen updating and alerts back on in case an earlier step left
    ''' them off.
    ''' </summary>
    Private Sub Btn_Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Opens the MasterInfo.html topic from one of two help files chosen by TCAAT_Pro_SelectState;
    ''' any exception from showing help is swallowed, so the form stays open and usable.
    ''' </summary>
    Private Sub Btn_Help_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Help.Click
        Try
            If TCAAT_Pro_SelectState = True Then
                System.Windows.Forms.Help.ShowHelp(Me, gReHelpFile_TCPro, HelpNavigator.Topic, "MasterInfo.html")
            Else
                System.Windows.Forms.Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "MasterInfo.html")
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' Turning these off hides intermediate sheet changes and suppresses prompts while the
        ' imports run; every exit path below sets both back to True.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' If none of these eight boxes is ticked, the user is told, display settings are
            ' restored and the handler returns before any connection is attempted.
            If Chk_Acc_Ledgers.Checked = True Or Chk_Acc_Groups.Checked = True Or Chk_Acc_Voucher.Checked = True Or Chk_Acc_GroupSummary.Checked = True Or Chk_Acc_ExpenseLedgers.Checked = True Or Chk_CompanyInfo.Checked = True Or Chk_CompanyFeatures.Checked = True Or Chk_StatutoryInfo.Checked = True Then

            Else
                Call MessageBox.Show("Please select at least any one master to display!", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                'Company Connection 
                Dim FieldName As String = Nothing
                Dim TableName As String = Nothing
                Dim Company_Cnn As Object
                Dim Company_Rs As Object
                Dim Cnt_RowGeneralInfo As Integer
                ' These only build the probe query; the bracketed aliases rename columns, but the
                ' result is never read.
                FieldName = "$Name,$Category,$TaxType as [Tax Type],$Section,$ExemptionSection as [Exemption Section],$DeductionSection as [Deduction Section],$IsITExempted as [IS IT Exempted]"
                TableName = "IncomeTaxClassificationList"
                Company_Cnn = Nothing
                Company_Rs = Nothing
                'Test Company Connection
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' matches the bitness of the ODBC drivers the process can load. If Size were
                    ' anything else, Company_Cnn stays Nothing and the query below fails into its
                    ' catch.
                    If (IntPtr.Size = 4) Then
                        Company_Cnn = CreateObject("ADODB.Connection")
                        Company_Cnn.Open("DSN=TallyODBC_9000;")
                    ElseIf (IntPtr.Size = 8) Then
                        Company_Cnn = CreateObject("ADODB.Connection")
                        Company_Cnn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Failing to open the connection ends the handler with nothing imported.
                    ' Screen updating and alerts are restored first, and the form stays open.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Call MessageBox.Show("Tally is not opened. Please open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

                'Testing Company Query
                Cnt_RowGeneralInfo = 1
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                Try
                    ' In ADO, CursorLocation 3 is adUseClient, and the arguments 1 and 3 are
                    ' adOpenKeyset and adLockOptimistic. The recordset is closed at once because
                    ' the query only proves the data can be read.
                    Company_Rs = CreateObject("ADODB.Recordset")
                    Company_Rs.CursorLocation = 3
                    Company_Rs.Open("Select " & FieldName & " from  " & TableName & " ", Company_Cnn, 1, 3)
                    Company_Rs.Close()
                    ' Company_Cnn is local to this block, so the probe connection is closed here
                    ' and never shared with the import routines below.
                    Company_Cnn.Close()
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' Reaching this catch means the query failed, either because the connection
                    ' opened but the data could not be read, or because no connection exists.
                    ' Close is wrapped in its own Try because the connection may be Nothing or not
                    ' open.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Call MessageBox.Show("Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Try
                        Company_Cnn.Close()
                    Catch exClose As Exception

                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

            Catch ex As Exception
            End Try

            'CALLING SUB ROUTINE
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' The ticked routines run in this fixed order. HttpReplace after each one sits in its
            ' own Try, so a failure there restores display settings but lets the next routine run.
            ' An exception from a routine itself reaches the outer catch, which shows the message
            ' and skips the remaining routines.
            If Chk_GST_RelatedLedgers.Checked = True Then
                GST_Related_Ledgers()
                Try
                    HttpReplace()
                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
            End If
            If Chk_Acc_Ledgers.Checked = True Then
                Accounting_Ledgers()
                Try
                    HttpReplace()
                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
            End If
            If Chk_Acc_Groups.Checked = True Then
                Accounting_Groups()
                Try
                    HttpReplace()
                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
            End If
            If Chk_Acc_Voucher.Checked = True Then
                Accounting_Vouchers()

                Try
                    HttpReplace()
                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
            End If
            If Chk_Acc_GroupSummary.Checked = True Then
                Accounting_GroupConfig()
                Try
                    HttpReplace()
                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
            End If
            If Chk_Acc_ExpenseLedgers.Checked = True Then
                Accounting_ExpenseLedger()
                Try
                    HttpReplace()
                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
            End If
            If Chk_CompanyInfo.Checked = True Then
                GeneralInfo_CompanyInfo()
                Try
                    HttpReplace()
                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
            End If
            If Chk_CompanyFeatures.Checked = True Then
                GeneralInfo_CompanyFeatures()
                Try
                    HttpReplace()
                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
            End If
            If Chk_StatutoryInfo.Checked = True Then
                GeneralInfo_StatutoryInfo()
                Try
                    HttpReplace()
                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
            End If

            ' Runs after all selected routines, whether or not any of them was chosen beyond the
            ' check above.
            EndProgressBar()

            Try
                ' SheetName is shared state set from the active sheet. When that sheet is named
                ' "Sheet1", no index sheet is built and no success message is shown. Otherwise the
                ' optional index sheet is built and success is reported.
                SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                If SheetName = "Sheet1" Then

                Else
                    If Chk_IndexSheet.Checked = True Then
                        IndexSheet()
                    End If
                    HttpReplace()
                    EndProgressBar()
                    MessageBox.Show("Successfully Imported the Master Details", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception
                ' An exception while building the index sheet or reporting success only restores
                ' display settings; the handler still goes on to close the form.
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
            ' Catches exceptions from the import routines and shows their message. Execution then
            ' falls through to the final restore and close below.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Reached after both the normal path and the outer catch, so display settings are restored
        ' and the form closes whether or not an import failed. The early Exit Sub paths return
        ' before this point and leave the form open.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        EndProgressBar()
        Me.Close()
    End Sub

End Class
