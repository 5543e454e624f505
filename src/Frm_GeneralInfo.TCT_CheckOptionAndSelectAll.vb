' Records a background-task row in the local Access database, opens the help topic for whichever
' product edition is active, and keeps six section check boxes in step with a select-all box. The
' insert reads TCT_Check, GFName and gReintFld when it runs, so those values must be set before
' TCT_CheckOption is called.
Imports System
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports Newtonsoft.Json.Linq
Imports System.Drawing
Imports System.Math
Imports PRISAREX_PF.clsPF
Imports PRISAREX_PF.clspf_Reports


Partial Public Class Frm_GeneralInfo
    Inherits System.Windows.Forms.Form

#Region "CheckTCT"

    Private Sub TCT_CheckOption()
        Dim Sql_Query As String
        Dim SysDate As Date = Now.Date

        Using AccessConn As New OleDbConnection
            AccessConn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;"
            AccessConn.Open()

            Sql_Query = Nothing
            ' OleDb binds ? placeholders by position, so the parameters below must be added in the
            ' same order as the columns; Access fills Task_Date itself through Now() rather than
            ' from a parameter.
            Sql_Query = "Insert Into [TCT_WorkNBackground] ([TCT_Temp],[Function_Name],[Condition],[Task_Date]) values (?,?,?,Now())"

            Using cmd As New OleDbCommand(Sql_Query)
                Using sda As New OleDbDataAdapter()
                    cmd.Connection = AccessConn
                    ' Concatenating with "" turns a Nothing value into an empty string, so no null
                    ' reaches the insert.
                    cmd.Parameters.AddWithValue("?", TCT_Check & "")
                    cmd.Parameters.AddWithValue("?", GFName & "")
                    cmd.Parameters.AddWithValue("?", gReintFld & "")

                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Using
    End Sub
#End Region

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            ' The flags are tested in this order, so if several are set the first one wins; every
            ' branch opens the same topic in its own help file.
            If TCAAT_Pro_SelectState Then
                Help.ShowHelp(Me, gReHelpFile_TCPro, HelpNavigator.Topic, "GeneralInfo.html")
            ElseIf GSTCAAT_SelectState Then
                Help.ShowHelp(Me, GSTCAAT_gReHelpFile, HelpNavigator.Topic, "GeneralInfo.html")
            ElseIf TCAAT_Audit_SelectState Then
                Help.ShowHelp(Me, TCAATAudit_gReHelpFile, HelpNavigator.Topic, "GeneralInfo.html")
            Else
                Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "GeneralInfo.html")
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        ' All six section boxes are set to the select-all box's state, both when it is checked and
        ' when it is cleared.
        If Chk_SelectAll.Checked = True Then
            Me.Chk_CompanyInfo.Checked = True
            Me.Chk_CompanyFeatures.Checked = True
            Me.Chk_SecurityFeatures.Checked = True
            Me.Chk_SysInfo.Checked = True
            Me.Chk_LicInfo.Checked = True
            Me.Chk_StatutoryInfo.Checked = True
        ElseIf Chk_SelectAll.Checked = False Then
            Me.Chk_CompanyInfo.Checked = False
            Me.Chk_CompanyFeatures.Checked = False
            Me.Chk_SecurityFeatures.Checked = False
            Me.Chk_SysInfo.Checked = False
            Me.Chk_LicInfo.Checked = False
            Me.Chk_StatutoryInfo.Checked = False
        End If
    End Sub
End Class
