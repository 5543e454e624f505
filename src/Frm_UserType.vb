' Launches the separate T-CAAT Suite.exe under pfFolderPath for each request the add-in makes,
' passing the target screen and its options as a space-separated command line. Every launcher
' first calls Check_for_WinCAAT_exe_files_and_Dlls. When that check fails, it shows the
' missing-components message and closes this form. Otherwise it builds a ProcessStartInfo whose
' first token names a form, usually followed by 0 for single-user or 1 for multiple-user and then
' by a tab or license value that callers put into the public fields beforehand. Multiple-user
' launches add the runas verb so that Windows asks for elevation. Most launchers hide this form,
' start the exe, in many cases close or save the open workbooks through Globals.ThisAddIn, and
' then close the form; the add-in, update, renewal, About Us, user-account and migration calls
' leave it open.
Imports T_CAAT.Migration_From_eCAAT_to_eCAAT_Family
Imports Microsoft.Office.Interop
Imports Microsoft.Win32.TaskScheduler

Public Class Frm_UserType
    ''' <summary>
    ''' Each launcher that builds a command line resets this to Nothing first, so a string built by
    ''' an earlier call is not reused. When no branch assigns it, Arguments is set to Nothing and
    ''' the exe starts with no arguments.
    ''' </summary>
    Dim User_selected_mode As String
    ''' <summary>
    ''' A caller sets this to a fixed key such as "Btn_WinCAAT_NewLicense" before the user picks a
    ''' radio button, and call_exe_File compares it against its list of keys. A value that matches
    ''' none of them, including Nothing, produces a launch with no arguments.
    ''' </summary>
    Public Navigating_From_Which_Form As String = Nothing

    ''' <summary>
    ''' These *_From_Which_Tab fields become the last token of the matching command line. A Nothing
    ''' value concatenates as an empty string, so the result ends in a bare space, as in
    ''' "Frm_SurrenderLicense 1 ". Values are not quoted, so a value that contains a space reaches
    ''' the exe as more than one token.
    ''' </summary>
    Public surrender_From_Which_Tab As String = Nothing
    Public AboutUS_From_Which_Tab As String = Nothing
    Public Upgrade_Plans_from_Which_Tab As String = Nothing
    Public Tab_Selected As String = Nothing
    Public Register_From_Which_Tab As String = Nothing
    Public Customize_Tab_From_Which_Tab As String = Nothing

    ''' <summary>
    ''' Checking the single-user button launches at once in mode 0 for the form named by
    ''' Navigating_From_Which_Form. Unchecking it does nothing, and any exception is swallowed.
    ''' </summary>
    Private Sub Rb_Single_User_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Single_User.CheckedChanged
        Try
            If Rb_Single_User.Checked = True Then
                Try
                    call_exe_File(Navigating_From_Which_Form)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The Checked test runs before the OS check.
    ''' </summary>
    Private Sub Rb_Multiple_User_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Multiple_User.CheckedChanged
        Try
            If Rb_Multiple_User.Checked = False Then Exit Sub
            ' The full OS name is tested for the substrings "Server" and "Virtual". A name
            ' containing "Windows Server", for example, is refused the multiple-user mode.
            Dim str As String = My.Computer.Info.OSFullName
            If str.Contains("Server") Or str.Contains("Virtual") Then
                MessageBox.Show("Multiple user option is not available for server system,Please select current user to activate", "T-CAAT Suite",
                                MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                ' Setting this raises Rb_Single_User_CheckedChanged, which itself performs the
                ' launch in single-user mode. Exit Sub keeps this handler from starting a second
                ' process.
                Rb_Single_User.Checked = True
                Exit Sub
            End If
            If Rb_Multiple_User.Checked = True Then
                Try
                    call_exe_File(Navigating_From_Which_Form)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Turns Call_From_which_Form into a command line. The multiple-user branch uses flag 1 with
    ''' runas, and the single-user branch uses flag 0 without elevation. For example,
    ''' "Frm_UpgradePlans" with Rb_Single_User checked and Upgrade_Plans_from_Which_Tab = "X" gives
    ''' "Frm_UpgradePlans 0 X". The key "Btn_WinCAAT_DemoLicense" has a match only in the
    ''' single-user branch.
    ''' </summary>
    Private Sub call_exe_File(ByVal Call_From_which_Form As String)
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Try

                User_selected_mode = Nothing
                Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }

                If Rb_Multiple_User.Checked = True Then
                    ' The form is only hidden here. Me.Close runs after the process has started
                    ' and the workbooks have been handled.
                    Me.Hide()
                    If Call_From_which_Form = "Btn_WinCAAT_NewLicense" Then
                        User_selected_mode = "frmactivation_MU 1 " & Check_for_Demo_Paid_License
                    ElseIf Call_From_which_Form = "Btn_WinCAAT_Reactivate_Formatted_License" Then
                        User_selected_mode = "Frm_ActivateFormattedSystem_MU 1"
                    ElseIf Call_From_which_Form = "Frm_Activate_Surrendered_License" Then
                        User_selected_mode = "Frm_Activate_Surrendered_License 1"
                    ElseIf Call_From_which_Form = "Frm_SurrenderLicense" Then
                        User_selected_mode = "Frm_SurrenderLicense 1 " & surrender_From_Which_Tab
                    ElseIf Call_From_which_Form = "FrmUs" Then
                        ' "FrmUs" carries no 0/1 flag in either branch, so only the runas verb
                        ' tells the multiple-user launch apart from the single-user one.
                        User_selected_mode = "FrmUs " & AboutUS_From_Which_Tab
                    ElseIf Call_From_which_Form = "Frm_UpgradePlans" Then
                        User_selected_mode = "Frm_UpgradePlans 1 " & Upgrade_Plans_from_Which_Tab
                    ElseIf Call_From_which_Form = "Frm_Customize_Tabs" Then
                        User_selected_mode = "Frm_Customize_Tabs 1 " & Customize_Tab_From_Which_Tab
                    End If

                    pro.Arguments = User_selected_mode
                    ' The runas verb asks Windows to start the exe elevated and shows a UAC
                    ' prompt. This works through shell execution, which is the ProcessStartInfo
                    ' default on .NET Framework.
                    pro.Verb = "runas"
                ElseIf Rb_Single_User.Checked = True Then
                    Me.Hide()
                    If Call_From_which_Form = "Btn_WinCAAT_NewLicense" Then
                        User_selected_mode = "frmactivation_SU 0 " & Check_for_Demo_Paid_License
                    ElseIf Call_From_which_Form = "Btn_WinCAAT_Reactivate_Formatted_License" Then
                        User_selected_mode = "Frm_ActivateFormattedSystem_SU 0"
                    ElseIf Call_From_which_Form = "Frm_Activate_Surrendered_License" Then
                        User_selected_mode = "Frm_Activate_Surrendered_License 0"
                    ElseIf Call_From_which_Form = "Frm_SurrenderLicense" Then
                        User_selected_mode = "Frm_SurrenderLicense 0 " & surrender_From_Which_Tab
                    ElseIf Call_From_which_Form = "FrmUs" Then
                        User_selected_mode = "FrmUs " & AboutUS_From_Which_Tab
                    ElseIf Call_From_which_Form = "Frm_UpgradePlans" Then
                        User_selected_mode = "Frm_UpgradePlans 0 " & Upgrade_Plans_from_Which_Tab
                    ElseIf Call_From_which_Form = "Frm_Customize_Tabs" Then
                        User_selected_mode = "Frm_Customize_Tabs 0 " & Customize_Tab_From_Which_Tab
                    ElseIf Call_From_which_Form = "Btn_WinCAAT_DemoLicense" Then
                        User_selected_mode = "Frm_Activate_Demo_License 0 " & Check_for_Demo_Paid_License
                    End If
                    pro.Arguments = User_selected_mode
                End If
                ' If Process.Start throws, for example when the elevation prompt is declined, the
                ' outer Catch swallows it. In that case the workbooks are neither saved nor
                ' closed, and the form stays hidden.
                Process.Start(pro)
                Try
                    ' Workbooks are saved and closed only after the exe has started. A failure
                    ' inside this step is ignored, and the form still closes.
                    Close_Excel_Applications()
                Catch ex As Exception
                End Try
                Me.Close()
            Catch ex As Exception
            End Try
        Else

            ' This message appears only when the component check fails, and in that case no
            ' process is started.
            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Fixed-mode version of call_exe_File for "Frm_Activate_Surrendered_License" with flag 1 and
    ''' elevation. It ignores the radio buttons, and unsaved-path workbooks are closed afterwards.
    ''' </summary>
    Public Sub Call_From_Reactivate_Surrendered_License_for_MU()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Try
                User_selected_mode = Nothing
                Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }

                Me.Hide()
                User_selected_mode = "Frm_Activate_Surrendered_License 1"
                pro.Arguments = User_selected_mode
                pro.Verb = "runas"

                Process.Start(pro)
                Try
                    Close_Excel_Applications()
                Catch ex As Exception
                End Try
                Me.Close()
            Catch ex As Exception
            End Try
        Else

            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Same launch with flag 0 and no runas verb, so no elevation prompt appears.
    ''' </summary>
    Public Sub Call_From_Reactivate_Surrendered_License_for_SU()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Try
                User_selected_mode = Nothing
                Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }

                Me.Hide()
                User_selected_mode = "Frm_Activate_Surrendered_License 0"
                pro.Arguments = User_selected_mode

                Process.Start(pro)
                Try
                    Close_Excel_Applications()
                Catch ex As Exception
                End Try
                Me.Close()
            Catch ex As Exception
            End Try
        Else

            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' surrender_From_Which_Tab must be set before this call, because it is read here as the third
    ''' token; the launch uses flag 1 with elevation.
    ''' </summary>
    Public Sub Call_From_Surrendered_License_for_MU()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Try
                User_selected_mode = Nothing
                Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }

                Me.Hide()
                User_selected_mode = "Frm_SurrenderLicense 1 " & surrender_From_Which_Tab
                pro.Arguments = User_selected_mode
                pro.Verb = "runas"

                Process.Start(pro)
                Try
                    Close_Excel_Applications()
                Catch ex As Exception
                End Try
                Me.Close()
            Catch ex As Exception
            End Try
        Else

            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Single-user surrender launch with flag 0. It is otherwise identical to
    ''' Call_From_Surrendered_License_for_MU, including the workbook closing.
    ''' </summary>
    Public Sub Call_From_Surrendered_License_for_SU()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Try
                User_selected_mode = Nothing
                Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }

                Me.Hide()
                User_selected_mode = "Frm_SurrenderLicense 0 " & surrender_From_Which_Tab
                pro.Arguments = User_selected_mode

                Process.Start(pro)
                Try
                    Close_Excel_Applications()
                Catch ex As Exception
                End Try
                Me.Close()
            Catch ex As Exception
            End Try
        Else

            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    Public Sub Call_exe_From_Addin(ByVal Schedular_status As Boolean)
        Set_My_Version()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }
            pro.Arguments = "Read_Registry_for_the_Day " & myVersion & " " & Schedular_status
            Process.Start(pro)
        Else
            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Calls Save_Excel_Application rather than Close_Excel_Applications. Workbooks that have a
    ''' path are saved but stay open while the exe runs.
    ''' </summary>
    Public Sub Call_From_Add_License_for_SU()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Try
                User_selected_mode = Nothing
                Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }

                Me.Hide()
                User_selected_mode = "Frm_UpgradePlans 0 " & Upgrade_Plans_from_Which_Tab
                pro.Arguments = User_selected_mode

                Process.Start(pro)
                Try
                    Save_Excel_Application()
                Catch ex As Exception
                End Try
                Me.Close()
            Catch ex As Exception
            End Try
        Else

            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Multiple-user counterpart of Call_From_Add_License_for_SU, with flag 1 and runas. It
    ''' likewise saves without closing the workbooks.
    ''' </summary>
    Public Sub Call_From_Add_License_for_MU()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Try
                User_selected_mode = Nothing
                Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }

                Me.Hide()
                User_selected_mode = "Frm_UpgradePlans 1 " & Upgrade_Plans_from_Which_Tab

                pro.Arguments = User_selected_mode
                pro.Verb = "runas"

                Process.Start(pro)
                Try
                    Save_Excel_Application()
                Catch ex As Exception
                End Try
                Me.Close()
            Catch ex As Exception
            End Try
        Else

            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The About Us launch carries no user flag and no verb, and it touches neither the workbooks
    ''' nor this form. Without a Try, a Process.Start exception reaches the caller.
    ''' </summary>
    Public Sub Call_exe_For_Aboutus()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }
            pro.Arguments = "FrmUs " & AboutUS_From_Which_Tab
            Process.Start(pro)
        Else
            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Builds the same command line as the multiple-user "Btn_WinCAAT_NewLicense" branch of
    ''' call_exe_File, with Check_for_Demo_Paid_License as the third token.
    ''' </summary>
    Public Sub Call_From_New_License_for_MU()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Try
                User_selected_mode = Nothing
                Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }

                Me.Hide()
                User_selected_mode = "frmactivation_MU 1 " & Check_for_Demo_Paid_License
                pro.Arguments = User_selected_mode
                pro.Verb = "runas"

                Process.Start(pro)
                Try
                    Close_Excel_Applications()
                Catch ex As Exception
                End Try
                Me.Close()
            Catch ex As Exception
            End Try
        Else

            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Single-user new-license launch with flag 0 and no elevation, followed by saving and closing
    ''' the workbooks.
    ''' </summary>
    Public Sub Call_From_New_License_for_SU()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Try
                User_selected_mode = Nothing
                Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }

                Me.Hide()
                User_selected_mode = "frmactivation_SU 0 " & Check_for_Demo_Paid_License
                pro.Arguments = User_selected_mode

                Process.Start(pro)
                Try
                    Close_Excel_Applications()
                Catch ex As Exception
                End Try
                Me.Close()
            Catch ex As Exception
            End Try
        Else

            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Builds the same string as the single-user "Btn_WinCAAT_DemoLicense" branch of call_exe_File,
    ''' and it is never elevated.
    ''' </summary>
    Public Sub Call_From_New_License_for_Trial_Verison()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Try
                User_selected_mode = Nothing
                Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }

                Me.Hide()
                User_selected_mode = "Frm_Activate_Demo_License 0 " & Check_for_Demo_Paid_License
                pro.Arguments = User_selected_mode

                Process.Start(pro)
                Try
                    Close_Excel_Applications()
                Catch ex As Exception
                End Try
                Me.Close()
            Catch ex As Exception
            End Try
        Else

            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' No tab or license token follows flag 1, so the command line is exactly
    ''' "Frm_ActivateFormattedSystem_MU 1".
    ''' </summary>
    Public Sub Call_From_Activate_Formatted_System_for_MU()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Try
                User_selected_mode = Nothing
                Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }

                Me.Hide()
                User_selected_mode = "Frm_ActivateFormattedSystem_MU 1"
                pro.Arguments = User_selected_mode
                pro.Verb = "runas"

                Process.Start(pro)
                Try
                    Close_Excel_Applications()
                Catch ex As Exception
                End Try
                Me.Close()
            Catch ex As Exception
            End Try
        Else

            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Single-user counterpart that starts the exe without elevation.
    ''' </summary>
    Public Sub Call_From_Activate_Formatted_System_for_SU()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Try
                User_selected_mode = Nothing
                Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }

                Me.Hide()
                User_selected_mode = "Frm_ActivateFormattedSystem_SU 0"
                pro.Arguments = User_selected_mode

                Process.Start(pro)
                Try
                    Close_Excel_Applications()
                Catch ex As Exception
                End Try
                Me.Close()
            Catch ex As Exception
            End Try
        Else

            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' User_Type is compared as text against "Nothing", the word rather than a null reference, and
    ''' against "0" and "1". For example, ("1", "Tab1") gives "Frm_Renewal_Lic 1 Tab1". Any other
    ''' value, including a Nothing reference, leaves User_selected_mode empty, so the exe starts
    ''' with no arguments. Workbooks are not touched.
    ''' </summary>
    Public Sub Call_License_Renewal_request(ByVal User_Type As String, ByVal Selected_Tab_Name As String)
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Try
                User_selected_mode = Nothing
                Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }

                Me.Hide()
                If User_Type = "Nothing" Then
                    User_selected_mode = "Frm_Renewal_Lic " & "Nothing " & Selected_Tab_Name
                ElseIf User_Type = "0" Then
                    User_selected_mode = "Frm_Renewal_Lic " & "0 " & Selected_Tab_Name
                ElseIf User_Type = "1" Then
                    User_selected_mode = "Frm_Renewal_Lic " & "1 " & Selected_Tab_Name
                End If

                pro.Arguments = User_selected_mode
                ' Only flag 1 is elevated. The "Nothing" and "0" variants start without a UAC
                ' prompt.
                If User_Type = "1" Then pro.Verb = "runas"
                Process.Start(pro)
                Me.Close()
            Catch ex As Exception
            End Try
        Else

            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                             MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' The ribbon update check calls Close_all_opened_Excel_workbooks after starting the exe. The
    ''' add-in variant below only saves. Neither variant hides or closes this form on success.
    ''' </summary>
    Public Sub Call_exe_For_Updates_From_Ribbon()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }
            pro.Arguments = "Check_For_Updates_From_Ribbon"
            Process.Start(pro)
            Try
                Close_all_opened_Excel_workbooks()
            Catch ex As Exception
            End Try

        Else
            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Starts "Check_For_Updates_From_Addin" and then saves every workbook that has a path, leaving
    ''' all of them open.
    ''' </summary>
    Public Sub Call_exe_For_Updates_From_Addin()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }
            pro.Arguments = "Check_For_Updates_From_Addin"
            Process.Start(pro)

            Try
                Save_Excel_Application()
            Catch ex As Exception
            End Try
        Else
            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The whole body sits inside Try, so here a failing Process.Start is swallowed instead of
    ''' reaching the caller. The launch has no user flag, no verb and no workbook handling.
    ''' </summary>
    Public Sub Call_From_Add_Users()
        Try
            If Check_for_WinCAAT_exe_files_and_Dlls() Then
                Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }
                pro.Arguments = "Frm_Add_User_Account"
                Process.Start(pro)
            Else
                MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Me.Close()
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Register_From_Which_Tab is appended after flag 1, and the launch is elevated. The workbooks
    ''' are left as they are.
    ''' </summary>
    Public Sub Call_From_License_for_Registration_MU()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Try
                User_selected_mode = Nothing

                Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }
                Me.Hide()
                User_selected_mode = "Frm_New_Update_Registration 1 " & Register_From_Which_Tab

                pro.Arguments = User_selected_mode
                pro.Verb = "runas"
                Process.Start(pro)
                Me.Close()
            Catch ex As Exception
            End Try
        Else
            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Single-user registration with flag 0 and no runas. Like the multiple-user version, it does
    ''' not save or close workbooks.
    ''' </summary>
    Public Sub Call_From_License_for_Registration_SU()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Try
                User_selected_mode = Nothing

                Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }
                Me.Hide()
                User_selected_mode = "Frm_New_Update_Registration 0 " & Register_From_Which_Tab
                pro.Arguments = User_selected_mode
                Process.Start(pro)
                Me.Close()
            Catch ex As Exception
            End Try
        Else
            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    Public Sub Call_exe_For_Renewal(ByVal Schedular_status As Boolean)
        Set_My_Version()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }
            pro.Arguments = "Call_Renewal_From_TCAATSuite_Exe " & myVersion & " " & Schedular_status
            Process.Start(pro)
        Else
            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Param is appended exactly as given, so the caller supplies any flag and tab itself. No runas
    ''' verb is set, whatever Param holds, and the workbooks are saved and closed afterwards.
    ''' </summary>
    Public Sub Call_From_Customize_Tab(Param As String)
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Try
                User_selected_mode = Nothing
                Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }

                Me.Hide()
                User_selected_mode = "Frm_Customize_Tabs " & Param

                pro.Arguments = User_selected_mode
                Process.Start(pro)
                Try
                    Close_Excel_Applications()
                Catch ex As Exception
                End Try
                Me.Close()
            Catch ex As Exception
            End Try
        Else

            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Unlike Call_From_Customize_Tab, this builds the flag itself (1 with runas) from
    ''' Customize_Tab_From_Which_Tab and leaves the workbooks open.
    ''' </summary>
    Public Sub Call_From_Customize_Tab_MU()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Try
                User_selected_mode = Nothing
                Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }

                Me.Hide()
                User_selected_mode = "Frm_Customize_Tabs 1 " & Customize_Tab_From_Which_Tab

                pro.Arguments = User_selected_mode
                pro.Verb = "runas"
                Process.Start(pro)
                Me.Close()
            Catch ex As Exception
            End Try
        Else

            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Flag 0 with no elevation. Workbooks are not saved or closed before this form closes.
    ''' </summary>
    Public Sub Call_From_Customize_Tab_SU()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Try
                User_selected_mode = Nothing
                Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }

                Me.Hide()
                User_selected_mode = "Frm_Customize_Tabs 0 " & Customize_Tab_From_Which_Tab

                pro.Arguments = User_selected_mode
                Process.Start(pro)
                Me.Close()
            Catch ex As Exception
            End Try
        Else

            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Starts the exe elevated with no arguments. The form closes without being hidden first, and
    ''' no Try is present, so a declined prompt raises to the caller and the form stays open.
    ''' </summary>
    Public Sub Call_WinCAAT_EXE_Code()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe",
                    .Verb = "runas"
                }
            Process.Start(pro)
            Me.Close()
        Else
            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' bitVersion is concatenated as a number, so 64 gives "Tally_Bit_RegODBC_Issue 64". This
    ''' launch is always elevated.
    ''' </summary>
    Public Sub Call_TCAAT_Trouble_Shooter(ByVal bitVersion As Integer)
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Try
                User_selected_mode = Nothing

                Dim pro As New ProcessStartInfo With {
                    .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
                }
                Me.Hide()
                User_selected_mode = "Tally_Bit_RegODBC_Issue " & bitVersion

                pro.Arguments = User_selected_mode
                pro.Verb = "runas"
                Process.Start(pro)
                Me.Close()
            Catch ex As Exception
            End Try
        Else
            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Workbook names are copied to an ArrayList first, because closing workbooks while enumerating
    ''' the live Workbooks collection would shrink it under the loop. For example, with "Book1"
    ''' (never saved) and "a.xlsx" (with a path) open, Book1 is closed without Save, and a.xlsx is
    ''' saved and then closed.
    ''' </summary>
    Private Sub Close_Excel_Applications()
        Try
            Dim wbkname As Object
            Dim dnamn As New ArrayList

            For Each wbkname In Globals.ThisAddIn.Application.Workbooks
                dnamn.Add(wbkname.Name)
            Next
            Dim i As Integer
            For i = 0 To dnamn.Count - 1
                Dim st As String = dnamn(i).ToString
                ' Activating by name makes ActiveWorkbook this workbook, which the following lines
                ' read and act on.
                Globals.ThisAddIn.Application.Workbooks(st).Activate()

                Dim workbookName As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                Dim activeWorkBook As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name

                ' A FullName with a backslash or forward slash means the workbook has a file path. A new,
                ' never-saved workbook has no path and is closed without Save being called.
                If workbookName.Contains("\") Or workbookName.Contains("/") Then
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                End If

                ' One Try covers the whole loop, so an exception on any workbook stops processing
                ' for every workbook after it in the list.
                Globals.ThisAddIn.Application.Workbooks(activeWorkBook).Close()
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same snapshot-and-activate pass as Close_Excel_Applications, but nothing is closed.
    ''' A FullName without "\" or "/" falls into the empty Then branch, so that workbook is left
    ''' unsaved.
    ''' </summary>
    Private Sub Save_Excel_Application()
        Try
            Dim wbkname As Object
            Dim dnamn As New ArrayList

            For Each wbkname In Globals.ThisAddIn.Application.Workbooks
                dnamn.Add(wbkname.Name)
            Next
            Dim i As Integer
            For i = 0 To dnamn.Count - 1
                Dim st As String = dnamn(i).ToString
                Globals.ThisAddIn.Application.Workbooks(st).Activate()

                Dim workbookName As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                Dim workbooksname As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                If Not (workbookName.Contains("\") Or workbookName.Contains("/")) Then
                Else
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Starts "TCAAT_Sch_Verification" and then saves every workbook that has a path. This form
    ''' stays open on success.
    ''' </summary>
    Public Sub Call_Migration()
        If Check_for_WinCAAT_exe_files_and_Dlls() Then
            Dim pro As New ProcessStartInfo With {
                .FileName = pfFolderPath & "\WINCER\T_CAAT\T-CAAT Suite.exe"
            }
            pro.Arguments = "TCAAT_Sch_Verification"

            Process.Start(pro)

            Try
                Save_Excel_Application()
            Catch ex As Exception
            End Try
        Else
            MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Call_exe_From_Addin and Call_exe_For_Renewal both call this before building their arguments,
    ''' so changing the literal changes the version token the exe receives from both.
    ''' </summary>
    Public Sub Set_My_Version()
        myVersion = "25.08.01.01" 'myVersion indicates to the current version.
    End Sub
End Class
