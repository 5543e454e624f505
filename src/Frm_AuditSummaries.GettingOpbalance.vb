' Fetches the opening balance of the ledger named by Selected_Item and stores it in OpBalance. It
' sends an XML export request through Response_TallyRequest, then strips characters from the reply
' that would stop it parsing. It reads the balance from the LEDGER nodes of the reply, falling
' back to a file written by GetNewXMLFile if the text will not load.
Imports System.IO
Imports System.Xml

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    Private Sub GettingOpbalance()

        With Globals.ThisAddIn.Application
            .ScreenUpdating = False
            .DisplayAlerts = False
        End With

        '-------------------------------------Tally Mapping------------------------------------------
        Dim Result As String = Nothing
        GlobalVariable1.RequestXML = Nothing

        Try
            ' Escaping Selected_Item keeps names containing characters such as & or < from
            ' breaking the request XML.
            GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>EXPORT</TALLYREQUEST><TYPE>OBJECT</TYPE><SUBTYPE>Ledger</SUBTYPE><ID TYPE=""Name"">" & System.Security.SecurityElement.Escape(Selected_Item) & "</ID></HEADER><BODY><DESC><STATICVARIABLES><SVCURRENTCOMPANY>YOUR COMPANY NAME</SVCURRENTCOMPANY><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><FETCHLIST><FETCH>OPENINGBALANCE</FETCH><FETCH>CLOSINGBALANCE</FETCH></FETCHLIST></DESC></BODY></ENVELOPE>"
            '---------------------------------------------------------------------------------------
            Result = Nothing
            Result = Response_TallyRequest()

            Try
                ' If Result is Nothing, Replace throws and the empty catch lets the null reach the
                ' check below.
                Result = Result.Replace("?", "")
            Catch ex As Exception

            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Only failures while building or sending the request reach here, so OpBalance keeps
            ' whatever value it had before.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        ' For strings, VB treats "" as equal to Nothing, so an empty reply also takes this branch.
        If Result = Nothing Then
            EndProgressBar()
        Else
            Try
                Dim inputString As String = Result
                ' Encoded line breaks and quotes are dropped, so "A&#13;&#10;B" becomes "AB".
                Dim regex As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim outputString As String = regex.Replace(inputString, "")
                Result = outputString
            Catch ex As Exception
            End Try

            Try
                ' Chr(5) is a control character that XML 1.0 forbids, so leaving it in would make
                ' Load throw.
                Result = Result.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            Try

                OpBalance = ""
                Dim xmlDoc As New XmlDocument()
                Try
                    xmlDoc.Load(New System.IO.StringReader(Result))
                Catch ex As Exception
                    ' If the fallback file also fails to load, OpBalance is left empty.
                    GetNewXMLFile(Result)
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                OpBalance = ""
                ' Each match overwrites OpBalance, so the last LEDGER wins, and no match leaves it
                ' "". A ledger without OPENINGBALANCE throws here and keeps the earlier value.
                For Each node As XmlNode In xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/LEDGER")

                    OpBalance = node.SelectSingleNode("OPENINGBALANCE").InnerText

                Next

            Catch ex As Exception
            End Try
        End If

    End Sub

End Class
