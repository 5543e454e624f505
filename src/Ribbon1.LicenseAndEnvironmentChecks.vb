' Checks the environment and stored license state before the ribbon's registration and
' license-update commands go ahead. Both click handlers follow the same order: a component check,
' then a bounded wait while a process of the polled name is running, then handler-specific steps.
' Check_from_registry_for_Paid_or_Demo_License maps a product Id to its own current-user registry
' key and turns the decrypted DPID value into True or False. As a side effect it also writes the
' shared Feedback_serialkey. CheckXML sends a request through the shared RequestXML field and
' drives the progress bar, and the two bit helpers report pointer sizes as "32-bit" or "64-bit".
Imports System.Runtime.InteropServices
Imports System.Management
Imports Microsoft.Win32
Imports System.Threading
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices.Marshal
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports Microsoft.Office.Tools.Ribbon

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Handles the register button. It stops early if components are missing or the polled process
    ''' stays open, then picks a form name and license code from the button Id and opens the
    ''' registry key writable.
    ''' </summary>
    Private Sub Mnu_Register_TCAAT_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles Mnu_TCAAT_Register.Click
        Try
            ' Only a False result stops the handler. If the check throws, the empty Catch swallows
            ' it and the handler carries on as if the components were present.
            If (Migration_From_eCAAT_to_eCAAT_Family.Check_for_WinCAAT_exe_files_and_Dlls) Then

            Else
                MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Dim licence As String = Nothing
        ' Assigning Nothing to an Integer gives 0, so the retry counter starts at zero.
        Dim i As Integer = Nothing
Again:
        ' The wait is bounded. If the process is seen at i = 0, 1, 2 and 3, the handler sleeps
        ' each time, reaches i = 4, shows the message and exits. That is four checks and about
        ' four seconds. If any check finds no such process, the handler continues at once.
        Dim processes() As Process = Process.GetProcessesByName("T-CAAT Suite")
        If (processes.Length > 0) Then
            System.Threading.Thread.Sleep(1000)
            i = i + 1
            If i <= 3 Then
                GoTo Again
            Else
                MessageBox.Show("Another instance is already open!", "T-CAAT Suite", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

        End If
        EndPrb()
        Dim formname As String = Nothing
        Dim Btn_register As RibbonButton = TryCast(sender, RibbonButton)
        ' All five listed Ids use the same form name and differ only in the license code "1" to
        ' "5". Any other Id leaves both formname and licence as Nothing.
        Select Case Btn_register.Id
            Case "Mnu_Register_TCAAT"
                formname = "Frm_New_Update_Registration"
                licence = "1"
            Case "Mnu_Register_TCTemplate"
                formname = "Frm_New_Update_Registration"
                licence = "3"
            Case "Mnu_Register_TCAAT_pro"
                formname = "Frm_New_Update_Registration"
                licence = "2"
            Case "Mnu_TCTPro_Reg"
                formname = "Frm_New_Update_Registration"
                licence = "4"
            Case "Mnu_TA_Registers"
                formname = "Frm_New_Update_Registration"
                licence = "5"
        End Select
        Dim regValue As String = Nothing
        Dim objRegistryKey As Microsoft.Win32.RegistryKey = Nothing
        Dim sClient_Location As String = "TCAAT_Suite\\Java"
        ' The True argument opens the key for writing. OpenSubKey returns Nothing when the key
        ' does not exist.
        objRegistryKey = Registry.CurrentUser.OpenSubKey("Software\" & sClient_Location, True)

    End Sub

    ''' <summary>
    ''' Shows the about form modally, so the ribbon waits until it is closed.
    ''' </summary>
    Private Sub Mnu_TCAAT_ABoutUs_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles Mnu_TCAAT_ABoutUs.Click
        Dim FrmCommingsoon As FrmUs
        FrmCommingsoon = New FrmUs
        FrmCommingsoon.ShowDialog()
    End Sub

    ''' <summary>
    ''' Handles the license-update button with the same component check and bounded wait as
    ''' registration. It then asks the user before closing Excel workbooks.
    ''' </summary>
    Private Sub Btn_Update_License_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles Btn_Update_License.Click
        Try
            If (Migration_From_eCAAT_to_eCAAT_Family.Check_for_WinCAAT_exe_files_and_Dlls) Then

            Else
                MessageBox.Show("One or more components are missing. Please re-install the setup.", "T-CAAT Suite", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Dim i As Integer = Nothing
Again:
        Dim processes() As Process = Process.GetProcessesByName("T-CAAT Suite")
        If (processes.Length > 0) Then
            System.Threading.Thread.Sleep(1000)
            i = i + 1
            If i <= 3 Then
                GoTo Again
            Else
                MessageBox.Show("Another instance is already open!", "T-CAAT Suite", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

        End If
        ' The result is stored as an Integer and compared with DialogResult.Yes. Any answer other
        ' than Yes leaves the handler before any workbook is closed.
        Dim Msg_Box As Integer = MessageBox.Show("This option requires excel to be closed. Clicking YES will close all open Excel instances. Do you want to continue?", "T-CAAT Suite", MessageBoxButtons.YesNo)

        If Msg_Box = DialogResult.Yes Then
            ' Workbooks are closed before the registry key is opened, so the open workbooks no
            ' longer exist at that point.
            Close_all_opened_Excel_workbooks()
        Else
            Exit Sub
        End If

        Dim sClient_Location As String = "TCAAT_Suite\\Java"
        Dim objRegistryKey = Registry.CurrentUser.OpenSubKey("Software\" & sClient_Location, True)

    End Sub


    ''' <summary>
    ''' Writes the text form of a resource object to a file.
    ''' </summary>
    Public Shared Sub SavefromResources_BatFile(ByVal filepath As String, ByVal file As Object)
        ' CStr converts the object to a string, and it throws if the object has no string
        ' conversion.
        Dim fileText As String = CStr(file)

        ' The True argument appends. A missing file is created, and an existing file keeps its
        ' content, so calling twice writes the text twice.
        My.Computer.FileSystem.WriteAllText(filepath, fileText, True)
    End Sub


    ''' <summary>
    ''' Each known Id opens its own key under the current user's registry, decrypts DPID and Digit16
    ''' with the shared gWinPwd, and maps DPID to a Boolean. Feedback_serialkey is reset to Nothing
    ''' before each read, then left holding the decrypted Digit16.
    ''' </summary>
    Private Function Check_from_registry_for_Paid_or_Demo_License(ByVal ClientLableId As String) As Boolean
        Dim Paid_Or_Demo_From_Registry As String = Nothing
        Select Case ClientLableId
            ' Every Case from "1" to "14" repeats the same steps and differs only in the registry
            ' key name.
            Case Is = "1"
                Try
                    Paid_Or_Demo_From_Registry = Nothing
                    Feedback_serialkey = Nothing
                    Dim objRegistryKey = Registry.CurrentUser.OpenSubKey("Software\\WinCAAT\\Java_e", True)
                    Paid_Or_Demo_From_Registry = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("DPID"))
                    Feedback_serialkey = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("Digit16"))
                    objRegistryKey.Close()

                    ' "PAID" gives True and "DEMO" gives False, and the comparison is
                    ' case-sensitive. Any other non-empty value, for example "paid", matches no
                    ' branch. It falls through to the final Return False.
                    If Paid_Or_Demo_From_Registry = "PAID" Then
                        Return True
                    ElseIf Paid_Or_Demo_From_Registry = "DEMO" Then
                        Return False
                    ElseIf Paid_Or_Demo_From_Registry = Nothing Then
                        Return True
                    End If
                Catch ex As Exception
                    Return True
                End Try

            Case Is = "2"
                Try
                    Paid_Or_Demo_From_Registry = Nothing
                    Feedback_serialkey = Nothing
                    Dim objRegistryKey = Registry.CurrentUser.OpenSubKey("Software\\WinCAAT\\Java_T", True)
                    Paid_Or_Demo_From_Registry = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("DPID"))
                    Feedback_serialkey = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("Digit16"))
                    objRegistryKey.Close()

                    If Paid_Or_Demo_From_Registry = "PAID" Then
                        Return True
                    ElseIf Paid_Or_Demo_From_Registry = "DEMO" Then
                        Return False
                    ElseIf Paid_Or_Demo_From_Registry = Nothing Then
                        Return True
                    End If
                Catch ex As Exception
                    Return True
                End Try

            Case Is = "3"
                Try
                    Paid_Or_Demo_From_Registry = Nothing
                    Feedback_serialkey = Nothing
                    Dim objRegistryKey = Registry.CurrentUser.OpenSubKey("Software\\WinCAAT\\Java_ce", True)
                    Paid_Or_Demo_From_Registry = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("DPID"))
                    Feedback_serialkey = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("Digit16"))
                    objRegistryKey.Close()

                    If Paid_Or_Demo_From_Registry = "PAID" Then
                        Return True
                    ElseIf Paid_Or_Demo_From_Registry = "DEMO" Then
                        Return False
                    ElseIf Paid_Or_Demo_From_Registry = Nothing Then
                        Return True
                    End If
                Catch ex As Exception
                    Return True
                End Try

            Case Is = "4"
                Try
                    Paid_Or_Demo_From_Registry = Nothing
                    Feedback_serialkey = Nothing
                    Dim objRegistryKey = Registry.CurrentUser.OpenSubKey("Software\\WinCAAT\\Java_IB", True)
                    Paid_Or_Demo_From_Registry = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("DPID"))
                    Feedback_serialkey = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("Digit16"))
                    objRegistryKey.Close()

                    If Paid_Or_Demo_From_Registry = "PAID" Then
                        Return True
                    ElseIf Paid_Or_Demo_From_Registry = "DEMO" Then
                        Return False
                    ElseIf Paid_Or_Demo_From_Registry = Nothing Then
                        Return True
                    End If
                Catch ex As Exception
                    Return True
                End Try

            Case Is = "5"
                Try
                    Paid_Or_Demo_From_Registry = Nothing
                    Feedback_serialkey = Nothing
                    Dim objRegistryKey = Registry.CurrentUser.OpenSubKey("Software\\WinCAAT\\Java_ST", True)
                    Paid_Or_Demo_From_Registry = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("DPID"))
                    Feedback_serialkey = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("Digit16"))
                    objRegistryKey.Close()

                    If Paid_Or_Demo_From_Registry = "PAID" Then
                        Return True
                    ElseIf Paid_Or_Demo_From_Registry = "DEMO" Then
                        Return False
                    ElseIf Paid_Or_Demo_From_Registry = Nothing Then
                        Return True
                    End If
                Catch ex As Exception
                    Return True
                End Try

            Case Is = "6"
                Try
                    Paid_Or_Demo_From_Registry = Nothing
                    Feedback_serialkey = Nothing
                    Dim objRegistryKey = Registry.CurrentUser.OpenSubKey("Software\\WinCAAT\\Java_CT", True)
                    Paid_Or_Demo_From_Registry = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("DPID"))
                    Feedback_serialkey = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("Digit16"))
                    objRegistryKey.Close()

                    If Paid_Or_Demo_From_Registry = "PAID" Then
                        Return True
                    ElseIf Paid_Or_Demo_From_Registry = "DEMO" Then
                        Return False
                    ElseIf Paid_Or_Demo_From_Registry = Nothing Then
                        Return True
                    End If
                Catch ex As Exception
                    Return True
                End Try

            Case Is = "7"
                Try
                    Paid_Or_Demo_From_Registry = Nothing
                    Feedback_serialkey = Nothing
                    Dim objRegistryKey = Registry.CurrentUser.OpenSubKey("Software\\WinCAAT\\Java_S", True)
                    Paid_Or_Demo_From_Registry = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("DPID"))
                    Feedback_serialkey = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("Digit16"))
                    objRegistryKey.Close()

                    If Paid_Or_Demo_From_Registry = "PAID" Then
                        Return True
                    ElseIf Paid_Or_Demo_From_Registry = "DEMO" Then
                        Return False
                    ElseIf Paid_Or_Demo_From_Registry = Nothing Then
                        Return True
                    End If
                Catch ex As Exception
                    Return True
                End Try

            Case Is = "8"
                Try
                    Paid_Or_Demo_From_Registry = Nothing
                    Feedback_serialkey = Nothing
                    Dim objRegistryKey = Registry.CurrentUser.OpenSubKey("Software\\WinCAAT\\Java_eP", True)
                    Paid_Or_Demo_From_Registry = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("DPID"))
                    Feedback_serialkey = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("Digit16"))
                    objRegistryKey.Close()

                    If Paid_Or_Demo_From_Registry = "PAID" Then
                        Return True
                    ElseIf Paid_Or_Demo_From_Registry = "DEMO" Then
                        Return False
                    ElseIf Paid_Or_Demo_From_Registry = Nothing Then
                        Return True
                    End If
                Catch ex As Exception
                    Return True
                End Try

            Case Is = "9"
                Try
                    Paid_Or_Demo_From_Registry = Nothing
                    Feedback_serialkey = Nothing
                    Dim objRegistryKey = Registry.CurrentUser.OpenSubKey("Software\\WinCAAT\\Java_TP", True)
                    Paid_Or_Demo_From_Registry = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("DPID"))
                    Feedback_serialkey = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("Digit16"))
                    objRegistryKey.Close()

                    If Paid_Or_Demo_From_Registry = "PAID" Then
                        Return True
                    ElseIf Paid_Or_Demo_From_Registry = "DEMO" Then
                        Return False
                    ElseIf Paid_Or_Demo_From_Registry = Nothing Then
                        Return True
                    End If
                Catch ex As Exception
                    Return True
                End Try

            Case Is = "10"
                Try
                    Paid_Or_Demo_From_Registry = Nothing
                    Feedback_serialkey = Nothing
                    Dim objRegistryKey = Registry.CurrentUser.OpenSubKey("Software\\WinCAAT\\Java_CEP", True)
                    Paid_Or_Demo_From_Registry = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("DPID"))
                    Feedback_serialkey = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("Digit16"))
                    objRegistryKey.Close()

                    If Paid_Or_Demo_From_Registry = "PAID" Then
                        Return True
                    ElseIf Paid_Or_Demo_From_Registry = "DEMO" Then
                        Return False
                    ElseIf Paid_Or_Demo_From_Registry = Nothing Then
                        Return True
                    End If
                Catch ex As Exception
                    Return True
                End Try

            Case Is = "11"
                Try
                    Paid_Or_Demo_From_Registry = Nothing
                    Feedback_serialkey = Nothing
                    Dim objRegistryKey = Registry.CurrentUser.OpenSubKey("Software\\WinCAAT\\Java_CTP", True)
                    Paid_Or_Demo_From_Registry = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("DPID"))
                    Feedback_serialkey = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("Digit16"))
                    objRegistryKey.Close()

                    If Paid_Or_Demo_From_Registry = "PAID" Then
                        Return True
                    ElseIf Paid_Or_Demo_From_Registry = "DEMO" Then
                        Return False
                    ElseIf Paid_Or_Demo_From_Registry = Nothing Then
                        Return True
                    End If
                Catch ex As Exception
                    Return True
                End Try

            Case Is = "12"
                Try
                    Paid_Or_Demo_From_Registry = Nothing
                    Feedback_serialkey = Nothing
                    Dim objRegistryKey = Registry.CurrentUser.OpenSubKey("Software\\WinCAAT\\Java_SCT", True)
                    Paid_Or_Demo_From_Registry = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("DPID"))
                    Feedback_serialkey = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("Digit16"))
                    objRegistryKey.Close()

                    If Paid_Or_Demo_From_Registry = "PAID" Then
                        Return True
                    ElseIf Paid_Or_Demo_From_Registry = "DEMO" Then
                        Return False
                    ElseIf Paid_Or_Demo_From_Registry = Nothing Then
                        Return True
                    End If
                Catch ex As Exception
                    Return True
                End Try

            ' No Case handles "13", so that Id goes to Case Else and returns False.
            Case Is = "14"
                Try
                    Paid_Or_Demo_From_Registry = Nothing
                    Feedback_serialkey = Nothing
                    Dim objRegistryKey = Registry.CurrentUser.OpenSubKey("Software\\WinCAAT\\Java_GSC", True)
                    Paid_Or_Demo_From_Registry = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("DPID"))
                    Feedback_serialkey = DecryprJustMeBoth_Global(gWinPwd, objRegistryKey.GetValue("Digit16"))
                    objRegistryKey.Close()

                    If Paid_Or_Demo_From_Registry = "PAID" Then
                        Return True
                    ElseIf Paid_Or_Demo_From_Registry = "DEMO" Then
                        Return False
                    ElseIf Paid_Or_Demo_From_Registry = Nothing Then
                        Return True
                    End If
                Catch ex As Exception
                    Return True
                End Try

            Case Else
        End Select
        ' This is reached by Case Else and by a DPID that matched none of the three branches.
        Return False
    End Function

    ''' <summary>
    ''' Asks each process of the given name to close its main window. It force-kills only those that
    ''' have not exited in time.
    ''' </summary>
    Private Sub CloseProcessesByName(ByVal processName As String)
        Dim processes() As Process = Process.GetProcessesByName(processName)
        For Each p As Process In processes
            p.CloseMainWindow()
            ' Waits up to 10000 ms per process, so n matching processes can take up to n × 10
            ' seconds in total.
            p.WaitForExit(10000)
            If Not p.HasExited Then
                p.Kill()
            End If
            ' Close releases this component's handle to the process whether it exited or was
            ' killed.
            p.Close()
        Next
    End Sub
    ''' <summary>
    ''' Returns True when any running process has the name checked below.
    ''' </summary>
    Protected Function CheckifTallyRunning() As Boolean
        Dim mRet As Boolean = False ' Default to false
        Dim osPiStat As New List(Of String) ' list of processes

        For Each osProcess As Process In Process.GetProcesses ' get all processes
            osPiStat.Add(osProcess.ProcessName) 'add them to the list
        Next

        ' ProcessName carries no ".exe" extension. List.Contains uses the default case-sensitive
        ' string comparison, so only a name that matches exactly counts.
        If osPiStat.Contains("tally") Then
            mRet = True
        End If
        mRet = mRet
        Return mRet
    End Function

    ''' <summary>
    ''' Sends a license-info request through the shared RequestXML field and reports whether any
    ''' response came back. EndProgressBar runs only on the False path inside this function.
    ''' </summary>
    Protected Function CheckXML() As Boolean
        Try
            Try
                STartProgressBar()
                Dim responsefromtally As String = Nothing
                ' The request is placed in the shared field rather than passed as an argument, so
                ' it is set before Response_TallyRequest is called.
                RequestXML = Nothing
                Try
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$LicenseInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>IsEducationalMode</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"
                    responsefromtally = Nothing
                    ' If the request throws, the empty Catch leaves responsefromtally as Nothing,
                    ' and the function then returns False below.
                    responsefromtally = Response_TallyRequest()
                Catch ex As Exception

                End Try
                ' HttpReplace runs whether or not the request succeeded, and any error it raises
                ' is swallowed.
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                ' Both Nothing and an empty string pass this test, so an empty reply ends the
                ' progress bar and returns False.
                If responsefromtally = Nothing Then
                    EndProgressBar()
                    Return False
                End If

                Return True
            Catch ex As Exception

            End Try
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Creates a new Excel Application object and judges its bitness from the size of its instance
    ''' handle.
    ''' </summary>
    Private Function CheckExcelBit() As String
        Dim xlApp As Microsoft.Office.Interop.Excel.Application
        xlApp = New Microsoft.Office.Interop.Excel.Application()
        ' Marshal.SizeOf measures the boxed handle value. A size of 8 means 64-bit, and any other
        ' size is reported as "32-bit".
        Dim length As Integer = Marshal.SizeOf(xlApp.HinstancePtr)
        If length = 8 Then
            Return ("64-bit")
        Else
            Return ("32-bit")
        End If

    End Function
    ''' <summary>
    ''' IntPtr.Size gives the pointer size of the process running this code, 4 in a 32-bit process
    ''' and 8 in a 64-bit one.
    ''' </summary>
    Private Function CheckTallyBit() As String
        Dim bit As String
        If IntPtr.Size = 4 Then
            bit = "32-bit"
        ElseIf IntPtr.Size = 8 Then
            bit = "64-bit"
        End If
        ' If the size is neither 4 nor 8, bit is never assigned and Nothing is returned.
        Return (bit)
    End Function

End Class
