' Sets the voucher date pickers to an April-to-March year and reads Excel's registered CurVer
' value into msoffice; each step has its own empty Catch, so if one fails the other still runs.
Imports System.IO                                                      'To Use the Text File
Imports System.Data.Odbc                                               'To access Tally Data
Imports System.Drawing.Printing
Imports Newtonsoft.Json

Partial Public Class Frm_SalesRegister4Zen
    Inherits System.Windows.Forms.Form

#Region "Load Rows"
    Private Sub Frm_SalesRegister4Zen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GlobalVariable1.QuickTip = "Sales Registers4Zen"

        Try
            Dim CurYear As Integer, FromDate As Date, ToDate As Date
            ' January to June fall in the year ending this March, and later months in the year
            ' ending next March; in May of year Y the range is 1 April Y-1 to 31 March Y.
            If Date.Today.Month < 7 Then
                CurYear = Date.Today.Year
            Else
                CurYear = Date.Today.Year + 1
            End If
            FromDate = New Date(CurYear - 1, 4, 1)
            ToDate = New Date(CurYear, 3, 31)
            Me.Dtp_StartDate_Vch.Value = FromDate
            Me.Dtp_EndDate_Vch.Value = ToDate

        Catch ex As Exception

        End Try

        Try
            Dim key As Microsoft.Win32.RegistryKey
            ' If Excel is not registered, OpenSubKey returns Nothing and the next access throws,
            ' so msoffice keeps its earlier value.
            Using appKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey("Excel.Application", False)
                key = appKey.OpenSubKey("CurVer", False)
                Using key
                    msoffice = key.GetValue("").ToString
                End Using
            End Using
        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
