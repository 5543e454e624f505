' Builds a configuration right-click menu of three popups and handles three of its buttons. One
' button checks over ODBC whether a company can be read, then shows either an open-company form or
' a notice. Another shows organization details, or offers to create them if none load. The last
' asks whether functions should run in the background and stores the answer. Results go into
' class-level fields, gReFirstFld and TCAAT_WorkNBackGround.
Imports System.Data.Odbc
Imports Microsoft.Office.Core
Imports System.Windows.Forms

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

#Region "Object Declaration"

#End Region

    ''' <summary>
    ''' Adds three popups to the given control. Before:=1, 2 and 3 place them first, second and
    ''' third in that order. Temporary:=True makes Office drop them when the application closes, so
    ''' this must run again in each session. Each button is stored in a class-level field rather
    ''' than a local, so the same objects stay reachable after this method returns.
    ''' </summary>
    Public Sub AUTO_TCAATPro_Right_Click_Controls(ByVal AUTOTCAATPro_Control As CommandBarControl)
        Try
            Dim Cont1, Cont2, Cont3 As CommandBarControl

            Cont1 = AUTOTCAATPro_Control.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup, Id:=1, Temporary:=True, Before:=1)
            Cont1.Caption = "Configuration"
            AUTO_TCP_OpenTally = Cont1.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton)
            AUTO_TCP_OpenTally.Caption = "Open Tally"

            AUTO_TCP_CompanyInfo = Cont1.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton)
            AUTO_TCP_CompanyInfo.Caption = "Company Info"

            AUTO_TCP_Configuarion = Cont1.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton)
            AUTO_TCP_Configuarion.Caption = "Configuration"

            Cont2 = AUTOTCAATPro_Control.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup, Id:=1, Temporary:=True, Before:=2)
            Cont2.Caption = "By Process"

            AUTO_TCP_Profile = Cont2.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton)
            AUTO_TCP_Profile.Caption = "Profile"

            AUTO_TCP_Accounting = Cont2.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton)
            AUTO_TCP_Accounting.Caption = "Accounting"

            AUTO_TCP_Inventory = Cont2.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton)
            AUTO_TCP_Inventory.Caption = "Inventory"

            AUTO_TCP_CostCentres = Cont2.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton)
            AUTO_TCP_CostCentres.Caption = "Cost Centre"

            AUTO_TCP_Registers = Cont2.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton)
            AUTO_TCP_Registers.Caption = "Registers"

            AUTO_TCP_Analyse = Cont2.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton)
            AUTO_TCP_Analyse.Caption = "Analyse"

            Cont3 = AUTOTCAATPro_Control.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup, Id:=1, Temporary:=True, Before:=3)
            Cont3.Caption = "By Functions"

            AUTO_TCP_Functions = Cont3.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton)
            AUTO_TCP_Functions.Caption = "Functions"

            ' Makes the parent control visible only once all of its children have been added.
            AUTOTCAATPro_Control.Visible = True

        Catch ex As Exception

        End Try
    End Sub

    Private Sub Configure_OpenTally_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles Configure_OpenTally.Click
        Dim firstfld As String = Nothing
        Dim conn As New OdbcConnection
        Try
            Dim decidestr As String = Nothing
            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. ODBC data sources are
            ' registered per bitness, so the DSN name must match the running process. If neither
            ' branch matches, conn keeps its empty connection string and Open throws into the
            ' Catch.
            If IntPtr.Size = 4 Then
                conn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;")

            ElseIf IntPtr.Size = 8 Then
                conn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;")

            End If
            conn.Open()
            Dim cmd As New OdbcCommand("Select $Name from Company", conn)
            Dim dr As OdbcDataReader
            dr = cmd.ExecuteReader
            ' Each row overwrites firstfld, so only the last company name read survives. For
            ' example, rows A then B leave B.
            While dr.Read
                firstfld = CStr(dr(0))
            End While
            ' This is skipped whenever connecting or reading throws, so gReFirstFld keeps its
            ' earlier value in that case.
            gReFirstFld = firstfld

        Catch ex As Exception
        Finally
            ' Runs on both success and failure, so the connection is released before any dialog
            ' opens.
            conn.Dispose()
        End Try
        ' In VB a String equals Nothing when it is Nothing or empty. A failed connection, no rows,
        ' or an empty name all lead to the open-company form.
        If firstfld = Nothing Then
            Dim frmob As New Frm_OpenTallyCompany
            frmob.ShowDialog()

        Else
            MessageBox.Show("Tally is already open.", "TCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
            ' Leaving here skips the ScreenUpdating and DisplayAlerts resets below; only the form
            ' branch reaches them.
            Exit Sub
        End If
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub


    Private Sub Configure_Company_Info_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles Configure_Company_Info.Click
        Try
            Dim frm_OrgDetails As New Frm_OrganizationDetails()
            ' The grid has to be filled before its row count is checked; zero rows means no
            ' organization details were loaded.
            frm_OrgDetails.Initial_Details()

            If frm_OrgDetails.dgv_OrganizationDetails.Rows.Count > 0 Then
                frm_OrgDetails.ShowDialog()
                frm_OrgDetails.Dispose()
            Else
                frm_OrgDetails.Dispose()
                If MessageBox.Show("Company Details is not Available. " & Chr(13) & Chr(10) & " Create Company First. Do you want to create now?", ApplicationName, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.OK Then
                    Dim ofrm As Frm_OrganizationCreation = New Frm_OrganizationCreation()
                    ofrm.ShowDialog()
                    ofrm.Dispose()
                Else
                    Exit Sub
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Configure_WorkNBackground_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles Configure_WorkNBackground.Click
        Try


            ' The result is held as Object, so the comparisons below are late-bound. A YesNo box
            ' returns only Yes or No, so one of the two branches always runs.
            Dim dlgResult As Object = MessageBox.Show("Do you want to run T-CAAT functions in the background? " & Chr(13) & Chr(10) & " Click ""Yes"" to run T-CAAT functions in the background." & Chr(13) & Chr(10) & " Click ""No"" to run them normally.", "TCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            If dlgResult = Windows.Forms.DialogResult.Yes Then
                ' The flag is set before the form opens, so it stays True even if showing the form
                ' throws.
                TCAAT_WorkNBackGround = True
                Try
                    Dim frm_WorkNBackground As New Frm_WorkNBackground()
                    frm_WorkNBackground.ShowDialog()
                Catch ex As Exception

                End Try

            ElseIf dlgResult = Windows.Forms.DialogResult.No Then
                TCAAT_WorkNBackGround = False

            End If
        Catch ex As Exception

        End Try


    End Sub

End Class
