''' <summary>
''' Dialog with a cancel action that closes the form and switches the host application's screen
''' updating and alerts back on, plus two link labels that write an embedded troubleshooting PDF
''' under pfFolderPath and open it with the system's default handler.
''' </summary>
Public Class Frm_TallyConfiguration
    ''' <summary>
    ''' Wired to the cancel button's click only.
    ''' </summary>
    Private Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click

        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' One handler serves the links on both tabs. It writes the guide out afresh and opens it; any
    ''' exception is shown in a message box, and the dialog stays open.
    ''' </summary>
    Private Sub lbl_Link_TrobShot_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lbl_Link_TrobShot_tallyPrime.LinkClicked, lbl_Link_TrobShot.LinkClicked
        Try

            ' Deleting any existing copy first means the check below normally finds no file, so
            ' the guide is rewritten from resources on every click.
            If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\T_CAAT_Troubleshooting_Guide.pdf") Then

                IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\T_CAAT_Troubleshooting_Guide.pdf")
            End If

            If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\T_CAAT_Troubleshooting_Guide.pdf") = True Then

                Process.Start(pfFolderPath & "\PRISAREX\T_CAAT\T_CAAT_Troubleshooting_Guide.pdf")

            Else
                SavefromResources(pfFolderPath & "\PRISAREX\T_CAAT\T_CAAT_Troubleshooting_Guide.pdf", My.Resources.T_CAAT_Troubleshooting_Guide)
                Process.Start(pfFolderPath & "\PRISAREX\T_CAAT\T_CAAT_Troubleshooting_Guide.pdf")


            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub


    Private Sub SavefromResources(filepath As String, file As Object)
        ' A resource that is not a byte array makes this cast throw, which the link handler
        ' reports.
        Dim sameFile As Byte() = CType(file, Byte())

        ' Append mode only adds to an empty target here, since any earlier copy was deleted.
        My.Computer.FileSystem.WriteAllBytes(filepath, sameFile, True)

    End Sub

End Class
