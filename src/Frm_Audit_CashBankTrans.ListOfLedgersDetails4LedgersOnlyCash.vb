' For each ledger checked in Chk_ListOfLedgers, the code escapes the name for XML, builds a
' voucher-export request in RequestXML, fetches the reply through Response_TallyRequest, and
' parses the ENVELOPE children into parallel lists, one per field. Entries with the same index
' across those lists form one voucher, and that voucher becomes a grid row only when the ledger or
' its account contains "cash". Then the grid is pasted into a new worksheet through the clipboard
' and formatted, sorted and filtered. With no rows, that sheet only says "No Records Found". Form
' fields Ledger, RequestXML and Validation carry state between these steps.
Imports System.Deployment.Application
Imports System.IO
Imports System.Windows.Forms.ComponentModel.Com2Interop
Imports System.Xml
Imports WINCER_PF.processThread
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing.Text
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Data.OleDb
Imports Mixpanel
Imports Newtonsoft.Json

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    Private Sub ListOfLedgersDetails4LedgersOnlyCash()
        ' Alerts are switched off here so that deleting the scratch sheet in each pass asks for no
        ' confirmation. Screen updating stays off while sheets are added, filled and deleted.
        With Globals.ThisAddIn.Application
            .ScreenUpdating = False
            .DisplayAlerts = False
        End With
        ' Any error from SelectAll is swallowed, so the loop still runs over whatever items are
        ' checked at that moment.
        Try : SelectAll(Chk_ListOfLedgers) : Catch ex As Exception : End Try
        ' Rows from an earlier run are cleared first, or they would be exported again. The
        ' DataSource is detached because Rows.Add, used below, is not allowed on a data-bound
        ' DataGridView.
        DGV_LedVch_Summary.Rows.Clear() : DGV_LedVch_Summary.DataSource = Nothing
        StartProgressBar1()
        Dim ReceivedXMLFrmTally As String
        ReceivedXMLFrmTally = Nothing
        RequestXML = Nothing
        ' Ledger is a form-level field reassigned for each item, so after the loop it holds the
        ' last ledger processed.
        For Each item In Chk_ListOfLedgers.CheckedItems
            Ledger = item.ToString()
            ' Each check below runs in turn, so every listed character found is rewritten: "A & Â"
            ' becomes "A &amp; &#194;". The name goes into the request XML as it stands, so "&"
            ' must be escaped.
            If Ledger.Contains("&") Then
                ' This replacement must stay ahead of the "<", ">", quote and accent replacements,
                ' since their output contains "&". Run after them, it would turn "&lt;" into
                ' "&amp;lt;".
                Try : Ledger = Ledger.Replace("&", "&amp;") : Catch ex As Exception : End Try
            End If
            ' This runs unconditionally; Replace on a name without these characters returns it
            ' unchanged. For example, "A<B>" is sent as "A&lt;B&gt;".
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
            If Ledger.Contains("""") Then
                ' Double quotes are sent as &quot;, so the name still matches its ledger.
                Try : Ledger = Ledger.Replace("""", "&quot;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("Â") Then
                ' Accented letters go out as numeric references, e.g. "Â" as "&#194;". The
                ' branches that read the response look for these same references, so both lists
                ' must stay in step.
                Try : Ledger = Ledger.Replace("Â", "&#194;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("Ĉ") Then
                Try : Ledger = Ledger.Replace("Ĉ", "&#264;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("Ê") Then
                Try : Ledger = Ledger.Replace("Ê", "&#202;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("Ĝ") Then
                Try : Ledger = Ledger.Replace("Ĝ", "&#284;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("Ĥ") Then
                Try : Ledger = Ledger.Replace("Ĥ", "&#292;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("Î") Then
                Try : Ledger = Ledger.Replace("Î", "&#206;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("Ĵ") Then
                Try : Ledger = Ledger.Replace("Ĵ", "&#308;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("Ô") Then
                Try : Ledger = Ledger.Replace("Ô", "&#212;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("Ŝ") Then
                Try : Ledger = Ledger.Replace("Ŝ", "&#348;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("Û") Then
                Try : Ledger = Ledger.Replace("Û", "&#219;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("Ŵ") Then
                Try : Ledger = Ledger.Replace("Ŵ", "&#372;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("Ŷ") Then
                Try : Ledger = Ledger.Replace("Ŷ", "&#374;") : Catch ex As Exception : End Try
            End If
            ' "&#7824;" and "&#7825;" are the only five-digit references in this list. The reply
            ' branches test for these exact texts, so a new letter needs an entry in both places.
            If Ledger.Contains("Ẑ") Then
                Try : Ledger = Ledger.Replace("Ẑ", "&#7824;") : Catch ex As Exception : End Try
            End If
            ' The lowercase letters follow the same order as the uppercase ones above. The reply
            ' branches test uppercase references first, so a name holding both cases is repaired
            ' only with its uppercase letter.
            If Ledger.Contains("â") Then
                Try : Ledger = Ledger.Replace("â", "&#226;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("ĉ") Then
                Try : Ledger = Ledger.Replace("ĉ", "&#265;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("ê") Then
                Try : Ledger = Ledger.Replace("ê", "&#234;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("ĝ") Then
                Try : Ledger = Ledger.Replace("ĝ", "&#285;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("ĥ") Then
                Try : Ledger = Ledger.Replace("ĥ", "&#293;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("î") Then
                Try : Ledger = Ledger.Replace("î", "&#238;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("ĵ") Then
                Try : Ledger = Ledger.Replace("ĵ", "&#309;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("ô") Then
                Try : Ledger = Ledger.Replace("ô", "&#244;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("ŝ") Then
                Try : Ledger = Ledger.Replace("ŝ", "&#349;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("û") Then
                Try : Ledger = Ledger.Replace("û", "&#251;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("ŵ") Then
                Try : Ledger = Ledger.Replace("ŵ", "&#373;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("ŷ") Then
                Try : Ledger = Ledger.Replace("ŷ", "&#375;") : Catch ex As Exception : End Try
            End If
            If Ledger.Contains("ẑ") Then
                Try : Ledger = Ledger.Replace("ẑ", "&#7825;") : Catch ex As Exception : End Try
            Else : Ledger = Ledger
            End If
            ' SelectedLedgerName receives the escaped form, for example "A &amp; B" rather than "A
            ' & B".
            SelectedLedgerName = Ledger
            Try
                ' If neither radio button is checked, RequestXML is not rebuilt. It keeps the
                ' previous ledger's request, or Nothing on the first pass. Both branches build the
                ' same envelope text.
                If Me.Rb_TallyGateway.Checked = True Then
                    ' The period is a financial year built from two globals: with gReMinVal = N
                    ' and gReMaxVal = N+1, the dates run from 01/04/N to 31/03/N+1. The escaped
                    ' name goes inside LEDGERNAME, and the ADD lines change the "Ledger Vouchers"
                    ' report because ISMODIFY is "Yes".
                    RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Data</TYPE>" & "<ID>Ledger Vouchers</ID>" & "</HEADER>" & "<BODY>" & "<DESC>" & "<STATICVARIABLES>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" & "</STATICVARIABLES>" & "<TDL>" & "<TDLMESSAGE>" & "<REPORT NAME=" & """" & "Ledger Vouchers" & """" & " ISMODIFY=" & """" & "Yes" & """" & ">" & "<ADD> SET:ExplodeVNum :" & """" & "Yes" & """" & "</ADD>" & "<ADD> SET: ExplodeFlag :" & """" & "No" & """" & "</ADD>" & "<ADD> SET: SVFROMDATE :" & """" & "01/04/" & GlobalVariable1.gReMinVal & """" & "</ADD>" & "<ADD> SET: SVTODATE :" & """" & "31/03/" & GlobalVariable1.gReMaxVal & """" & "</ADD>" & "<ADD> SET:ExplodeNarrFlag :" & """" & "No" & """" & "</ADD>" & "</REPORT>" & "</TDLMESSAGE>" & "</TDL>" & "</DESC>" & "</BODY>" & "</ENVELOPE>"
                ElseIf Me.Rb_Custom.Checked = True Then
                    RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Data</TYPE>" & "<ID>Ledger Vouchers</ID>" & "</HEADER>" & "<BODY>" & "<DESC>" & "<STATICVARIABLES>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" & "</STATICVARIABLES>" & "<TDL>" & "<TDLMESSAGE>" & "<REPORT NAME=" & """" & "Ledger Vouchers" & """" & " ISMODIFY=" & """" & "Yes" & """" & ">" & "<ADD> SET:ExplodeVNum :" & """" & "Yes" & """" & "</ADD>" & "<ADD> SET: ExplodeFlag :" & """" & "No" & """" & "</ADD>" & "<ADD> SET: SVFROMDATE :" & """" & "01/04/" & GlobalVariable1.gReMinVal & """" & "</ADD>" & "<ADD> SET: SVTODATE :" & """" & "31/03/" & GlobalVariable1.gReMaxVal & """" & "</ADD>" & "<ADD> SET:ExplodeNarrFlag :" & """" & "No" & """" & "</ADD>" & "</REPORT>" & "</TDLMESSAGE>" & "</TDL>" & "</DESC>" & "</BODY>" & "</ENVELOPE>"
                End If
                ReceivedXMLFrmTally = Nothing
                ' Response_TallyRequest takes no argument, so RequestXML must be set before this
                ' call. If the call returns Nothing, the Contains test below throws, and the Catch
                ' skips the ledger with a message.
                ReceivedXMLFrmTally = Response_TallyRequest()
                ' Only the first branch whose reference is in the sent name runs. It turns every
                ' "?" and U+FFFD in the whole response into that one letter, not just those in the
                ' name. For a name sent with "&#226;", each "?" anywhere becomes "â".
                If Ledger.Contains("&#194;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "Â") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "Â") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "Ĉ") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "Ĉ") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "Ê") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "Ê") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "Ĝ") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "Ĝ") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "Ĥ") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "Ĥ") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "Î") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "Î") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "Ĵ") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "Ĵ") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "Ô") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "Ô") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "Ŝ") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "Ŝ") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "Û") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "Û") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "Ŵ") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "Ŵ") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "Ŷ") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "Ŷ") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "Ẑ") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "Ẑ") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "â") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "â") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "ĉ") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "ĉ") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "ê") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "ê") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "ĝ") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "ĝ") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "ĥ") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "ĥ") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "î") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "î") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "ĵ") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "ĵ") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "ô") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "ô") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "ŝ") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "ŝ") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "û") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "û") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "ŵ") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "ŵ") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "ŷ") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "ŷ") : Catch ex As Exception : End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "ẑ") : Catch ex As Exception : End Try
                    Try : ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("�", "ẑ") : Catch ex As Exception : End Try
                Else
                    ' A name holding none of the listed references loses every "?" in the whole
                    ' reply, for example "Cash?Book" becomes "CashBook". The U+FFFD character is
                    ' left as it is.
                    ReceivedXMLFrmTally = ReceivedXMLFrmTally.Replace("?", "")
                End If
                ' A reply with an empty envelope means there are no vouchers. Continue For skips
                ' HttpReplace, the scratch sheet and parsing for this ledger and goes to the next
                ' one.
                If ReceivedXMLFrmTally.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"
                    ' Errors from HttpReplace are swallowed here and on the call after the Try
                    ' block, so parsing goes ahead either way.
                    Try : HttpReplace() : Catch ex As Exception : End Try
                End If
            Catch ex As Exception
                ' Screen updating comes back on only so the message can be seen. The loop then
                ' moves to the next ledger, so each ledger without a reply shows its own message.
                EndProgressBar()
                With Globals.ThisAddIn.Application
                    .ScreenUpdating = True
                End With
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                GoTo NextLed
            End Try
            Try : HttpReplace() : Catch ex As Exception : End Try
            Dim Response As String = Nothing
            Response = RTxt_XML.Text
            ' Parsing works from this copy of the cleaned reply, so the clipboard text and the XML
            ' read below both come from it.
            Response = ReceivedXMLFrmTally
            Try : Clipboard.SetText(Response) : Catch ex As Exception : End Try
            ' Worksheets.Add makes the new sheet active. The Delete call a few steps below removes
            ' ActiveSheet, which is this sheet, so no other sheet may be activated in between.
            Dim aa1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                ' Line breaks become spaces, so tags that were on separate lines are now separated
                ' only by spaces. The six-space pattern below matches only when that run of spaces
                ' is exactly six long.
                Try : Response = Response.Replace(vbCr, " ") : Catch ex As Exception : End Try
                Try : Response = Response.Replace(vbLf, " ") : Catch ex As Exception : End Try
                If Response.Contains("<DSPVCHDATE></DSPVCHDATE>") = True Then
                    ' Empty date elements are dropped before parsing, so they add nothing to the
                    ' date list. That list's length decides how many vouchers are read.
                    Response = Response.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If Response.Contains("</DSPVCHCRAMT>") = True Then
                    ' An empty narration element is inserted after every credit amount. For
                    ' example, "</DSPVCHCRAMT><DSPVCHDATE>" becomes
                    ' "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION><DSPVCHDATE>".
                    Response = Response.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT>" & "<VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                If Response.Contains("</DSPVCHCRAMT>" & "<VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      " & "<VCHLEDNARREXPLOSION>") = True Then
                    ' Where a narration element already followed six spaces later, the empty one
                    ' just inserted is taken out again. The text returns to "</DSPVCHCRAMT>
                    ' <VCHLEDNARREXPLOSION>", so each voucher keeps a single narration element.
                    Response = Response.Replace("</DSPVCHCRAMT>" & "<VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      " & "<VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>" & "      " & "<VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception : End Try
            ' Every double-quote character is removed from the whole reply, and leading and
            ' trailing spaces are trimmed.
            Try : Response = Response.Replace(ChrW(34), "").Trim() : Catch ex As Exception : End Try
            Try : Clipboard.Clear() : Catch ex As Exception : End Try
            ' DisplayAlerts is set to False again just before Delete, so Excel shows no
            ' confirmation even if something turned alerts back on.
            Try : Globals.ThisAddIn.Application.DisplayAlerts = False : Globals.ThisAddIn.Application.ActiveSheet.Delete : Catch ex As Exception : End Try
            EndProgressBar()
            ' The message shows Ledger in its escaped form, so "A & B" appears as "A &amp; B".
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' A reply that has become empty skips to the next ledger without adding any grid rows.
            If Response = Nothing Then
                EndProgressBar()
                GoTo NextLed
            Else
                Try
                    Dim input As String = Response
                    ' The longest alternative comes first, so an encoded CR-LF pair is removed as
                    ' a unit; for example, "Cash&#13;&#10;Book" becomes "CashBook". Every "&quot;"
                    ' in the reply is also removed, not only those in names.
                    Dim myRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = myRegex.Replace(input, "")
                    Response = result
                Catch ex As Exception
                End Try
                ' U+0005 is a control character that XML 1.0 does not allow, so a single one would
                ' make the load below fail. It is replaced with a space.
                Try : Response = Response.Replace(ChrW(5), " ") : Catch ex As Exception : End Try
                Try
                    Dim xe1 As XmlNodeList, xNode1, xNode2, xNode3, xNode4, xNode5, xNode6, xNode7, xNode8 As XmlNode, _
                    L1 As String = Nothing, _
                    L2 As String = Nothing, _
                    L3 As String = Nothing, _
                    L4 As String = Nothing, _
                    L5 As String = Nothing, _
                    L6 As String = Nothing, _
                    L7 As String = Nothing, _
                    L8 As String = Nothing
                    Dim AL_DSPVCHDATE, AL_DSPVCHLEDACCOUNT, AL_DSPVCHTYPE, AL_DSPEXPLVCHNUMBER, AL_DSPVCHDRAMT, AL_DSPVCHCRAMT As ArrayList

                    Dim xmlDoc As XmlDocument = New XmlDocument()
                    ' With no resolver, external DTDs and entities named in the reply are not
                    ' fetched while loading.
                    xmlDoc.XmlResolver = Nothing
                    Try
                        ' If the string does not parse, GetNewXMLFile is given the text and the
                        ' fixed test_Db.XML path is loaded. If that load fails too, the outer
                        ' Catch puts the ledger in NoRecord_All.
                        xmlDoc.Load(New StringReader(Response))
                    Catch ex As Exception
                        GetNewXMLFile(Response)
                        xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    Try
                        Response = Response.Replace("&amp:", "&")	'Gets Replaced with &
                    Catch ex As Exception
                    End Try
                    ' This absolute path returns at most the single root element, and none when
                    ' the root is not ENVELOPE. In that case no lists are filled and no rows are
                    ' added.
                    xe1 = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE") ' row selection
                    ' The six lists are created once per ledger, before the node loop, so each
                    ' pass starts with empty lists.
                    L1 = Nothing : AL_DSPVCHDATE = New ArrayList : L2 = Nothing : AL_DSPVCHLEDACCOUNT = New ArrayList : L3 = Nothing : AL_DSPVCHTYPE = New ArrayList : L4 = Nothing : AL_DSPEXPLVCHNUMBER = New ArrayList : L5 = Nothing : AL_DSPVCHDRAMT = New ArrayList : L6 = Nothing : AL_DSPVCHCRAMT = New ArrayList : L7 = Nothing
                    For Each xNode1 In xe1
                        Dim Index_WB As Integer = Nothing : Index_WB = 0
                        Dim xe_DSPVCHDATE, xe_DSPVCHLEDACCOUNT, xe_DSPVCHTYPE, xe_DSPEXPLVCHNUMBER, xe_DSPVCHDRAMT, xe_DSPVCHCRAMT As XmlNodeList

                        ' SelectNodes with a bare name matches only direct children of ENVELOPE,
                        ' in document order. The i-th entry of each list is taken to belong to the
                        ' i-th voucher, so a skipped or extra element shifts every later row.
                        xe_DSPVCHDATE = xNode1.SelectNodes("DSPVCHDATE") 'Node traversing
                        For Each xNode2 In xe_DSPVCHDATE
                            Try
                                L1 = xNode2.InnerText
                                ' A value v is stored as the text "CDate('v')". The two Replace
                                ' calls on column A of the finished sheet strip this wrapper
                                ' again.
                                L1 = "CDate('" & L1 & "')"
                                AL_DSPVCHDATE.Add(L1) 'Finding
                            Catch ex As Exception
                            End Try
                        Next

                        xe_DSPVCHLEDACCOUNT = xNode1.SelectNodes("DSPVCHLEDACCOUNT") 'Node traversing
                        For Each xNode3 In xe_DSPVCHLEDACCOUNT
                            Try
                                L2 = xNode3.InnerText
                                AL_DSPVCHLEDACCOUNT.Add(L2) 'Finding
                            Catch ex As Exception
                            End Try
                        Next

                        xe_DSPVCHTYPE = xNode1.SelectNodes("DSPVCHTYPE") 'Node traversing
                        For Each xNode4 In xe_DSPVCHTYPE
                            Try
                                ' An empty voucher type is stored as "-". Later, rows whose column
                                ' D (type) is blank are deleted, so this keeps such vouchers on
                                ' the sheet.
                                If xNode4.InnerText <> "" Then
                                    L3 = xNode4.InnerText
                                Else
                                    L3 = "-"
                                End If
                                AL_DSPVCHTYPE.Add(L3) 'Finding
                            Catch ex As Exception
                            End Try
                        Next

                        xe_DSPEXPLVCHNUMBER = xNode1.SelectNodes("DSPEXPLVCHNUMBER") 'Node traversing
                        For Each xNode5 In xe_DSPEXPLVCHNUMBER
                            Try
                                If xNode5.InnerText <> "" Then
                                    ' Example: "ABCDEF123)" loses six characters to give "123)",
                                    ' then its last character after trimming, to give "123".
                                    L4 = xNode5.InnerText 'Finding
                                    ' This drops the first six characters, then the last one after
                                    ' trimming. A value of six characters or fewer throws, and the
                                    ' catch adds "-" to this list for that voucher.
                                    L4 = L4.Remove(0, 6) ' ( If any Alphabets are there and that needs not to be displayed in Excel, rather than numbers)
                                    L4 = L4.Trim().Remove(L4.Trim().Length - 1)
                                Else
                                    L4 = "-"
                                End If
                                AL_DSPEXPLVCHNUMBER.Add(L4)

                            Catch ex As Exception
                                ' Only this list adds a placeholder when an entry fails. The other
                                ' lists skip a failed entry and become one item shorter.
                                AL_DSPEXPLVCHNUMBER.Add("-")
                            End Try
                        Next

                        xe_DSPVCHDRAMT = xNode1.SelectNodes("DSPVCHDRAMT") 'Node traversing
                        For Each xNode6 In xe_DSPVCHDRAMT
                            Try
                                L5 = xNode6.InnerText
                                ' Every minus sign is removed from the debit amount, so "-1500.00"
                                ' is stored as "1500.00". Credit amounts are kept as sent.
                                L5 = L5.Replace("-", "")
                                AL_DSPVCHDRAMT.Add(L5) 'Finding
                            Catch ex As Exception
                            End Try
                        Next

                        xe_DSPVCHCRAMT = xNode1.SelectNodes("DSPVCHCRAMT") 'Node traversing
                        For Each xNode7 In xe_DSPVCHCRAMT
                            Try
                                L6 = xNode7.InnerText
                                AL_DSPVCHCRAMT.Add(L6)
                            Catch ex As Exception
                            End Try
                        Next

                        ' The row count follows the date list, and each other list is read at the
                        ' same index. The account lookup in the next test is outside any inner
                        ' Try, so a shorter account list throws into the outer Catch. Rows already
                        ' added stay in the grid.
                        For Index_WB = 0 To xe_DSPVCHDATE.Count - 1
                            ' Because Or evaluates both sides, the account entry is read even when
                            ' the ledger name already contains "cash". A ledger such as
                            ' "Cash-in-hand" keeps every voucher, while "Sales" keeps only
                            ' vouchers whose account contains "cash", such as "Petty Cash".
                            If LCase(Ledger).Contains("cash") Or LCase(AL_DSPVCHLEDACCOUNT(Index_WB).ToString).Contains("cash") Then
                                DGV_LedVch_Summary.Rows.Add()
                                ' The grid columns are date, selected ledger, account, type,
                                ' voucher number, debit and credit. The sheet steps below depend
                                ' on that order: A dates, D blank-row test, E sort key, F:G comma
                                ' style.
                                Try : DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = AL_DSPVCHDATE.Item(Index_WB) : Catch ex As Exception : End Try
                                ' Only "&amp;" and "&quot;" are turned back for display. Numeric
                                ' references stay, so "Â" shows as "&#194;".
                                Try : Ledger = Ledger.Replace("&amp;", "&").Replace("&quot;", Chr(34)) : DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger : Catch ex As Exception : End Try
                                Try : DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = AL_DSPVCHLEDACCOUNT.Item(Index_WB) : Catch ex As Exception : End Try
                                Try : DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = AL_DSPVCHTYPE.Item(Index_WB) : Catch ex As Exception : End Try
                                Try : DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = AL_DSPEXPLVCHNUMBER.Item(Index_WB) : Catch ex As Exception : End Try
                                Try : DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = AL_DSPVCHDRAMT.Item(Index_WB) : Catch ex As Exception : End Try
                                Try : DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = AL_DSPVCHCRAMT.Item(Index_WB) : Catch ex As Exception : End Try
                            End If
                        Next
                    Next

                Catch ex As Exception
                    ' A ledger whose reply cannot be loaded or walked is recorded in NoRecord_All
                    ' and skipped. Grid rows it added before the failure remain.
                    NoRecord_All.Add(Ledger)
                    EndProgressBar()
                    GoTo NextLed
                End Try
            End If

' The target of every GoTo in the loop; falling through to Next goes on to the next checked
' ledger.
NextLed:
        Next

        ' The rest runs once, after every ledger. An empty grid gives a sheet with only a bold "No
        ' Records Found" in A1.
        If DGV_LedVch_Summary.RowCount = 0 Then
            EndProgressBar()
            Dim aa1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim FlNameVar As String = GlobalVariable1.GFName
            ' The sheet is named "Vch_" plus the ListOfSheetNames entry for GFName. If the lookup
            ' fails or Excel rejects the name, for example because a sheet already has it, the
            ' sheet keeps Excel's default name.
            Try : SheetFileName = GlobalVariable1.ListOfSheetNames(FlNameVar) : Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName : Catch ex As Exception : End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Else
            ' Resetting Validation here means an empty reply for one earlier ledger does not stop
            ' the formatting at the check further down.
            Validation = "No"
            Dim FlNameVar As String = GlobalVariable1.GFName
            Dim aa1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try : SheetFileName = GlobalVariable1.ListOfSheetNames(FlNameVar) : Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName : Catch ex As Exception : End Try
            Try : Delimiters() : Catch ex As Exception : End Try
            ' Row 1 gets each grid column's HeaderText, with grid column i going to sheet column i
            ' + 1.
            Dim i As Integer = Nothing : i = 0 : Do While i <= DGV_LedVch_Summary.Columns.Count - 1 : Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_LedVch_Summary.Columns(i).HeaderText.ToString : i = i + 1 : Loop
            Dim ObjVar_Sheet = Globals.ThisAddIn.Application.ActiveSheet, Missing_Value = System.Reflection.Missing.Value
            ObjVar_Sheet.Range("A1", Missing_Value).entirerow.font.bold = True
            ' Excluding headers means the paste at A2 holds only data, under the header row
            ' already written. The Unicode text is tab-separated, so Excel splits it into cells
            ' when pasting.
            DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_LedVch_Summary.SelectAll()
            Dim CopyDataGrid As String = TryCast(DGV_LedVch_Summary.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(CopyDataGrid, TextDataFormat.UnicodeText)
            ' The target starts at A2 and spans ColumnCount columns and RowCount rows. With 50
            ' rows it ends on row 51, in the column ConvertToLetter gives for the column count.
            ObjVar_Sheet.Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & (DGV_LedVch_Summary.RowCount + 1), Missing_Value).Select()
            ObjVar_Sheet.Paste()
            Clipboard.Clear()
            releaseObject1(ObjVar_Sheet)
            Globals.ThisAddIn.Application.ActiveSheet.tab.colorindex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).entirerow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Dim ColumFinder As Integer = Nothing
            ' Each used column is autofitted, then capped at width 80 with wrap turned on. A
            ' column autofitted to 120 ends at 80 and wraps.
            For ColumFinder = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Dim TheColumn = Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColumFinder + 1).entirecolumn
                TheColumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColumFinder + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColumFinder + 1).select
            Next

            FreezeHeaderRow()
            ' Reaching this point in this branch means the grid has rows and Validation was set to
            ' "No" above.
            If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                GoTo EndPart
            End If

            With Globals.ThisAddIn.Application
                .DisplayAlerts = False
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            ' Matching with xlPart removes the wrapper text wherever it appears in a cell. After
            ' the two replacements, "CDate('v')" in column A becomes "v".
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", _
            LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows _
            , MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", _
            LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows _
            , MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Try : HormoniseColName() : Catch ex As Exception : End Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select

            Try
                ' Dates in column A and the number and amount columns E to G are right-aligned;
                ' ledger, account and type in B to D are left-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select : Globals.ThisAddIn.Application.Selection.entirecolumn.select() : Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select : Globals.ThisAddIn.Application.Selection.entirecolumn.select() : Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select : Globals.ThisAddIn.Application.Selection.entirecolumn.select() : Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try

            Try
                'Comma Format
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select
                ' Columns F and G hold debit and credit, so only they get the Comma style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Try
                'Aligning
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                ' This is the header row, realigned left after the centring applied earlier.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try

            Try
                'DeleteBlanks
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try

            Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' The sort is applied to the worksheet named by LedgerName1, while the key ranges
                ' come from the active sheet. If no worksheet has that name, the sort is skipped
                ' without notice.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                ' Keys are date (A), then voucher type (D), then voucher number (E), all
                ' ascending. Header = xlYes keeps row 1 in place.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add( _
                    Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, _
                    Order:=XlSortOrder.xlAscending, _
                    DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add( _
                    Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, _
                    Order:=XlSortOrder.xlAscending, _
                    DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add( _
                    Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, _
                    Order:=XlSortOrder.xlAscending, _
                    DataOption:=XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception
            End Try

            'PARENT PRIMARY GROUPING
            Try
                If Me.Chk_Parent.Checked = True Or Me.Chk_PrimaryGroup.Checked = True Then
                    With Globals.ThisAddIn.Application
                        .DisplayAlerts = False
                        .ScreenUpdating = False
                    End With
                    ' ActShtName is set to this sheet's name before AddingParentAndPrimaryGroup
                    ' runs.
                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Call AddingParentAndPrimaryGroup()
                End If
            Catch ex As Exception : End Try

            If Not Chk_PrimaryGroup.Checked = True Then
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    ' xlWhole matches only a cell whose whole text is "CorrLN_PrimaryGroup". This
                    ' keeps the later search for "LN_PrimaryGroup" from hitting this column. When
                    ' Find returns Nothing, Select throws, and nothing is deleted.
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                    ' The found cell's address is passed through REMOVEALPHA, and the result is
                    ' used as the "X:X" column range to delete.
                    Dim SelectdFoundCelladdrs As String = Globals.ThisAddIn.Application.Selection.Address
                    SelectdFoundCelladdrs = GlobalVariable1.REMOVEALPHA(SelectdFoundCelladdrs)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(SelectdFoundCelladdrs & ":" & SelectdFoundCelladdrs).Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    ' This runs after the "CorrLN_" column has been deleted and searches row 1
                    ' again, so column shifts from that deletion do not matter.
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                    Dim SelectdFoundCelladdrs As String = Globals.ThisAddIn.Application.Selection.Address
                    SelectdFoundCelladdrs = GlobalVariable1.REMOVEALPHA(SelectdFoundCelladdrs)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(SelectdFoundCelladdrs & ":" & SelectdFoundCelladdrs).Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
            End If

            If Not Chk_Parent.Checked = True Then
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    ' Same whole-cell search and delete as for the primary group, here for the
                    ' parent columns. It runs only when Chk_Parent is unchecked.
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                    Dim SelectdFoundCelladdrs As String = Globals.ThisAddIn.Application.Selection.Address
                    SelectdFoundCelladdrs = GlobalVariable1.REMOVEALPHA(SelectdFoundCelladdrs)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(SelectdFoundCelladdrs & ":" & SelectdFoundCelladdrs).Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                    Dim SelectdFoundCelladdrs As String = Globals.ThisAddIn.Application.Selection.Address
                    SelectdFoundCelladdrs = GlobalVariable1.REMOVEALPHA(SelectdFoundCelladdrs)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(SelectdFoundCelladdrs & ":" & SelectdFoundCelladdrs).Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
            End If
            Try

                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 covers the contiguous block around it, which is the header row
                ' and the pasted data.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                'DELETING PRE XML
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") 'Deleting Pre Created file
            Catch ex As Exception
            End Try
        End If
' Reached by the GoTo above or by falling through.
EndPart:
    End Sub
End Class
