' Handles the help, support, feedback, connection-check and license menu items on the Excel
' ribbon. Help items write an embedded PDF from My.Resources into a folder under pfFolderPath and
' hand it to the shell, while web items open fixed pages in the default browser. The feedback item
' clears the shared license flag, checks the registry license and network access, then looks up
' the customer for Feedback_serialkey in the CRM database and passes those details to a modal
' feedback form. The connection check compares the bitness reported for Excel and for the
' accounting program before testing the XML link. License items either show a modal form at once
' or first wait out a running suite process and ask to close Excel.
Imports T_CAAT.Migration_From_eCAAT_to_eCAAT_Family
Imports System.Data.SqlClient
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Win32
Imports Newtonsoft.Json.Linq
Imports System.Net.Http
Imports System.Threading
Imports PRISAREX_PF


Partial Public Class Ribbon1

    Inherits RibbonBase

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Opens the getting-started PDF kept in the assembly resources.
    ''' </summary>
    Private Sub Mnu_GettingStarted4TCE_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_GettingStarted.Click
        Dim Fname As String, FPNm As String
        Try
            FPNm = pfFolderPath & "\PRISAREX\T_CAAT\Getting_Started_eCAAT_Rel_7_0.pdf"
            ' Deleting first makes the existence test below normally fail, so the else branch
            ' rewrites the file from the resource and the copy on disk is refreshed on each click.
            ' If the file is locked, Delete throws and the empty Catch ends the click with nothing
            ' shown.
            If IO.File.Exists(FPNm) Then
                IO.File.Delete(FPNm)
            End If
            Fname = pfFolderPath & "\PRISAREX\T_CAAT\Getting_Started_eCAAT_Rel_7_0.pdf"
            ' Process.Start with a file path lets the shell open the PDF in the viewer associated
            ' with the extension.
            If System.IO.File.Exists(Fname) Then
                System.Diagnostics.Process.Start(Fname)
            Else
                ' SavefromResources must write the bytes before Process.Start runs, so these two
                ' calls cannot be swapped.
                SavefromResources(pfFolderPath & "\PRISAREX\T_CAAT\Getting_Started_eCAAT_Rel_7_0.pdf", My.Resources.Getting_Started_eCAAT_Rel_7_0)
                System.Diagnostics.Process.Start(pfFolderPath & "\PRISAREX\T_CAAT\Getting_Started_eCAAT_Rel_7_0.pdf")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same delete, rewrite and open sequence as the getting-started item, applied to the
    ''' troubleshooting guide resource; errors are swallowed the same way.
    ''' </summary>
    Private Sub Mnu_tCAAT_Getting_Started_Document_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_Guidelines.Click
        Dim Fname As String, FPNm As String
        Try
            FPNm = pfFolderPath & "\PRISAREX\T_CAAT\T_CAAT_Troubleshooting_Guide.pdf"
            If IO.File.Exists(FPNm) Then
                IO.File.Delete(FPNm)
            End If
            Fname = pfFolderPath & "\PRISAREX\T_CAAT\T_CAAT_Troubleshooting_Guide.pdf"
            If System.IO.File.Exists(Fname) Then
                System.Diagnostics.Process.Start(Fname)
            Else
                SavefromResources(pfFolderPath & "\PRISAREX\T_CAAT\T_CAAT_Troubleshooting_Guide.pdf", My.Resources.T_CAAT_Troubleshooting_Guide)
                System.Diagnostics.Process.Start(pfFolderPath & "\PRISAREX\T_CAAT\T_CAAT_Troubleshooting_Guide.pdf")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the tip-of-the-day form modally, so the click returns only after it closes.
    ''' </summary>
    Private Sub Mnu_tCAAT_TipOfTheDay_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_TipOfTheDay.Click
        Try
            Dim EdocFrm As New Frm_TCAAT_TipOftheDay
            EdocFrm.ShowDialog()
        Catch ex As Exception
        End Try
        ' Outside the Try, so Excel alerts and screen updating are switched back on after the
        ' dialog closes or throws, in case they were left off.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Same delete, rewrite and open sequence as the other help PDFs, for the FAQ resource.
    ''' </summary>
    Private Sub Mnu_TCAAT_FAQ_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_FAQ.Click
        Dim Fname As String, FPNm As String
        Try
            FPNm = pfFolderPath & "\PRISAREX\T_CAAT\TCAAT_Software_FAQs.pdf"
            If IO.File.Exists(FPNm) Then
                IO.File.Delete(FPNm)
            End If
            Fname = pfFolderPath & "\PRISAREX\T_CAAT\TCAAT_Software_FAQs.pdf"
            If System.IO.File.Exists(Fname) Then
                System.Diagnostics.Process.Start(Fname)
            Else
                SavefromResources(pfFolderPath & "\PRISAREX\T_CAAT\TCAAT_Software_FAQs.pdf", My.Resources.TCAAT_Software_FAQs)
                System.Diagnostics.Process.Start(pfFolderPath & "\PRISAREX\T_CAAT\TCAAT_Software_FAQs.pdf")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The shell opens the page in the default browser; there is no Try here, so a failure to start
    ''' it surfaces from the ribbon event.
    ''' </summary>
    Private Sub Mnu_TCE_Videos_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_Videos.Click
        Process.Start("https://audit-portal.example/Videos")
    End Sub

    Private Sub Mnu_TCE_Support_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_Support.Click
        Process.Start("https://audit-portal.example/Support")
    End Sub

    ''' <summary>
    ''' Flow is: pick a tab code from the button Id, choose the CRM connection, check the registry
    ''' license, check the network, read the customer for the serial key, then open the feedback
    ''' form; without a recognised license the contact page opens instead.
    ''' </summary>
    Private Sub Mnu_TCE_Feedback_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_Feedback.Click
        Dim FrmNm, Cust_ID, Cust_CFBK_Name, Reg_Email_ID As String
        Dim Mysql As String
        Dim Rdr As SqlDataReader
        Dim NewFeedbk As Frm_Customer_Feedback
        ' The code is declared Integer, so the string literals below convert implicitly, for
        ' example "10" becomes 10; it stays 0 when the Id matches none of the cases.
        Dim From_Which_Ecaat_Tab As Integer = 0
        ' The shared license flag is cleared here, before the registry check below runs.
        Check_for_Demo_Paid_License = 0
        ' The sender's Id selects the code passed on to the license check and the feedback form,
        ' so the handler can tell which menu raised it.
        Dim rcntCTb = TryCast(sender, RibbonButton)
        Select Case rcntCTb.Id
            Case "Mnu_Help_Feedback" : From_Which_Ecaat_Tab = "1"
            Case "Mnu_TCE_Feedback" : From_Which_Ecaat_Tab = "2"
            Case "Mnu_AutoECE_Feedback" : From_Which_Ecaat_Tab = "3"
            Case "Mnu_BI_Help_Feedback" : From_Which_Ecaat_Tab = "4"
            Case "Mnu_TS_Help_Feedback" : From_Which_Ecaat_Tab = "5"
            Case "Mnu_AutoTCE_Feedback" : From_Which_Ecaat_Tab = "6"
            Case "Mnu_SCHelp_Feedback" : From_Which_Ecaat_Tab = "7"
            Case "Mnu_ECPro_FeedBack" : From_Which_Ecaat_Tab = "8"
            Case "Mnu_TCAATProOnline_Feedback" : From_Which_Ecaat_Tab = "9"
            Case "Mnu_AutoECP_Feedback" : From_Which_Ecaat_Tab = "10"
            Case "Mnu_AutoTCP_Feedback" : From_Which_Ecaat_Tab = "11"
            Case "Mnu_AutoSC_Feedback" : From_Which_Ecaat_Tab = "12"
            Case "Mnu_GCHelp_Feedback " : From_Which_Ecaat_Tab = "14"
        End Select
        ' The wait window stays up through the license and network checks; each normal exit below
        ' closes it before a message box, the form or the browser appears.
        processThread.Show("Checking Internet connection,Please wait")
        Try
            ' Sets up which CRM connection string the query below uses; a failure here is ignored
            ' and the query runs with whatever CRM_Connection_String already holds.
            Check_for_Which_CRM_Connection_String_to_Use()
        Catch ex As Exception
        End Try
        ' Only a license recognised as paid or demo for this tab code reaches the in-app form; any
        ' other result sends the user to the contact page.
        If Check_from_registry_for_Paid_or_Demo_License(From_Which_Ecaat_Tab) = True Then
            Try
                ' IsAvailable reports whether a network interface is up, not whether the internet
                ' answers; a False result and an exception both end the click with the same
                ' message.
                If My.Computer.Network.IsAvailable Then
                Else
                    processThread.Close()
                    MessageBox.Show("There is no internet connection. Internet connection is required.", "WinCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Catch ex As Exception
                processThread.Close()
                MessageBox.Show("There is no internet connection. Internet connection is required.", "WinCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            ' Cleared so that when no row matches the serial key the form receives Nothing for all
            ' three fields.
            Cust_ID = Nothing
            Reg_Email_ID = Nothing
            Cust_CFBK_Name = Nothing
            FrmNm = Nothing
            Using CRM_SecCon4 = New SqlConnection(CRM_Connection_String)
                CRM_SecCon4.Open()
                Mysql = "Select SerialNoKey_MST_New_Logic.Cust_ID,SerialNoKey_MST_New_Logic.Reg_EmailID ,Customer_Mst .Cust_Name " &
                    " from   SerialNoKey_MST_New_Logic Join Customer_Mst on SerialNoKey_MST_New_Logic.Cust_ID = Customer_Mst .Cust_Id " &
                    " where SerialNoKey_MST_New_Logic.Generated_SerialNo = @SerialNo"
                Using CMD3 = New SqlCommand(Mysql, CRM_SecCon4)
                    ' If turns a Nothing serial key into an empty string; a parameter added with
                    ' Nothing as its value would count as not supplied and the command would fail.
                    CMD3.Parameters.AddWithValue("@SerialNo", If(Feedback_serialkey, ""))
                    Rdr = CMD3.ExecuteReader
                    ' Each Read overwrites the three fields, so when several rows match the serial
                    ' key the last row returned supplies the details.
                    While Rdr.Read
                        Cust_ID = (Rdr.Item(0).ToString)
                        Reg_Email_ID = (Rdr.Item(1).ToString)
                        Cust_CFBK_Name = (Rdr.Item(2).ToString)
                    End While
                    Rdr.Close()
                End Using
                CRM_SecCon4.Close()
            End Using
            ' Closed before ShowDialog so the wait window does not linger while the modal feedback
            ' form is open.
            processThread.Close()
            NewFeedbk = New Frm_Customer_Feedback
            NewFeedbk.Cust_ID = Cust_ID
            NewFeedbk.Cust_reg_Emailid = Reg_Email_ID
            NewFeedbk.Cust_Name = Cust_CFBK_Name
            ' Carries the code chosen from the button Id, or 0 when none matched.
            NewFeedbk.From_WhichTab = From_Which_Ecaat_Tab
            NewFeedbk.ShowDialog()
        Else
            processThread.Close()
            System.Diagnostics.Process.Start("https://vendor-home.example/AboutUs/Contact-Us.aspx")
        End If
    End Sub

    Private Sub Mnu_TCE_ContactUs_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_ContactUs.Click
        Process.Start("https://audit-portal.example/ContactUs")
    End Sub

    Private Sub Mnu_tCAAT_CRM_Portal_Login_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_CRM_Portal_Login.Click
        Process.Start("https://audit-portal.example/Login")
    End Sub

    ''' <summary>
    ''' Shows the settings form modally, then restores Excel alerts and screen updating whether or
    ''' not it threw.
    ''' </summary>
    Private Sub Btn_TallySettings_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_TallySettings.Click
        Try
            Dim Frm_Tal_Config As New Frm_TallyConfiguration
            Frm_Tal_Config.ShowDialog()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Checks in order that the program is running, that its bitness matches Excel's, that it is
    ''' open, and that the XML link answers; the outer Catch swallows any error, so a failure
    ''' mid-way can end the click silently.
    ''' </summary>
    Private Sub Mnu_ConnectionCheck_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_ConnectionCheck.Click
        Try
            processThread.Show("Checking Tally Connection...Please wait")
            ' When CheckifTallyRunning is False the progress display is ended and the user is
            ' asked to open the program and pick a company.
            If CheckifTallyRunning() = True Then
                Dim ExlBINT As String = CheckExcelBit()
                Dim TallBit As String = CheckTallyBit()
                ' CheckExcelBit and CheckTallyBit return text such as "64-bit" or "32-bit"; the
                ' open and XML checks only run when the two strings are equal.
                If ExlBINT = TallBit Then
                    CheckIfTallyOpen()
                    EndPrb()
                    ' CheckIfTallyOpen sets the shared TallyNtOpen; "No" leads to the XML test,
                    ' "Yes" only ends the progress bar, and any other value shows nothing.
                    If TallyNtOpen = "No" Then
                        ' Success is announced only when CheckXML returns True; False produces no
                        ' message from this method.
                        If CheckXML() = True Then
                            EndProgressBar()
                            MessageBox.Show("Tally is connected.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    ElseIf TallyNtOpen = "Yes" Then
                        EndProgressBar()
                    End If
                ElseIf ExlBINT <> TallBit Then
                    ' The registrar follows the Office bitness: 64-bit Excel with a 32-bit program
                    ' gets regodbc64.exe, and the reverse pairing gets regodbc32.exe. Any other
                    ' pair of strings falls through with no message.
                    If ExlBINT = "64-bit" And TallBit = "32-bit" Then
                        Dim resultReg = MessageBox.Show("The bit architecture (32-bit) of Tally does not match the bit architecture (64-bit) of MS Office." & vbCrLf & "Do you want to close Tally and run the regodbc.exe file?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        If resultReg = DialogResult.Yes Then
                            ' The program is closed before Frm_ConnectionCheck runs the registrar,
                            ' as the prompt warns; answering No ends the click with nothing
                            ' changed.
                            CloseProcessesByName("tally")
                            Dim Frm_Conn_Check As New Frm_ConnectionCheck
                            ' Set before ShowDialog so the form knows which registrar file to run.
                            Frm_Conn_Check.regExeFile = "regodbc64.exe"
                            Frm_Conn_Check.ShowDialog()
                        Else
                            Exit Sub
                        End If
                    ElseIf ExlBINT = "32-bit" And TallBit = "64-bit" Then
                        Dim resultReg = MessageBox.Show("The bit architecture (64-bit) of Tally does not match the bit architecture (32-bit) of MS Office." & vbCrLf & "Do you want to close Tally and run the regodbc.exe file?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        If resultReg = DialogResult.Yes Then
                            CloseProcessesByName("tally")
                            Dim Frm_Conn_Check As New Frm_ConnectionCheck
                            Frm_Conn_Check.regExeFile = "regodbc32.exe"
                            Frm_Conn_Check.ShowDialog()
                        Else
                            Exit Sub
                        End If
                    End If
                End If
            Else
                EndPrb()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shared by two buttons; simply shows the new-license form modally.
    ''' </summary>
    Private Sub Mnu_TCAAT_New_License_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_PaidLicense.Click, Btn_WinCAAT_NewLicense.Click
        Dim NewLic As New Frm_DalleVex_New_License
        NewLic.ShowDialog()
    End Sub

    ''' <summary>
    ''' Checks that the installed components are present, waits for any running suite process to
    ''' end, then asks to close Excel before going on.
    ''' </summary>
    Private Sub Mnu_TCAAT_Demo_License_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_FreeLicense.Click, Mnu_WinCAAT_Demo_License.Click
        Try
            ' An exception from the component check is swallowed and the flow continues as if the
            ' check had passed.
            If Check_for_WinCAAT_exe_files_and_Dlls() = True Then
            Else
                MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Dim Instances As Integer = 0
        ' Polls once a second for the suite process; Instances counts the waits, so if the process
        ' stays, the fourth sleep makes it 4, which exceeds 3, and the message appears after about
        ' four seconds. If the process exits meanwhile, the next pass takes the Else branch.
        Do While True
            If Process.GetProcessesByName("T-CAAT Suite").Length > 0 Then
                Threading.Thread.Sleep(1000)
                Instances = Instances + 1
                If Instances > 3 Then
                    MessageBox.Show("Another instance is already open!", "T-CAAT Suite", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Do
                End If
            Else
                ' Answering No leaves the loop without closing any workbook.
                Dim Msg_Req As DialogResult = MessageBox.Show("This option requires excel to be closed. Clicking YES will close all open Excel instances. Do you want to continue?", "T-CAAT Suite", MessageBoxButtons.YesNo)
                If Msg_Req = Windows.Forms.DialogResult.Yes Then
                    Close_all_opened_Excel_workbooks()
                Else
                    Exit Do
                End If
                EndPrb()
                Dim registryKey1 As Microsoft.Win32.RegistryKey
                Dim appnameHere1 As String = Nothing
                Dim regPath1 As String = "TCAAT_Suite\\Java"
                ' Opens the key writable under HKCU; OpenSubKey returns Nothing when the key does
                ' not exist, and regPath1 is used literally because VB does not treat the
                ' backslash as an escape.
                registryKey1 = Registry.CurrentUser.OpenSubKey("Software\" & regPath1, True)

                ' Leaves the loop after one pass through the Else branch, so the prompt is shown
                ' at most once.
                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Same component check, four-second wait for the suite process and close-Excel prompt as the
    ''' free license item.
    ''' </summary>
    Private Sub Mnu_Renewal_Add_License_TCAAT_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_RenewalOrAddLicense.Click
        Try
            If Check_for_WinCAAT_exe_files_and_Dlls() = True Then
            Else
                MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Dim Instances As Integer = 0
        Do While True
            If Process.GetProcessesByName("T-CAAT Suite").Length > 0 Then
                Threading.Thread.Sleep(1000)
                Instances = Instances + 1
                If Instances > 3 Then
                    MessageBox.Show("Another instance is already open!", "T-CAAT Suite", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Do
                End If
            Else
                Dim Msg_Req As DialogResult = MessageBox.Show("This option requires excel to be closed. Clicking YES will close all open Excel instances. Do you want to continue?", "T-CAAT Suite", MessageBoxButtons.YesNo)
                If Msg_Req = Windows.Forms.DialogResult.Yes Then
                    Close_all_opened_Excel_workbooks()
                Else
                    Exit Do
                End If
                EndPrb()
                Dim registryKey1 As Microsoft.Win32.RegistryKey
                Dim appnameHere1 As String = Nothing
                Dim regPath1 As String = "TCAAT_Suite\\Java"
                registryKey1 = Registry.CurrentUser.OpenSubKey("Software\" & regPath1, True)

                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Shows the surrender form modally.
    ''' </summary>
    Private Sub Mnu_TCAAT_Surrender_License_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_SurrenderLicense.Click
        Dim Surrendr_lic As New Frm_DalleVex_Surrender_License
        Surrendr_lic.ShowDialog()
    End Sub

    ''' <summary>
    ''' Shared by two buttons; shows the form for reactivating a surrendered license.
    ''' </summary>
    Private Sub Mnu_TCAAT_Reactivate_Surrender_License_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_Reactivate_Surrender_License.Click, Btn_WinCAAT_Reactivate_Surrender_License.Click
        Dim ReActSurrLicense As New Frm_DalleVex_Activate_Surrendered_License
        ReActSurrLicense.ShowDialog()
    End Sub

    ''' <summary>
    ''' Shared by two buttons; shows the form for reactivating a license on the same system.
    ''' </summary>
    Private Sub Mnu_TCAAT_Reactivate_Formatted_License_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_Reactivate_Formatted_License.Click, Btn_WinCAAT_Reactivate_Formatted_License.Click
        Dim Reactivate_Same_System As New Frm_DalleVex_Reactivate_Same_System
        Reactivate_Same_System.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same guard and wait sequence as the other license items, followed by choosing a request code
    ''' from the button Id.
    ''' </summary>
    Private Sub Mnu_Request_Add_License_TCAAT_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_AddLicense.Click

        Try
            If Check_for_WinCAAT_exe_files_and_Dlls() = True Then
            Else
                MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Dim Instances As Integer = 0
        Do While True
            If Process.GetProcessesByName("T-CAAT Suite").Length > 0 Then
                Threading.Thread.Sleep(1000)
                Instances = Instances + 1
                If Instances > 3 Then
                    MessageBox.Show("Another instance is already open!", "T-CAAT Suite", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Do
                End If
            Else
                Dim Msg_Req As DialogResult = MessageBox.Show("This option requires excel to be closed. Clicking YES will close all open Excel instances. Do you want to continue?", "T-CAAT Suite", MessageBoxButtons.YesNo)
                If Msg_Req = Windows.Forms.DialogResult.Yes Then
                    Close_all_opened_Excel_workbooks()
                Else
                    Exit Do
                End If
                Dim ReqValue As String = Nothing
                EndPrb()
                Dim REQ_Frm_Name As String = Nothing
                Dim ribbtn As RibbonButton
                ribbtn = TryCast(sender, RibbonButton)
                ' Button Ids map to request codes 1 to 5; an Id not listed leaves ReqValue as
                ' Nothing.
                Select Case ribbtn.Id
                    Case "Mnu_Request_Add_License_TCAAT" : ReqValue = "1"
                    Case "Mnu_Request_Add_License_TCTemplate" : ReqValue = "3"
                    Case "Mnu_Request_Add_License_TCAAT_pro" : ReqValue = "2"
                    Case "Mnu_TCTPro_Add" : ReqValue = "4"
                    Case "Mnu_TA_Add" : ReqValue = "5"
                End Select

                REQ_Frm_Name = "Frm_UpgradePlans"
                Dim PCName As String = Nothing
                Dim appnameHere1 As String = Nothing
                Dim regPath1 As String = "TCAAT_Suite\\Java"
                Dim registryKey1 As Microsoft.Win32.RegistryKey
                registryKey1 = Registry.CurrentUser.OpenSubKey("Software\" & regPath1, True)

                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Like the add-license item but with no prompt to close Excel; after the wait it goes straight
    ''' to choosing a request code.
    ''' </summary>
    Private Sub Mnu_Request_renewal_Lic_TCAAT_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_RequestLicense.Click
        Try
            If Check_for_WinCAAT_exe_files_and_Dlls() = True Then
            Else
                MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Dim ReqValue As String = Nothing
        Dim Instances As Integer = 0
        Do While True
            If Process.GetProcessesByName("T-CAAT Suite").Length > 0 Then
                Threading.Thread.Sleep(1000)
                Instances = Instances + 1
                If Instances > 3 Then
                    MessageBox.Show("Another instance is already open!", "T-CAAT Suite", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Do
                End If
            Else
                EndPrb()
                Dim REQ_Frm_Name As String = Nothing
                Dim ribbtn As RibbonButton
                ribbtn = TryCast(sender, RibbonButton)
                ' Ids map to codes 1 to 6, with 6 for the renew button; an Id not listed leaves
                ' ReqValue as Nothing.
                Select Case ribbtn.Id
                    Case "Mnu_Request_renewal_Lic_TCAAT" : ReqValue = "1"
                    Case "Btn_WinCAAT_Renew_License" : ReqValue = "6"
                    Case "Mnu_Request_renewal_Lic_TCTemplate" : ReqValue = "3"
                    Case "Mnu_Request_renewal_Lic_TCAAT_pro" : ReqValue = "2"
                    Case "Mnu_TCTPro_Request" : ReqValue = "4"
                    Case "Mnu_TA_Request" : ReqValue = "5"
                End Select

                REQ_Frm_Name = "Frm_Renewal_Lic"
                Dim PCName As String = Nothing
                Dim appnameHere1 As String = Nothing
                Dim regPath1 As String = "TCAAT_Suite\\Java"
                Dim registryKey1 As Microsoft.Win32.RegistryKey
                registryKey1 = Registry.CurrentUser.OpenSubKey("Software\" & regPath1, True)

                Exit Do
            End If
        Loop
    End Sub
End Class
