Imports System.Data.OleDb
Partial Public Class Frm_Queries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes one row to TCT_WorkNBackground from the three globals. A failure to open or insert is
    ''' not caught here and reaches the caller.
    ''' </summary>
    Private Sub TCT_CheckOption()
        Dim Temp As Date = Now().Date
        Dim SQl2 As String
        Dim Dbcom As OleDbConnection
        Dbcom = New OleDbConnection
        ' The ACE 12.0 OLE DB provider must be installed, and the database is read from this fixed
        ' ProgramData path.
        Dbcom.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;" & "Data Source=C:\ProgramData\WINCER\T_CAAT\Wincer.mdb;Jet OLEDB:Database Password=;"
        Dbcom.Open()
        SQl2 = Nothing
        ' The ? placeholders are positional in OLE DB, so the three parameters must be added in
        ' the same order as the column list; their names are not matched. Task_Date takes Access's
        ' own Now(), not a parameter.
        SQl2 = "Insert Into [TCT_WorkNBackground] ([TCT_Temp],[Function_Name],[Condition],[Task_Date]) values (?,?,?,Now())"
        Using wCmd As OleDbCommand = New OleDbCommand(SQl2)
            Using wDa As OleDbDataAdapter = New OleDbDataAdapter()
                wCmd.Connection = Dbcom
                ' Concatenating with "" turns a Nothing global into an empty string, so a text
                ' value is always sent.
                wCmd.Parameters.AddWithValue("@TCT_Temp", GlobalVariable1.TCT_Check & "")
                wCmd.Parameters.AddWithValue("@Function_Name", GlobalVariable1.GFName & "")
                wCmd.Parameters.AddWithValue("@Condition", GlobalVariable1.gReintFld & "")
                wCmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' DisplayAlerts and ScreenUpdating apply to the whole Excel application, so resetting them
    ''' here leaves Excel showing prompts and repainting after the dialog is cancelled.
    ''' </summary>
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

    ''' <summary>
    ''' Any error while opening the help file is ignored, so the dialog stays open and usable.
    ''' </summary>
    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            Help.ShowHelp(Me, GlobalVariable1.TCAAT_gReHelpFile, HelpNavigator.Topic, "Queries.html")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Setting a check here does not update any select-all box.
    ''' </summary>
    Private Sub Chk_Q1_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q1_SelectAll.CheckedChanged
        If Chk_Q1_SelectAll.Checked = True Then
            Chk_Q1_OBACB0.Checked = True
            Chk_Q1_OBOCB0.Checked = True
            Chk_Q2_OBACBG0.Checked = True
            Chk_Q2_OBOCBG0.Checked = True
            Chk_Q2_OBAWCBG0.Checked = True
        Else
            Chk_Q1_OBACB0.Checked = False
            Chk_Q1_OBOCB0.Checked = False
            Chk_Q2_OBACBG0.Checked = False
            Chk_Q2_OBOCBG0.Checked = False
            Chk_Q2_OBAWCBG0.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' This group also covers Chk_Q4_BWY, Chk_Q4_BWN and Chk_BillCreditPeriod, despite their names.
    ''' </summary>
    Private Sub Chk_Q3_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q3_SelectAll.CheckedChanged
        If Chk_Q3_SelectAll.Checked = True Then
            Chk_Q3_CLG0.Checked = True
            Chk_Q3_OBG0.Checked = True
            Chk_Q3_OAVG0.Checked = True
            Chk_Q4_BWY.Checked = True
            Chk_Q4_BWN.Checked = True
            Chk_BillCreditPeriod.Checked = True
        Else
            Chk_Q3_CLG0.Checked = False
            Chk_Q3_OBG0.Checked = False
            Chk_Q3_OAVG0.Checked = False
            Chk_Q4_BWY.Checked = False
            Chk_Q4_BWN.Checked = False
            Chk_BillCreditPeriod.Checked = False
        End If

    End Sub
    ''' <summary>
    ''' Only these two boxes are covered. Chk_Q4_CCY and Chk_Q4_CCN are set only by the overall
    ''' select-all.
    ''' </summary>
    Private Sub Chk_Q4_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q4_SelectAll.CheckedChanged
        If Chk_Q4_SelectAll.Checked = True Then
            Chk_RelationType.Checked = True
            Chk_Q4_RPY.Checked = True
        Else
            Chk_RelationType.Checked = False
            Chk_Q4_RPY.Checked = False
        End If

    End Sub
    ''' <summary>
    ''' Only the individual checks are set here. The group select-all boxes keep their own state.
    ''' Unchecking a group box later clears its checks even while this box stays ticked.
    ''' </summary>
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            Chk_Q1_OBACB0.Checked = True
            Chk_Q1_OBOCB0.Checked = True
            Chk_Q2_OBACBG0.Checked = True
            Chk_Q2_OBOCBG0.Checked = True
            Chk_Q2_OBAWCBG0.Checked = True
            Chk_Q3_CLG0.Checked = True
            Chk_Q3_OBG0.Checked = True
            Chk_Q3_OAVG0.Checked = True
            Chk_Q4_BWY.Checked = True
            Chk_Q4_BWN.Checked = True
            Chk_Q4_RPY.Checked = True
            Chk_Q4_CCY.Checked = True
            Chk_Q4_CCN.Checked = True
            Chk_Q5_NPan.Checked = True
            Chk_Q5_UnusedLed.Checked = True
            Chk_SunDr_Eql.Checked = True
            Chk_SunDr_NotEql.Checked = True
            Chk_SunCr_Eql.Checked = True
            Chk_SunCr_NotEql.Checked = True
            Chk_BillCreditPeriod.Checked = True
            Chk_RelationType.Checked = True
        Else
            Chk_Q1_OBACB0.Checked = False
            Chk_Q1_OBOCB0.Checked = False
            Chk_Q2_OBACBG0.Checked = False
            Chk_Q2_OBOCBG0.Checked = False
            Chk_Q2_OBAWCBG0.Checked = False
            Chk_Q3_CLG0.Checked = False
            Chk_Q3_OBG0.Checked = False
            Chk_Q3_OAVG0.Checked = False
            Chk_Q4_BWY.Checked = False
            Chk_Q4_BWN.Checked = False
            Chk_Q4_RPY.Checked = False
            Chk_Q4_CCY.Checked = False
            Chk_Q4_CCN.Checked = False
            Chk_Q5_NPan.Checked = False
            Chk_Q5_UnusedLed.Checked = False
            Chk_SunDr_Eql.Checked = False
            Chk_SunDr_NotEql.Checked = False
            Chk_SunCr_Eql.Checked = False
            Chk_SunCr_NotEql.Checked = False
            Chk_BillCreditPeriod.Checked = False
            Chk_RelationType.Checked = False
        End If

    End Sub
    ''' <summary>
    ''' This group also covers the two Chk_Q5 boxes.
    ''' </summary>
    Private Sub Chk_Q6_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q6_SelectAll.CheckedChanged
        If Chk_Q6_SelectAll.Checked = True Then
            Chk_SunDr_Eql.Checked = True
            Chk_SunDr_NotEql.Checked = True
            Chk_SunCr_Eql.Checked = True
            Chk_SunCr_NotEql.Checked = True
            Chk_Q5_NPan.Checked = True
            Chk_Q5_UnusedLed.Checked = True
        Else
            Chk_SunDr_Eql.Checked = False
            Chk_SunDr_NotEql.Checked = False
            Chk_SunCr_Eql.Checked = False
            Chk_SunCr_NotEql.Checked = False
            Chk_Q5_NPan.Checked = False
            Chk_Q5_UnusedLed.Checked = False
        End If


    End Sub
    ''' <summary>
    ''' Runs the chosen query. The unused-ledgers list is the query this form carries.
    ''' </summary>
    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        If Chk_Q5_UnusedLed.Checked = True Then
            UnUsedLedgersList()
        Else
            MessageBox.Show("Please select the query to run.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
