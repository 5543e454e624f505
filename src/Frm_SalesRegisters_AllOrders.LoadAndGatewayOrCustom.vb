' On load, fills the date pickers with the April–March financial year containing today and reads
' Excel's current version from the registry into msoffice. Checking the gateway button hides the
' custom-period group; checking the custom button calls the financial-year routines, then shows
' it.
Partial Public Class Frm_SalesRegisters_AllOrders
    Inherits System.Windows.Forms.Form

    Private Sub Frm_SalesRegisters_AllOrders_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        QuickTip = "Sales - All Orders"

        Try

            Dim L_StartDate As Date
            Dim L_Year As Integer
            Dim L_Year1 As Integer

            ' Before July the year ends this March: June 2024 gives 1 Apr 2023–31 Mar 2024; August
            ' 2024 gives 1 Apr 2024–31 Mar 2025.
            If Date.Today.Month < 7 Then
                L_Year1 = (Date.Today.Year)
            Else
                L_Year1 = Date.Today.Year + 1
            End If

            L_Year = L_Year1 - 1
            L_StartDate = New Date(L_Year, 4, 1)

            Dim L_EndDate As Date
            L_EndDate = New Date(L_Year1, 3, 31)

            Dtp_StartDate.Value = L_StartDate
            Dtp_EndDate.Value = L_EndDate


        Catch ex As Exception

        End Try

        Try
            Dim key As Microsoft.Win32.RegistryKey
            ' Any failure, such as a missing key, is swallowed and leaves msoffice unchanged.
            Using appKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey("Excel.Application")
                key = appKey.OpenSubKey("CurVer")
                Using key
                    msoffice = key.GetValue("").ToString
                End Using
            End Using
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        ' Unchecking does nothing; visibility follows whichever button becomes checked.
        If Rb_TallyGateway.Checked = True Then
            Grp_CustomPeriod.Visible = False
        End If
    End Sub
    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            Grp_CustomPeriod.Visible = True
        End If
    End Sub
End Class
