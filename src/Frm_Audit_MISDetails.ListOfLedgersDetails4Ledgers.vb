' Builds an export request for each checked ledger in Chk_ListOfLedgers, sends it through
' Response_TallyRequest, parses the voucher rows of the XML reply and appends them to the
' DGV_LedVch_Summary grid, then copies the whole grid onto a new worksheet and formats it. Ledger
' names are turned into XML character references before they go into the request, and the same
' letters are written back over question marks and replacement characters in the reply. Each reply
' is flattened, patched and loaded into an XmlDocument; when the string will not parse,
' GetNewXMLFile is called and a fixed-path file is loaded instead. Form fields carry state between
' the steps: Ledger, RequestXML, SelectedLedgerName and Validation are set per ledger, and
' NoRecord_All collects ledgers whose reply could not be turned into rows. The sheet work relies
' on Excel's active sheet and current selection, so each step selects cells before it acts on
' them.
Imports T_CAAT.GlobalVariable1
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.IO
Imports Microsoft.Office.Interop.Excel


Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub ListOfLedgersDetails4Ledgers()
        ' Screen updating and alerts are switched off for the run; with alerts off, the worksheet
        ' deletes below go ahead without a confirmation prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' A failure in SelectAll is ignored, and the loop below then works from whatever items
            ' are checked at that point.
            SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception
        End Try
        ' Rows are added one at a time with Rows.Add further down, which a data-bound DataGridView
        ' rejects, so the grid is emptied and unbound first; rows from every checked ledger then
        ' build up in it.
        DGV_LedVch_Summary.Rows.Clear()
        DGV_LedVch_Summary.DataSource = Nothing
        ' The progress bar started here is closed through EndProgressBar for each ledger and on
        ' the error paths.
        StartProgressBar1()
        Dim xmlResponse As String = Nothing
        ' RequestXML is a form field; it is assigned inside the loop when either source option is
        ' checked.
        RequestXML = Nothing
        ' Each checked item goes through the same steps in turn: escape its name, request its
        ' vouchers, repair and parse the reply, then append rows. k_Ledgers keeps the name as
        ' listed while Ledger is rewritten.
        For Each k_Ledgers In Chk_ListOfLedgers.CheckedItems
            Ledger = k_Ledgers.ToString()
            ' Each check below runs in turn, so every listed character found is substituted. "&"
            ' must become "&amp;" and "<" "&lt;" because the name is pasted raw into the request
            ' XML below.
            ' Double quotes are dropped rather than escaped, so the name sent differs from the
            ' name as listed.
            If Ledger.Contains("&") Then 'Replace Proper character for Encoding of Proper Name 
                Try
                    ' The ampersand has to go first, because every replacement below inserts a
                    ' reference that starts with "&"; running this one later would turn, say,
                    ' "&#194;" into "&amp;#194;".
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try
            End If
            ' This runs on every name; on a name with no "<", Replace gives back the same text. A
            ' ">" needs no escaping in XML element text and is left alone.
            Ledger = Ledger.Replace("<", "&lt;")
            If Ledger.Contains("""") Then
                Try
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception
                End Try
            End If
            ' From here each accented capital or small letter is swapped for its decimal character
            ' reference, so "Côte" becomes "C&#244;te" and the request carries these letters as
            ' plain ASCII. The reply repair further down checks the same references in the same
            ' order.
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
            ' SelectedLedgerName receives the escaped form, with references such as "&amp;" still
            ' in place.
            SelectedLedgerName = Ledger
            Try
                If Rb_TallyGateway.Checked = True Then
                    ' The period runs from 1 April of gReMinVal to 31 March of gReMaxVal in
                    ' day/month/year order; with 2021 and 2022 that is 01/04/2021 to 31/03/2022.
                    ' The escaped name is concatenated straight into LEDGERNAME.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' This branch builds the same request text as the branch above.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                xmlResponse = Nothing
                ' Response_TallyRequest takes no arguments; the request for this ledger has been
                ' left in RequestXML just before the call. A Nothing reply makes the Replace or
                ' Contains calls below throw, which ends the whole run through the Catch further
                ' down.
                xmlResponse = Response_TallyRequest()
                ' The first reference found in the escaped name, in the same order as the escaping
                ' above, picks one letter, and every "?" and replacement character anywhere in the
                ' reply becomes that letter, not only those inside the ledger name. For
                ' "C&#244;te", a reply containing "C?te" gets "Côte" back.
                If Ledger.Contains("&#194;") Then 'Â
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Â")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#264;") Then 'Ĉ
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#202;") Then 'Ê
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Ê")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#284;") Then 'Ĝ
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#292;") Then 'Ĥ
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#206;") Then 'Î
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Î")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#308;") Then 'Ĵ
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#212;") Then 'Ô
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#348;") Then 'Ŝ
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#219;") Then 'Û
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Û")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#372;") Then 'Ŵ
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#374;") Then 'Ŷ
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7824;") Then 'Ẑ
                    Try
                        xmlResponse = xmlResponse.Replace("?", "Ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "Ẑ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#226;") Then 'â
                    Try
                        xmlResponse = xmlResponse.Replace("?", "â")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#265;") Then 'ĉ
                    Try
                        xmlResponse = xmlResponse.Replace("?", "ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#234;") Then 'ê
                    Try
                        xmlResponse = xmlResponse.Replace("?", "ê")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#285;") Then 'ĝ
                    Try
                        xmlResponse = xmlResponse.Replace("?", "ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#293;") Then 'ĥ
                    Try
                        xmlResponse = xmlResponse.Replace("?", "ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#238;") Then 'î
                    Try
                        xmlResponse = xmlResponse.Replace("?", "î")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#309;") Then 'ĵ
                    Try
                        xmlResponse = xmlResponse.Replace("?", "ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#244;") Then 'ô
                    Try
                        xmlResponse = xmlResponse.Replace("?", "ô")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#349;") Then 'ŝ
                    Try
                        xmlResponse = xmlResponse.Replace("?", "ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#251;") Then 'û
                    Try
                        xmlResponse = xmlResponse.Replace("?", "û")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#373;") Then 'ŵ
                    Try
                        xmlResponse = xmlResponse.Replace("?", "ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#375;") Then 'ŷ
                    Try
                        xmlResponse = xmlResponse.Replace("?", "ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7825;") Then 'ẑ
                    Try
                        xmlResponse = xmlResponse.Replace("?", "ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        xmlResponse = xmlResponse.Replace("�", "ẑ")
                    Catch ex As Exception
                    End Try
                Else
                    ' With none of the listed letters in the name, every "?" is deleted from the
                    ' reply and replacement characters are left as they are.
                    xmlResponse = xmlResponse.Replace("?", "")
                End If
                ' An empty ENVELOPE means no vouchers for this ledger: Validation is set to Yes
                ' and the loop moves on without adding a sheet or grid rows.
                If xmlResponse.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"
                    Try
                        HttpReplace() 'Added on 21/10/2019
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
                ' Any exception while building the request or repairing the reply ends the whole
                ' method, not just this ledger, so later checked ledgers are not requested and no
                ' summary sheet is written.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                Exit Sub
            End Try
            Try
                HttpReplace() 'Added on 21/10/2019
            Catch ex As Exception
            End Try
            ' g_text ends up holding the repaired reply; the RichTextBox text read first is
            ' overwritten straight away.
            Dim g_text As String = Nothing
            g_text = RTxt_XML.Text
            g_text = xmlResponse
            Try
                Clipboard.SetText(g_text)
            Catch ex As Exception
            End Try
            ' Worksheets.Add makes the new sheet active, so the ActiveSheet.Delete further down
            ' removes this same sheet.
            Dim wksheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(after:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                Try
                    ' Carriage returns and line feeds each become a single space, so the reply
                    ' turns into one line; the run of spaces matched in the patch just below
                    ' depends on this.
                    g_text = g_text.Replace(vbCr, " ")
                Catch ex As Exception
                End Try
                Try
                    g_text = g_text.Replace(vbLf, " ")
                Catch ex As Exception
                End Try
                ' Empty date elements are dropped so they are not counted among the DSPVCHDATE
                ' nodes, whose count sets how many grid rows this ledger gets.
                If g_text.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    g_text = g_text.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If g_text.Contains("</DSPVCHCRAMT>") Then
                    ' Every closing credit-amount tag gets an empty VCHLEDNARREXPLOSION element
                    ' after it. Where the reply already had one following after six spaces, the
                    ' inserted empty pair is taken out again, so those vouchers keep only their
                    ' own element.
                    g_text = g_text.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                    If g_text.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                        g_text = g_text.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                    End If
                End If
            Catch ex As Exception
            End Try
            xmlResponse = g_text
            Try
                Dim xmlString As String = xmlResponse
                Try
                    ' Every double quote is removed and surrounding whitespace trimmed, which also
                    ' removes the quotes from the XML declaration and from any attributes.
                    xmlString = xmlString.Replace("""", "").Trim()
                Catch ex As Exception
                End Try
                xmlResponse = xmlString
            Catch ex As Exception
            End Try
            Try
                Clipboard.Clear()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The sheet deleted here is the one added above, since it is still active; alerts
                ' are switched off again just before so Excel does not ask to confirm.
                Globals.ThisAddIn.Application.ActiveSheet.Delete
            Catch ex As Exception
            End Try
            EndProgressBar()
            ' The message shows the escaped name, so "A & B" appears as "A &amp; B".
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' In Visual Basic a String compared with Nothing is also equal when it is empty, so an
            ' empty response skips this ledger and moves on to the next one.
            If xmlResponse = Nothing Then
                EndProgressBar()
                Continue For
            Else
                Try
                    Dim input As String = xmlResponse
                    ' Encoded line breaks and &quot; entities are removed rather than decoded, so
                    ' multi-line text is joined without a separator.
                    Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim substitution As String = ""
                    Dim result As String = pattern.Replace(input, substitution)
                    xmlResponse = result
                Catch ex As Exception

                End Try
            End If
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow in a document, so it
                ' is turned into a space before parsing.
                xmlResponse = xmlResponse.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim xml_Doc As New XmlDocument
                Try
                    ' Parsing from the string is tried first; if it throws, GetNewXMLFile gets the
                    ' same text and the document is loaded from the test_Db.XML path under
                    ' pfFolderPath instead. A failure of that second load reaches the outer Catch,
                    ' which records the ledger in NoRecord_All.
                    xml_Doc.Load(New StringReader(xmlResponse))
                Catch ex As Exception
                    GetNewXMLFile(xmlResponse)
                    xml_Doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Try
                    xmlResponse = xmlResponse.Replace("&amp:", "&")
                Catch ex As Exception
                End Try
                Dim XNodes As XmlNodeList = Nothing
                ' An absolute path selects the document element only when it is named ENVELOPE, so
                ' the loop below runs once for such a reply and not at all otherwise, in which
                ' case this ledger adds no rows.
                XNodes = xml_Doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim dspvchdate As String = Nothing
                ' The six lists are filled side by side, one entry per matching child element in
                ' document order, and are read back by the same index y when rows are built. They
                ' are created new for each ledger.
                Dim dspvchdateList As New ArrayList
                Dim dspvchledaccount As String = Nothing
                Dim Ledgername_dev As New ArrayList
                Dim dspvchtype As String = Nothing
                Dim dspvchtypeList As New ArrayList
                Dim dspexplvchnumber As String = Nothing
                Dim dspexpvchnumberList As New ArrayList
                Dim dspvchdramt As String = Nothing
                Dim dspvchdramtList As New ArrayList
                Dim dspvchcramt As String = Nothing
                Dim dspvchcramtList As New ArrayList
                For Each XN As XmlNode In XNodes
                    Dim RCount As Integer = 0
                    Dim XNodelist1 As XmlNodeList = XN.SelectNodes("DSPVCHDATE")
                    For Each X As XmlNode In XNodelist1
                        Try
                            dspvchdate = X.InnerText
                            ' The date is stored as the text CDate('...'); it passes through the
                            ' grid and the paste in that form, and the wrapper is stripped from
                            ' column A with Excel's Replace once the sheet is built.
                            dspvchdate = "CDate('" & dspvchdate & "')"
                            dspvchdateList.Add(dspvchdate)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim XNodelist2 As XmlNodeList = XN.SelectNodes("DSPVCHLEDACCOUNT") 'Ledger Name
                    For Each X As XmlNode In XNodelist2
                        Try
                            dspvchledaccount = X.InnerText
                            ' This is the account named on each voucher line and goes to column C,
                            ' apart from the selected ledger in column B.
                            Ledgername_dev.Add(dspvchledaccount)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim xnodelist3 As XmlNodeList = XN.SelectNodes("DSPVCHTYPE") 'VchType
                    For Each x As XmlNode In xnodelist3
                        Try
                            ' Empty voucher types are stored as "-", so an entry that exists never
                            ' leaves column D blank.
                            If x.InnerText <> "" Then
                                dspvchtype = x.InnerText
                            Else
                                dspvchtype = "-"
                            End If
                            dspvchtypeList.Add(dspvchtype)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim xnodelist4 As XmlNodeList = XN.SelectNodes("DSPEXPLVCHNUMBER") 'Voucher Number
                    For Each x As XmlNode In xnodelist4
                        Try
                            If x.InnerText <> "" Then
                                dspexplvchnumber = x.InnerText
                                ' The first six characters are cut, the rest trimmed, and its last
                                ' character dropped: an inner text of "abcdef 42)" gives " 42)",
                                ' then "42)", then "42". A text of six characters or fewer makes a
                                ' Remove call throw, and the Catch then leaves this entry out of
                                ' the list.
                                dspexplvchnumber = dspexplvchnumber.Remove(0, 6)
                                dspexplvchnumber = dspexplvchnumber.Trim.Remove(dspexplvchnumber.Trim.Length - 1)
                            Else
                                dspexplvchnumber = "-"
                            End If
                            dspexpvchnumberList.Add(dspexplvchnumber)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim xnodelist5 As XmlNodeList = XN.SelectNodes("DSPVCHDRAMT")
                    For Each x As XmlNode In xnodelist5
                        Try
                            dspvchdramt = x.InnerText
                            ' Every minus sign is removed, so debit amounts are shown unsigned;
                            ' credit amounts below keep their text unchanged.
                            dspvchdramt = dspvchdramt.Replace("-", "")
                            dspvchdramtList.Add(dspvchdramt)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim xnodelist6 As XmlNodeList = XN.SelectNodes("DSPVCHCRAMT")
                    For Each x As XmlNode In xnodelist6
                        Try
                            dspvchcramt = x.InnerText
                            dspvchcramtList.Add(dspvchcramt)
                        Catch ex As Exception
                        End Try
                    Next
                    ' The row count comes from the date nodes alone. A list shorter than the date
                    ' list makes its Item call throw for a missing index; that Catch leaves the
                    ' cell empty and the row is still kept.
                    Dim rowc As Integer = XNodelist1.Count - 1
                    For y = 0 To rowc Step 1
                        ' Each new row is the last one, so RowCount - 1 addresses it in every cell
                        ' assignment below.
                        DGV_LedVch_Summary.Rows.Add()
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = dspvchdateList.Item(y)
                        Catch ex As Exception
                        End Try
                        Try
                            ' Column B shows the name as listed, not the escaped one.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = k_Ledgers.ToString()
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = Ledgername_dev.Item(y)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = dspvchtypeList.Item(y)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = dspexpvchnumberList.Item(y)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = dspvchdramtList.Item(y)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = dspvchcramtList.Item(y)
                        Catch ex As Exception
                        End Try
                    Next
                Next
            Catch ex As Exception

                ' Any failure while parsing or filling the grid records this ledger in
                ' NoRecord_All and moves on to the next ledger. Ledger holds its escaped form
                ' here.
                NoRecord_All.Add(Ledger)
                EndProgressBar()
            End Try
        Next
        ' With no rows from any ledger a sheet is still added, named "Vch_" plus the result of
        ' ListOfSheetNames on GFName, and it holds only a bold "No Records Found" in A1. A naming
        ' failure leaves Excel's default sheet name.
        If DGV_LedVch_Summary.RowCount = 0 Then
            EndProgressBar()
            Dim wksheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(after:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim FileName = GFName
            Try
                SheetFileName = ListOfSheetNames(FileName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Else
            ' Validation is reset here after the per-ledger loop may have set it to Yes.
            Me.Validation = "No"
            Dim wksheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(after:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim FileName = GFName
            Try
                SheetFileName = ListOfSheetNames(FileName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            Dim counter As Integer = 0
            ' Row 1 takes the grid's header texts, one per column, so the sheet columns line up
            ' with the grid cells.
            For counter = 0 To (DGV_LedVch_Summary.Columns.Count - 1)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, counter + 1) = DGV_LedVch_Summary.Columns(counter).HeaderText.ToString
            Next
            With Globals.ThisAddIn.Application.ActiveSheet
                .Range("A1").EntireRow.Font.Bold = True
                ' The target runs from A2 down to row RowCount + 1 across as many columns as the
                ' grid has; with seven columns and 50 rows, the data fills rows 2 to 51.
                Dim range As Object = .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1)
                ' The grid is copied as Unicode text without its header row and pasted at the
                ' selected range; the text from GetClipboardContent separates cells with tabs and
                ' rows with line breaks, so Excel splits it back into cells.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()
                Dim data_DGV As String
                data_DGV = DGV_LedVch_Summary.GetClipboardContent.GetData(DataFormats.UnicodeText)
                Clipboard.SetText(data_DGV, TextDataFormat.UnicodeText)
                Dim range1 As Object = .Range(range.Address)
                range1.Select()

                .Paste()
                System.Windows.Forms.Clipboard.Clear()

                releaseObject1(range)
                range = Nothing
                releaseObject1(.Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1))
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            'Additional Code Addeed on 07/10/2022
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1 Step 1
                ' Each column up to the used-range count, read once when the loop starts, is
                ' checked in turn: one wider than 80 after AutoFit is capped at 80 and set to
                ' wrap, so a column fitted to 120 becomes 80 wide with wrapped text.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next
            FreezeHeaderRow()
            ' When this condition holds, the run stops before the date clean-up, sorting and group
            ' columns below.
            If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                Exit Sub
            End If
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            ' Removing the "CDate('" prefix here and the closing quote and parenthesis next leaves
            ' only the date text in column A.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:= _
                    Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, _
                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:= _
                    Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, _
                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Try
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                ' Column A is right-aligned, B to D left-aligned and E to G right-aligned,
                ' matching the seven grid columns.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                ' Columns F and G hold the debit and credit amounts and get Excel's built-in Comma
                ' style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            Try
                ' Rows with a blank cell in column D are deleted. In the grid, column D gets "-"
                ' for an empty voucher type, so a blank there comes from a row whose type entry
                ' was missing. SpecialCells throws when it finds no blank cell, and the Catch then
                ' leaves the sheet as it is.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The sort runs on the sheet named by LedgerName1, with keys on columns A, D and E
                ' in that priority, each ascending, over the whole sheet with row 1 as the header.
                ' The key ranges come from Application.Range, which refers to the active sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add _
                        (Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), _
                        SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, _
                        DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add _
                        (Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), _
                        SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, _
                        DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add _
                        (Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), _
                        SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, _
                        DataOption:=XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = XlSortOrientation.xlSortColumns
                    .SortMethod = XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception
            End Try
            'Add Parent & Primary Group
            Try
                ' The group columns are added when either option is checked; ActShtName is set to
                ' the current sheet's name before AddingParentAndPrimaryGroup runs.
                If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    AddingParentAndPrimaryGroup()
                End If
            Catch ex As Exception
            End Try

            'Correcting Ledger Name as Primary Group
            If Chk_PrimaryGroup.Checked = False Then
                Try
                    ' With the primary-group option off, header cells in row 1 reading exactly
                    ' CorrLN_PrimaryGroup, then LN_PrimaryGroup, are found and their columns
                    ' deleted. An absent header makes Find return Nothing, the Select call then
                    ' throws, and the Catch skips that deletion.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn _
                        :=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, _
                        SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:= _
                        False, SearchFormat:=False).Select()
                    ' Col1 is derived from the found cell's address through REMOVEALPHA and used
                    ' as both ends of the column range that is deleted.
                    Dim Col1 As String = Globals.ThisAddIn.Application.Selection.Address
                    Col1 = REMOVEALPHA(Col1)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("" & Col1 & ":" & Col1 & "").Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn _
                        :=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, _
                        SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:= _
                        False, SearchFormat:=False).Select()
                    Dim Col1 As String = Globals.ThisAddIn.Application.Selection.Address
                    Col1 = REMOVEALPHA(Col1)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("" & Col1 & ":" & Col1 & "").Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
            End If
            If Chk_Parent.Checked = False Then
                Try
                    ' The same find-and-delete runs for the parent columns, CorrLN_Parent first
                    ' and then LN_Parent, when that option is off.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn _
                        :=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, _
                        SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:= _
                        False, SearchFormat:=False).Select()
                    Dim Col1 As String = Globals.ThisAddIn.Application.Selection.Address
                    Col1 = REMOVEALPHA(Col1)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("" & Col1 & ":" & Col1 & "").Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn _
                        :=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, _
                        SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:= _
                        False, SearchFormat:=False).Select()
                    Dim Col1 As String = Globals.ThisAddIn.Application.Selection.Address
                    Col1 = REMOVEALPHA(Col1)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("" & Col1 & ":" & Col1 & "").Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
            End If
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' AutoFilter is applied to the region around A1, which takes in the header row.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                ' The fallback XML file from parsing, if one was written, is removed here; this
                ' happens only on the branch where rows were found.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

End Class
