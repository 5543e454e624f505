' Fills the ledger checklist from Tally by building a Trial Balance export request in the
' RequestXML field and calling Response_TallyRequest, which takes no argument, to get the reply.
' The reply is cleaned of encoded line breaks and a control character, then parsed as XML. Each
' DSPDISPNAME under a DSPACCNAME element of the ENVELOPE root becomes one list item, in document
' order. Connection and parse errors both end the progress bar and show a message.
Imports System.Xml
Imports System.IO
Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    Public Sub LoadValidLedger1()
        With Globals.ThisAddIn.Application
            .ScreenUpdating = False
            .DisplayAlerts = False
        End With
        ' The list is cleared first so that a repeated load does not add the earlier names again.
        Chk_SelectLedger1.Items.Clear()
        Dim Response As String = Nothing
        RequestXML = Nothing
        Try

            ' The TDL asks for ledger-wise, exploded output with debit and credit totals. The ABC
            ' formula keeps only accounts where either total is above zero.
            RequestXML = "<ENVELOPE>" & "<HEADER>" &
                                    "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Data</TYPE>" &
                                        "<ID>Trial Balance</ID>" &
                                    "</HEADER>" & "<BODY>" & "<DESC>" & "<STATICVARIABLES>" &
                                          "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "<DSPShowOpening>No</DSPShowOpening>" &
                                          "<DSPShowClosing>No</DSPShowClosing>" & "<DSPShowTrans>Yes</DSPShowTrans>" &
                                            "<DSPShowNett>No</DSPShowNett>" & "<DSPShowPerc>No</DSPShowPerc>" & "<DSPShowAllAccounts>No</DSPShowAllAccounts>" &
                                            "</STATICVARIABLES>" &
                                    "<TDL>" & "<TDLMESSAGE>" & "<REPORT NAME=""Trial Balance"" ISMODIFY=""Yes"">" & "<ADD>SET: ExplodeFlag :""Yes""</ADD>" &
                                    "<ADD>SET: IsLedgerWise :""Yes""</ADD>" & "<LOCAL>Collection:Default:Add:Fetch:TBalDebits,TBalCredits</LOCAL>" &
                                    "<LOCAL>Collection:Default:Add:Filter:ABC</LOCAL>" & "</REPORT>" & "<SYSTEM TYPE=""Formulae"" NAME=""ABC"" ISMODIFY=""No"" ISFIXED=""No"" ISINTERNAL=""No"">$TBalCredits>0 OR $TBalDebits >0</SYSTEM>" &
                                    "</TDLMESSAGE>" & "</TDL>" & "</DESC>" & "</BODY>" & "</ENVELOPE>"


            Response = Nothing
            Response = Response_TallyRequest()
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            HttpReplace()
        Catch ex As Exception

        End Try
        ' In Visual Basic this comparison is also true for an empty string, so an empty reply ends
        ' here without a message.
        If Response = Nothing Then
            EndProgressBar()
            Exit Sub
        End If
        Try
            Response = Response.Replace("&#13;&#10;", "")
        Catch ex As Exception

        End Try
        Try
            Response = Response.Replace("&#10;", "")
        Catch ex As Exception

        End Try
        Try
            Response = Response.Replace("&#13;", "")
        Catch ex As Exception

        End Try
        Try
            ' XML 1.0 does not allow Chr(5), so it is turned into a space before parsing.
            Response = Response.Replace(Chr(5), " ")
        Catch ex As Exception

        End Try
        Try
            Dim dd As New XmlDocument
            Try
                ' If the string fails to parse, the reply goes to GetNewXMLFile and test_Db.XML
                ' under pfFolderPath is read instead. A failure there falls to the outer handler.
                dd.Load(New StringReader(Response))
            Catch ex As Exception
                GetNewXMLFile(Response)
                dd.Load(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
            End Try

            For Each x1 As XmlNode In dd.DocumentElement.SelectNodes("/ENVELOPE")

                For Each x As XmlNode In x1.SelectNodes("DSPACCNAME")
                    Dim l_name As String
                    ' A DSPACCNAME with no DSPDISPNAME throws here and stops filling the list.
                    ' Names already added stay.
                    l_name = x.SelectSingleNode("DSPDISPNAME").InnerText
                    Chk_SelectLedger1.Items.Add(l_name)
                Next
            Next

        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Try

    End Sub

End Class
