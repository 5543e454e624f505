' Lets the user choose which of four add-in tabs are active and stores that choice in the current
' user's registry. On load, two encrypted registry values are decrypted and parsed as
' prefix@flag,flag,flag,flag. The WPPS flags decide which checkboxes are enabled, and the END
' flags decide which are ticked. Saving rewrites END in the same layout, closes Excel's workbooks
' and sets Returned_Value_From_Custom_Tab so a full disable (3) can be told apart from a changed
' selection (2). Every exception during loading or saving is swallowed.
Imports System.Management
Imports Microsoft.Office.Interop
Imports Microsoft.Win32

Public Class Frm_Customize_Tabs
    ''' <summary>
    ''' Both Load and Save open this under Software in HKEY_CURRENT_USER with write access.
    ''' </summary>
    Private RegSubKeyName As String = "TCAAT_Suite\\Java"
    ''' <summary>
    ''' Only tested for being set; VB treats an empty string as equal to Nothing, so either one
    ''' leaves the workbooks open on save.
    ''' </summary>
    Public My_File_opened_path As String = Nothing

    Private Sub Frm_Customize_Tabs_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim Old_value1 As String = Nothing


            Dim AppRegistryKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\" + RegSubKeyName, True)
            Login_Check_WPPS = AppRegistryKey.GetValue("WPPS")

            ' Defaults to 0 when END is absent, which the next check treats as first use.
            Old_value1 = AppRegistryKey.GetValue("END", 0)

            Try

                ' Seeds END from WPPS so both values share one layout. A stored encrypted string
                ' cannot convert to a number, so the comparison throws, and the inner Catch lets
                ' loading continue.
                If Old_value1 = 0 Then
                    AppRegistryKey.SetValue("END", Login_Check_WPPS) : Old_value1 = AppRegistryKey.GetValue("END")
                End If

            Catch ex As Exception

            End Try

            Login_Check_WPPS = DecryprJustMeBoth_Global(gWinPwd, Login_Check_WPPS)
            Old_value1 = DecryprJustMeBoth_Global(gWinPwd, Old_value1)

            ' Index 1 is the text after the first @. Its comma list holds the four flags in
            ' checkbox order: TCAAT, Templates, TCAAT Pro, Templates Pro.
            Dim Encr_SplitWMI1 As String() = Login_Check_WPPS.Split(Chr(64))  ' @
            Dim Encr_SplitWMI2 As String() = Old_value1.Split(Chr(64))  ' @

            Dim arr4 As String() = Encr_SplitWMI1(1).Split(Chr(44))  ' ,
            Dim arr5 As String() = Encr_SplitWMI2(1).Split(Chr(44))  ' ,

            ' A WPPS flag enables a box and an END flag ticks it. For example, WPPS
            ' True,False,True,False with END True,False,False,False enables and ticks TCAAT and
            ' enables TCAAT Pro unticked. The other two boxes keep their designer state. A shorter
            ' list throws, leaving the remaining boxes unchanged.
            If arr4(0) = "True" Then 'TCAAT
                If arr5(0) = "True" Then
                    Chk_Activate_TCAAT.Checked = True : Chk_Activate_TCAAT.Enabled = True
                Else
                    Chk_Activate_TCAAT.Enabled = True
                End If
            End If
            If arr4(1) = "True" Then 'TCTemp
                If arr5(1) = "True" Then
                    Chk_Activate_TCTemplates.Checked = True : Chk_Activate_TCTemplates.Enabled = True
                Else
                    Chk_Activate_TCTemplates.Enabled = True
                End If
            End If
            If arr4(2) = "True" Then 'TCAATPro
                If arr5(2) = "True" Then
                    Chk_Activate_TCAAT_Pro.Checked = True : Chk_Activate_TCAAT_Pro.Enabled = True
                Else
                    Chk_Activate_TCAAT_Pro.Enabled = True
                End If
            End If
            If arr4(3) = "True" Then 'TCTempPro
                If arr5(3) = "True" Then
                    Chk_Activate_TCTemplates_Pro.Checked = True : Chk_Activate_TCTemplates_Pro.Enabled = True
                Else
                    Chk_Activate_TCTemplates_Pro.Enabled = True
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Close()
    End Sub

    Private Sub Btn_Save_Click(sender As Object, e As EventArgs) Handles Btn_Save.Click
        Dim xl As Excel.Workbook
        ' With every box cleared, the choice is a full disable: END is not rewritten, the
        ' workbooks are closed and 3 is returned.
        If Chk_Activate_TCAAT.Checked = False And Chk_Activate_TCTemplates.Checked = False And Chk_Activate_TCAAT_Pro.Checked = False And Chk_Activate_TCTemplates_Pro.Checked = False Then
            Dim FM_res As Integer = MessageBox.Show("Would you like to disable T-CAAT Suite software from excel, Click yes to proceed further.", "T-CAAT Suite", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
            If FM_res = DialogResult.Yes Then
                Try
                    If My_File_opened_path <> Nothing Then
                        For Each xl In Globals.ThisAddIn.Application.Workbooks
                            ' Close(True) saves each workbook before closing it.
                            xl.Close(True)
                        Next
                    End If
                    Returned_Value_From_Custom_Tab = 3
                Catch ex As Exception

                End Try
                Me.Close()
            Else
                Exit Sub
            End If
        Else
            Dim FM_res1 As Integer = MessageBox.Show("This process requires Excel to be closed and re-opened. Please save your work before continuing. Do you want to continue?", "T-CAAT Suite", MessageBoxButtons.YesNo)
            If FM_res1 = DialogResult.Yes Then
                Try
                    Dim My_Maned_Arr_Str As String = Nothing

                    Dim AppRegistryKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\" + RegSubKeyName, True)
                    ' Concatenating Booleans yields True/False text, such as
                    ' "True,False,True,False", which is exactly what Load compares against.
                    My_Maned_Arr_Str = Chk_Activate_TCAAT.Checked & "," & Chk_Activate_TCTemplates.Checked & "," & Chk_Activate_TCAAT_Pro.Checked & "," & Chk_Activate_TCTemplates_Pro.Checked

                    Dim Real_nanaged_Str As String = Nothing
                    Dim New_Real_Old_Str As String = Nothing
                    ' The MAC address before @ and the flags after it reproduce the layout that
                    ' Load splits.
                    Real_nanaged_Str = cHardware.GetMACAddress().Trim.ToString & Chr(64) & My_Maned_Arr_Str
                    New_Real_Old_Str = EncryptJustMeBoth_Global(gWinPwd, Real_nanaged_Str)
                    AppRegistryKey.SetValue("END", New_Real_Old_Str)
                    AppRegistryKey.Close()
                    Try
                        If My_File_opened_path <> Nothing Then
                            For Each xl In Globals.ThisAddIn.Application.Workbooks
                                xl.Close(True)
                            Next
                        End If
                        ' Set only if closing the workbooks did not throw; the form closes either
                        ' way.
                        Returned_Value_From_Custom_Tab = 2
                    Catch ex As Exception

                    End Try
                    Me.Close()
                Catch ex As Exception

                End Try
            Else
                Exit Sub
            End If
        End If
    End Sub

    Private Sub Rd_WinCAAT_Software_CheckedChanged(sender As Object, e As EventArgs) Handles Rd_WinCAAT_Software.CheckedChanged
        ' Only the checked state acts, so clearing the radio button neither disables Panel2 nor
        ' hides the labels.
        If Rd_WinCAAT_Software.Checked Then
            Panel2.Enabled = True
            lbl_Note.Visible = True
            Label4.Visible = True
        End If
    End Sub
End Class
