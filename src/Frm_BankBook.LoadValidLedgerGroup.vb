' Fills the Chk_Grpledger list with bank ledgers taken from a Tally Trial Balance export. The
' method sets RequestXML, calls Response_TallyRequest to get the reply text, strips encoded line
' breaks from it, parses it as XML and adds each ledger's display name. The host application's
' screen updating and alerts are switched off while this runs and switched back on along the
' normal exit paths.
Imports System.Data.SqlClient
Imports DGUI
Imports System.Xml
Imports System.IO
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.Drawing.Printing
Imports INTAX.EncryptDecrypt
Imports WINCER_Tab.CustomTabControl.CustomTabControl
Imports SHDocVw
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Partial Public Class Frm_BankBook
    Inherits System.Windows.Forms.Form

    Private Sub LoadValidLedgerGroup()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim Shri As String = Nothing
        RequestXML = Nothing
        Try
            ' Requests a ledger-wise Trial Balance whose collection is filtered to ledgers whose
            ' parent is Bank Accounts and whose debit or credit total is above zero, so only bank
            ' ledgers with activity come back.
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>No</DSPShowOpening><DSPShowClosing>No</DSPShowClosing><DSPShowTrans>Yes</DSPShowTrans><DSPShowNett>No</DSPShowNett><DSPShowPerc>No</DSPShowPerc><DSPShowAllAccounts>No</DSPShowAllAccounts></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Trial Balance"" ISMODIFY=""Yes""><ADD>SET: ExplodeFlag :""Yes""</ADD><ADD>SET: IsLedgerWise :""Yes""</ADD><LOCAL>Collection:Default:Add:Fetch:TBalDebits,TBalCredits</LOCAL><LOCAL>Collection:Default:Add:Filter:ABC1</LOCAL><LOCAL>Collection:Default:Add:Filter:ABC</LOCAL></REPORT><SYSTEM TYPE=""Formulae"" NAME=""ABC1"" ISMODIFY=""No"" ISFIXED=""No"" ISINTERNAL=""No"">$Parent = ""Bank Accounts""</SYSTEM><SYSTEM TYPE=""Formulae"" NAME=""ABC"" ISMODIFY=""No"" ISFIXED=""No"" ISINTERNAL=""No"">$TBalCredits>0 OR $TBalDebits >0</SYSTEM></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

            Shri = Nothing

            Shri = Response_TallyRequest() 'Response_TallyRequest
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

        Catch ex As Exception
            EndProgressBar()
            ' A failure in the request ends the method here.
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try
            ' HttpReplace runs again here even after the call inside the first Try, and any error
            ' it raises is ignored.
            HttpReplace()
        Catch ex As Exception
        End Try

        ' In VB, comparing a String to Nothing is true for both a null and an empty reply, so
        ' either case ends the method with the settings restored.
        If Shri = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If

        Try
            ' Removes entity-encoded CR/LF pairs first, then any lone LF or CR that remains.
            Shri = Shri.Replace("&#13;&#10;", "")
        Catch ex As Exception
        End Try
        Try
            Shri = Shri.Replace("&#10;", "")
        Catch ex As Exception
        End Try
        Try
            Shri = Shri.Replace("&#13;", "")
        Catch ex As Exception
        End Try

        Try
            Dim doc As New XmlDocument()
            Try
                ' If the text does not parse, it is passed to GetNewXMLFile, and the document is
                ' then loaded from test_Db.XML under pfFolderPath instead.
                doc.Load(New StringReader(Shri))
            Catch ex As Exception
                GetNewXMLFile(Shri)
                doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End Try
            Dim nodeList As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
            For Each Response As XmlNode In nodeList
                Dim nodeListMain As XmlNodeList = Response.SelectNodes("DSPACCNAME")
                For Each Month As XmlNode In nodeListMain
                    Try
                        ' A DSPACCNAME with no DSPDISPNAME child makes SelectSingleNode return
                        ' Nothing, so InnerText throws and that entry is skipped silently.
                        ' LedgerName is left holding the last name added.
                        LedgerName = Month.SelectSingleNode("DSPDISPNAME").InnerText
                        Chk_Grpledger.Items.Add(LedgerName)
                    Catch ex As Exception

                    End Try
                Next
            Next
            EndProgressBar()
        Catch ex As Exception
            ' A load or parse failure shows the message and restores the application settings
            ' before leaving.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
