' On load, the form asks the connected Tally server whether it is running in education mode and
' uses the answer to fill the breakup combo box. It sends an XML export request for the
' $$LicenseInfo function with the IsEducationalMode parameter. The reply is stripped of encoded
' line breaks, quotes and Chr(5) characters, then parsed, and its RESULT text is kept in EduMode.
' After the combo box is filled, the active financial year start is looked up. A progress bar runs
' for the whole load and is ended before each return the handler makes.
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions


Partial Public Class Frm_RatioAnalysis
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the RESULT text from Tally's reply. Only "Yes" or "No" fill Cbo_Breakup, so any other
    ''' value, including Nothing when no RESULT was parsed, leaves the combo box empty.
    ''' </summary>
    Dim EduMode As String = Nothing
    Private components As System.ComponentModel.IContainer
    Dim StartDate1 As String = Nothing
    Dim Mon_Year As String = Nothing

    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl
    Friend WithEvents Input As System.Windows.Forms.TabPage
    Friend WithEvents DGV_Display As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn37 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn38 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Txt_StartYear As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Cbo_Breakup As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents DataGridViewTextBoxColumn27 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Chk_Trendlines As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_minuscredit As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_minusdebit As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_DrCr_Opt_Symbol As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button

    Private Sub Frm_RatioAnalysis_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Set first, so QuickTip already holds its value even if the load exits early on a Tally
        ' error.
        QuickTip = "Ratios"

        'Check for Education Mode in Tally 
        Try
            STartProgressBar()
            Dim StartString As String = Nothing
            ' The envelope is built in the shared RequestXML field rather than passed in, because
            ' Response_TallyRequest takes no arguments. It must therefore be set before the call
            ' below.
            RequestXML = Nothing

            Try
                ' Asks Tally to evaluate $$LicenseInfo with IsEducationalMode. The parsing further
                ' down reads the answer from ENVELOPE/BODY/DATA/RESULT.
                RequestXML = "<ENVELOPE>" &
                        "<HEADER>" &
                        "<VERSION>1</VERSION>" &
                        "<TALLYREQUEST>Export</TALLYREQUEST>" &
                        "<TYPE>Function</TYPE>" &
                        "<ID>$$LicenseInfo</ID>" &
                        "</HEADER>" &
                        "<BODY>" &
                        "<DESC>" &
                        "<FUNCPARAMLIST>" &
                        "<PARAM>IsEducationalMode</PARAM>" &
                        "</FUNCPARAMLIST>" &
                        "</DESC>" &
                        "</BODY>" &
                        "</ENVELOPE>"
                StartString = Nothing
                StartString = Response_TallyRequest()
                Try
                    ' If the reply is Nothing, the NullReferenceException is swallowed here. The
                    ' Nothing check further down then ends the load.
                    StartString = StartString.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' A failure while sending the request ends the progress bar, reports the
                ' connection error, restores Excel screen updating and leaves Cbo_Breakup
                ' unfilled.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' In VB, comparing a String to Nothing with = is also true for an empty string, so an
            ' empty reply ends the load silently.
            If StartString = Nothing Then
                EndProgressBar()
                Exit Sub
            End If


            Try
                Dim inputText As String = StartString
                ' Removes the encoded CR/LF pairs, lone CR or LF, and &quot; before parsing. For
                ' example, "Yes&#13;&#10;" becomes "Yes", so the comparison with "Yes" below can
                ' match.
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim replacement As String = ""
                Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx.Replace(inputText, replacement)
                StartString = result
            Catch ex As Exception
            End Try

            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, and XmlDocument.Load
                ' would reject the text if it were left in.
                StartString = StartString.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try


            Dim xmlDoc As New XmlDocument()


            Try
                xmlDoc.Load(New StringReader(StartString))
                ' Uses an absolute XPath, so only BODY elements directly under the ENVELOPE root
                ' are searched.
                Dim xmlNodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                For Each xmlE As XmlNode In xmlNodes
                    Dim xmlNodesErr As XmlNodeList = xmlE.SelectNodes("DATA")
                    For Each dr As XmlNode In xmlNodesErr
                        Try
                            ' If there are several DATA nodes, the last one with a RESULT wins. A
                            ' DATA node without RESULT throws a NullReferenceException that is
                            ' swallowed, and EduMode keeps its earlier value.
                            EduMode = dr.SelectSingleNode("RESULT").InnerText
                        Catch ex As Exception
                        End Try
                    Next
                Next

            Catch ex As Exception
                EndProgressBar()
                ' Malformed reply XML is reported as a warning, and the load stops before the
                ' combo box is filled.
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

        Catch ex As Exception
        End Try

        Try
            ' Education mode offers only the Yearly breakup, while full mode offers all four. In
            ' both cases index 0 selects Yearly as the default.
            If EduMode = "Yes" Then
                Cbo_Breakup.Items.Add("Yearly")
                Cbo_Breakup.SelectedIndex = 0
            ElseIf EduMode = "No" Then
                Cbo_Breakup.Items.Add("Yearly")
                Cbo_Breakup.Items.Add("Half Yearly")
                Cbo_Breakup.Items.Add("Quarterly")
                Cbo_Breakup.Items.Add("Monthly")
                Cbo_Breakup.SelectedIndex = 0
            End If
        Catch ex As Exception
        End Try

        Try
            ' Runs only when no earlier step exited. Its failures are ignored, so the form still
            ' opens with the combo box filled.
            GettingActiveFinYearStart()
        Catch ex As Exception
        End Try

        EndProgressBar()
    End Sub

End Class
