' Fills the two ledger check lists with bank ledgers exported from an accounting server, then adds
' a "Cash" entry to the first list. LoadValidLedgerGroup stores a TDL export request in
' RequestXML, calls Response_TallyRequest for the reply and strips characters that would stop the
' XML from parsing. Each DSPACCNAME node under the ENVELOPE root yields one ledger name. Excel
' screen updating and alerts are turned off while the load runs.
Imports System.Data.OleDb
Imports System.IO
Imports System.Xml
Imports System.Net.Mail
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Net.Http.Headers
Imports System.Net.Http
Imports Sipmle_ICICI_DirectTransfer.APIConnect

Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

#Region "Intially read identity"

    Private Sub LoadValidLedgerGroup()
        STartProgressBar()
        ' These settings are restored whenever the load ends.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim TdlResponse As String = Nothing
        RequestXML = Nothing
        Try
            ' The request asks for a ledger-wise Trial Balance in XML. Formula ABC1 keeps only
            ' ledgers whose parent is "Bank Accounts", and formula ABC keeps only ledgers with
            ' debits or credits above zero.
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>No</DSPShowOpening><DSPShowClosing>No</DSPShowClosing><DSPShowTrans>Yes</DSPShowTrans><DSPShowNett>No</DSPShowNett><DSPShowPerc>No</DSPShowPerc><DSPShowAllAccounts>No</DSPShowAllAccounts></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Trial Balance"" ISMODIFY=""Yes""><ADD>SET: ExplodeFlag :""Yes""</ADD><ADD>SET: IsLedgerWise :""Yes""</ADD><LOCAL>Collection:Default:Add:Fetch:TBalDebits,TBalCredits</LOCAL><LOCAL>Collection:Default:Add:Filter:ABC1</LOCAL><LOCAL>Collection:Default:Add:Filter:ABC</LOCAL></REPORT><SYSTEM TYPE=""Formulae"" NAME=""ABC1"" ISMODIFY=""No"" ISFIXED=""No"" ISINTERNAL=""No"">$Parent = ""Bank Accounts""</SYSTEM><SYSTEM TYPE=""Formulae"" NAME=""ABC"" ISMODIFY=""No"" ISFIXED=""No"" ISINTERNAL=""No"">$TBalCredits>0 OR $TBalDebits >0</SYSTEM></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            TdlResponse = Nothing
            TdlResponse = Response_TallyRequest()
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
        Catch ex As Exception

            ' Any failure while building the request or fetching the reply ends the load here,
            ' before any list is filled.
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try
        Try
            HttpReplace()
        Catch ex As Exception
        End Try
        ' In Visual Basic an empty string also equals Nothing, so an empty reply exits quietly
        ' without a message.
        If TdlResponse = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If
        Try
            ' The paired entity is removed first, then lone line-feed and carriage-return
            ' entities, so no line-break entities are left in the reply.
            TdlResponse = TdlResponse.Replace("&#13;&#10;", "")
        Catch ex As Exception
        End Try
        Try
            TdlResponse = TdlResponse.Replace("&#10;", "")
        Catch ex As Exception
        End Try
        Try
            TdlResponse = TdlResponse.Replace("&#13;", "")
        Catch ex As Exception
        End Try
        Try
            ' Chr(5) is a control character that XML 1.0 does not allow, so it is replaced with a
            ' space before parsing.
            TdlResponse = TdlResponse.Replace(Chr(5), " ")
        Catch ex As Exception
        End Try
        Try
            Dim doc As New XmlDocument
            Try
                doc.Load(New StringReader(TdlResponse))
            Catch apiexp As Exception
                ' If the string cannot be parsed, the reply is passed to GetNewXMLFile and a fixed
                ' file under pfFolderPath is loaded instead. If that load also fails, the outer
                ' Catch shows the error.
                GetNewXMLFile(TdlResponse)
                doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End Try
            Dim Allenvelope As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
            For Each envelope As XmlNode In Allenvelope
                Dim All_Ledger As XmlNodeList = envelope.SelectNodes("DSPACCNAME")
                For Each ledger As XmlNode In All_Ledger

                    Try
                        ' A ledger with no DSPDISPNAME makes SelectSingleNode return Nothing. The
                        ' resulting exception is swallowed, so only that ledger is skipped.
                        LedgerName = ledger.SelectSingleNode("DSPDISPNAME").InnerText
                        Chk_Grpledger.Items.Add(LedgerName)
                        Chk_Grpledger_BT.Items.Add(LedgerName)
                    Catch ex As Exception
                    End Try
                Next
            Next
            ' "Cash" is added only to Chk_Grpledger, not to Chk_Grpledger_BT.
            Chk_Grpledger.Items.Add("Cash")
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

#End Region
End Class
