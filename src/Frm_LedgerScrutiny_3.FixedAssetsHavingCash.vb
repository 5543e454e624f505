' Collects, for each ledger named in Ary_FixedAssetsSoldDuringYearLedgers, the vouchers that also
' have an entry on the ledger named "Cash", and writes them to a new worksheet. For each ledger
' the name is escaped for XML and put into an export request held in RequestXML. The request is
' sent through Response_TallyRequest, and the reply text is repaired, cleaned and parsed with
' XmlDocument. Each voucher's entries are added as rows of DGV_DisplayExt and removed again unless
' one entry names Cash, so across all ledgers the grid keeps only cash vouchers. After the last
' ledger the amount columns are reduced to digits and dots, and the grid is copied through the
' clipboard onto a sheet inserted after the active one, which is then formatted. The form fields
' Ledger, RequestXML, GFName and SheetFileName are written here as shared state.
Imports System.IO
Imports System.Xml
Imports WinForms = System.Windows.Forms
Imports System.Text.RegularExpressions

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fetches vouchers for each ledger in Ary_FixedAssetsSoldDuringYearLedgers over the chosen
    ''' date range. It keeps only vouchers with an entry on the ledger named "Cash", lists their
    ''' entries in DGV_DisplayExt, and copies the grid to a new formatted worksheet. An empty result
    ''' gives a sheet that reads "No Records Found".
    ''' </summary>
    Private Sub FixedAssetsHavingCash()
        ' Screen updating and alerts are off so the many sheet operations below do not redraw or
        ' prompt. The outer Catch turns them back on.
        With Globals.ThisAddIn.Application
            .ScreenUpdating = False
            .DisplayAlerts = False
        End With
        ' The data source is cleared first because Rows.Clear throws on a DataGridView that is
        ' bound to a data source.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()

        ' Nearly the whole run sits in this Try. An exception that no inner Catch handles jumps to
        ' the outer Catch, which only turns screen updating and alerts back on. The steps after
        ' End Try, EmpRow and the AutoFilter, then still run on whatever sheet is active.
        Try
            ' StartProgressBar1 is called once for the whole run. EndProgressBar is called for
            ' every ledger inside the loop and again before each sheet is written, so the calls
            ' are not paired one to one.
            Call StartProgressBar1()
            Dim XMLResponse As String = Nothing
            ' If the ledger list is empty, the loop body never runs and the grid stays empty. The
            ' run then goes straight to the "No Records Found" sheet with RequestXML still
            ' Nothing.
            RequestXML = Nothing
            ' Each entry's ToString is used as the ledger name and is stored in the form field
            ' Ledger.
            For Each row As Object In Ary_FixedAssetsSoldDuringYearLedgers
                ' Ledger is a form field, not a local, so after the loop it still holds the
                ' escaped form of the last ledger that reached this point.
                Ledger = row.ToString
                ' Each check below runs in turn, so every listed character found is converted. The
                ' ampersand is escaped because the name is placed inside the XML request. Each
                ' accented letter becomes a numeric character reference so it survives the
                ' request.
                If Ledger.Contains("&") Then
                    ' Each Replace has its own Try with an empty Catch, so a failure in one
                    ' conversion step would not stop the later ones, and the name would simply
                    ' keep that character.
                    Try
                        ' The ampersand is escaped before any other step; done later, it would
                        ' also escape the & at the start of each reference the accented-letter
                        ' steps insert. For example "R&D Â" becomes "R&amp;D Â" here and "R&amp;D
                        ' &#194;" after the steps below, and the & of &#194; is left alone.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("""") Then
                    ' For example a name written as Plant "A" Unit becomes Plant A Unit before it
                    ' goes into the request.
                    Try
                        ' Double quotes are dropped because the name is wrapped in double quotes
                        ' inside CHILDOF.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                ' The letter steps run in a fixed order, uppercase first and then lowercase, and
                ' each one converts every occurrence of its letter. A name may hold several
                ' different listed letters and all of them are converted here, but the reply
                ' repair further down picks only one of them.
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
                ' The lowercase steps mirror the uppercase ones. A new letter added to this chain
                ' also needs a branch in the reply repair chain below, keyed on the same reference
                ' text; without one, replies for such names fall to that chain's Else, which
                ' deletes every "?".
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
                ' Angle brackets are escaped last. The references inserted above contain no < or
                ' >, and the & of each new &lt; or &gt; is not escaped again because the ampersand
                ' step has already run. So "A<B" becomes "A&lt;B".
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                ' The request asks for the collection of vouchers whose parent is this ledger
                ' (CHILDOF), limited to the two picker dates and with the listed fields fetched.
                ' Each date is written day/month/year with no zero padding and wrapped in quotes,
                ' so day 5 of month 3 is sent as 5/3 followed by the four-digit year.
                Try
                    ' RequestXML is rebuilt for each ledger before Response_TallyRequest is
                    ' called, so each request carries only the current ledger name.
                    RequestXML = "<ENVELOPE>" & _
                    "<HEADER>" & _
                    "<VERSION>1</VERSION>" & _
                    "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                    "<TYPE>Collection</TYPE>" & _
                    "<ID>Vouchers of Party</ID>" & _
                    "</HEADER>" & _
                    "<BODY>" & _
                    "<DESC>" & _
                    "<STATICVARIABLES>" & _
                    "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & _
                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                    "<SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE>" & _
                    "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE>" & _
                    "</STATICVARIABLES>" & _
                    "<TDL>" & _
                    "<TDLMESSAGE>" & _
                    "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" & _
                    "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
                    "<CHILDOF>" & """" & Ledger & """" & "</CHILDOF>" & _
                    "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
                    "</COLLECTION>" & _
                    "</TDLMESSAGE>" & _
                    "</TDL>" & _
                    "</DESC>" & _
                    "</BODY>" & _
                    "</ENVELOPE>"
                    XMLResponse = Nothing
                    ' Response_TallyRequest takes no arguments, so the request text must already
                    ' be assigned to RequestXML before this call, as done just above.
                    XMLResponse = Response_TallyRequest()
                    ' The branches are tested in the same order as the escaping steps, and only
                    ' the first match runs. A name holding both Ê and ô contains &#202; and
                    ' &#244;, so the Ê branch is chosen and every "?" in the reply becomes Ê,
                    ' including one that stood for ô.
                    Try
                        ' This chain keys off the entity text the escaping chain above put into
                        ' the ledger name, so the two chains must use the same character-to-entity
                        ' pairs. Every "?" and U+FFFD replacement character anywhere in the
                        ' response becomes the one accented character found in the name, not just
                        ' those inside the name.
                        If Ledger.Contains("&#194;") Then
                            Try
                                ' Worked trace: with Â in the name, reply text "M?chine" becomes
                                ' "MÂchine". The Replace covers the whole reply, so a "?" anywhere
                                ' else, in another ledger name or a narration, is changed too.
                                XMLResponse = XMLResponse.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            ' The replacement-character pass is separate from the "?" pass and has
                            ' its own Try. Both passes use the same letter, so running them in
                            ' either order gives the same text.
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            ' Lowercase branches come after every uppercase one, so a name holding
                            ' both Â and â repairs the reply with Â only.
                            Try
                                XMLResponse = XMLResponse.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                XMLResponse = XMLResponse.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ' With no listed accented character in the name, every "?" in the
                            ' response is removed.
                            XMLResponse = XMLResponse.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try
                    ' HttpReplace is called here inside the request Try and once more after it.
                    ' Each call has its own empty Catch, so a failure in it never ends the run or
                    ' skips the ledger.
                    Try
                        Call HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A failure while building or sending the request ends the whole run after the
                    ' message, and ledgers not yet processed are skipped.
                    Call EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Exit Sub leaves before the outer Catch and before EmpRow and the AutoFilter,
                    ' so ScreenUpdating is restored here by hand. Rows added for earlier ledgers
                    ' stay in the grid, but no sheet is written.
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    Call HttpReplace()
                Catch ex As Exception
                End Try
                Call EndProgressBar()
                ' The progress text shows the escaped name, so accented names appear with their
                ' entity codes.
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' A VB comparison with Nothing is also true for an empty string. An empty response
                ' skips this ledger and the run moves on to the next one.
                If XMLResponse = Nothing Then
                    Call EndProgressBar()
                    ' A failed request ends the whole run, but an empty reply only skips this
                    ' ledger. Later ledgers are still fetched, and the sheet is written from
                    ' whatever rows they add.
                    Continue For
                Else
                    Try
                        Dim strInput As String = XMLResponse
                        ' Entity-encoded line breaks and quote entities are removed from the whole
                        ' text before parsing.
                        Dim rgx As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                        ' For example a narration sent as "Line1&#13;&#10;Line2" arrives here as
                        ' "Line1Line2". A &quot; disappears instead of becoming a quote mark, so
                        ' quoted words lose their quotes.
                        Dim strResult As String = rgx.Replace(strInput, "")
                        XMLResponse = strResult
                    Catch ex As Exception
                    End Try
                    Try
                        ' Character 5 is a control character that XML 1.0 does not allow, and
                        ' XmlDocument.Load rejects it. It becomes a space.
                        XMLResponse = XMLResponse.Replace(Chr(5), " ")
                    Catch ex As Exception
                    End Try
                    Try
                        ' A new XmlDocument is made for each ledger, so the node selection below
                        ' only sees this ledger's reply and never vouchers that were already
                        ' processed.
                        Dim doc As New XmlDocument()
                        Try
                            ' If the text will not parse as it is, GetNewXMLFile is given the
                            ' response and the document is loaded from test_Db.XML instead. That
                            ' file is deleted after the sheet is written.
                            doc.Load(New StringReader(XMLResponse))
                        Catch ex As Exception
                            Call GetNewXMLFile(XMLResponse)
                            ' If the file cannot be loaded either, the exception goes to the Catch
                            ' at the end of this block. This ledger then adds no rows, and rows
                            ' from earlier ledgers are kept.
                            doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                        End Try
                        ' Each VOUCHER under the collection becomes one or more grid rows. If the
                        ' path matches nothing, this ledger adds no rows.
                        Dim xnList As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                        For Each xn As XmlNode In xnList
                            ' lno counts the grid rows added for this voucher and drives the
                            ' removal at the end. It must be raised every time a row is added.
                            Dim lno As Integer = 0
                            ' A new list is made for each voucher, so a Cash entry in one voucher
                            ' never keeps another voucher's rows.
                            Dim Ary_voucherLists As New ArrayList
                            ' These start as empty strings, so when a read below fails, the
                            ' matching cell gets empty text rather than no value.
                            Dim DateNew As String = ""
                            Dim VoucherType As String = ""
                            Dim VouchNo As String = ""
                            Dim DateNewDisplay As String = Nothing
                            Try
                                ' A missing node throws here and leaves that field and every later
                                ' field in this block empty.
                                DateNew = xn.SelectSingleNode("DATE").InnerText()
                                VoucherType = xn.SelectSingleNode("VOUCHERTYPENAME").InnerText()
                                VouchNo = xn.SelectSingleNode("VOUCHERNUMBER").InnerText()
                            Catch ex As Exception
                            End Try
                            Try
                                ' An empty or missing DATE skips the conversion and leaves
                                ' DateNewDisplay as Nothing, so the date cell of every row of this
                                ' voucher stays empty.
                                If DateNew IsNot Nothing AndAlso DateNew <> "" Then
                                    ' The date text is yyyyMMdd: characters 0-3 are the year, 4-5
                                    ' the month, 6-7 the day. CDate only checks that the parts
                                    ' form a valid date. Its result is overwritten on the next
                                    ' line, and the Catch builds the same display text.
                                    DateNewDisplay = CDate(DateNew.Substring(6, 2) & "/" & DateNew.Substring(4, 2) & "/" & DateNew.Substring(0, 4))
                                    DateNewDisplay = DateNew.Substring(6, 2) & " " & getMonthName(DateNew.Substring(4, 2)) & " " & DateNew.Substring(0, 4)
                                End If
                            Catch ex As Exception
                                ' This is reached when CDate rejects the parts, for example under
                                ' a culture that reads such text month first. With eight
                                ' characters in the form YYYYMMDD, the result is DD, then the
                                ' month name getMonthName returns for MM, then YYYY, separated by
                                ' spaces. A DATE shorter than eight characters makes Substring
                                ' throw again here. That exception leaves the voucher loop for the
                                ' Catch around the document, so the rest of this ledger's vouchers
                                ' are not read.
                                DateNewDisplay = DateNew.Substring(6, 2) & " " & getMonthName(DateNew.Substring(4, 2)) & " " & DateNew.Substring(0, 4)
                            End Try
                            Try
                                DGV_DisplayExt.Refresh()
                                ' Setting six columns before each Rows.Add makes sure cells 0 to 5
                                ' exist. In order they hold date, ledger, voucher type, voucher
                                ' number, negative amount and positive amount.
                                DGV_DisplayExt.ColumnCount = 6
                            Catch ex As Exception
                            End Try
                            ' Rows.Add appends the row at the end, and every write below addresses
                            ' it as RowCount - 1. So no other row may be added between this call
                            ' and the cell writes.
                            DGV_DisplayExt.Rows.Add()
                            lno = lno + 1
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateNewDisplay
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                            ' Column 1, the ledger, is left for the first entry read below. If the
                            ' voucher has no entry at all, the row keeps only the date, type and
                            ' number.
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VouchNo
                            ' Entries are read from LEDGERENTRIES.LIST, then
                            ' ALLLEDGERENTRIES.LIST, then the accounting allocations under
                            ' inventory entries. All names found go into Ary_voucherLists for the
                            ' cash test.
                            Dim xnList1 As XmlNodeList = xn.SelectNodes("LEDGERENTRIES.LIST")
                            ' i is shared by all three entry lists, so only the first entry found
                            ' across all of them fills the row already added for the voucher.
                            ' Every later entry gets its own new row that repeats date, type and
                            ' number.
                            Dim i As Integer = 0
                            For Each xn1 As XmlNode In xnList1
                                ' Worked example: a voucher has two LEDGERENTRIES.LIST entries and
                                ' one ALLLEDGERENTRIES.LIST entry. The first entry fills the row
                                ' added above, and the second and third each add a row. lno ends
                                ' at 3, which is the number of rows removed later if none of the
                                ' three names is Cash.
                                If i = 0 Then
                                    Dim LedgerName As String = ""
                                    Dim Amount As String = ""
                                    Try
                                        ' If LEDGERNAME is missing, the name is not added to the
                                        ' cash test and Amount stays empty, so the row gets a
                                        ' blank value in column 5.
                                        LedgerName = xn1.SelectSingleNode("LEDGERNAME").InnerText()
                                        Ary_voucherLists.Add(LedgerName)
                                        ' AMOUNT is read after the name has been stored, so an
                                        ' entry with a name but no AMOUNT still counts for the
                                        ' cash test, while its row gets an empty amount.
                                        Amount = xn1.SelectSingleNode("AMOUNT").InnerText()
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    ' Negative amounts go to column index 4 and others to index 5.
                                    ' The minus sign, and with "=" the text before the first "="
                                    ' and the currency prefix, are removed. For example "-1500.00"
                                    ' is shown as "1500.00" in column 4.
                                    If Amount.Contains("-") Then
                                        ' Worked trace for the "=" form: "A=-₹ 250.00" splits into
                                        ' "A" and "-₹ 250.00", and removing "-₹ " leaves "250.00"
                                        ' in column 4. Text after the split that does not start
                                        ' with "-₹ " keeps its characters until the final cleanup.
                                        If Amount.Contains("=") Then
                                            ' Split always gives at least two parts here because
                                            ' the text holds "=", so Amt(1) exists. Any text after
                                            ' a second "=" is dropped.
                                            Dim Amt() As String = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt(1).Replace("-₹ ", "")
                                        Else
                                            ' Only the minus sign is removed here. Any other
                                            ' non-digit text in the amount stays until the cleanup
                                            ' pass that runs after all ledgers.
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Amount.Contains("=") Then
                                            Dim Amt() As String = Amount.Split("="c)
                                            ' Positive "=" amounts lose " ₹ " with its leading
                                            ' space. "A= ₹ 75.50" splits into "A" and " ₹ 75.50",
                                            ' which leaves "75.50" in column 5.
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt(1).Replace(" ₹ ", "")
                                        Else
                                            ' A plain amount with no minus and no "=" is copied as
                                            ' read, so "75.50" goes to column 5 unchanged.
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    lno = lno + 1

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateNewDisplay
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VouchNo
                                    Dim LedgerName As String = ""
                                    Dim Amount As String = ""
                                    Try
                                        LedgerName = xn1.SelectSingleNode("LEDGERNAME").InnerText()
                                        Ary_voucherLists.Add(LedgerName)
                                        Amount = xn1.SelectSingleNode("AMOUNT").InnerText()
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    ' This sign and "=" handling appears six times, once in each
                                    ' branch of the three entry lists. A change to how amounts are
                                    ' split or placed must be made in every copy to keep the
                                    ' columns consistent.
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim Amt() As String = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Amount.Contains("=") Then
                                            Dim Amt() As String = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If
                                End If
                                ' i is raised after every entry, including ones whose name or
                                ' amount could not be read, so only the very first entry of the
                                ' voucher reuses its row.
                                i = i + 1
                            Next
                            ' Unlike the first list, this list and the allocation list each sit in
                            ' their own Try. An exception inside either one skips the rest of that
                            ' list, while the voucher's cash test still runs.
                            Try
                                Dim xnList2 As XmlNodeList = xn.SelectNodes("ALLLEDGERENTRIES.LIST")
                                For Each xn1 As XmlNode In xnList2
                                    ' i is still 0 here only when LEDGERENTRIES.LIST had no
                                    ' entries; then this list's first entry fills the voucher's
                                    ' row.
                                    If i = 0 Then
                                        Dim LedgerName As String = ""
                                        Dim Amount As String = ""
                                        Try
                                            LedgerName = xn1.SelectSingleNode("LEDGERNAME").InnerText()
                                            Ary_voucherLists.Add(LedgerName)
                                            Amount = xn1.SelectSingleNode("AMOUNT").InnerText()
                                        Catch ex As Exception
                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                        If Amount.Contains("-") Then
                                            If Amount.Contains("=") Then
                                                Dim Amt() As String = Amount.Split("="c)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                            End If
                                        Else
                                            If Amount.Contains("=") Then
                                                Dim Amt() As String = Amount.Split("="c)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_DisplayExt.Refresh()
                                            DGV_DisplayExt.ColumnCount = 6
                                        Catch ex As Exception
                                        End Try
                                        DGV_DisplayExt.Rows.Add()
                                        lno = lno + 1

                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateNewDisplay
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VouchNo
                                        Dim LedgerName As String = ""
                                        Dim Amount As String = ""
                                        Try
                                            LedgerName = xn1.SelectSingleNode("LEDGERNAME").InnerText()
                                            Ary_voucherLists.Add(LedgerName)
                                            Amount = xn1.SelectSingleNode("AMOUNT").InnerText()
                                        Catch ex As Exception
                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                        If Amount.Contains("-") Then
                                            If Amount.Contains("=") Then
                                                Dim Amt() As String = Amount.Split("="c)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                            End If
                                        Else
                                            If Amount.Contains("=") Then
                                                Dim Amt() As String = Amount.Split("="c)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                            End If
                                        End If
                                    End If
                                    i = i + 1
                                Next
                            Catch ex As Exception
                            End Try
                            Try
                                ' The path reaches one level down, so allocations under every
                                ' inventory entry of the voucher are collected in document order.
                                Dim xnList3 As XmlNodeList = xn.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                For Each xn1 As XmlNode In xnList3
                                    ' i is 0 here only when neither earlier list had an entry;
                                    ' that is the only case in which an allocation fills the
                                    ' voucher's first row.
                                    If i = 0 Then
                                        Dim LedgerName As String = ""
                                        Dim Amount As String = ""
                                        Try
                                            LedgerName = xn1.SelectSingleNode("LEDGERNAME").InnerText()
                                            Ary_voucherLists.Add(LedgerName)
                                            Amount = xn1.SelectSingleNode("AMOUNT").InnerText()
                                        Catch ex As Exception
                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                        If Amount.Contains("-") Then
                                            If Amount.Contains("=") Then
                                                Dim Amt() As String = Amount.Split("="c)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                            End If
                                        Else
                                            If Amount.Contains("=") Then
                                                Dim Amt() As String = Amount.Split("="c)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_DisplayExt.Refresh()
                                            DGV_DisplayExt.ColumnCount = 6
                                        Catch ex As Exception
                                        End Try
                                        DGV_DisplayExt.Rows.Add()
                                        lno = lno + 1

                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateNewDisplay
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VouchNo
                                        Dim LedgerName As String = ""
                                        Dim Amount As String = ""
                                        Try
                                            LedgerName = xn1.SelectSingleNode("LEDGERNAME").InnerText()
                                            Ary_voucherLists.Add(LedgerName)
                                            Amount = xn1.SelectSingleNode("AMOUNT").InnerText()
                                        Catch ex As Exception
                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                        If Amount.Contains("-") Then
                                            If Amount.Contains("=") Then
                                                Dim Amt() As String = Amount.Split("="c)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                            End If
                                        Else
                                            If Amount.Contains("=") Then
                                                Dim Amt() As String = Amount.Split("="c)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                            End If
                                        End If
                                    End If
                                    i = i + 1
                                Next
                            Catch ex As Exception
                            End Try
                            ' A voucher with no entries in any list still has its first row. Its
                            ' name list is empty, so the test fails and that single row is
                            ' removed, since lno is 1.
                            Try
                                ' ArrayList.Contains uses Equals, so only a ledger named exactly
                                ' "Cash" (same case, no extra spaces) keeps the voucher. Otherwise
                                ' every row added for it is removed.
                                If Ary_voucherLists.Contains("Cash") Then

                                Else
                                    ' This voucher's rows are the last lno rows of the grid, so
                                    ' removing from the bottom lno times takes away exactly this
                                    ' voucher and nothing earlier.
                                    For kk As Integer = 1 To lno
                                        DGV_DisplayExt.Rows.RemoveAt(DGV_DisplayExt.Rows.Count - 1)
                                    Next
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                    Catch ex As Exception
                    End Try
                End If
            Next
            Try
                ' Final cleanup of both amount columns. Every character other than digits and "."
                ' is removed, so leftover currency text, spaces, signs and thousands separators
                ' never reach the sheet.
                For n As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                    ' Cells that were never set are Nothing and are skipped. For column 4 the
                    ' minus is removed once more before the character scan, which would also
                    ' remove it.
                    If DGV_DisplayExt.Rows(n).Cells(4).Value IsNot Nothing Then
                        DGV_DisplayExt.Rows(n).Cells(4).Value = (DGV_DisplayExt.Rows(n).Cells(4).Value.ToString).Replace("-", "")
                        Dim ViBill As String = DGV_DisplayExt.Rows(n).Cells(4).Value
                        ' VB compares a Nothing string as equal to "", so empty cells skip the
                        ' scan.
                        If ViBill <> Nothing Then
                            ' For Each walks the original string; reassigning ViBill inside the
                            ' loop does not change what is enumerated. Replace removes every copy
                            ' of the character at once.
                            For Each strCharacter As Char In ViBill
                                ' Worked trace: "1,500.00 Dr" loses ",", " ", "D" and "r" one
                                ' after another and ends as "1500.00". A dot is a kept character,
                                ' so "1.500.00" would stay as it is.
                                Select Case strCharacter
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                    Case Else
                                        ViBill = ViBill.Replace(strCharacter, String.Empty)
                                End Select
                            Next
                        End If
                        ' The result is written back even when it is empty, so a cell holding only
                        ' letters ends as an empty string rather than keeping its text.
                        DGV_DisplayExt.Rows(n).Cells(4).Value = ViBill
                    End If
                    ' Column 5 gets the same scan, without the extra minus removal that column 4
                    ' had.
                    If DGV_DisplayExt.Rows(n).Cells(5).Value IsNot Nothing Then
                        Dim ViBill As String = DGV_DisplayExt.Rows(n).Cells(5).Value
                        If ViBill <> Nothing Then
                            For Each strCharacter As Char In ViBill
                                Select Case strCharacter
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                    Case Else
                                        ViBill = ViBill.Replace(strCharacter, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(n).Cells(5).Value = ViBill
                    End If
                Next
            Catch ex As Exception
            End Try
            ' This alignment only affects the grid on the form. The sheet gets its own alignment
            ' after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = WinForms.DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = WinForms.DataGridViewContentAlignment.MiddleRight
            ' GFName is set before the empty check, so it carries this value whether the run ends
            ' with data or with the message sheet.
            GFName = "FixedAssetsHavingCash"
            ' No rows left after filtering means no voucher in range touched the cash ledger.
            If DGV_DisplayExt.RowCount = 0 Then
                Call EndProgressBar()
                Try
                    ' Before is left out and After is the active sheet, so the new sheet goes
                    ' right after it and becomes active. Every ActiveSheet call below refers to
                    ' the new sheet.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim Sht As String = "FixedAssetsHavingCash"
                    Try
                        ' If naming fails, the new sheet keeps the name Excel gave it.
                        SheetFileName = ListOfSheetNames(Sht)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception
                    End Try
                    ' The whole sheet stays selected, so the bold on the following lines applies
                    ' to every cell, not only A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                ' Exit Sub returns from inside the outer Try, so EmpRow and the AutoFilter step
                ' after it do not run for the empty result.
                Exit Sub
            Else
                ' Same placement as the empty case: the new sheet goes right after the active
                ' sheet and becomes the one later calls act on.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Sht As String = "FixedAssetsHavingCash"
                Try
                    SheetFileName = ListOfSheetNames(Sht)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception
                End Try
                Try
                    ' Delimiters is called once the new sheet exists and before anything is
                    ' written or pasted on it. A failure there is ignored.
                    Delimiters()
                Catch ex As Exception
                End Try
                ' Each grid column maps to one sheet column starting from A, so grid indexes 0 to
                ' 5 become columns A to F, and the headers land in row 1.
                For Col As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                    ' Grid header text goes into row 1. The data is pasted from A3, so row 2 is
                    ' left blank.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col + 1) = DGV_DisplayExt.Columns(Col).HeaderText.ToString
                Next
                Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                ' Passing Missing.Value as Range's second argument leaves that argument out. The
                ' range is therefore A1 alone, and EntireRow makes the whole of row 1 bold.
                Dim misValue As Object = Reflection.Missing.Value
                With xlSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' Headers are excluded from the copy because row 1 already holds them. The
                    ' copy replaces whatever the user had on the clipboard.
                    DGV_DisplayExt.ClipboardCopyMode = WinForms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    ' SelectAll makes GetClipboardContent return every cell of the grid rather
                    ' than only what the user had selected.
                    DGV_DisplayExt.SelectAll()
                    ' Unicode text from the grid is tab-separated, so pasting spreads each grid
                    ' cell into its own sheet column.
                    Dim selected_Data As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    ' The text is put on the system clipboard so that the sheet's Paste below
                    ' receives it.
                    Clipboard.SetText(selected_Data, TextDataFormat.UnicodeText)
                    ' With A3 selected, each grid row lands on its own sheet row, starting at row
                    ' 3, and each tab-separated value goes into the next column.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Paste
                End With
                ' releaseObject1 is given the xlSheet reference once the With block is done. The
                ' lines after it reach the same sheet again through ActiveSheet.
                releaseObject1(xlSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Used cells are aligned top-left as a default. Row 1 and columns A, D, E and F
                ' are realigned further down, so left alignment remains only for the data in
                ' columns B and C.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' FreezePanes freezes everything above the active cell. Selecting row 2 makes A2
                ' active, so only the header row stays fixed.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
                ' This autofit sets the widths that the loop below caps. The loop's end value,
                ' UsedRange.Columns.Count, is read once when the loop starts; with six used
                ' columns, col runs 0 to 5 and columns A to F are each checked. col is typed
                ' Object, so col + 1 is worked out late-bound.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Autofit widths above 80 are capped at 80 and those columns wrap, so long names
                ' do not make very wide columns.
                For col As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    ' for each Column 
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                    End If
                    ' Selecting the header cell moves the selection off the whole column before
                    ' the next column is checked.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select
                Next
                Try
                    ' This runs after the left alignment set on the used range and on column A, so
                    ' columns A, D, E and F end up right-aligned.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    ' Columns 4 to 6 are D, E and F. They hold the voucher number and the two
                    ' amounts from grid indexes 3, 4 and 5.
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception
                End Try
                Try
                    ' E and F are the two amount columns. Comma style adds thousands separators to
                    ' the cleaned numbers.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Call EndProgressBar()
                Try
                    ' Removes the file the parse fallback may have written.
                    If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                        File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception
                End Try
                ' FreezeHeaderRow is called without a Try, so a failure in it goes to the outer
                ' Catch. That skips HormoniseColName but not EmpRow.
                Call FreezeHeaderRow()
                Try
                    ' HormoniseColName runs last on the finished sheet, after the fallback file
                    ' has been removed. Any failure in it is ignored.
                    Call HormoniseColName()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            End If
        Catch ex As Exception
            ' In this method, DisplayAlerts is set back to True only here. ScreenUpdating is set
            ' back only here and on the failed-request exit.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Try
            ' EmpRow runs after a finished data sheet or a caught failure, but neither Exit Sub
            ' reaches it.
            Call EmpRow()
        Catch ex As Exception
        End Try
        Try
            ' Application.Range acts on the active sheet. That is the new sheet after a successful
            ' run, or whichever sheet was active when a failure was caught.
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' AutoFilter is applied to the region around A1 whether the sheet holds data or the
            ' "No Records Found" message.
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception
        End Try
    End Sub
End Class
