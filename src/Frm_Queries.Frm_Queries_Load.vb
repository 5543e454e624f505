' On load, resets twenty-one display field lists and stores the string from Excel's CurVer
' registry key in msoffice, tolerating its absence.
Partial Public Class Frm_Queries
    Inherits System.Windows.Forms.Form

    Private Sub Frm_Queries_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        QuickTip = "Queries"
        ' Every list starts empty each time the form loads, whatever it held before.
        TCAAT_DisplayFldList.Clear()
        TCAAT_DisplayFldList1.Clear()
        TCAAT_DisplayFldList2.Clear()
        TCAAT_DisplayFldList3.Clear()
        TCAAT_DisplayFldList4.Clear()
        TCAAT_DisplayFldList5.Clear()
        TCAAT_DisplayFldList6.Clear()
        TCAAT_DisplayFldList7.Clear()
        TCAAT_DisplayFldList8.Clear()
        TCAAT_DisplayFldList9.Clear()
        TCAAT_DisplayFldList10.Clear()
        TCAAT_DisplayFldList11.Clear()
        TCAAT_DisplayFldList12.Clear()
        TCAAT_DisplayFldList13.Clear()
        TCAAT_DisplayFldList14.Clear()
        TCAAT_DisplayFldList15.Clear()
        TCAAT_DisplayFldList16.Clear()
        TCAAT_DisplayFldList17.Clear()
        TCAAT_DisplayFldList18.Clear()
        TCAAT_DisplayFldList19.Clear()
        TCAAT_DisplayFldList20.Clear()
        Try
            ' If either subkey is absent, OpenSubKey returns Nothing and the chained call throws;
            ' the empty Catch then leaves msoffice unchanged.
            Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey("Excel.Application").OpenSubKey("CurVer")
            ' An empty value name reads the key's unnamed default value, which is then converted
            ' to text.
            msoffice = key.GetValue("").ToString()
            key.Close()
        Catch ex As Exception
        End Try
    End Sub

End Class
