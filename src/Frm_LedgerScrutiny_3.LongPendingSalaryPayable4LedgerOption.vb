' Pulls the vouchers of each salary payable ledger from an accounting server and writes them to a
' new, formatted Excel worksheet. For each name in Ary_SalaryPayableLedgers it escapes the name
' into an XML export request, gets the reply from Response_TallyRequest, repairs characters and
' tags in the reply, parses it with XmlDocument and adds one row per voucher date to
' DGV_LedVch_Summary. The grid is cleared once at the start and collects rows from all ledgers.
' Its final row count decides whether the output sheet only says "No Records Found" or receives
' the grid's contents through the clipboard. Ledger and Validation are class fields that carry
' values from one step to the next.
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions
Partial Public Class Frm_LedgerScrutiny_3
    Inherits Form

    Private Sub LongPendingSalaryPayable4LedgerOption()
        '/////////////////////////////////SALARY PAYABLE LEDGERS////////////////////////////////////
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The grid is unbound and emptied before the loop. Rows then build up across every ledger,
        ' and RowCount at the end of the loop decides which output branch runs.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()
        STartProgressBar()
        Dim XMLString As String = Nothing
        RequestXML = Nothing
        ' Each element is turned into text with ToString and becomes the Ledger field. Everything
        ' up to the end of the loop body handles one ledger.
        For Each element In Ary_SalaryPayableLedgers
            Dim ary_Ledvch_Splits_elements As Object
            ary_Ledvch_Splits_elements = element
            Ledger = ary_Ledvch_Splits_elements.ToString
            ' The ledger name goes inside LEDGERNAME in the request text, so "&" is escaped to
            ' keep the request well-formed XML. Each check below runs in turn, so every listed
            ' character found is replaced.
            If Ledger.Contains("&") Then
                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try
            End If
            ' Double quotes are dropped, not escaped, so a name containing quotes is sent without
            ' them.
            If Ledger.Contains("""") Then
                Try
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception
                End Try
            End If
            ' Each accented letter is replaced by its decimal character reference, which is its
            ' Unicode code point. For example, "Â" is code point 194 and becomes "&#194;". The
            ' same pattern covers the other upper-case and lower-case letters below.
            If Ledger.Contains("Â") Then
                Try
                    Ledger = Ledger.Replace("Â", "&#194;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Ĉ") Then
                Try
                    Ledger = Ledger.Replace("Ĉ", "&#264;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Ê") Then
                Try
                    Ledger = Ledger.Replace("Ê", "&#202;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Ĝ") Then
                Try
                    Ledger = Ledger.Replace("Ĝ", "&#284;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Ĥ") Then
                Try
                    Ledger = Ledger.Replace("Ĥ", "&#292;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Î") Then
                Try
                    Ledger = Ledger.Replace("Î", "&#206;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Ĵ") Then
                Try
                    Ledger = Ledger.Replace("Ĵ", "&#308;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Ô") Then
                Try
                    Ledger = Ledger.Replace("Ô", "&#212;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Ŝ") Then
                Try
                    Ledger = Ledger.Replace("Ŝ", "&#348;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Û") Then
                Try
                    Ledger = Ledger.Replace("Û", "&#219;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Ŵ") Then
                Try
                    Ledger = Ledger.Replace("Ŵ", "&#372;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Ŷ") Then
                Try
                    Ledger = Ledger.Replace("Ŷ", "&#374;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Ẑ") Then
                Try
                    Ledger = Ledger.Replace("Ẑ", "&#7824;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("â") Then
                Try
                    Ledger = Ledger.Replace("â", "&#226;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("ĉ") Then
                Try
                    Ledger = Ledger.Replace("ĉ", "&#265;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("ê") Then
                Try
                    Ledger = Ledger.Replace("ê", "&#234;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("ĝ") Then
                Try
                    Ledger = Ledger.Replace("ĝ", "&#285;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("ĥ") Then
                Try
                    Ledger = Ledger.Replace("ĥ", "&#293;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("î") Then
                Try
                    Ledger = Ledger.Replace("î", "&#238;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("ĵ") Then
                Try
                    Ledger = Ledger.Replace("ĵ", "&#309;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("ô") Then
                Try
                    Ledger = Ledger.Replace("ô", "&#244;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("ŝ") Then
                Try
                    Ledger = Ledger.Replace("ŝ", "&#349;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("û") Then
                Try
                    Ledger = Ledger.Replace("û", "&#251;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("ŵ") Then
                Try
                    Ledger = Ledger.Replace("ŵ", "&#373;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("ŷ") Then
                Try
                    Ledger = Ledger.Replace("ŷ", "&#375;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("ẑ") Then
                Try
                    Ledger = Ledger.Replace("ẑ", "&#7825;")
                Catch ex As Exception
                End Try

            Else
                Ledger = Ledger
            End If
            Try
                ' The From and To dates are written as day/month/year numbers joined by "/", with
                ' no zero padding. Day 5 of month 3 therefore appears as "5/3/" followed by the
                ' year. ExplodeVNum is set to Yes so that voucher numbers come back in the reply.
                RequestXML = "<ENVELOPE>" +
                         "<HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER>" +
                         "<BODY>" +
                         "<DESC>" +
                         "<STATICVARIABLES>" +
                         "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" +
                         "<LEDGERNAME>" + Ledger + "</LEDGERNAME>" +
                         "</STATICVARIABLES>" +
                         "<TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" +
                         "<ADD> SET:ExplodeVNum :""Yes""</ADD>" +
                         "<ADD> SET: ExplodeFlag :""No""</ADD>" +
                         "<ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD>" +
                         "<ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD>" +
                         "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" +
                         "</REPORT></TDLMESSAGE></TDL></DESC></BODY>" +
                         "</ENVELOPE>"
                XMLString = Nothing
                ' The request is put into the RequestXML field just before this call, which takes
                ' no arguments and returns the reply as text.
                XMLString = Response_TallyRequest()
                ' If the escaped name has a character reference, the reply may show that letter as
                ' "?" or as the Unicode replacement character. Only the first code that matches,
                ' in ElseIf order, is used, and every such mark anywhere in the reply becomes that
                ' one letter. For example, a name sent with "&#212;" gets each "?" in the reply
                ' turned back into "Ô".
                If Ledger.Contains("&#194;") Then
                    Try
                        XMLString = XMLString.Replace("?", "Â")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "Â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        XMLString = XMLString.Replace("?", "Ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "Ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        XMLString = XMLString.Replace("?", "Ê")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "Ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        XMLString = XMLString.Replace("?", "Ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "Ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        XMLString = XMLString.Replace("?", "Ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "Ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        XMLString = XMLString.Replace("?", "Î")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "Î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        XMLString = XMLString.Replace("?", "Ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "Ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        XMLString = XMLString.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "Ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        XMLString = XMLString.Replace("?", "Ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "Ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        XMLString = XMLString.Replace("?", "Û")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "Û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        XMLString = XMLString.Replace("?", "Ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "Ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        XMLString = XMLString.Replace("?", "Ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "Ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        XMLString = XMLString.Replace("?", "Ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "Ẑ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        XMLString = XMLString.Replace("?", "â")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        XMLString = XMLString.Replace("?", "ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        XMLString = XMLString.Replace("?", "ê")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        XMLString = XMLString.Replace("?", "ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        XMLString = XMLString.Replace("?", "ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        XMLString = XMLString.Replace("?", "î")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        XMLString = XMLString.Replace("?", "ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        XMLString = XMLString.Replace("?", "ô")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        XMLString = XMLString.Replace("?", "ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        XMLString = XMLString.Replace("?", "û")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        XMLString = XMLString.Replace("?", "ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        XMLString = XMLString.Replace("?", "ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        XMLString = XMLString.Replace("?", "ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        XMLString = XMLString.Replace("�", "ẑ")
                    Catch ex As Exception
                    End Try
                Else
                    ' With no escaped letter in the name, every "?" in the response is removed. A
                    ' name whose "&" was escaped also lands here, since "&amp;" matches none of
                    ' the tests.
                    XMLString = XMLString.Replace("?", "")
                End If
                ' A reply made only of an empty ENVELOPE means the ledger has no vouchers in the
                ' range. Validation is set to Yes, and Continue For moves to the next ledger
                ' without adding any rows.
                If XMLString.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception
                ' After this message the loop skips this ledger and goes on to the next one.
                EndProgressBar()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                EndProgressBar()
                Continue For
            End Try
            Try
                ' This runs for every ledger that reaches this point, so for a non-empty reply
                ' HttpReplace runs here a second time after the call above.
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim proJsonStr As String = Nothing
            proJsonStr = Nothing
            proJsonStr = RTxt_XML.Text
            ' Whatever RTxt_XML held, the text that goes on is the reply from the server. It is
            ' also put on the clipboard when it is not empty.
            proJsonStr = XMLString
            If Not String.IsNullOrEmpty(proJsonStr) Then Clipboard.SetText(proJsonStr)
            Dim myobject As Object
            ' Worksheets.Add puts a new sheet after the active one and makes it active. The Delete
            ' further down removes that active sheet again, so this sheet lasts only while the
            ' reply text is processed.
            myobject = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                Try
                    ' Carriage returns and line feeds become spaces. After this, the gaps between
                    ' elements are runs of spaces, which the six-space pattern matched below
                    ' depends on.
                    proJsonStr = proJsonStr.Replace(vbCr, " ")
                Catch ex As Exception
                End Try
                Try
                    proJsonStr = proJsonStr.Replace(vbLf, " ")
                Catch ex As Exception

                End Try
                ' Empty voucher date elements are removed, so they do not count as dates when rows
                ' are counted during parsing.
                If proJsonStr.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    proJsonStr = proJsonStr.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If proJsonStr.Contains("</DSPVCHCRAMT>") Then
                    ' An empty VCHLEDNARREXPLOSION is added after every credit amount. The next
                    ' step takes that empty element out again wherever a real one already follows.
                    ' Example: "</DSPVCHCRAMT>" followed by six spaces and "<VCHLEDNARREXPLOSION>"
                    ' first gets the empty pair inserted, then the replace below returns it to its
                    ' original form. Every voucher therefore ends up with exactly one narration
                    ' element.
                    proJsonStr = proJsonStr.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                If proJsonStr.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    proJsonStr = proJsonStr.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try

            XMLString = proJsonStr
            Try
                ' All remaining double quotes are removed from the reply, attribute quotes
                ' included, and the ends are trimmed.
                XMLString = XMLString.Replace("""", "").Trim()
            Catch ex As Exception
            End Try
            Try
                System.Windows.Forms.Clipboard.Clear()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Alerts are turned off again just before the delete, so Excel shows no
                ' confirmation prompt for removing the temporary sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Delete
            Catch ex As Exception
            End Try

            EndProgressBar()
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            ' In VB, comparing a String with Nothing is also true for an empty string, so an empty
            ' reply skips the entity clean-up as well.
            If XMLString = Nothing Then
                EndProgressBar()
            Else
                Try
                    Dim transstringDoc As String = XMLString
                    ' The regex strips encoded line breaks (CR+LF, LF or CR written as character
                    ' references) and "&quot;" in one pass. The three-part CR+LF alternative is
                    ' listed first, so a pair is removed as one match.
                    Dim rb As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = rb.Replace(transstringDoc, "")
                    XMLString = result
                Catch ex As Exception

                End Try
            End If
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, and XmlDocument would
                ' refuse to load text containing it. It is replaced with a space before the text
                ' is parsed.
                XMLString = XMLString.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try



            Try
                Dim XMLdoc As XmlDocument = New XmlDocument()
                Try
                    ' If the text does not load directly, GetNewXMLFile is given the text, and the
                    ' document is loaded from test_Db.XML under pfFolderPath instead. That file is
                    ' deleted at the end of the output branch for rows found.
                    XMLdoc.Load(New StringReader(XMLString))
                Catch ex As Exception
                    GetNewXMLFile(XMLString)
                    XMLdoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Try
                    XMLString = XMLString.Replace("&amp:", "&")
                Catch ex As Exception
                End Try
                Dim xmlnode As XmlNodeList
                ' The path "/ENVELOPE" is absolute, so it can match only the root element, and the
                ' outer loop below runs at most once per reply. The value lists are declared
                ' inside the ledger loop, so they start empty for each ledger.
                xmlnode = XMLdoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim dsplvchdate As String = Nothing
                Dim dsplvchdateValues As New ArrayList
                Dim DSPVCHLEDACCOUNT As String = Nothing
                Dim DSPVCHLEDACCOUNTvalues As New ArrayList
                Dim DSPVCHTYPE As String = Nothing
                Dim DSPVCHTYPEvalues As New ArrayList
                Dim DSPEXPLVCHNUMBER As String = Nothing
                Dim DSPEXPLVCHNUMBERvalues As New ArrayList
                Dim DSPVCHDRAMT As String = Nothing
                Dim DSPVCHDRAMTValues As New ArrayList
                Dim DSPVCHCRAMT As String = Nothing
                Dim DSPVCHCRAMTValues As New ArrayList
                For Each node As XmlNode In xmlnode
                    Dim xmlnodelist_dsplvchdate As XmlNodeList = Nothing
                    Dim xmlnodelist_DSPVCHLEDACCOUNT As XmlNodeList = Nothing
                    Dim xmlnodelist_DSPVCHTYPE As XmlNodeList = Nothing
                    Dim xmlnodelist_DSPEXPLVCHNUMBER As XmlNodeList = Nothing
                    Dim xmlnodelist_DSPVCHDRAMT As XmlNodeList = Nothing
                    Dim xmlnodelist_DSPVCHCRAMT As XmlNodeList = Nothing
                    Dim vchcnt As Integer = 0
                    ' The voucher fields are siblings directly under ENVELOPE, not grouped per
                    ' voucher. The lists are therefore matched by position: the i-th date goes
                    ' with the i-th account, type, number, debit and credit.
                    xmlnodelist_dsplvchdate = node.SelectNodes("DSPVCHDATE")
                    For Each xmlnodelist_DSPVCHDATE_single As XmlNode In xmlnodelist_dsplvchdate
                        Try
                            dsplvchdate = xmlnodelist_DSPVCHDATE_single.InnerText
                            ' The date is wrapped as CDate('...') so the text stays intact while
                            ' it passes through the grid and the paste. The Replace calls on
                            ' column A at the end strip "CDate('" and "')" again. For example, X
                            ' becomes "CDate('X')" here and goes back to X on the sheet.
                            dsplvchdate = "CDate('" & dsplvchdate & "')"
                            dsplvchdateValues.Add(dsplvchdate)
                        Catch ex As Exception
                        End Try
                    Next
                    xmlnodelist_DSPVCHLEDACCOUNT = node.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each xmlnodelist_DSPVCHLEDACCOUNT_single As XmlNode In xmlnodelist_DSPVCHLEDACCOUNT
                        Try
                            DSPVCHLEDACCOUNT = xmlnodelist_DSPVCHLEDACCOUNT_single.InnerText
                            DSPVCHLEDACCOUNTvalues.Add(DSPVCHLEDACCOUNT)
                        Catch ex As Exception
                        End Try
                    Next
                    xmlnodelist_DSPVCHTYPE = node.SelectNodes("DSPVCHTYPE")
                    For Each xmlnodelist_DSPVCHTYPE_single As XmlNode In xmlnodelist_DSPVCHTYPE
                        Try
                            ' An empty voucher type is stored as "-", so that column is never
                            ' blank for rows taken from a type node.
                            If xmlnodelist_DSPVCHTYPE_single.InnerText <> "" Then
                                DSPVCHTYPE = xmlnodelist_DSPVCHTYPE_single.InnerText
                            Else
                                DSPVCHTYPE = "-"
                            End If

                            DSPVCHTYPEvalues.Add(DSPVCHTYPE)
                        Catch ex As Exception
                        End Try
                    Next
                    xmlnodelist_DSPEXPLVCHNUMBER = node.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each xmlnodelist_DSPEXPLVCHNUMBER_single As XmlNode In xmlnodelist_DSPEXPLVCHNUMBER
                        Try
                            ' The first six characters and the last character are cut away.
                            ' Example: "(No. : 42)" loses "(No. :" to leave " 42)", then trimming
                            ' and removing the last character gives "42". Text shorter than six
                            ' characters makes Remove throw. The Catch then adds no value for that
                            ' node, so later numbers move up one position against the dates.
                            If xmlnodelist_DSPEXPLVCHNUMBER_single.InnerText <> "" Then
                                DSPEXPLVCHNUMBER = xmlnodelist_DSPEXPLVCHNUMBER_single.InnerText
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Remove(0, 6)
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Trim().Remove(DSPEXPLVCHNUMBER.Trim().Length - 1)
                            Else
                                DSPEXPLVCHNUMBER = "-"
                            End If

                            DSPEXPLVCHNUMBERvalues.Add(DSPEXPLVCHNUMBER)
                        Catch ex As Exception
                        End Try
                    Next
                    xmlnodelist_DSPVCHDRAMT = node.SelectNodes("DSPVCHDRAMT")
                    For Each xmlnodelist_DSPVCHDRAMT_single As XmlNode In xmlnodelist_DSPVCHDRAMT
                        Try

                            DSPVCHDRAMT = xmlnodelist_DSPVCHDRAMT_single.InnerText
                            ' Every minus sign is removed from debit amounts, so "-1500.00" is
                            ' stored as "1500.00". Credit amounts are kept exactly as received.
                            DSPVCHDRAMT = DSPVCHDRAMT.Replace("-", "")

                            DSPVCHDRAMTValues.Add(DSPVCHDRAMT)
                        Catch ex As Exception
                        End Try
                    Next
                    xmlnodelist_DSPVCHCRAMT = node.SelectNodes("DSPVCHCRAMT")
                    For Each xmlnodelist_DSPVCHCRAMT_single As XmlNode In xmlnodelist_DSPVCHCRAMT
                        Try

                            DSPVCHCRAMT = xmlnodelist_DSPVCHCRAMT_single.InnerText
                            DSPVCHCRAMTValues.Add(DSPVCHCRAMT)
                        Catch ex As Exception
                        End Try
                    Next
                    ' One grid row is added for each date node. Any other list with fewer entries
                    ' makes its index throw inside that cell's own Try, and that cell is left
                    ' empty.
                    For i As Integer = 0 To xmlnodelist_dsplvchdate.Count - 1
                        DGV_LedVch_Summary.Rows.Add()
                        Try
                            DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = dsplvchdateValues(i)
                        Catch ex As Exception

                        End Try
                        Try
                            ' Character references such as "&amp;" and "&#194;" are turned back for display.
                            Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                            DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = DSPVCHLEDACCOUNTvalues(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = DSPVCHTYPEvalues(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = DSPEXPLVCHNUMBERvalues(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = DSPVCHDRAMTValues(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows.Item(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = DSPVCHCRAMTValues(i)
                        Catch ex As Exception

                        End Try
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
            End Try
        Next
        GFName = "LongPendingSalaryPayable"
        ' An empty grid means no ledger produced any voucher rows. A sheet holding only a bold
        ' notice is added, and Exit Sub ends the method before the header freeze and formatting
        ' below.
        If DGV_LedVch_Summary.RowCount = 0 Then
            Try
                Dim myobject1 As Object
                myobject1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Sheetname As String = "LongPendingSalaryPayable"
                Try
                    ' The sheet name comes from ListOfSheetNames with the base name. If that or
                    ' the rename fails, the sheet keeps the name Excel gave it.
                    SheetFileName = ListOfSheetNames(Sheetname)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception
                End Try

                ' A1:XFD1048576 is the whole sheet, so the bold setting below applies to every
                ' cell, not only to the notice.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Exit Sub
            Catch ex As Exception

            End Try
        Else
            ' Validation is reset here, so with rows present the check after FreezeHeaderRow takes
            ' its Else branch, even if the last ledger had set Validation to Yes.
            Validation = "No"
            Dim MyObject As Object
            MyObject = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim Sheetname As String = "LongPendingSalaryPayable"
            Try
                SheetFileName = ListOfSheetNames(Sheetname)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            Dim i As Integer = 0
            ' Row 1 gets the grid's column header texts in grid order. With the cell indexes
            ' filled above, A is the date, B the ledger, C the ledger account, D the voucher type,
            ' E the voucher number, F the debit and G the credit.
            For i = 0 To DGV_LedVch_Summary.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_LedVch_Summary.Columns(i).HeaderText.ToString()
            Next
            '/////////////////////////  values load

            Dim xlWorkSheet1 As Object

            xlWorkSheet1 = Globals.ThisAddIn.Application.ActiveSheet

            Dim missingMonth As Object = System.Reflection.Missing.Value

            With xlWorkSheet1
                .Range("A1", missingMonth).EntireRow.Font.Bold = True

                ' Headers are left out of the copy because row 1 already holds them.
                ' GetClipboardContent gives the selected cells as tab-separated Unicode text, and
                ' that text is pasted from A2.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()
                Dim DataA As DataObject
                DataA = DGV_LedVch_Summary.GetClipboardContent()
                Dim s As String
                s = TryCast(DataA.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(s, TextDataFormat.UnicodeText)

                ' The paste range starts at A2 and ends on row RowCount + 1, so ten grid rows fill
                ' rows 2 to 11. Its last column letter comes from ConvertToLetter applied to
                ' ColumnCount.
                .Range("A2:" & (ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & (DGV_LedVch_Summary.RowCount + 1)), missingMonth).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet1)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, FreezePanes keeps header row 1 visible while the sheet scrolls.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' After autofit, any column wider than 80 is cut back to 80 and its text is wrapped,
            ' so long narrations or names do not make very wide columns.
            For r = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, r + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, r + 1).entirecolumn.WrapText = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, r + 1).select
            Next r
        End If
        FreezeHeaderRow()
        ' The first branch runs only if the grid is empty and the Exit Sub above was skipped by an
        ' exception. With rows present, Validation is No, so the Else branch does the full
        ' formatting.
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                With Globals.ThisAddIn.Application.Selection
                    .Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                 SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                End With
                With Globals.ThisAddIn.Application.Selection
                    .Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                 SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                End With
            Catch ex As Exception

            End Try

        Else
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            ' The two replaces on column A remove the CDate(' prefix and the ') suffix added while
            ' parsing. The date text is left in the cells for Excel to read as it likes.
            With Globals.ThisAddIn.Application.Selection
                .Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
             SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            End With
            With Globals.ThisAddIn.Application.Selection
                .Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
             SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            End With
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' Column A is aligned right, B to C left, D to F right and G left. Row 1 is set to
                ' left afterwards.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                ' The Comma style is applied to columns F and G, which hold the debit and credit
                ' amounts in the column order pasted above.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                ' Rows whose column D cell is blank are deleted. SpecialCells throws when column D
                ' has no blank cells, and the Catch then leaves the sheet as it is.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' The sort is set up on the worksheet named by LedgerName1, with three keys in
                ' order: column A, then D, then E, all ascending. Header is set to xlYes, so row 1
                ' stays in place.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"),
     SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"),
     SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"),
     SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception

            End Try

            Try
                ' This removes test_Db.XML, which exists only if the fallback load during parsing
                ' used it. The deletion runs only in this branch, the one taken when rows were
                ' found.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
End Class
