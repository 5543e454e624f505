Imports System.Data.SqlClient
Imports System.IO
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Microsoft.Win32.TaskScheduler
Imports PRISAREX_GRD
Imports itextsharp.text.pdf
Imports itextsharp.text
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core

Partial Public Class Frm_SelectIntegrated
    Inherits System.Windows.Forms.Form

    Private Sub SavefromResources(filepath As String, file As Object)
        ' A non-Nothing value that is not a Byte array throws InvalidCastException.
        Dim bytes As Byte() = CType(file, Byte())
        ' Append is False, so an existing file is replaced by the new bytes.
        My.Computer.FileSystem.WriteAllBytes(filepath, bytes, False)
    End Sub
End Class
