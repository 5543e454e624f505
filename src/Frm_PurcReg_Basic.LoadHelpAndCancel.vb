' Sets up the purchase-voucher form on load, opens its help and closes it on Cancel. On load it
' picks a QuickTip caption from the GSTCAAT and TCAAT state flags. It then fills both voucher date
' pickers with an April-to-March span and reads Excel's current version string into msoffice. Help
' opens a topic chosen by the same flags, but tests them in a different order:
' TCAAT_Pro_SelectState takes priority there, while GSTCAAT_SelectState takes priority on load.
' Each step swallows its own errors, so a failure leaves the defaults in place.
Partial Public Class Frm_PurcReg_Basic
    Inherits System.Windows.Forms.Form

    Private Sub Frm_PurcReg_Basic_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If GSTCAAT_SelectState = True Then
            If GSTCAAT_SalesDetails = True Then
                QuickTip = "Purchase - Vouchers"
            Else
                QuickTip = "Purchase Vouchers"
            End If
        ElseIf TCAAT_Pro_SelectState = True Then
            QuickTip = "Purchase-Vouchers"
        Else
            QuickTip = "Purchase - Vouchers"
        End If

        'Code to display the default financial year
        Try
            Dim fromYear As Integer
            Dim currentDate As DateTime = DateTime.Today

            ' Months before July count toward the year that ends this March. In May, the span runs
            ' from last April to this March; from July on, it runs from this April to next March.
            If currentDate.Month < 7 Then
                fromYear = currentDate.Year
            Else
                fromYear = currentDate.Year + 1
            End If

            Dim Formdate1 As DateTime = New DateTime(fromYear - 1, 4, 1)
            Dim Todate1 As DateTime = New DateTime(fromYear, 3, 31)


            'Default From and To Dates
            Me.Dtp_StartDate_Vch.Value = Formdate1
            Me.Dtp_EndDate_Vch.Value = Todate1
        Catch ex As Exception
        End Try

        'Code to check whether MS-Office is installed or not?
        Try
            ' If the Excel.Application or CurVer key is missing, OpenSubKey returns Nothing and
            ' the next call on it throws. The empty Catch swallows it and msoffice stays Nothing.
            Using parentKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey("Excel.Application", False)
                Using key As Microsoft.Win32.RegistryKey = parentKey.OpenSubKey("CurVer", False)
                    ' An empty name reads the key's default value.
                    msoffice = key.GetValue("").ToString()
                End Using
            End Using

        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Try
            If TCAAT_Pro_SelectState = True Then
                Help.ShowHelp(Me, gReHelpFile_TCPro, HelpNavigator.Topic, "Vouchers(PurchaseRegister).html")
            ElseIf GSTCAAT_SelectState = True Then
                If GSTCAAT_SalesDetails = True Then
                    Help.ShowHelp(Me, GSTCAAT_gReHelpFile, HelpNavigator.Topic, "PurchaseRegistersVouchers.html")
                Else
                    Help.ShowHelp(Me, GSTCAAT_gReHelpFile, HelpNavigator.Topic, "PurchaseTransactions.html")
                End If
            Else
                Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "PurchaseRegistersVouchers.html")
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        ' Excel screen updating and alert dialogs are switched back on once the form closes.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
