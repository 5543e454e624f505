' On load, the form sets QuickTip from the global mode flags, presets the voucher date pickers to
' an April-to-March year, and stores the registered Excel version in msoffice. The help button
' opens a topic from the same flags, but checks TCAAT_Pro_SelectState before GSTCAAT_SelectState,
' the reverse of the load order.
Partial Public Class Frm_SalesReg_Basic
    Inherits System.Windows.Forms.Form

    Private Sub Frm_SalesReg_Basic_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If GSTCAAT_SelectState Then
            If GSTCAAT_SalesDetails Then
                QuickTip = "Sales - Vouchers"
            Else
                QuickTip = "Sales Vouchers"
            End If
        Else
            If TCAAT_Pro_SelectState Then
                QuickTip = "Sales-Vouchers"
            Else
                QuickTip = "Sales - Vouchers"
            End If
        End If
        ' ******bIND sTARTdATE AND ENDdATE *******************
        Try
            Dim strt_yr As Integer
            ' Up to June, the current date counts toward the year ending this March; from July it
            ' moves to next year's. For example, May 2024 gives 1 Apr 2023 to 31 Mar 2024, and
            ' August 2024 gives 1 Apr 2024 to 31 Mar 2025.
            If Today.Month < 7 Then
                strt_yr = Today.Year
            Else
                strt_yr = Today.Year + 1
            End If
            Dim sdt As New DateTime(strt_yr - 1, 4, 1)
            Dim edt As New DateTime(strt_yr, 3, 31)
            Dtp_StartDate_Vch.Value = sdt
            Dtp_EndDate_Vch.Value = edt
        Catch ex As Exception
        End Try
        Try
            ' Excel Version
            Dim regxcl As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey("Excel.Application", False).OpenSubKey("CurVer", False)
            msoffice = regxcl.GetValue("").ToString
            regxcl.Close()
        Catch Ex As Exception
        End Try
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Try
            ' Help errors are swallowed, so the button silently does nothing when a file or topic
            ' fails to open.
            If TCAAT_Pro_SelectState Then
                Help.ShowHelp(Me, gReHelpFile_TCPro, HelpNavigator.Topic, "Vouchers(SalesRegister).html")
            ElseIf GSTCAAT_SelectState Then
                If GSTCAAT_SalesDetails = True Then
                    Help.ShowHelp(Me, GSTCAAT_gReHelpFile, HelpNavigator.Topic, "VouchersSalesRegisters.html")
                Else
                    Help.ShowHelp(Me, GSTCAAT_gReHelpFile, HelpNavigator.Topic, "SalesTransactions.html")
                End If
            Else
                Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "SalesRegisterVouchers.html")
            End If
        Catch Ex As Exception

        End Try
    End Sub

End Class
