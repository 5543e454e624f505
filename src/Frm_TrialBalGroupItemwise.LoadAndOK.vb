' Dialog code for a period-wise trial balance breakup in an Excel add-in. On load it asks the
' server reached through Response_TallyRequest whether educational mode is on, cleans the raw
' reply so it parses as XML, and stores the RESULT in the shared EduMode. "Yes" offers only the
' Yearly breakup and "No" offers all four. OK checks the starting year, sets the shared Leap flag
' and runs the chosen breakup routine; every breakup except Yearly then runs its trendline and
' column-deletion steps. Excel screen updating and alerts are switched off during the run and
' turned back on at the end.
Imports System
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.IO
Imports System.Xml
Imports WINCER_GRD
Imports WINCER_PF
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.Text.RegularExpressions

Partial Class Frm_TrialBalGroupItemwise
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starting year of the financial year. cmdOK adds 1 to it for the leap-year test and requires
    ''' it for every breakup except Yearly.
    ''' </summary>
    Friend WithEvents Txt_StartYear As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Filled in the Load handler. cmdOK picks the routine to run by matching its text against
    ''' exactly "Yearly", "Half Yearly", "Quarterly" and "Monthly".
    ''' </summary>
    Friend WithEvents Cbo_Breakup As System.Windows.Forms.ComboBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Chk_Trendlines As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
    Friend WithEvents Rb_TallyGateway As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Custom As System.Windows.Forms.RadioButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Cbo_MonthList As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label

    Private Sub Frm_TrialBalGroupItemwise_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        If TCAAT_Pro_SelectState = True Then
            QuickTip = "Period-wise"
        Else
            QuickTip = "Period-wise"
        End If

        Try
            STartProgressBar()
            Dim Tally_HttpResp As String = Nothing
            RequestXML = Nothing
            Dim Replace As String
            Try

                ' The request goes into the shared RequestXML just before the call to
                ' Response_TallyRequest, which takes no argument. It asks the license function for
                ' its value of the IsEducationalMode parameter.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$LicenseInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>IsEducationalMode</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"
                Tally_HttpResp = Nothing
                Tally_HttpResp = Response_TallyRequest()
                Try
                    ' This is wrapped in Try because a Nothing reply throws here. The reply then
                    ' stays Nothing, and the check below catches it.
                    Tally_HttpResp = Tally_HttpResp.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' In VB, comparing a String with = Nothing is also True for "", so an empty reply ends
            ' the load too and leaves the breakup list unfilled.
            If Tally_HttpResp = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try

                Dim InputText As String = Tally_HttpResp
                'xml string *
                Dim RegexObj As New RegEx("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Replace = RegexObj.Replace(InputText, "")
                Tally_HttpResp = Replace
            Catch ex As Exception
            End Try
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so XmlDocument.Load
                ' would reject the text if it stayed in.
                Tally_HttpResp = Tally_HttpResp.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            Try
                Dim xmlDoc2 As New XmlDocument
                xmlDoc2.Load(New StringReader(Tally_HttpResp))
                ' Reads /ENVELOPE/BODY/DATA/RESULT. If several DATA nodes carry a RESULT, EduMode
                ' keeps the last one read. The inner Catch skips a DATA node that has no RESULT.
                Dim nodes2 As XmlNodeList = xmlDoc2.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                For Each node As XmlNode In nodes2
                    Dim DataNode2 As XmlNodeList = node.SelectNodes("DATA")
                    For Each Datanode As XmlNode In DataNode2
                        Try
                            EduMode = Datanode.SelectSingleNode("RESULT").InnerText
                        Catch ex As Exception
                        End Try
                    Next
                Next
            Catch ex As Exception
                ' Within this outer Try, only a parse failure is shown to the user; it also turns
                ' screen updating back on before leaving.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
        Catch ex As Exception
        End Try
        Try
            ' An EduMode other than exactly "Yes" or "No" adds no items. The combo then stays
            ' empty, SelectedItem.ToString in cmdOK throws, and cmdOK's outer Catch absorbs the
            ' error.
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
            ' The start and end of the active financial year are fetched after the breakup list is
            ' built; any failure here is ignored.
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
        Catch ex As Exception

        End Try
        Try
            TallyCrush()
        Catch ex As Exception

        End Try

        Try
            ' CrushTally is read after TallyCrush has run. "Yes" closes the dialog and skips the
            ' remaining setup.
            If CrushTally = "Yes" Then
                Me.Close()
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        EndProgressBar()
    End Sub
    ''' <summary>
    ''' Opens the Periodwise.html topic of the help file named by TCAAT_gReHelpFile; any error while
    ''' opening it is ignored.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        Try
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "Periodwise.html")
        Catch ex As Exception

        End Try


    End Sub


    ''' <summary>
    ''' Closes the dialog and turns Excel screen updating and alerts back on.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub


    ''' <summary>
    ''' Runs the selected breakup with Excel screen updating and alerts off. Both are turned back on
    ''' after a normal run, and also in the outer Catch when an uncaught error stops the run, such
    ''' as an empty breakup list.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Try
                Dim boolLeap As Boolean
                ' The February of the financial year falls in the year after the starting year, so
                ' "2023" (Apr 2023 to Mar 2024) gives LeapYear. Empty or non-numeric text throws;
                ' the error is swallowed and Leap keeps its value from the previous run.
                boolLeap = Date.IsLeapYear(Txt_StartYear.Text + 1)
                If boolLeap = True Then
                    Leap = "LeapYear"
                ElseIf boolLeap = False Then
                    Leap = "NotLeapYear"
                End If
            Catch ex As Exception
            End Try
            ' Every breakup except Yearly needs a starting year. An empty box stops here with a
            ' message before any sheet work starts.
            If Cbo_Breakup.SelectedItem.ToString <> "Yearly" Then
                If Txt_StartYear.Text = "" Then
                    MessageBox.Show("Please Enter the Starting Year", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Exit Sub
                End If
            End If
            If Cbo_Breakup.SelectedItem.ToString = "Half Yearly" And Txt_StartYear.Text = "" Then
                ErrorProvider1.SetError(Txt_StartYear, "Please Enter the Fin. Year Beginning")
            End If
            If Cbo_Breakup.SelectedItem.ToString = "Quarterly" And Txt_StartYear.Text = "" Then
                ErrorProvider1.SetError(Txt_StartYear, "Please Enter the Fin. Year Beginning")
            End If
            If Cbo_Breakup.SelectedItem.ToString = "Monthly" And Txt_StartYear.Text = "" Then
                ErrorProvider1.SetError(Txt_StartYear, "Please Enter the Fin. Year Beginning")
            End If
            ' Each non-yearly branch keeps the same order: build the breakup, record the active
            ' sheet name in that branch's own OrgShtName field, apply the trendline option, then
            ' delete columns. Each step has its own Try, so a failure in one step still lets the
            ' next one run.
            If Cbo_Breakup.SelectedItem.ToString = "Monthly" Then
                Try
                    Monthly()
                Catch ex As Exception
                End Try

                Monthly_OrgShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Try
                    Code4TrendlineOption_Monthly()
                Catch ex As Exception
                End Try
                Try
                    Columns2Delete4Monthly()

                Catch ex As Exception
                End Try
            End If

            If Cbo_Breakup.SelectedItem.ToString = "Quarterly" Then

                Try
                    Quarterly()
                Catch ex As Exception
                End Try

                ' This is read after Quarterly() returns, so it names the sheet active at that
                ' point, which may differ from the one active when OK was pressed.
                Quarterly_OrgShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Try
                    Code4TrendlineOption_Quarterly()
                Catch ex As Exception
                End Try
                Try
                    Columns2Delete4Quaterly()

                Catch ex As Exception
                End Try
            End If
            ' Half Yearly calls the unsuffixed Code4TrendlineOption, unlike the Monthly and
            ' Quarterly branches, which call their own suffixed versions.
            If Cbo_Breakup.SelectedItem.ToString = "Half Yearly" Then
                Try
                    HalfYearly()
                Catch ex As Exception
                End Try

                HalfYearly_OrgShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Try
                    Code4TrendlineOption()
                Catch ex As Exception
                End Try
                Try
                    Columns2Delete4HalfYearly()

                Catch ex As Exception
                End Try
            End If
            ' Yearly runs only its breakup routine: it captures no sheet name, applies no
            ' trendline step and deletes no columns.
            If Cbo_Breakup.SelectedItem.ToString = "Yearly" Then
                Try
                    Yearly()
                Catch ex As Exception
                End Try
            End If
            EndProgressBar()
        Catch ext As Exception
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

        ' These lines turn Excel back on after a run that reached the end of the outer Try.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
