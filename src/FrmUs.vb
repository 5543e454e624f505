' Fills the about box on load: it shows the build, reads four encrypted licence values from a
' current-user registry key, decrypts them with the global password, and shows the holder, serial,
' expiry date and days left, then loads a logo from disk; errors are swallowed, so labels not
' reached keep their designer text.
Imports Microsoft.Win32

Public Class FrmUs


    Private Sub FrmUs_Load(sender As Object, e As EventArgs) Handles Me.Load
        LabelBuild.Text = "Build :" & myVersion

        Try
            Dim objregkey As RegistryKey
            ' If the key is absent, Nothing comes back and every licence label is left unchanged.
            objregkey = Registry.CurrentUser.OpenSubKey("Software\" & Reg_Key, True)
            If Not objregkey Is Nothing Then
                Dim RegUSERID As String = Nothing
                Dim RegACTDate As String = Nothing
                Dim RegEXPDate As String = Nothing
                Dim RegSKey As String = Nothing

                ' A missing value defaults to Integer 0, which CType turns into "0" before it is
                ' decrypted.
                RegUSERID = CType(objregkey.GetValue("UserID", 0), String)
                RegACTDate = CType(objregkey.GetValue("ACTID", 0), String)
                RegEXPDate = CType(objregkey.GetValue("EXPID", 0), String)
                RegSKey = CType(objregkey.GetValue("SKeyID", 0), String)

                RegUSERID = DecryprJustMeBoth_Global(gWinPwd, RegUSERID)
                RegACTDate = DecryprJustMeBoth_Global(gWinPwd, RegACTDate)
                RegEXPDate = DecryprJustMeBoth_Global(gWinPwd, RegEXPDate)
                RegSKey = DecryprJustMeBoth_Global(gWinPwd, RegSKey)


                Dim ActDate As Date
                Dim ExpiryDate As Date
                Dim Remaining_Days As Integer
                If (Date.TryParse(RegACTDate, ActDate)) Then
                End If
                ' If parsing fails, ExpiryDate stays at Date's default minimum, so the days
                ' remaining come out hugely negative.
                If (Date.TryParse(RegEXPDate, ExpiryDate)) Then
                End If
                Remaining_Days = DateDiff(DateInterval.Day, Date.Now, ExpiryDate)
                lblNoofDays.Text = "Number Of Days Remaining : " & Remaining_Days
                lblLicencedTo.Text = "Licensed To : " & RegUSERID
                lblSerial.Text = "Serial Number : " & RegSKey
                lbl_Expiry_Date.Text = "Expiry Date : " & ExpiryDate

            End If

            Try
                ' A missing or unreadable image is caught here, leaving the box empty at this
                ' fixed size.
                PictureBox1.Size = New System.Drawing.Size(341, 75)
                PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
                PictureBox1.Image = System.Drawing.Image.FromFile(pfFolderPath & "\WINCER\T_CAAT\About_Images\DalleVex.png")
            Catch ex As Exception

            End Try



        Catch ex As Exception

        End Try

    End Sub


End Class
