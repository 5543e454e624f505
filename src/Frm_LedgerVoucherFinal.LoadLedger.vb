' Loads ledger names into the form's pickers by sending a trial balance export request and reading
' the reply. The request text goes into the shared RequestXML field before Response_TallyRequest
' is called. The reply is cleaned and then parsed as XML. Each DSPACCNAME entry's DSPDISPNAME text
' goes to the checklist and to lst, and from lst to the combo box and its autocomplete list.
' Screen updating and alerts are switched off first and switched back on at the early exits and at
' the end.
Imports System.IO
Imports System.Xml

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    Private Sub LoadLedger()
        Call STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Clearing all four collections first stops a repeated load from duplicating names. The
        ' placeholder added next sits at combo index 0, so the name at lst(i) lands at combo index
        ' i+1.
        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()
        lst.Clear()
        MySource.Clear()
        Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
        Dim ServerResponse As String = Nothing

        RequestXML = Nothing

        Try
            ' The TDL marks the report as ledger-wise and exploded and adds formula ABC as a
            ' filter. Only ledgers whose debit or credit total is above zero come back: for
            ' example, debits 0 and credits 500 is kept.
            RequestXML = ("<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>No</DSPShowOpening><DSPShowClosing>No</DSPShowClosing><DSPShowTrans>Yes</DSPShowTrans><DSPShowNett>No</DSPShowNett><DSPShowPerc>No</DSPShowPerc><DSPShowAllAccounts>No</DSPShowAllAccounts></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Trial Balance"" ISMODIFY=""Yes""><ADD>SET: ExplodeFlag :""Yes""</ADD><ADD>SET: IsLedgerWise :""Yes""</ADD><LOCAL>Collection:Default:Add:Fetch:TBalDebits,TBalCredits</LOCAL><LOCAL>Collection:Default:Add:Filter:ABC</LOCAL></REPORT><SYSTEM TYPE=""Formulae"" NAME=""ABC"" ISMODIFY=""No"" ISFIXED=""No"" ISINTERNAL=""No"">$TBalCredits>0 OR $TBalDebits >0</SYSTEM></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>")
            ServerResponse = Nothing
            ServerResponse = Response_TallyRequest()
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
        Catch ex As Exception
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
        ' VB's = treats Nothing and an empty string as equal, so an empty reply also exits here
        ' without a message.
        If ServerResponse = Nothing Then
            Call EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If
        Try
            ServerResponse = ServerResponse.Replace("&#13;&#10;" & "", "")
        Catch exx As Exception
        End Try
        Try
            ServerResponse = ServerResponse.Replace("&#10;" & "", "")
        Catch ex As Exception
        End Try
        Try
            ServerResponse = ServerResponse.Replace("&#13;" & "", "")
        Catch ex As Exception
        End Try
        Try
            ' Chr(5) is not a legal XML 1.0 character, so it becomes a space before parsing.
            ServerResponse = ServerResponse.Replace(Chr(5), " ")
        Catch exx As Exception
        End Try

        Try
            Dim xmlDoc As New XmlDocument()

            Try
                xmlDoc.Load(New StringReader(ServerResponse))
            Catch ex As Exception
                ' If the string does not parse, the reply is passed to GetNewXMLFile and a fixed
                ' file under pfFolderPath is loaded instead. A failure there reaches the outer
                ' Catch.
                GetNewXMLFile(ServerResponse)
                xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            End Try
            Dim nodes As XmlNodeList
            nodes = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

            For Each node As XmlNode In nodes
                Dim subnode As XmlNodeList = node.SelectNodes("DSPACCNAME")
                For Each sub_node As XmlNode In subnode
                    ' A DSPACCNAME without a DSPDISPNAME child throws here, which ends the loop
                    ' and leaves the names added so far in place.
                    LedgerName = sub_node.SelectSingleNode("DSPDISPNAME").InnerText
                    Chk_SelectLedger.Items.Add(LedgerName)
                    lst.Add(LedgerName)
                Next
            Next

            Try
                For i = 0 To lst.Count - 1
                    Cbo_LedgerName.Items.Add(lst(i))
                Next
                MySource.AddRange(lst.ToArray())
                Cbo_LedgerName.AutoCompleteCustomSource = MySource
                Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
            Catch ex As Exception
            End Try
            ' Selects the placeholder, so no ledger is chosen after a load.
            Cbo_LedgerName.SelectedIndex = 0
            Call EndProgressBar()
        Catch ex As Exception
            Call EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

            Exit Sub
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub
End Class
