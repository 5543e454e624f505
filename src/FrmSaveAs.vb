' Collects a save path and export format and passes them on through the shared SavaAsFilename and
' SaveAsFileExt values. BtnPath opens a save dialog whose filter follows the chosen format and
' copies the picked path into TxtFilePath. OK then requires both a file name and a path before
' storing them, while Cancel and Help blank both values.
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms
Partial Public Class FrmSaveAs
    Private Sub OK_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim ConCatFilePath As String

        ErrorProvider1.Clear()

        ' The file name is checked before the path, so only the first empty field gets an error,
        ' and resetting DialogResult to None keeps a modally shown form open.
        If (TxtFileName.Text.ToString Is Nothing) Or (Len(TxtFileName.Text.Trim) = 0) Then
            ErrorProvider1.SetError(TxtFileName, "Please Enter the Filename")
            Me.DialogResult = DialogResult.None
            TxtFileName.Focus()
        ElseIf (TxtFilePath.Text Is Nothing) Or (Len(TxtFilePath.Text.Trim) = 0) Then
            ErrorProvider1.SetError(TxtFilePath, "Please Provide the File Path")
            Me.DialogResult = DialogResult.None
            TxtFilePath.Focus()
        Else
            Try
                ConCatFilePath = TxtFilePath.Text
                ' Only trailing backslashes are stripped, so "C:\Out\" is stored as "C:\Out". The
                ' stored value is the text of TxtFilePath, which the save dialog fills with a full
                ' file path, and TxtFileName is not appended.
                ConCatFilePath = ConCatFilePath.TrimEnd("\")
                SavaAsFilename = ConCatFilePath
                ' If no item is selected, ToString throws and the empty Catch skips this line, so
                ' SavaAsFilename is already set while SaveAsFileExt keeps its earlier value.
                SaveAsFileExt = CboFileExt.SelectedItem.ToString
            Catch
            End Try
            Me.Close()
            GC.Collect()
        End If

    End Sub


    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Cancelling leaves empty strings in both shared values.
        SavaAsFilename = ""
        SaveAsFileExt = ""
        Me.Close()
        GC.Collect()
    End Sub
    Private Sub FrmSaveAs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Preselects the second entry so that a format is chosen as soon as the form opens.
        CboFileExt.SelectedIndex = 1
    End Sub


    Private Sub BtnPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPath.Click
        ErrorProvider1.Clear()
        If (TxtFileName.Text.ToString Is Nothing) Or (Len(TxtFileName.Text.Trim) = 0) Then
            ErrorProvider1.SetError(TxtFileName, "Please Enter the Filename")
            Me.DialogResult = DialogResult.None
            TxtFileName.Focus()
        Else
            Try
                Try
                    With SaveFileDialog1
                        .FileName = TxtFileName.Text
                        ' Compares the lower-cased combo text with fixed names, so "ms access"
                        ' gets the *.mdb filter. Text that matches none of them leaves the
                        ' dialog's previous Filter in place.
                        If LCase$(CboFileExt.Text) = LCase$("txt") Then
                            .Filter = "Text files (*.txt)|*.txt|All files|*.*"
                        ElseIf LCase$(CboFileExt.Text) = "csv" Then
                            .Filter = "Text files (*.csv)|*.csv|All files|*.*"
                        ElseIf LCase$(CboFileExt.Text) = "html" Then
                            .Filter = "HTML files (*.html)|*.html|All files|*.*"
                        ElseIf LCase$(CboFileExt.Text) = "ms access" Then
                            .Filter = "HTML files (*.mdb)|*.mdb|All files|*.*"
                        ElseIf LCase$(CboFileExt.Text) = "ms excel" Then
                            .Filter = "Excel files (*.xls)|*.xls|All files|*.*"
                        ElseIf LCase$(CboFileExt.Text) = "xml" Then
                            .Filter = "XML files (*.xml)|*.xml|All files|*.*"
                        End If
                        ' TxtFilePath changes only when the dialog returns OK.
                        If .ShowDialog = Windows.Forms.DialogResult.OK Then
                            TxtFilePath.Text = .FileName
                        End If
                    End With
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            Finally
            End Try
        End If

    End Sub

    Private Sub CmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdHelp.Click
        SavaAsFilename = ""
        SaveAsFileExt = ""
        ' Help blanks both shared values and keeps the form open.
        Me.DialogResult = Windows.Forms.DialogResult.None
    End Sub
End Class
