' Builds one worksheet of voucher lines whose account name contains "tds". For each name in
' Ary_LedgersUnderExpenseVouchers, it escapes the name for XML, requests that ledger's voucher
' report through Response_TallyRequest, repairs the reply text and parses its DSPVCH elements into
' parallel lists. Matching lines become rows of the DGV_LedVch_Summary grid, which collects rows
' across all ledgers. After the loop the grid is pasted through the clipboard into a new worksheet
' named from GFName, then aligned, sorted and stripped of the group columns the user left
' unticked; with no rows, the new sheet only says No Records Found. Ledgers whose reply cannot be
' parsed go into NoRecord_All, an empty reply envelope skips the ledger silently, and the
' clipboard, the active sheet and fields such as Ledger and Validation are shared state
' throughout.
Imports System.Data.SqlClient
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports WINCER_GRD
Imports WINCER_PF
Imports System.Text.RegularExpressions
Imports System.Threading.Thread
Imports System.Resources
Imports System.Reflection
Imports System.Xml
Imports System.Net.Http
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb


Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The code relies on these being set before the call: Ary_LedgersUnderExpenseVouchers holds
    ''' the ledger names, gReMinVal and gReMaxVal hold the period years, and Excel has an active
    ''' workbook and sheet, because every new worksheet is inserted after the active sheet. Screen
    ''' updating and alerts are turned off here; within this method screen updating is turned back
    ''' on only in the no-response handler.
    ''' </summary>
    Private Sub ListOfLedgersDetails4LedgersWithTDS()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Rows collect in this grid across every ledger of the loop, and its RowCount after the
        ' loop chooses between the No Records Found sheet and the data sheet, so it has to start
        ' empty.
        DGV_LedVch_Summary.Rows.Clear()
        DGV_LedVch_Summary.DataSource = Nothing
        StartProgressBar1()
        ' Holds the reply for the current ledger; it is rewritten step by step from the raw reply
        ' into text that XmlDocument can load.
        Dim XMLResp_IF As String = Nothing
        ' RequestXML is a field, not a local; each ledger's request is written into it just before
        ' Response_TallyRequest, which takes no arguments, is called.
        RequestXML = Nothing

        For Each Ledger1 In Ary_LedgersUnderExpenseVouchers
            ' Ledger is a shared field that starts as the stored name and is turned into its
            ' XML-escaped form, while Ledger1 keeps the original text and is what column B of the
            ' grid shows.
            Ledger = Ledger1.ToString
            ' Each check below runs in turn, so every listed character found is escaped.
            If Ledger.Contains("&") = True Then
                Try
                    ' The ampersand has to be escaped before any of the entities below are added;
                    ' doing it later would turn the ampersand of each added entity into &amp;,
                    ' e.g. Â would end up as &amp;#194;.
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            ' This runs on every pass without a check, since Replace on text without < returns the
            ' same text. Only & and < must be escaped in element text, so > and apostrophes are
            ' left as they are.
            Ledger = Ledger.Replace("<", "&lt;")
            If Ledger.Contains("""") = True Then
                Try
                    ' Quotes are escaped, so the name sent is the stored name.
                    Ledger = Ledger.Replace("""", "&quot;")
                Catch ex As Exception

                End Try
            End If
            ' From here on, each accented letter is replaced by its decimal numeric character
            ' reference, e.g. a name "Ôm" is sent as "&#212;m". Upper-case letters are checked
            ' first, then the lower-case set, each letter in its own independent check.
            If Ledger.Contains("Â") = True Then
                Try
                    Ledger = Ledger.Replace("Â", "&#194;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ĉ") = True Then
                Try
                    Ledger = Ledger.Replace("Ĉ", "&#264;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ê") = True Then
                Try
                    Ledger = Ledger.Replace("Ê", "&#202;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ĝ") = True Then
                Try
                    Ledger = Ledger.Replace("Ĝ", "&#284;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ĥ") = True Then
                Try
                    Ledger = Ledger.Replace("Ĥ", "&#292;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Î") = True Then
                Try
                    Ledger = Ledger.Replace("Î", "&#206;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ĵ") = True Then
                Try
                    Ledger = Ledger.Replace("Ĵ", "&#308;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ô") = True Then
                Try
                    Ledger = Ledger.Replace("Ô", "&#212;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ŝ") = True Then
                Try
                    Ledger = Ledger.Replace("Ŝ", "&#348;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Û") = True Then
                Try
                    Ledger = Ledger.Replace("Û", "&#219;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ŵ") = True Then
                Try
                    Ledger = Ledger.Replace("Ŵ", "&#372;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ŷ") = True Then
                Try
                    Ledger = Ledger.Replace("Ŷ", "&#374;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ẑ") = True Then
                Try
                    Ledger = Ledger.Replace("Ẑ", "&#7824;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("â") = True Then
                Try
                    Ledger = Ledger.Replace("â", "&#226;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ĉ") = True Then
                Try
                    Ledger = Ledger.Replace("ĉ", "&#265;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ê") = True Then
                Try
                    Ledger = Ledger.Replace("ê", "&#234;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ĝ") = True Then
                Try
                    Ledger = Ledger.Replace("ĝ", "&#285;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ĥ") = True Then
                Try
                    Ledger = Ledger.Replace("ĥ", "&#293;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("î") = True Then
                Try
                    Ledger = Ledger.Replace("î", "&#238;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ĵ") = True Then
                Try
                    Ledger = Ledger.Replace("ĵ", "&#309;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ô") = True Then
                Try
                    Ledger = Ledger.Replace("ô", "&#244;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ŝ") = True Then
                Try
                    Ledger = Ledger.Replace("ŝ", "&#349;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("û") = True Then
                Try
                    Ledger = Ledger.Replace("û", "&#251;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ŵ") = True Then
                Try
                    Ledger = Ledger.Replace("ŵ", "&#373;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ŷ") = True Then
                Try
                    Ledger = Ledger.Replace("ŷ", "&#375;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ẑ") = True Then
                Try
                    Ledger = Ledger.Replace("ẑ", "&#7825;")
                Catch ex As Exception

                End Try
            Else
                Ledger = Ledger
            End If
            ' SelectedLedgerName receives the escaped form, with entity references such as &amp;
            ' still in it.
            SelectedLedgerName = Ledger
            Try
                ' The request asks for the Ledger Vouchers report of this one ledger in XML, with
                ' ExplodeVNum set to Yes and ExplodeFlag and ExplodeNarrFlag set to No, for 01/04
                ' of gReMinVal to 31/03 of gReMaxVal. Both radio options build the same text, and
                ' if neither is checked RequestXML keeps what it held before.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :" & """" & "01/04/" & gReMinVal & """" & "</ADD><ADD> SET: SVTODATE :" & """" & "31/03/" & gReMaxVal & """" & "</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :" & """" & "01/04/" & gReMinVal & """" & "</ADD><ADD> SET: SVTODATE :" & """" & "31/03/" & gReMaxVal & """" & "</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If

                XMLResp_IF = Nothing

                ' If this returns Nothing, the Contains check on the envelope below throws at the
                ' latest, and control goes to the no-response handler at the end of this Try.
                XMLResp_IF = Response_TallyRequest()

                ' The escaped name decides how the reply is repaired: both the question mark and
                ' the replacement character U+FFFD are mapped to the accented letter whose
                ' reference the name contains. Only the first matching branch in this order runs,
                ' so a name holding both Â and ê maps every such character to Â. The mapping
                ' applies to the whole reply, not just the ledger name.
                If Ledger.Contains("&#194;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "Â")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "Â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "Î")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "Î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "Ô")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "Û")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "Û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "â")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "ê")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "î")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "ô")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "û")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        XMLResp_IF = XMLResp_IF.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try
                Else
                    ' When the name has none of the listed letters, every question mark in the
                    ' reply is deleted, e.g. a narration "Paid?" becomes "Paid".
                    XMLResp_IF = XMLResp_IF.Replace("?", "")
                End If
                ' An empty envelope means the report returned nothing for this ledger. Validation
                ' becomes Yes and the ledger is skipped without touching any worksheet and without
                ' an entry in NoRecord_All.
                If XMLResp_IF.Contains("<ENVELOPE></ENVELOPE>") = True Then
                    Validation = "Yes"
                    Continue For
                Else
                    ' Validation is a shared flag; after the loop it is set to No again before the
                    ' data sheet is built, whatever the last ledger left in it.
                    Validation = "No"
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception
                ' Reached when the request or the first handling of its reply throws. The message
                ' is shown once per failing ledger and the loop moves on, so several failures give
                ' several message boxes.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                Continue For
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Dim TxtResp As String = Nothing
            TxtResp = RTxt_XML.Text
            TxtResp = XMLResp_IF
            ' The reply text is put on the clipboard here; it is cleared again after the text
            ' cleanup below, before the grid contents are copied through the clipboard at the end.
            Clipboard.SetText(TxtResp)

            Dim xlWorkBook As Object
            ' Worksheets.Add with an After argument inserts a sheet right after the active one and
            ' makes it active, so the ActiveSheet.Delete further down removes this same sheet
            ' again, and each ledger leaves the sheet count as it was.
            xlWorkBook = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))


            Try
                Try
                    ' CR and LF are replaced separately, so a CR LF pair becomes two spaces; the
                    ' six-space pattern matched below depends on how many spaces this leaves.
                    TxtResp = TxtResp.Replace(vbCr, " ")
                Catch ex As Exception

                End Try
                Try
                    TxtResp = TxtResp.Replace(vbLf, " ")
                Catch ex As Exception

                End Try

                ' Empty date elements are dropped so they are not selected as DSPVCHDATE nodes,
                ' whose count drives the row loop further down.
                If TxtResp.Contains("<DSPVCHDATE></DSPVCHDATE>") = True Then
                    TxtResp = TxtResp.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If TxtResp.Contains("</DSPVCHCRAMT>") = True Then
                    ' An empty VCHLEDNARREXPLOSION element is inserted after every closing
                    ' credit-amount tag, e.g. "<DSPVCHCRAMT>500</DSPVCHCRAMT>" becomes
                    ' "<DSPVCHCRAMT>500</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>".
                    TxtResp = TxtResp.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                ' Where the reply already had such an element after exactly six spaces, the
                ' inserted empty one is taken out again, so that amount keeps only its own
                ' element; with any other spacing, both elements stay.
                If TxtResp.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") = True Then
                    TxtResp = TxtResp.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try

            ' The cleaned text replaces the reply, and everything after this point works on
            ' XMLResp_IF.
            XMLResp_IF = TxtResp
            Try
                ' Every double quote is removed, including any that delimit attribute values, and
                ' surrounding whitespace is trimmed; text that no longer parses is handled by the
                ' file fallback when loading.
                XMLResp_IF = XMLResp_IF.Replace("""", "").Trim()
            Catch ex As Exception

            End Try

            Try
                ' Clipboard.Clear throws when the clipboard cannot be opened, and the empty Catch
                ' lets the ledger continue.
                Clipboard.Clear()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' With alerts off, Excel deletes the sheet without asking for confirmation.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception

            End Try
            EndProgressBar()
            ' Ledger is still in its escaped form here, e.g. "&amp;" for "&".
            processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' In VB, comparing a String to Nothing with = is also true for an empty string, so an
            ' empty reply and a missing one both skip the regex cleanup.
            If (XMLResp_IF = Nothing) Then
                EndProgressBar()
            Else
                Try
                    Dim strInput1 As String = XMLResp_IF
                    ' Removes encoded line breaks and &quot; entities before parsing, so they do
                    ' not reach InnerText.
                    Dim regexSearch1 As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    ' The alternation lists &#13;&#10; first, so a CR LF pair is removed in one
                    ' match; the regex is built anew on every ledger pass.
                    Dim r3 As New Regex(regexSearch1, RegexOptions.Compiled)
                    Dim strReplace As String = r3.Replace(strInput1, "")
                    XMLResp_IF = strReplace

                Catch ex As Exception

                End Try
            End If

            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so XmlDocument.Load
                ' would reject text containing it; each one becomes a space.
                XMLResp_IF = XMLResp_IF.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            ' XML =======================================================================================Ledger Vouchers

            Try
                Dim m_XmlDoc As New XmlDocument
                Dim m_node As XmlNode

                Try
                    ' Parsing from the string is tried first. If that throws, GetNewXMLFile is
                    ' called with the same text and the document is loaded from test_Db.XML under
                    ' pfFolderPath; if that load throws too, the outer Catch records the ledger in
                    ' NoRecord_All.
                    m_XmlDoc.Load(New StringReader(XMLResp_IF))
                Catch ex As Exception
                    GetNewXMLFile(XMLResp_IF)
                    m_XmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Try
                    XMLResp_IF = XMLResp_IF.Replace("&amp:", "&")

                Catch ex As Exception

                End Try

                ' Each field is read into its own list in document order, and the row loop pairs
                ' them by position, so the n-th date, account, type, number, debit and credit are
                ' taken as one voucher line.
                Dim VoucherDate As String = Nothing
                Dim VoucherDate1 = New ArrayList
                Dim Bank As String = Nothing
                Dim Bank1 = New ArrayList
                Dim VchType As String = Nothing
                Dim VchType1 = New ArrayList
                Dim VchNo As String = Nothing
                Dim VchNo1 = New ArrayList
                Dim VchDebitAmt As String = Nothing
                Dim VchDebitAmt1 = New ArrayList
                Dim VchCreditAmt As String = Nothing
                Dim VchCreditAmt1 = New ArrayList

                ' The absolute path /ENVELOPE matches only the root element when it is named
                ' ENVELOPE, so this loop runs at most once, and the selections below find only
                ' elements that are direct children of ENVELOPE.
                Dim m_nodelist As XmlNodeList = m_XmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each m_node In m_nodelist
                    Dim inc As Integer = 0
                    Dim Nodes As XmlNodeList = m_node.SelectNodes("DSPVCHDATE")

                    For Each node As XmlNode In Nodes
                        Try

                            VoucherDate = node.InnerText
                            ' The date text is wrapped as CDate('...'), e.g. text X becomes
                            ' CDate('X'); the wrapper is taken off again in column A after the
                            ' paste, by the two Replace calls on that column.
                            VoucherDate = "CDate('" & VoucherDate & "')"

                            VoucherDate1.Add(VoucherDate)


                        Catch ex As Exception

                        End Try
                    Next

                    ' DSPVCHLEDACCOUNT gives the account of each voucher line, and its lower-cased
                    ' text decides which lines are kept.
                    Dim Nodes1 As XmlNodeList = m_node.SelectNodes("DSPVCHLEDACCOUNT")

                    For Each node As XmlNode In Nodes1
                        Try
                            Bank = node.InnerText
                            Bank1.Add(Bank)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim Nodes2 As XmlNodeList = m_node.SelectNodes("DSPVCHTYPE")

                    For Each node As XmlNode In Nodes2
                        Try
                            ' An empty type becomes "-", so a blank cell in column D can only come
                            ' from a missing list entry, and those rows are deleted later.
                            If node.InnerText <> "" Then
                                VchType = node.InnerText
                            Else
                                VchType = "-"
                            End If
                            VchType1.Add(VchType)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim Nodes3 As XmlNodeList = m_node.SelectNodes("DSPEXPLVCHNUMBER")

                    For Each node As XmlNode In Nodes3
                        Try
                            If node.InnerText <> "" Then
                                VchNo = node.InnerText
                                ' Strips a six-character prefix and one trailing character. For
                                ' input "(No. : 123)": removing 6 gives " 123)", trimming gives
                                ' "123)", and removing the last character gives "123". Text
                                ' shorter than six characters, or empty after trimming, throws
                                ' here, and then the text reached so far is added for this node.
                                VchNo = VchNo.Remove(0, 6)
                                VchNo = VchNo.Trim()
                                VchNo = VchNo.Remove(VchNo.Length - 1)
                            Else
                                VchNo = "-"
                            End If
                            VchNo1.Add(VchNo)
                        Catch ex As Exception
                            VchNo1.Add(VchNo)
                        End Try
                    Next

                    Dim Nodes4 As XmlNodeList = m_node.SelectNodes("DSPVCHDRAMT")

                    For Each node As XmlNode In Nodes4
                        Try
                            VchDebitAmt = node.InnerText
                            ' Every minus sign is removed from debit amounts, e.g. "-1,500.00"
                            ' becomes "1,500.00"; credit amounts below keep their text as
                            ' received.
                            VchDebitAmt = VchDebitAmt.Replace("-", "")
                            VchDebitAmt1.Add(VchDebitAmt)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim Nodes5 As XmlNodeList = m_node.SelectNodes("DSPVCHCRAMT")

                    For Each node As XmlNode In Nodes5
                        Try
                            ' Credit amounts go into the list unchanged, signs included.
                            VchCreditAmt = node.InnerText
                            VchCreditAmt1.Add(VchCreditAmt)
                        Catch ex As Exception

                        End Try
                    Next



                    ' The number of date nodes sets the number of lines. If the account list is
                    ' shorter, Bank1(case1) throws outside any inner Try, and the outer Catch adds
                    ' the ledger to NoRecord_All and drops its remaining lines, keeping rows
                    ' already added. A shorter type, number or amount list only leaves that cell
                    ' empty.
                    For case1 As Integer = 0 To Nodes.Count - 1 Step 1


                        Dim VchLedName As String = LCase(Bank1(case1).ToString)


                        ' LCase makes the test case-insensitive: an account "TDS Payable" becomes
                        ' "tds payable" and is kept, while "Rent" is skipped. The three letters
                        ' may appear anywhere in the name.
                        If Not VchLedName.Contains("tds") Then
                            Continue For
                        End If

                        'Add Row
                        DGV_LedVch_Summary.Rows.Add()

                        'Voucher Date
                        Try

                            ' Column A gets the CDate-wrapped date text built above.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = VoucherDate1(case1)

                        Catch ex As Exception

                        End Try

                        'Ledger Name
                        Try
                            ' Column B takes the name as listed, before escaping. Only &amp; is
                            ' turned back in Ledger itself, so NoRecord_All at 797 may receive
                            ' either form.
                            Ledger = Ledger.Replace("&amp;", "&")
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger1.ToString
                        Catch ex As Exception

                        End Try

                        'Ledger Account
                        Try
                            ' Cells 2 to 6 become sheet columns C to G: account, voucher type,
                            ' voucher number, debit and credit. The alignment, Comma style,
                            ' blank-row deletion and sort further down address these column
                            ' letters.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = Bank1(case1)
                        Catch ex As Exception

                        End Try

                        'Voucher Type Name
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = VchType1(case1)
                        Catch ex As Exception

                        End Try

                        'Voucher Number
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = VchNo1(case1)
                        Catch ex As Exception

                        End Try

                        'Debit Amount
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = VchDebitAmt1(case1)
                        Catch ex As Exception

                        End Try

                        'Credit Amount
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = VchCreditAmt1(case1)
                        Catch ex As Exception

                        End Try

                    Next
                Next
            Catch ex As Exception
                ' Rows added for this ledger before the failure stay in the grid.
                NoRecord_All.Add(Ledger)
                EndProgressBar()
            End Try


            ' ============================================================================================ XML

        Next
        ' Reached when no ledger produced a kept row, whether every reply was empty, failed, or
        ' had no account containing tds.
        If DGV_LedVch_Summary.RowCount = 0 Then
            EndProgressBar()
            Dim xlWorkBook As Object
            ' The new sheet becomes active, so the rename and the A1 text below apply to it.
            xlWorkBook = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim WrkShtName As String = GFName
            Try
                ' If ListOfSheetNames or the rename throws, the sheet keeps the name Excel gave
                ' it.
                SheetFileName = ListOfSheetNames(WrkShtName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
        Else

            Validation = "No"
            Dim xlWorkBook As Object
            xlWorkBook = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim WrkShtName As String = GFName
            Try
                SheetFileName = ListOfSheetNames(WrkShtName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try

            Dim ColCnt As Integer = 0
            ' Row 1 receives the grid's column header texts, one per column, starting at A1.
            For ColCnt = 0 To DGV_LedVch_Summary.Columns.Count - 1 Step 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColCnt + 1) = DGV_LedVch_Summary.Columns(ColCnt).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim strData As String = Nothing
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.bold = True
                ' Headers are left out of the clipboard copy because row 1 already holds them; the
                ' copy is tab-separated Unicode text pasted from A2.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()
                strData = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(strData, TextDataFormat.UnicodeText)
                ' The target runs from A2 to the last column's letter on row RowCount + 1, e.g. 25
                ' grid rows end at row 26, one lower because of the header row.
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1 & "", misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, FreezePanes freezes everything above it, which is the header
            ' row.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Every used column wider than 80 is capped at 80 and set to wrap text, so long texts
            ' grow in height instead of width.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If (Globals.ThisAddIn.Application.Selection.ColumnWidth > 80) Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next
            FreezeHeaderRow()
            If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then Exit Sub
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
            ' These two replacements take the CDate(' and ') wrappers off the texts in column A,
            ' leaving only the date text.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' Column A is right-aligned here, overriding the left alignment set above; B to D are
            ' left-aligned and E to G right-aligned.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select
                ' F and G hold the debit and credit amounts, which get Excel's Comma style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                ' Rows whose voucher-type cell in column D is blank are deleted. SpecialCells
                ' throws when no blank cell exists, and the empty Catch then leaves the sheet as
                ' it is.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' The sort belongs to the worksheet named LedgerName1, while the key and range
                ' references come from Application.Range, which resolves against the active sheet.
                ' If no sheet has that name, Worksheets throws and the data stays unsorted.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear
                ' Sort by column A, then by columns D and E.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                ' D is the voucher type and E the voucher number, so lines with the same date
                ' group by type and then by number.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    ' Set the range to be sorted, and then sort.
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    ' Header Yes keeps row 1 out of the sort.
                    .Header = XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Constants.xlBoth
                    .SortMethod = XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception

            End Try

            Try

                ' ActShtName stores the data sheet's name before AddingParentAndPrimaryGroup runs.
                If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    AddingParentAndPrimaryGroup()
                End If

            Catch ex As Exception

            End Try

            ' When the primary-group box is unchecked, the header row is searched for the exact
            ' texts CorrLN_PrimaryGroup and LN_PrimaryGroup, and each column found is deleted.
            ' Find returns Nothing when a text is absent, so the Select on it throws and the Catch
            ' leaves the sheet unchanged.
            If Chk_PrimaryGroup.Checked = False Then
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                    Dim ColumnName As String = Globals.ThisAddIn.Application.Selection.Address
                    ' The found cell's Address goes through REMOVEALPHA, and the result is used as
                    ' both ends of the Columns range that is deleted.
                    ColumnName = REMOVEALPHA(ColumnName)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(ColumnName & ":" & ColumnName & "").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                    Dim ColumnName As String = Globals.ThisAddIn.Application.Selection.Address
                    ColumnName = REMOVEALPHA(ColumnName)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(ColumnName & ":" & ColumnName & "").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try
            End If

            ' The same search and delete runs for CorrLN_Parent and LN_Parent when the parent box
            ' is unchecked. LookAt xlWhole keeps LN_Parent from matching CorrLN_Parent.
            If Chk_Parent.Checked = False Then
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                    Dim ColumnName As String = Globals.ThisAddIn.Application.Selection.Address
                    ColumnName = REMOVEALPHA(ColumnName)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(ColumnName & ":" & ColumnName & "").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                    Dim ColumnName As String = Globals.ThisAddIn.Application.Selection.Address
                    ColumnName = REMOVEALPHA(ColumnName)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(ColumnName & ":" & ColumnName & "").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try
            End If

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 switches filtering on for the surrounding data region; on a
                ' sheet that already has a filter, the same call switches it off.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try

            Try
                ' The file loaded by the parsing fallback is removed only here, in the data-sheet
                ' branch. The existence check means a run that never used the fallback does
                ' nothing.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

        End If


    End Sub

End Class
