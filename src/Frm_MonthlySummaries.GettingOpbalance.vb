' Asks Tally for the opening balance of the ledger named by Selected_Item and stores it in the
' shared OpBalance field. The request is placed in RequestXML and sent through
' Response_TallyRequest. The reply is cleaned of escaped line breaks and quotes, then parsed as
' XML. If it cannot be parsed directly, GetNewXMLFile is called and the test_Db.XML file under
' pfFolderPath is loaded instead. Any connection or reading error ends the progress bar and shows
' a message box.
Imports System.IO
Imports System.Security
Imports System.Text.RegularExpressions
Imports System.Xml
Imports T_CAAT.App_CommonMethods

Partial Public Class Frm_MonthlySummaries
    Inherits Form

#Region "Declaration"
#End Region

#Region "Functions"
    Private Sub GettingOpbalance()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim nn As String = Nothing
        RequestXML = Nothing

        Try
            ' SecurityElement.Escape keeps ledger names containing &, < or quotes valid inside the
            ' ID element.
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>EXPORT</TALLYREQUEST><TYPE>OBJECT</TYPE><SUBTYPE>Ledger</SUBTYPE><ID TYPE=""Name"">" & SecurityElement.Escape(Selected_Item) & "</ID></HEADER><BODY><DESC><STATICVARIABLES><SVCURRENTCOMPANY>YOUR COMPANY NAME</SVCURRENTCOMPANY><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><FETCHLIST><FETCH>OPENINGBALANCE</FETCH><FETCH>CLOSINGBALANCE</FETCH></FETCHLIST></DESC></BODY></ENVELOPE>"

            nn = Nothing

            nn = Response_TallyRequest()
            Try
                ' If the reply is Nothing, the Replace throws and the empty Catch swallows it,
                ' leaving the check below to end the routine.
                nn = nn.Replace("?", "")
            Catch ex As Exception

            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
        Catch ex As Exception

            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Exit Sub

        End Try

        ' In VB an empty string also equals Nothing here, so a blank reply exits silently.
        If nn = Nothing Then EndProgressBar() : Exit Sub

        Dim asd As String

        Try
            asd = nn
            ' For example, "A&#13;&#10;B" becomes "AB".
            Dim myRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
            Dim sa As String = myRegex.Replace(asd, "")
            nn = sa
        Catch ex As Exception

        End Try

        Try
            Dim XMLdoc As New XmlDocument

            Try
                XMLdoc.Load(New StringReader(nn))
            Catch ex As Exception
                Call GetNewXMLFile(nn)
                XMLdoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End Try
            Dim TMSGRoot As XmlNode = Nothing
            TMSGRoot = XMLdoc.DocumentElement
            OpBalance = ""

            Dim VouRoutList As XmlNodeList = Nothing
            VouRoutList = TMSGRoot.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/LEDGER")
            ' With several LEDGER nodes the last one wins. With none, OpBalance stays empty.
            For Each VNode As XmlNode In VouRoutList
                OpBalance = VNode.SelectSingleNode("OPENINGBALANCE").InnerText
            Next
        Catch ex As Exception
            OpBalance = ""
            EndProgressBar()
            MessageBox.Show("Error in reading Tally response: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

#End Region

End Class
