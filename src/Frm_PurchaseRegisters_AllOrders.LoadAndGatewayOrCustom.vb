' Sets up the purchase-register form. On load it defaults the date pickers to an April-to-March
' year and reads the registered Excel version into msoffice. The two radio buttons switch the
' custom-period group: Custom calls the two active-year routines and then shows the group, while
' Tally Gateway hides it.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ListView
Imports T_CAAT.GSTReport
Imports VB = Microsoft.VisualBasic

Partial Public Class Frm_PurchaseRegisters_AllOrders
    Inherits System.Windows.Forms.Form


    Private Sub Frm_PurchaseRegisters_AllOrders_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        QuickTip = "Purchase - All Orders"

        Try


            Dim year As Integer
            ' Months January to June pick the range ending this March. For example, month 5 gives
            ' 1 April last year to 31 March this year, while month 8 gives 1 April this year to 31
            ' March next year.
            If Date.Today.Month < 7 Then
                year = Date.Today.Year
            Else
                year = Date.Today.Year + 1
            End If
            Dim startDate As New Date(year - 1, 4, 1)
            Dim endDate As New Date(year, 3, 31)
            Dtp_StartDate.Value = startDate
            Dtp_EndDate.Value = endDate

        Catch ex As Exception

        End Try

        Try
            ' OpenSubKey returns Nothing when Excel is not registered, so the next call throws
            ' and msoffice stays Nothing. Later code must allow for that.
            Using appKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey("Excel.Application", False)
                Dim key As Microsoft.Win32.RegistryKey = appKey.OpenSubKey("CurVer", False)
                Using key
                    msoffice = key.GetValue("").ToString
                End Using
            End Using
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Only hides the group when the button becomes checked; the Custom handler is what shows it
    ''' again.
    ''' </summary>
    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        If Rb_TallyGateway.Checked = True Then
            Grp_CustomPeriod.Visible = False
        End If
    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            ' Runs on every switch to Custom, before the group is made visible.
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            Grp_CustomPeriod.Visible = True


        End If
    End Sub

End Class
