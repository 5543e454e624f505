' Ribbon click handlers that open Tally-related tools and report forms from Excel, together with
' the check that Tally can be reached. Each handler runs the same way. It first checks a shared
' status string (CrushTally, File_StoredInOneDrive, Multiple_InstanceStatus or
' File_ReadOnlyStatus) and stops early when that string is "Yes". It then opens a modal form,
' restores Excel's alert and screen-updating settings, and sends a usage event on a background
' task. ConnectingToTally sets CrushTally from an internet check and a trial ODBC query against
' Tally, and the natural-language report handler reads that value. The import-log handler asks
' Tally for its install folder through an XML request, opens tally.imp from that folder and
' records the log location in shared ActLog fields.
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Runtime.Remoting
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Data.Odbc
Imports System.Data.DataTable
Imports System.Text.RegularExpressions
Imports System.Data
Imports Microsoft.Office.Tools.Ribbon
Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

#Region "E.Tally Conversion"
    ''' <summary>
    ''' Opens the voucher mapping form only after the workbook passes the OneDrive/multiple-instance
    ''' check and the read-only check. Errors in these checks are swallowed, so a check that throws
    ''' does not block the form.
    ''' </summary>
    Private Sub Mnu_Mapping_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_MapVouchers.Click
        Try
            Call Verify_WhetherFileSavedInOneDrive()
            If File_StoredInOneDrive = "Yes" Or Multiple_InstanceStatus = "Yes" Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try


        VerifyWhetherExcelReadOnly()
        Try
            If File_ReadOnlyStatus = "Yes" Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        ' The shared activity-log fields are cleared so that values left by an earlier tool, such
        ' as the import log, are not reused by the mapping form.
        ActLogWorkbookName = ""
        ActLogWorkSheetName = ""
        ActLogFilePath = ""

        Call IdentifyAndRemove_SpecialCharactersFromWorkSheet()

        Dim Mapping As New Frm_MappingUserSheet
        Mapping.ShowDialog()
        Try
            ' Brings Excel back to the foreground after the modal form closes, by matching its
            ' window caption. It fails silently if no workbook is active.
            AppActivate(Globals.ThisAddIn.Application.ActiveWorkbook.Application.Caption)
        Catch ex As Exception
        End Try

        lanraVik_UpdateMostUsedFunctions("Map Vouchers", "", "Data Conversion Tool")

        Try
            ' Fire-and-forget usage event. The surrounding Try only catches errors raised while
            ' the task is scheduled; exceptions thrown inside Add_MixPanel stay in the unobserved
            ' task.
            Task.Run(Function() Add_MixPanel(Me.Mnu_TCAAT_MapVouchers.Label, Me.Group_TCAAT_DataConversionTool.Label, ""))
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "F.Tools"
    ''' <summary>
    ''' Finds Tally's application folder by asking Tally for $$SysInfo ApplicationPath, opens
    ''' tally.imp from that folder in Notepad if it exists, and records the log location through
    ''' TCAAT_AddTo_Table.
    ''' </summary>
    Private Sub Mnu_TC_ImportLog_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_ImportLog.Click

        Dim Tallyinfo As String = Nothing
        RequestXML = Nothing
        Dim tallyPath As String = Nothing

        Try

            ' RequestXML is assigned before Response_TallyRequest is called, which is the order
            ' this handler relies on for the request to be sent.
            RequestXML =
      "<ENVELOPE>" &
      "<HEADER>" &
      "<VERSION>1</VERSION>" &
      "<TALLYREQUEST>Export</TALLYREQUEST>" &
      "<TYPE>Function</TYPE>" &
      "<ID>$$SysInfo</ID>" &
      "</HEADER>" &
      "<BODY>" &
      "<DESC>" &
      "<FUNCPARAMLIST>" &
      "<PARAM>ApplicationPath</PARAM>" &
      "</FUNCPARAMLIST>" &
      "</DESC>" &
      "</BODY>" &
      "</ENVELOPE>"

            Tallyinfo = Nothing
            Tallyinfo = Response_TallyRequest()

            Try
                ' Inside its own Try because Tallyinfo can still be Nothing here; the resulting
                ' NullReferenceException is swallowed.
                Tallyinfo = Tallyinfo.Replace("?", "")
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

        Try
            Call HttpReplace()
        Catch ex As Exception
        End Try

        ' In Visual Basic, comparing a string with = Nothing is also True for "", so both an empty
        ' reply and no reply end the progress bar and leave the handler.
        If Tallyinfo = Nothing Then
            Call EndProgressBar()
            Exit Sub
        End If

        Try
            Dim text As String = Tallyinfo
            ' Strips encoded CR/LF and quotes before XML parsing, so "C:\ERP&#13;&#10;" is read as
            ' "C:\ERP".
            Dim regex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
            Dim result As String = regex.Replace(text, "")
            Tallyinfo = result
        Catch ex As Exception
        End Try

        Try


            ' If the reply has several DATA nodes with a RESULT child, the loop keeps overwriting
            ' CurTallyPath, so the last RESULT wins. If the XML fails to load, tallyPath stays
            ' Nothing.
            Dim xmldoc As New System.Xml.XmlDocument
            xmldoc.Load(New StringReader(Tallyinfo))
            Dim nlTallyPath As System.Xml.XmlNodeList = xmldoc.DocumentElement.SelectNodes("/ENVELOPE/BODY")
            Dim CurTallyPath As String = Nothing
            For Each objNode As System.Xml.XmlNode In nlTallyPath
                Dim nlData As System.Xml.XmlNodeList = objNode.SelectNodes("DATA")
                For Each objNode2 As System.Xml.XmlNode In nlData
                    Try
                        CurTallyPath = objNode2.SelectSingleNode("RESULT").InnerText
                    Catch ex As Exception
                    End Try
                Next
            Next
            tallyPath = CurTallyPath
        Catch ex As Exception

        End Try

        Try
            ActLogWorkbookName = ""
            ActLogWorkSheetName = ""
            ActLogFilePath = ""
            ' With tallyPath "C:\ERP" this gives "C:\ERP\tally.imp". Notepad is launched only when
            ' that file exists, but the log is recorded in the table either way.
            Dim logPath As String = tallyPath & "\" & "tally.imp"
            If System.IO.File.Exists(logPath) Then
                System.Diagnostics.Process.Start("notepad.exe", tallyPath & "\" & "tally.imp")
            End If


            Call GetCompanyName()

            GFName = "Import Log"
            ' The current gReFirstFld value is copied into ALgReFirstFld, together with GFName,
            ' before TCAAT_AddTo_Table reads the ActLog fields set just below.
            ALgReFirstFld = gReFirstFld

            ActLogWorkbookName = "tally.imp"
            ActLogWorkSheetName = ""
            ActLogFilePath = tallyPath
            TCAAT_AddTo_Table(1)

        Catch ex As Exception

            ' Excel's alerts and screen updating are restored only when recording the log throws;
            ' the success path never turns them off in this handler.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True


        End Try

        lanraVik_UpdateMostUsedFunctions("Tools", "", "Import Log")


        Try
            Task.Run(Function() Add_MixPanel(Me.Mnu_TCAAT_ImportLog.Label, Me.Group_TCAAT_Tools.Label, ""))
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "D.Tally Reports"
    ''' <summary>
    ''' Opens the sales register form once TallyCrush reports that Tally is usable. In that case
    ''' CrushTally is anything other than "Yes", and "Yes" leaves the empty branch with no form
    ''' shown.
    ''' </summary>
    Private Sub Mnu_SalesReg4Zen_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_SalesReg4Zen.Click
        ' Alerts and screen updating stay off while the form is shown, and both are turned back on
        ' after the outer Try, because every exception inside it is caught.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Call TallyCrush()
            If CrushTally = "Yes" Then
            Else
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim Wbook_Path As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    ' A workbook that has never been saved has a FullName with no backslash or forward slash, such
                    ' as "Book1". Only such workbooks are saved as .xlsx in the per-user temporary
                    ' folder. On 5 Jan 2024 at 10:07:05.345 this gives "Book1_20240105_100705_345.xlsx". If
                    ' SaveAs fails, the error is swallowed and the form still opens.
                    If (Wbook_Path.Contains("\") Or Wbook_Path.Contains("/")) = True Then
                    Else
                        Dim WkBook_Name As String
                        WkBook_Name = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" &
                            Now.ToString("yyyyMMdd_HHmmss_fff")

                        Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" &
                                                                Environment.UserName &
                                                                "\TemporaryFiles\" &
                                                                WkBook_Name &
                                                                ".xlsx", Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)

                    End If
                Catch ex As Exception
                End Try


                Dim SalesReg4Zen As New Frm_SalesRegister4Zen
                SalesReg4Zen.ShowDialog()
            End If

        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            Task.Run(Function() Add_MixPanel(Me.Mnu_SalesReg4Zen.Label, Me.Grp_TCAAT_ExportFromTally.Label, Me.Mnu_TCAAT_Reports.Label))
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Same pattern as the sales register handler: the Tally check through TallyCrush, saving an
    ''' unsaved workbook to the per-user temporary folder, then the debtor follow-up form.
    ''' </summary>
    Private Sub Mnu_DebtorsFollowUp_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_DebtorsFollowUp.Click
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Call TallyCrush()
            If CrushTally = "Yes" Then
            Else
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim Wbook_Path As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    ' The same unsaved-workbook rule as in Mnu_SalesReg4Zen_Click: only a FullName
                    ' without a path separator triggers the SaveAs to a timestamped .xlsx.
                    If (Wbook_Path.Contains("\") Or Wbook_Path.Contains("/")) = True Then
                    Else
                        Dim WkBook_Name As String
                        WkBook_Name = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" &
                            Now.ToString("yyyyMMdd_HHmmss_fff")

                        Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" &
                                                                Environment.UserName &
                                                                "\TemporaryFiles\" &
                                                                WkBook_Name &
                                                                ".xlsx", Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)

                    End If
                Catch ex As Exception
                End Try

                Dim DebtorFollowUp As New Frm_DebtorFollowUp
                DebtorFollowUp.ShowDialog()
            End If

        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            Task.Run(Function() Add_MixPanel(Me.Mnu_DebtorsFollowUp.Label, Me.Grp_TCAAT_ExportFromTally.Label, Me.Mnu_TCAAT_TallyMaster.Label))
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Unlike the other report handlers, this one checks Tally with ConnectingToTally (internet
    ''' check plus ODBC query) before opening the AI report form.
    ''' </summary>
    Private Sub Mnu_NaturalLang2TallySQL_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_NaturalLang2TallySQL.Click
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try
            Call ConnectingToTally()
            If CrushTally = "Yes" Then
            Else
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim Wbook_Path As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    If (Wbook_Path.Contains("\") Or Wbook_Path.Contains("/")) = True Then
                    Else
                        Dim WkBook_Name As String
                        WkBook_Name = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" &
                            Now.ToString("yyyyMMdd_HHmmss_fff")

                        Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" &
                                                                Environment.UserName &
                                                                "\TemporaryFiles\" &
                                                                WkBook_Name &
                                                                ".xlsx", Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)

                    End If

                Catch ex As Exception
                End Try

                ' Closes the progress window shown by ConnectingToTally and IsInternetAvailable
                ' before the modal form takes focus.
                PRISAREX_PF.processThread.Close()
                Dim AskAIForTallyReports As New Frm_AIAgent4TallyReports
                AskAIForTallyReports.ShowDialog()
            End If

        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            Task.Run(Function() Add_MixPanel(Me.Mnu_NaturalLang2TallySQL.Label, Me.Grp_OpenAI.Label, ""))
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' The balance sheet and the profit and loss handlers both open Frm_TallyBalanceSheet. The only
    ''' difference between them is the BSPnLStatus value set just before the form is shown.
    ''' </summary>
    Private Sub Mnu_BalanceSheet_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_BalanceSheet.Click
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Call TallyCrush()
            If CrushTally = "Yes" Then
            Else
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim Wbook_Path As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    If (Wbook_Path.Contains("\") Or Wbook_Path.Contains("/")) = True Then
                    Else
                        Dim WkBook_Name As String
                        WkBook_Name = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" &
                            Now.ToString("yyyyMMdd_HHmmss_fff")

                        Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" &
                                                                Environment.UserName &
                                                                "\TemporaryFiles\" &
                                                                WkBook_Name &
                                                                ".xlsx", Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)

                    End If

                Catch ex As Exception
                End Try

                ' BSPnLStatus must be set before ShowDialog, because it is the shared value that
                ' tells the two report handlers apart.
                BSPnLStatus = "BalanceSheet"
                Dim BS As New Frm_TallyBalanceSheet
                BS.ShowDialog()
            End If

        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            Task.Run(Function() Add_MixPanel(Me.Mnu_BalanceSheet.Label, Me.Grp_TCAAT_ExportFromTally.Label, Me.Mnu_TCAAT_Reports.Label))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Mnu_ProfitAndLoss_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_ProfitAndLoss.Click
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Call TallyCrush()
            If CrushTally = "Yes" Then
            Else
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim Wbook_Path As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    If (Wbook_Path.Contains("\") Or Wbook_Path.Contains("/")) = True Then
                    Else
                        Dim WkBook_Name As String
                        WkBook_Name = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" &
                            Now.ToString("yyyyMMdd_HHmmss_fff")

                        Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" &
                                                                Environment.UserName &
                                                                "\TemporaryFiles\" &
                                                                WkBook_Name &
                                                                ".xlsx", Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)

                    End If
                Catch ex As Exception
                End Try

                ' "ProfitAndLoss" is the value that separates this handler from
                ' Mnu_BalanceSheet_Click, which sets "BalanceSheet" before showing the same form.
                BSPnLStatus = "ProfitAndLoss"
                Dim BS As New Frm_TallyBalanceSheet
                BS.ShowDialog()
            End If

        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            Task.Run(Function() Add_MixPanel(Me.Mnu_ProfitAndLoss.Label, Me.Grp_TCAAT_ExportFromTally.Label, Me.Mnu_TCAAT_Reports.Label))
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Connecting to Tally"
    ''' <summary>
    ''' Sets CrushTally to "No" only when an internet request succeeds and an ODBC query of ledger
    ''' names from Tally completes. Every failure sets it to "Yes" after showing a message.
    ''' </summary>
    Private Sub ConnectingToTally()
        PRISAREX_PF.processThread.Show("Checking connection to Tally. Please wait...")

        Try
            ' When IsInternetAvailable returns False, it has already closed the progress window,
            ' so this branch only shows the message, marks Tally as unusable and exits.
            If IsInternetAvailable() = True Then
            Else
                System.Windows.Forms.MessageBox.Show("Unable to connect internet. Please check your connection and try again.", "T-CAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                CrushTally = "Yes"
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try
            Dim oCon As New OdbcConnection()
            Dim dtSum As New DataTable
            'Connection string to connect to Tally using ODBC Driver
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and this picks the
                ' matching Tally ODBC DSN on port 9000. With any other size, oCon remains a
                ' connection with no string, so Open throws and the Tally-not-open message is
                ' shown.
                If IntPtr.Size() = 4 Then 'For 32 bit
                    oCon = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size() = 8 Then 'For 64 bit
                    oCon = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            'While fetching Data from Tally, TALLY collection should be selected.
            Dim sQSum As String = ""

            ' The query is only a probe of the connection. The ledger names filled into dtSum are
            ' not used after this method returns.
            sQSum = "Select $Name As [LedgerName] From Ledger"

            oCon.Open()
            Using objAdaptSum As New OdbcDataAdapter(sQSum, oCon)
                Try
                    objAdaptSum.Fill(dtSum)
                Finally
                    'Note: Always close ODBC connection
                    oCon.Close()
                End Try
            End Using

            ' Reached only if Open and Fill both succeed; an exception from either jumps to the
            ' Catch, which sets CrushTally to "Yes".
            CrushTally = "No"


        Catch ex As Exception

            ' Any ODBC failure, including a missing DSN or driver, is reported with this single
            ' message telling the user to open Tally.
            System.Windows.Forms.MessageBox.Show("Tally must be open to proceed with the connection. Please open Tally and try again.", "T-CAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk)
            CrushTally = "Yes"
            PRISAREX_PF.processThread.Close()
        End Try
        ' The progress window is closed on every path that reaches here, success or failure.
        PRISAREX_PF.processThread.Close()

    End Sub



    ''' <summary>
    ''' Returns True when an HTTP request to a public site gets a response within 3000 ms. On
    ''' success the progress window it shows stays open for the caller to close.
    ''' </summary>
    Public Function IsInternetAvailable() As Boolean
        PRISAREX_PF.processThread.Show("Checking internet connection. Please wait...")
        Try
            Dim request As WebRequest = WebRequest.Create("http://www.google.com")
            request.Timeout = 3000

            ' The response is disposed as soon as it is obtained; only getting a response matters,
            ' not its content.
            Using response As WebResponse = request.GetResponse()
                Return True 'Internet is available
            End Using
        Catch e As WebException
            ' Timeouts, DNS failures and HTTP error statuses all surface as WebException and count
            ' as no internet. Other exception types are not caught here and pass to the caller.
            PRISAREX_PF.processThread.Close()
            Return False 'Internet is not available
        End Try

    End Function

#End Region

End Class
