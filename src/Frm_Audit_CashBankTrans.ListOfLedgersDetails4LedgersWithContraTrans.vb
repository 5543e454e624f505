' For each checked ledger in Chk_ListOfLedgers, this builds an XML export request for that
' ledger's vouchers over a year range and reads the reply through Response_TallyRequest. It then
' repairs the reply's characters and structure, parses it with XmlDocument into parallel lists,
' and adds the rows whose voucher type is "Ctra" to DGV_LedVch_Summary. Once all ledgers are done,
' the grid goes through the clipboard into a new worksheet, which is then formatted, sorted,
' optionally extended with parent and primary group columns, and given a filter. Several
' class-level fields carry state between steps: Ledger, RequestXML, Validation, SelectedLedgerName
' and NoRecord_All. RequestXML must be set before Response_TallyRequest is called.
Option Explicit On

Imports System.Data.OleDb
Imports System.IO
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports WINCER_PF
Imports Microsoft.Office.Tools.Excel
Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs in three stages: a per-ledger loop that fetches, cleans and parses each reply into the
    ''' grid; a branch that writes either a "No Records Found" sheet or the grid contents to a new
    ''' sheet; and, for a filled grid, a formatting pass. Most steps sit in their own Try with an
    ''' empty Catch, so a step that fails is skipped and the next one still runs.
    ''' </summary>
    Private Sub ListOfLedgersDetails4LedgersWithContraTrans()
        ' Screen updating and alerts stay off for the whole run. The only place screen updating is
        ' turned back on is the Catch for a failed request. Alerts stay off so that the sheet
        ' deletions below do not prompt the user.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' A failure in SelectAll is ignored, and the loop then works on whichever items are
            ' already checked.
            SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception
        End Try
        ' The grid is emptied once, before the loop, so rows from every ledger build up in it
        ' together. DataSource is cleared so that the Rows.Add calls in the loop work on an
        ' unbound grid.
        DGV_LedVch_Summary.Rows.Clear()
        DGV_LedVch_Summary.DataSource = Nothing
        StartProgressBar1()
        ' VchList holds the reply text for the current ledger and is reset to Nothing before each
        ' request.
        Dim VchList As String = Nothing
        ' RequestXML is a class-level field. It is cleared only here, before the loop. In an
        ' iteration where neither option button is checked, it keeps whatever request it held
        ' before.
        RequestXML = Nothing

        'posting request and getting response xml
        For Each item As Object In Chk_ListOfLedgers.CheckedItems
            ' Ledger is a class-level field, not a local, and it is rewritten in place: first it
            ' is escaped for the request, and later "&amp;" is turned back into "&" for the grid.
            Ledger = item.ToString()
            ' Each check below runs in turn, so every listed character found is replaced.
            If Ledger.Contains("&") = True Then
                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try
            End If
            ' Double quotes are dropped rather than escaped, so a name written as A"B is requested
            ' as AB.
            If Ledger.Contains(Chr(34)) = True Then
                Try
                    Ledger = Ledger.Replace(Chr(34), "")
                Catch ex As Exception
                End Try
            End If
            ' Each letter in this series is replaced on its own, so a name with two different
            ' accented letters carries two references. The restore step after the reply acts only
            ' on the first of these it finds, in its own order.
            If (Ledger.Contains("Â")) = True Then
                Try
                    ' Accented letters are sent as numeric character references. For example, "Â"
                    ' (U+00C2, decimal 194) becomes "&#194;". The same marker is searched for in
                    ' the name after the response comes back.
                    Ledger = Ledger.Replace("Â", "&#194;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Ĉ")) = True Then
                Try
                    Ledger = Ledger.Replace("Ĉ", "&#264;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Ê")) = True Then
                Try
                    Ledger = Ledger.Replace("Ê", "&#202;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Ĝ")) = True Then
                Try
                    Ledger = Ledger.Replace("Ĝ", "&#284;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Ĥ")) = True Then
                Try
                    Ledger = Ledger.Replace("Ĥ", "&#292;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Î")) = True Then
                Try
                    Ledger = Ledger.Replace("Î", "&#206;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Ĵ")) = True Then
                Try
                    Ledger = Ledger.Replace("Ĵ", "&#308;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Ô")) = True Then
                Try
                    Ledger = Ledger.Replace("Ô", "&#212;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Ŝ")) = True Then
                Try
                    Ledger = Ledger.Replace("Ŝ", "&#348;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Û")) = True Then
                Try
                    Ledger = Ledger.Replace("Û", "&#219;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Ŵ")) = True Then
                Try
                    Ledger = Ledger.Replace("Ŵ", "&#372;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("Ŷ")) = True Then
                Try
                    Ledger = Ledger.Replace("Ŷ", "&#374;")
                Catch ex As Exception
                End Try
            End If
            ' The reference number is the letter's decimal code point, which can be far above 255
            ' for letters outside Latin-1, as with 7824 here.
            If (Ledger.Contains("Ẑ")) = True Then
                Try
                    Ledger = Ledger.Replace("Ẑ", "&#7824;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("â")) = True Then
                Try
                    Ledger = Ledger.Replace("â", "&#226;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("ĉ")) = True Then
                Try
                    Ledger = Ledger.Replace("ĉ", "&#265;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("ê")) = True Then
                Try
                    Ledger = Ledger.Replace("ê", "&#234;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("ĝ")) = True Then
                Try
                    Ledger = Ledger.Replace("ĝ", "&#285;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("ĥ")) = True Then
                Try
                    Ledger = Ledger.Replace("ĥ", "&#293;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("î")) = True Then
                Try
                    Ledger = Ledger.Replace("î", "&#238;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("ĵ")) = True Then
                Try
                    Ledger = Ledger.Replace("ĵ", "&#309;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("ô")) = True Then
                Try
                    Ledger = Ledger.Replace("ô", "&#244;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("ŝ")) = True Then
                Try
                    Ledger = Ledger.Replace("ŝ", "&#349;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("û")) = True Then
                Try
                    Ledger = Ledger.Replace("û", "&#251;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("ŵ")) = True Then
                Try
                    Ledger = Ledger.Replace("ŵ", "&#373;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("ŷ")) = True Then
                Try
                    Ledger = Ledger.Replace("ŷ", "&#375;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("ẑ")) = True Then
                Try
                    Ledger = Ledger.Replace("ẑ", "&#7825;")
                Catch ex As Exception
                End Try
            Else
                Ledger = Ledger
            End If
            ' SelectedLedgerName receives the escaped form, references included, not the name as
            ' it appears in the list.
            SelectedLedgerName = Ledger
            Try
                ' Both option buttons build the same envelope: an export of the "Ledger Vouchers"
                ' report for the escaped name, with ExplodeVNum on and the explode and narration
                ' flags off. gReMinVal and gReMaxVal supply only the year part of each date. The
                ' start is "01/04/" plus gReMinVal and the end is "31/03/" plus gReMaxVal, so the
                ' range is one April-to-March span when gReMaxVal is one more than gReMinVal.
                If Rb_TallyGateway.Checked Then
                    RequestXML = "<ENVELOPE>" &
"<HEADER>" &
"<VERSION>1</VERSION>" &
"<TALLYREQUEST>Export</TALLYREQUEST>" &
"<TYPE>Data</TYPE>" &
"<ID>Ledger Vouchers</ID>" &
"</HEADER>" &
"<BODY>" &
"<DESC>" &
"<STATICVARIABLES>" &
"<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
"<LEDGERNAME>" & Ledger & "</LEDGERNAME>" &
"</STATICVARIABLES>" &
"<TDL>" &
"<TDLMESSAGE>" &
"<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" &
"<ADD> SET:ExplodeVNum :""Yes""</ADD>" &
"<ADD> SET: ExplodeFlag :""No""</ADD>" &
"<ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD>" &
"<ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD>" &
"<ADD> SET:ExplodeNarrFlag :""No""</ADD>" &
"</REPORT>" &
"</TDLMESSAGE>" &
"</TDL>" &
"</DESC>" &
"</BODY>" &
"</ENVELOPE>"


                ElseIf Rb_Custom.Checked Then
                    ' This branch builds the same text as the one above. What matters is only that
                    ' one of the two buttons is checked, so that RequestXML is rebuilt for this
                    ' ledger.
                    RequestXML = "<ENVELOPE>" &
"<HEADER>" &
"<VERSION>1</VERSION>" &
"<TALLYREQUEST>Export</TALLYREQUEST>" &
"<TYPE>Data</TYPE>" &
"<ID>Ledger Vouchers</ID>" &
"</HEADER>" &
"<BODY>" &
"<DESC>" &
"<STATICVARIABLES>" &
"<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
"<LEDGERNAME>" & Ledger & "</LEDGERNAME>" &
"</STATICVARIABLES>" &
"<TDL>" &
"<TDLMESSAGE>" &
"<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" &
"<ADD> SET:ExplodeVNum :""Yes""</ADD>" &
"<ADD> SET: ExplodeFlag :""No""</ADD>" &
"<ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD>" &
"<ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD>" &
"<ADD> SET:ExplodeNarrFlag :""No""</ADD>" &
"</REPORT>" &
"</TDLMESSAGE>" &
"</TDL>" &
"</DESC>" &
"</BODY>" &
"</ENVELOPE>"


                End If
                VchList = Nothing
                ' Response_TallyRequest is called with RequestXML already set. Its return value
                ' becomes the text that every later step edits.
                VchList = Response_TallyRequest()

                If Ledger.Contains("&#194;") = True Then
                    Try
                        VchList = VchList.Replace("?", "Â")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "Â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#264;") = True Then
                    Try
                        VchList = VchList.Replace("?", "Ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "Ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#202;") = True Then
                    Try
                        VchList = VchList.Replace("?", "Ê")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "Ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#284;") = True Then
                    Try
                        VchList = VchList.Replace("?", "Ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "Ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#292;") = True Then
                    Try
                        VchList = VchList.Replace("?", "Ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "Ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#206;") = True Then
                    Try
                        VchList = VchList.Replace("?", "Î")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "Î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#308;") = True Then
                    Try
                        VchList = VchList.Replace("?", "Ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "Ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#212;") = True Then
                    Try
                        VchList = VchList.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "Ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#348;") = True Then
                    Try
                        VchList = VchList.Replace("?", "Ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "Ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#219;") = True Then
                    Try
                        VchList = VchList.Replace("?", "Û")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "Û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#372;") = True Then
                    Try
                        VchList = VchList.Replace("?", "Ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "Ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#374;") = True Then
                    Try
                        VchList = VchList.Replace("?", "Ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "Ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7824;") = True Then
                    Try
                        VchList = VchList.Replace("?", "Ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "Ẑ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#226;") = True Then
                    Try
                        VchList = VchList.Replace("?", "â")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#265;") = True Then
                    Try
                        VchList = VchList.Replace("?", "ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#234;") = True Then
                    Try
                        VchList = VchList.Replace("?", "ê")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#285;") = True Then
                    Try
                        VchList = VchList.Replace("?", "ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#293;") = True Then
                    Try
                        VchList = VchList.Replace("?", "ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#238;") = True Then
                    Try
                        VchList = VchList.Replace("?", "î")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#309;") = True Then
                    Try
                        VchList = VchList.Replace("?", "ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#244;") = True Then
                    Try
                        VchList = VchList.Replace("?", "ô")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#349;") = True Then
                    Try
                        VchList = VchList.Replace("?", "ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#251;") = True Then
                    Try
                        VchList = VchList.Replace("?", "û")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#373;") = True Then
                    Try
                        VchList = VchList.Replace("?", "ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#375;") = True Then
                    Try
                        VchList = VchList.Replace("?", "ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7825;") = True Then
                    Try
                        VchList = VchList.Replace("?", "ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        VchList = VchList.Replace("�", "ẑ")
                    Catch ex As Exception
                    End Try
                Else
                    VchList = VchList.Replace("?", "")
                End If
                ' An envelope with nothing inside means the ledger has no vouchers in the range.
                ' Validation becomes "Yes" and Continue For moves on to the next ledger, skipping
                ' the temporary sheet, the parsing and the grid rows.
                If VchList.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else
                    ' HttpReplace is called here and again straight after this Try, so a non-empty
                    ' reply passes through it twice.
                    Validation = "No"
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
                ' Reached when building the request, reading the reply or the checks above throw.
                ' After the message, the iteration is not abandoned: it falls through to the steps
                ' below with whatever VchList holds.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                System.Windows.Forms.MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' The text is placed on the clipboard and edited in CopiedTxt. The RTxt_XML value read
            ' first is replaced straight away by VchList.
            Dim CopiedTxt As String = Nothing
            CopiedTxt = RTxt_XML.Text
            CopiedTxt = VchList
            Clipboard.SetText(CopiedTxt)
            Dim LedgerSheet As Object
            ' Worksheets.Add with only its After argument inserts a sheet after the active one and
            ' makes it active. This is the sheet the ActiveSheet.Delete call below removes, so it
            ' exists only while these edits run.
            LedgerSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                Try
                    ' Line breaks become single spaces, so the element replacements below work on
                    ' one line. The six-space pattern further down expects exactly this
                    ' conversion.
                    CopiedTxt = CopiedTxt.Replace(vbCr, " ") ' Replace carriage return with space.
                Catch ex As Exception
                End Try
                Try
                    CopiedTxt = CopiedTxt.Replace(vbLf, " ") ' Replace line feed / row feed with space.
                Catch ex As Exception
                End Try
                ' Empty date elements are removed. The date list is built from DSPVCHDATE
                ' elements, so this makes it shorter than the other lists, which keep their
                ' entries.
                If CopiedTxt.Contains("<DSPVCHDATE></DSPVCHDATE>") = True Then
                    CopiedTxt = CopiedTxt.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                ' Every closing credit-amount tag gets an empty narration element added after it.
                ' Example: "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>x" first gains the empty pair
                ' and then, through the next step, returns to its starting form. A credit amount
                ' with no narration after it keeps the empty pair.
                If CopiedTxt.Contains("</DSPVCHCRAMT>") = True Then
                    CopiedTxt = CopiedTxt.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                ' This undo matches only when exactly six spaces separate the inserted empty
                ' element from the existing one. Any other spacing leaves both elements in place.
                If CopiedTxt.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") = True Then
                    CopiedTxt = CopiedTxt.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception
            End Try
            VchList = CopiedTxt
            Try
                ' Every double quote in the reply is removed, wherever it appears, and the ends
                ' are trimmed.
                VchList = VchList.Replace(Chr(34), "").Trim 'removes Chr(34)
            Catch ex As Exception
            End Try
            Try
                ' Clearing the clipboard leaves the edited text only in VchList.
                Clipboard.Clear()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Removes the sheet added above, which is still the active sheet at this point.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception
            End Try

            EndProgressBar()
            ' The progress message shows the name in its escaped form, so "&" appears as "&amp;"
            ' and accented letters appear as references.
            processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' When VchList is Nothing the regex step is skipped, and the later steps then fail
            ' inside their own Try blocks or in the outer Catch.
            If VchList = Nothing Then
                EndProgressBar()
            Else
                Try
                    Dim input As String = VchList
                    ' The carriage-return plus line-feed pair comes first in the alternation, so
                    ' "A&#13;&#10;B" loses the pair in a single match and becomes "AB". "&quot;"
                    ' references are dropped as well, which matches the quote removal above.
                    Dim pattern As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = pattern.Replace(input, "")
                    VchList = result
                Catch ex As Exception
                End Try
            End If

            Try
                ' Character 5 is not allowed in an XML 1.0 document, so it is changed to a space
                ' before parsing.
                VchList = VchList.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try
            Try

                Dim xmlDoc As New Xml.XmlDocument
                ' With no resolver set, loading cannot pull in external DTDs or entities.
                xmlDoc.XmlResolver = Nothing

                Try
                    ' If the cleaned text still does not parse, GetNewXMLFile receives the same
                    ' text and the document is read from test_Db.XML under pfFolderPath. If that
                    ' load also fails, the outer Catch records the ledger in NoRecord_All.
                    xmlDoc.Load(New StringReader(VchList))
                Catch ex As Exception
                    GetNewXMLFile(VchList)
                    xmlDoc.Load((pfFolderPath & "\WINCER\T_CAAT\test_Db.XML"))
                End Try
                Try
                    VchList = VchList.Replace("&amp:", "&")
                Catch ex As Exception
                End Try
                '================================reading xml================================================================================================================================================================
                Dim xmlnode As System.Xml.XmlNodeList
                ' The absolute path matches only a root element named ENVELOPE, so this loop runs
                ' once, or not at all when the root has a different name.
                xmlnode = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim DspVchDate As String = Nothing
                ' Six parallel lists, one per voucher field, are filled in document order from the
                ' envelope's direct children. Index i in each list is meant to describe the same
                ' voucher, and the lists line up only when each voucher contributes one element of
                ' each kind.
                Dim DspVchDateColl As New ArrayList
                Dim DspVchLedAccount As String = Nothing
                Dim DspVchLedAccountColl As New ArrayList
                Dim DspVchType As String = Nothing
                Dim DspVchTypeColl As New ArrayList
                Dim DspExplVchNumber As String = Nothing
                Dim DspExplVchNumberColl As New ArrayList
                Dim DspVchDrAMT As String = Nothing
                Dim DspVchDrAMTColl As New ArrayList
                Dim DspVchCrAMT As String = Nothing
                Dim DspVchCrAmtColl As New ArrayList

                For Each innernode As Xml.XmlNode In xmlnode
                    Dim FieldCounter As Integer = 0
                    ' Only direct children of the envelope are selected, so matching elements
                    ' nested deeper are not read.
                    Dim Vchdate As System.Xml.XmlNodeList = innernode.SelectNodes("DSPVCHDATE")
                    For Each sales In Vchdate
                        Try
                            DspVchDate = sales.InnerText
                            ' The date is stored as the text CDate('…') wrapped around the raw
                            ' value. The two Replace calls on column A after the paste strip the
                            ' wrapper, leaving the raw date text in the cell.
                            DspVchDate = "CDate('" & DspVchDate & "')"
                            DspVchDateColl.Add(DspVchDate)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim DspVchLedAccountList As System.Xml.XmlNodeList = innernode.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each SName As Xml.XmlNode In DspVchLedAccountList
                        Try
                            DspVchLedAccount = SName.InnerText
                            DspVchLedAccountColl.Add(DspVchLedAccount)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim DspVchTypeList As System.Xml.XmlNodeList = innernode.SelectNodes("DSPVCHTYPE")
                    For Each qt As Xml.XmlNode In DspVchTypeList
                        Try
                            If qt.InnerText <> "" Then
                                DspVchType = qt.InnerText
                            Else
                                ' A blank voucher type is stored as "-" so that the entry still
                                ' takes its place in the list. Rows with "-" are later dropped by
                                ' the "Ctra" filter.
                                DspVchType = "-"
                            End If
                            DspVchTypeColl.Add(DspVchType)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim DspExplVchNumberList As System.Xml.XmlNodeList = innernode.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each qt As Xml.XmlNode In DspExplVchNumberList
                        Try
                            If qt.InnerText <> "" Then
                                DspExplVchNumber = qt.InnerText
                                ' Drops the first six characters, trims, then drops the last
                                ' character. Example: "ABCDEF 123X" becomes " 123X", then "123X",
                                ' then "123". Text too short for these steps throws inside the Try
                                ' and adds no entry, which moves later numbers out of line with
                                ' the other lists.
                                DspExplVchNumber = DspExplVchNumber.Remove(0, 6) ' 5 excluede 2 spaces
                                DspExplVchNumber = DspExplVchNumber.Trim 'removes space 
                                DspExplVchNumber = DspExplVchNumber.Remove(DspExplVchNumber.Length - 1)
                            Else
                                DspExplVchNumber = "-"
                            End If
                            DspExplVchNumberColl.Add(DspExplVchNumber)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim NarLists As System.Xml.XmlNodeList = innernode.SelectNodes("DSPVCHDRAMT")
                    For Each sales In NarLists
                        Try
                            DspVchDrAMT = sales.InnerText
                            ' Minus signs are removed from debit amounts, so "-1500.00" is stored
                            ' as "1500.00". Credit amounts below are kept exactly as received.
                            DspVchDrAMT = DspVchDrAMT.Replace("-", "")
                            DspVchDrAMTColl.Add(DspVchDrAMT)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim EntryDebitCredit As System.Xml.XmlNodeList = innernode.SelectNodes("DSPVCHCRAMT")
                    For Each SName As Xml.XmlNode In EntryDebitCredit
                        Try
                            DspVchCrAMT = SName.InnerText
                            DspVchCrAmtColl.Add(DspVchCrAMT)
                        Catch ex As Exception
                        End Try
                    Next
                    ' The number of rows comes from the date elements. DspVchTypeColl(i) is read
                    ' outside any Try, so a type list shorter than the date list throws into the
                    ' outer Catch, which adds the ledger to NoRecord_All and keeps the rows
                    ' already added. Only entries whose type is exactly "Ctra", matched
                    ' case-sensitively, become grid rows.
                    For i As Integer = 0 To Vchdate.Count - 1
                        Dim ExistingLN As String = DspVchTypeColl(i).ToString
                        If ExistingLN = "Ctra" Then
                            DGV_LedVch_Summary.Rows.Add()
                            Try
                                ' Grid columns 0 to 6 hold date, ledger, account, type, number,
                                ' debit and credit. The formatting pass depends on this order: it
                                ' uses A for dates, D and E as sort keys, and F:G for the comma
                                ' style.
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = DspVchDateColl((i))
                            Catch ex As Exception
                            End Try
                            Try
                                ' Only "&" is restored for display. Numeric references such as
                                ' "&#194;" stay in the cell.
                                Ledger = Ledger.Replace("&amp;", "&")
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = DspVchLedAccountColl(i)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = DspVchTypeColl(i)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = DspExplVchNumberColl(i)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = DspVchDrAMTColl(i)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = DspVchCrAmtColl(i)
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                Next
            Catch ex As Exception
                ' NoRecord_All gets the ledger name as it stands at the moment of failure. That is
                ' the escaped form, or the partly restored form if a row for this ledger was
                ' already added.
                NoRecord_All.Add(Ledger)
                EndProgressBar()
            End Try
        Next
        '================================================================================================================
        If DGV_LedVch_Summary.RowCount = 0 Then
            EndProgressBar()
            Dim LedgerSheet As Object
            LedgerSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim Activeshtname As String = GFName
            Try
                ' The sheet is named "Vch_" plus the result of ListOfSheetNames for GFName. If
                ' Excel rejects the name, for example because it is longer than 31 characters or
                ' already exists, the sheet keeps its default name.
                SheetFileName = ListOfSheetNames(Activeshtname)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        ElseIf DGV_LedVch_Summary.RowCount <> 0 Then
            ' Validation is reset here, so a "Yes" left by an empty reply for the last ledger does
            ' not trigger the Exit Sub test further down.
            Validation = "No"
            Dim LedgerSheet As Object
            ' This new sheet becomes active and holds the output. Every later ActiveSheet call
            ' refers to it unless another sheet is activated.
            LedgerSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim Activeshtname As String = GFName
            Try
                SheetFileName = ListOfSheetNames(Activeshtname)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            For i As Integer = 0 To DGV_LedVch_Summary.Columns.Count - 1
                ' Row 1 gets the grid's header texts, one per grid column, in the column order set
                ' in the loop.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_LedVch_Summary.Columns(i).HeaderText.ToString
            Next
            Dim aRange As Object
            aRange = Globals.ThisAddIn.Application.ActiveSheet
            aRange.Range("A1").EntireRow.Font.bold = True
            With DGV_LedVch_Summary
                ' The grid is copied as tab-separated Unicode text without its headers and pasted
                ' under the header row. The target runs from A2 to the column ConvertToLetter
                ' returns for ColumnCount, down to row RowCount + 1. With 40 grid rows, the paste
                ' ends at row 41.
                .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                .SelectAll()
                Dim Trans As String = TryCast(.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(Trans, TextDataFormat.UnicodeText)
            End With
            aRange.Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1).Select()
            aRange.Paste()
            Clipboard.Clear()
            aRange = Nothing
            releaseObject1(LedgerSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes keeps row 1 in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Columns wider than 80 after AutoFit are capped at 80 and set to wrap, so long text
            ' grows in height instead of width.
            For K = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, K + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, K + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, K + 1).select()
            Next
            FreezeHeaderRow()
            If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                Exit Sub
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' Strips the "CDate('" prefix and the "')" suffix added during parsing. xlPart
                ' lets both match inside each cell of column A.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart,
                                     SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart,
                                     SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Try
                    HormoniseColName()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                ' Column A is right-aligned, B to D left-aligned and E to G right-aligned. Each
                ' block is reached through its row-2 cells and extended to whole columns.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.Select()
                    Globals.ThisAddIn.Application.Selection.horizontalalignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.Select()
                    Globals.ThisAddIn.Application.Selection.horizontalalignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.Select()
                    Globals.ThisAddIn.Application.Selection.horizontalalignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                    ' The Comma style is applied to the debit and credit columns, F and G.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' The header row is aligned left, overriding the centring set on row 1
                    ' earlier.
                    Globals.ThisAddIn.Application.Selection.Entirerow.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                Catch ex As Exception
                End Try

                Try
                    ' Deletes every row whose column D cell is blank. SpecialCells raises an error
                    ' when there are no blank cells, and the Catch absorbs it.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' The sort is set on the worksheet named by LedgerName1, while its keys and
                    ' range come from Application.Range, which refers to the active sheet. If
                    ' LedgerName1 names no sheet, the Catch skips the sort. The keys are A, then
                    ' D, then E, all ascending, with row 1 treated as the header.
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1)
                        .Sort.SortFields.Clear()
                        .Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending,
                        DataOption:=XlSortDataOption.xlSortNormal)
                        .Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending,
                        DataOption:=XlSortDataOption.xlSortNormal)
                        .Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending,
                        DataOption:=XlSortDataOption.xlSortNormal)

                        With .Sort
                            .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                            .Header = XlYesNoGuess.xlYes
                            .MatchCase = False
                            .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                            .SortMethod = XlSortMethod.xlPinYin
                            .Apply()
                        End With

                    End With
                Catch ex As Exception
                End Try

                Try
                    ' AddingParentAndPrimaryGroup runs when either box is checked. The active
                    ' sheet's name is first saved in ActShtName.
                    If (Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True) Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        AddingParentAndPrimaryGroup()
                    End If
                Catch ex As Exception
                End Try

                ' For each unchecked box, the two header cells named for it are found in row 1 and
                ' their columns deleted. xlWhole makes the match exact, so "LN_PrimaryGroup" does
                ' not match "CorrLN_PrimaryGroup". When a header is missing, Find returns Nothing,
                ' the Select call throws, and that deletion is skipped.
                If Chk_PrimaryGroup.Checked = False Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", after:=Globals.ThisAddIn.Application.ActiveCell,
                        LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext,
                        MatchCase:=False, SearchFormat:=False).Select()
                        Dim PG As String = Nothing
                        ' The found cell's address is passed through REMOVEALPHA, and the result
                        ' names both ends of the Columns range given to Delete.
                        PG = Globals.ThisAddIn.Application.Selection.Address
                        PG = REMOVEALPHA(PG)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(PG & ":" & PG & "").Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try
                    Try
                        ' Each search starts again from row 1 after the previous deletion, so the
                        ' column shift caused by the first delete does not affect the second.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", after:=Globals.ThisAddIn.Application.ActiveCell,
                        LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext,
                        MatchCase:=False, SearchFormat:=False).Select()
                        Dim PG As String = Nothing
                        PG = Globals.ThisAddIn.Application.Selection.Address
                        PG = REMOVEALPHA(PG)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(PG & ":" & PG & "").Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try
                End If

                ' Same two-step removal as above, for the parent columns, run only when Chk_Parent
                ' is unchecked.
                If Chk_Parent.Checked = False Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", after:=Globals.ThisAddIn.Application.ActiveCell,
                        LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext,
                        MatchCase:=False, SearchFormat:=False).Select()
                        Dim PRT As String = Nothing
                        PRT = Globals.ThisAddIn.Application.Selection.Address
                        PRT = REMOVEALPHA(PRT)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(PRT & ":" & PRT & "").Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", after:=Globals.ThisAddIn.Application.ActiveCell,
                        LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext,
                        MatchCase:=False, SearchFormat:=False).Select()
                        Dim PRT As String = Nothing
                        PRT = Globals.ThisAddIn.Application.Selection.Address
                        PRT = REMOVEALPHA(PRT)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(PRT & ":" & PRT & "").Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try
                End If

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter on A1 applies to the block of data around that cell and puts
                    ' filter buttons on the header row.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try
                Try
                    ' Removes the file that the parse fallback reads, when it exists. This happens
                    ' only on the path where the grid has rows.
                    If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                        File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception
                End Try
            End If

        End If
    End Sub
End Class
