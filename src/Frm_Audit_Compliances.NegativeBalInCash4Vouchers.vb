' Pulls the vouchers of each checked ledger from the accounting server, keeps only those whose
' date key appears in Ary_NegativeBal4Cash, and writes them to a new Excel worksheet together with
' the ledger's opening and closing balance rows. For each ledger, an XML export request is built
' and sent. The XML response is repaired and parsed, and one row per ledger entry is written into
' the DGV_DisplayExt grid. The grid is then pasted into a sheet through the clipboard. Opening and
' closing balances are then fetched over ODBC into a temporary sheet, split into debit and credit,
' merged under the vouchers and sorted. Several form-level fields carry state between these steps,
' including Ledger, Tr_Led, RequestXML, Tr_Bal, LedgerName1, LedgerName2 and TblName.
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop

Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole extraction for every checked ledger in one pass on the UI thread. The outer
    ''' Try swallows any unexpected exception, so a failure outside the inner handlers ends the run
    ''' silently. The explicit error exits below each show a message, close the progress bar and set
    ''' ScreenUpdating back to True before leaving. Every Exit Sub inside the loop also abandons the
    ''' ledgers that have not yet been processed.
    ''' </summary>
    Private Sub NegativeBalInCash4Vouchers()
        ' Screen redraw and alerts are turned off so the many sheet adds, selections, pastes and
        ' the later deletion of the temporary TrlBal sheet run without flicker or confirmation
        ' prompts.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        '    STEP - 1
        Try
            ' Any error from SelectAll is ignored, so the loop below proceeds with whatever items
            ' are checked in Chk_ListOfLedgers at that moment.
            Call SelectAll(Chk_ListOfLedgers)

        Catch ex As Exception

        End Try

        ' The grid serves as a staging table for the sheet. Its rows are cleared once here, before
        ' the ledger loop, and its eight-column layout is set each time a row is added below.
        DGV_DisplayExt.Rows.Clear()
        DGV_DisplayExt.DataSource = Nothing
        Try
            Call STartProgressBar1()

            Dim RspXML As String = Nothing
            ' RequestXML is a shared field, not a local. It is filled in for each ledger below
            ' before Response_TallyRequest is called, and that call takes no arguments.
            RequestXML = Nothing
            Dim Tr_Name As Object

            ' Each checked item yields two copies of its name. Ledger is XML-escaped for the
            ' request and is later used for the message and the sheet name. Tr_Led keeps the raw
            ' text for the ODBC balance query.
            For Each Tr_Name In Chk_ListOfLedgers.CheckedItems

                Ledger = Tr_Name.ToString
                Tr_Led = Ledger
                ' The ampersand has to be escaped before the character replacements below, because
                ' those insert references that start with "&". If the order were reversed, "Â"
                ' would end up as "&amp;#194;" and the server would receive literal text instead
                ' of the letter.
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' A "<" in a ledger name would otherwise open a tag inside the CHILDOF element and
                ' break the request document.
                Ledger = Ledger.Replace("<", "&lt;")
                ' Double quotes are removed rather than escaped because the name is placed between
                ' literal double quotes inside CHILDOF. For example, ABC "Main" Cash is sent as
                ' ABC Main Cash, so the request asks for the name without its quotes.
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                ' Circumflex letters are rewritten as numeric character references, first the
                ' upper-case set and then the lower-case set. Replace changes every occurrence, so
                ' "Crêpe" becomes "Cr&#234;pe". The response repair step below looks for exactly
                ' these references in Ledger to decide which letter to restore.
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
                ' The lower-case series mirrors the upper-case one above. A name can contain
                ' letters from both, and every letter found is converted, since each If is
                ' independent.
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

                ' Building, sending and repairing the request share this Try. A failure in any of
                ' them is reported as a connection error and ends the whole run, including the
                ' ledgers still waiting in the loop.
                Try
                    If Rb_TallyGateway.Checked Then
                        ' The request asks for the "Vouchers of Party" collection of type
                        ' VOUCHERS:LEDGER, limited by CHILDOF to this ledger and by a fixed
                        ' April-to-March range. For example, gReMinVal "2022" and gReMaxVal "2023"
                        ' give 01-Apr-2022 to 31-Mar-2023. FETCH names the voucher fields the
                        ' parsing below relies on, among them DATE and ALLLEDGERENTRIES.LIST.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01-Apr-" & gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31-Mar-" & gReMaxVal & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked Then
                        ' Both radio choices produce identical request text. If neither is
                        ' checked, RequestXML keeps whatever value it already held.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01-Apr-" & gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31-Mar-" & gReMaxVal & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                    RspXML = Nothing
                    ' The response comes back as one string. A Nothing or empty result makes the
                    ' method leave at the check further down, after the progress bar is closed.
                    RspXML = Response_TallyRequest()

                    '' NEW Improvement For Multi Currency XML code
                    Try
                        ' The first circumflex reference found in Ledger decides the repair,
                        ' checked in the fixed order Â, Ĉ … Ẑ, then â, ĉ … ẑ. Every "?" and every
                        ' U+FFFD replacement character in the whole response becomes that one
                        ' letter. For example, ledger "Côte" contains "&#244;", so "C?te" in the
                        ' response reads "Côte" again. Only one letter is restored per ledger: a
                        ' name with both ê and ô gets ê, because "&#234;" is tested first.
                        If Ledger.Contains("&#194;") Then

                            Try

                                RspXML = RspXML.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try

                                RspXML = RspXML.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try

                                RspXML = RspXML.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try

                                RspXML = RspXML.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try

                                RspXML = RspXML.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try

                                RspXML = RspXML.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try

                                RspXML = RspXML.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try

                                RspXML = RspXML.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try

                                RspXML = RspXML.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try

                                RspXML = RspXML.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try

                                RspXML = RspXML.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try

                                RspXML = RspXML.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try

                                RspXML = RspXML.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try

                                RspXML = RspXML.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "â")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                RspXML = RspXML.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                RspXML = RspXML.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try

                                RspXML = RspXML.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                RspXML = RspXML.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try

                                RspXML = RspXML.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try

                                RspXML = RspXML.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                RspXML = RspXML.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try

                                RspXML = RspXML.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try

                                RspXML = RspXML.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try

                                RspXML = RspXML.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try

                                RspXML = RspXML.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try

                                RspXML = RspXML.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                RspXML = RspXML.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ' When the name holds none of the references, question marks are
                            ' deleted outright and U+FFFD characters are left as they are.
                            RspXML = RspXML.Replace("?", "")
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' Errors from HttpReplace are ignored here. It is called once more after
                        ' this Try as well.
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A failure in request building or sending closes the progress bar, tells the
                    ' user and leaves the method. DisplayAlerts is not touched on this path.
                    Call EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                Call EndProgressBar()
                ' The message shows the escaped form of the name, so a ledger "A & B" appears as
                ' "A &amp; B".
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' For strings, VB's "=" treats Nothing and "" as equal, so an empty response also
                ' takes this exit. That ends the run for this ledger and every ledger after it.
                If RspXML = Nothing Then
                    Call EndProgressBar()

                    Exit Sub
                Else
                End If
                Try
                    Dim str As String = RspXML
                    Dim regex As System.Text.RegularExpressions.Regex
                    ' Encoded CR, LF and CRLF sequences and the &quot; reference are stripped from
                    ' the raw text before parsing. Multi-line narrations therefore collapse, for
                    ' example "Line1&#13;&#10;Line2" becomes "Line1Line2", and quotes disappear.
                    ' The CRLF alternative comes first in the pattern so the pair is removed in a
                    ' single match.
                    regex = New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                    Dim str2 As String = regex.Replace(str, "")
                    RspXML = str2
                Catch ex As Exception

                End Try
                Try
                    ' XML 1.0 does not allow this control character in documents, so
                    ' XmlDocument.Load would reject the response if it were left in.
                    RspXML = RspXML.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try

                Try
                    Dim objXML As New XmlDocument
                    Try
                        ' The document is parsed from memory first. If that fails, GetNewXMLFile
                        ' is given the response text and the document is loaded from test_Db.XML
                        ' under pfFolderPath instead. If that load throws as well, the outer Catch
                        ' skips the voucher loop for this ledger, but sheet building still runs
                        ' with the rows already in the grid.
                        objXML.Load(New IO.StringReader(RspXML))
                    Catch ex As Exception
                        GetNewXMLFile(RspXML)
                        objXML.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' The XPath is absolute, so only VOUCHER elements under
                    ' ENVELOPE/BODY/DATA/COLLECTION are read. An empty result adds no rows for
                    ' this ledger.
                    Dim ayDate As XmlNodeList = objXML.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each ayNode As XmlNode In ayDate
                        Dim Vr_PDate As String = ""
                        Dim Vr_Name As String = ""
                        Dim Vr_No As String = ""
                        Dim Vr_PDate1 As String = Nothing
                        ' These defaults stay in place for any field whose node lookup fails
                        ' below.
                        Dim [Optional] As String = "NO"

                        ' A missing child makes SelectSingleNode return Nothing, and InnerText
                        ' then throws. Control jumps to the empty Catch at the end and keeps the
                        ' fields read so far. If DATE itself is missing, the key filter below
                        ' never runs and the voucher is still listed, with empty fields.
                        Try
                            Vr_PDate = ayNode.SelectSingleNode("DATE").InnerText
                            Dim MonthKey As String = ""
                            Try
                                ' DATE is read as yyyymmdd: characters 0–3 are the year, 4–5 the
                                ' month and 6–7 the day. The key is the day, a dash and
                                ' getMonthName of the month, so "20230415" gives "15-" &
                                ' getMonthName("04"). The voucher is kept only when
                                ' Ary_NegativeBal4Cash contains that exact key, so the key format
                                ' must match how that list was filled. Otherwise Continue For
                                ' skips it before any row is added.
                                MonthKey = Vr_PDate.Substring(6, 2) & "-" & getMonthName(Vr_PDate.Substring(4, 2)) & ""
                                If Ary_NegativeBal4Cash.Contains(MonthKey) Then

                                Else
                                    Continue For
                                End If
                            Catch ex As Exception
                                ' If building the key throws, for example when DATE is shorter
                                ' than eight characters, the list is searched by comparing each
                                ' item's ToString with MonthKey. Continue For inside the Catch
                                ' still skips the voucher when nothing matches.
                                Dim Found As Boolean = Ary_NegativeBal4Cash.ToArray().Any(Function(Item) Item.ToString() = MonthKey)
                                If Found Then

                                Else
                                    Continue For
                                End If
                            End Try
                            Vr_Name = ayNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Attendance vouchers are left out even when their date key
                                ' matched.
                                If Vr_Name = "Attendance" Then
                                    Continue For
                                End If
                            Catch ex As Exception
                            End Try

                            Vr_No = ayNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                            [Optional] = ayNode.SelectSingleNode("ISOPTIONAL").InnerText
                            ' The comparison ignores case, so "Yes" or "YES" turns voucher number
                            ' "12" into "(Optional) 12".
                            If LCase([Optional]) = LCase("Yes") Then
                                Vr_No = "(Optional) " & Vr_No
                            End If
                        Catch ex As Exception
                        End Try

                        Try
                            ' The Try path and the Catch build the same display text from the
                            ' yyyymmdd parts. For example, "20230415" gives "15 " &
                            ' getMonthName("04") & " 2023", so the result does not depend on
                            ' whether CDate accepts the date. When Vr_PDate is empty, Vr_PDate1
                            ' stays Nothing and the date cell is left blank.
                            If Vr_PDate IsNot Nothing AndAlso Vr_PDate <> "" Then
                                Vr_PDate1 = CStr(CDate(Vr_PDate.Substring(6, 2) + "/" + Vr_PDate.Substring(4, 2) + "/" + Vr_PDate.Substring(0, 4)))
                                Vr_PDate1 = Vr_PDate.Substring(6, 2) & " " & getMonthName(Vr_PDate.Substring(4, 2)) & " " & Vr_PDate.Substring(0, 4)
                            End If

                        Catch ex As Exception
                            Vr_PDate1 = Vr_PDate.Substring(6, 2) & " " & getMonthName(Vr_PDate.Substring(4, 2)) & " " & Vr_PDate.Substring(0, 4)
                        End Try

                        Try
                            DGV_DisplayExt.Refresh()
                            ' The grid is kept at eight columns. Cells 0–3 hold the date, ledger
                            ' name, voucher type and number, and cells 4 and 5 hold the two amount
                            ' columns. Cells 6 and 7 are never filled here and become sheet
                            ' columns G:H, which are deleted near the end of the loop.
                            DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception

                        End Try
                        '' Row
                        DGV_DisplayExt.Rows.Add()
                        ' The row just added is the last one (RowCount - 1). It receives the
                        ' voucher's header values here and the first entry found in any of the
                        ' three entry lists below.
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Vr_PDate1
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vr_Name
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vr_No

                        ' Cou counts entries across all three lists for this voucher, not per
                        ' list. Only the very first entry (Cou = 0) fills the row already added.
                        ' Every later entry adds a new row repeating the date, type and number. A
                        ' voucher with one LEDGERENTRIES.LIST entry and two ALLLEDGERENTRIES.LIST
                        ' entries therefore produces three rows.
                        Dim ayLnames As XmlNodeList = ayNode.SelectNodes("LEDGERENTRIES.LIST")
                        Dim Cou As Integer = 0
                        For Each ayList As XmlNode In ayLnames
                            If Cou = 0 Then
                                Dim LName As String = ""
                                Dim Amt As String = ""
                                Try
                                    LName = ayList.SelectSingleNode("LEDGERNAME").InnerText
                                    Amt = ayList.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LName
                                ' The amount's sign picks the column. Text containing "-" goes to
                                ' cell 4 and text without it goes to cell 5. With "=", only the
                                ' part after the first "=" is kept and "-₹ " is removed, so "X=-₹
                                ' 250.00" gives "250.00". Without "=", only the minus is dropped,
                                ' so "-1500.00" gives "1500.00".
                                If Amt.Contains("-") Then
                                    If Amt.Contains("=") Then
                                        Dim arr() As String = Amt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = arr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                    End If
                                Else
                                    If Amt.Contains("=") Then
                                        Dim arr() As String = Amt.Split("=")
                                        ' The positive branch removes " ₹ " with its leading space
                                        ' instead of "-₹ ". Any other characters left over are
                                        ' stripped by the clean-up pass after the voucher loop.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = arr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt
                                    End If
                                End If
                            Else

                                Try
                                    ' The header fields are repeated into every added row, so each
                                    ' entry row carries its voucher's date, type and number once
                                    ' the grid is pasted and sorted on the sheet.
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 8
                                Catch ex As Exception

                                End Try

                                '' Row
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Vr_PDate1
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vr_Name
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vr_No

                                Dim LName1 As String = ""
                                Dim Amt1 As String = ""
                                Try
                                    LName1 = ayList.SelectSingleNode("LEDGERNAME").InnerText
                                    Amt1 = ayList.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LName1

                                If Amt1.Contains("-") Then
                                    If Amt1.Contains("=") Then
                                        Dim arr() As String = Amt1.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = arr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt1.Replace("-", "")
                                    End If
                                Else
                                    If Amt1.Contains("=") Then
                                        Dim arr() As String = Amt1.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = arr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt1
                                    End If
                                End If
                            End If
                            Cou = Cou + 1
                        Next
                        ''' ALLLEDGERENTRIES.LIST For Bank Payment
                        Try
                            ' The second list continues the same Cou count. When
                            ' LEDGERENTRIES.LIST was empty, the first entry here fills the row
                            ' already added. An exception in this block drops the rest of this
                            ' list for the voucher, and processing moves on to the inventory
                            ' block.
                            Dim ayLnames1 As XmlNodeList = ayNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each ayList As XmlNode In ayLnames1
                                If Cou = 0 Then
                                    Dim LName As String = ""
                                    Dim Amt As String = ""

                                    Try
                                        LName = ayList.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt = ayList.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LName
                                    If Amt.Contains("-") Then
                                        If Amt.Contains("=") Then
                                            Dim arr() As String = Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = arr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Amt.Contains("=") Then
                                            Dim arr() As String = Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = arr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt
                                        End If
                                    End If
                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception

                                    End Try

                                    '' Row
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Vr_PDate1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vr_Name
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vr_No
                                    Dim LName1 As String = ""
                                    Dim Amt1 As String = ""
                                    Try
                                        LName1 = ayList.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt1 = ayList.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LName1

                                    If Amt1.Contains("-") Then
                                        If Amt1.Contains("=") Then
                                            Dim arr() As String = Amt1.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = arr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt1.Replace("-", "")
                                        End If
                                    Else
                                        If Amt1.Contains("=") Then
                                            Dim arr() As String = Amt1.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = arr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt1
                                        End If
                                    End If
                                End If

                                Cou = Cou + 1
                            Next
                        Catch ex As Exception

                        End Try

                        ''INVENTORYALLOCATIONS.LIST For Cash Reciept

                        Try

                            ' Accounting allocations nested under inventory entries are read with
                            ' a relative path, so only this voucher's children are included. A
                            ' voucher with no entries in any of the three lists keeps a single row
                            ' holding only its date, type and number.
                            Dim ayLnames1 As XmlNodeList = ayNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each ayList As XmlNode In ayLnames1
                                If Cou = 0 Then
                                    Dim LName As String = ""
                                    Dim Amt As String = ""

                                    Try
                                        LName = ayList.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt = ayList.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LName
                                    If Amt.Contains("-") Then
                                        If Amt.Contains("=") Then
                                            Dim arr() As String = Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = arr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Amt.Contains("=") Then
                                            Dim arr() As String = Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = arr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt
                                        End If
                                    End If
                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception

                                    End Try

                                    '' Row
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Vr_PDate1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vr_Name
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vr_No
                                    Dim LName1 As String = ""
                                    Dim Amt1 As String = ""
                                    Try
                                        LName1 = ayList.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt1 = ayList.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LName1

                                    If Amt1.Contains("-") Then
                                        If Amt1.Contains("=") Then
                                            Dim arr() As String = Amt1.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = arr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt1.Replace("-", "")
                                        End If
                                    Else
                                        If Amt1.Contains("=") Then
                                            Dim arr() As String = Amt1.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = arr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt1
                                        End If
                                    End If
                                End If
                                Cou = Cou + 1
                            Next
                        Catch ex As Exception

                        End Try
                    Next
                Catch ex As Exception

                End Try


                Try
                    ' The clean-up pass runs over every grid row. Cell 4 first loses any "-", then
                    ' both amount cells are cut down to digits and dots only, so "1,250.00 Dr"
                    ' becomes "1250.00". The loop walks the unchanged copy in strToFormat while
                    ' stringgg shrinks, and each Replace removes every occurrence of the offending
                    ' character at once.
                    Dim Rcount As Integer = DGV_DisplayExt.Rows.Count - 1
                    For Gro As Integer = 0 To Rcount
                        If DGV_DisplayExt.Rows(Gro).Cells(4).Value IsNot Nothing Then
                            DGV_DisplayExt.Rows(Gro).Cells(4).Value = DGV_DisplayExt.Rows(Gro).Cells(4).Value.ToString.Replace("-", "")
                            Dim stringgg As String = DGV_DisplayExt.Rows(Gro).Cells(4).Value
                            Dim strToFormat As String
                            ' Comparing a String with Nothing via "<>" is also false for "", so
                            ' empty cells are written back unchanged.
                            If stringgg <> Nothing Then
                                strToFormat = stringgg
                                For Each Chin As Char In strToFormat

                                    Select Case Chin
                                        Case "0" To "9"
                                        Case "."
                                        Case Else

                                            stringgg = stringgg.Replace(Chin, String.Empty)

                                    End Select

                                Next

                            Else
                            End If
                            DGV_DisplayExt.Rows(Gro).Cells(4).Value = stringgg
                        End If

                        If DGV_DisplayExt.Rows(Gro).Cells(5).Value IsNot Nothing Then
                            Dim stringgg As String = DGV_DisplayExt.Rows(Gro).Cells(5).Value
                            Dim strToFormat As String
                            If stringgg <> Nothing Then

                                strToFormat = stringgg
                                For Each Chin As Char In strToFormat

                                    Select Case Chin
                                        Case "0" To "9"
                                        Case "."
                                        Case Else
                                            stringgg = stringgg.Replace(Chin, String.Empty)
                                    End Select
                                Next
                            Else
                            End If

                            DGV_DisplayExt.Rows(Gro).Cells(5).Value = stringgg
                        End If

                    Next
                Catch ex As Exception

                End Try

                ' This alignment affects only how the grid looks on the form. Sheet alignment is
                ' set separately after the paste.
                DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                ' The active workbook's name is kept so the same workbook can be brought to the
                ' front before the ledger sheet is added.
                Org = Globals.ThisAddIn.Application.ActiveWorkbook.Name

                '' No Record PArt IS Added


                If DGV_DisplayExt.RowCount = 0 Then
                    Tr_Bal = "Yes"
                    Call EndProgressBar()
                    Try
                        Dgv_NoRecordLedger.ColumnCount = 3
                    Catch ex As Exception

                    End Try

                    Try
                        Dgv_NoRecordLedger.Rows.Add()
                        Dgv_NoRecordLedger.Rows(Dgv_NoRecordLedger.RowCount - 1).Cells(0).Value = Ledger
                    Catch ex As Exception
                    End Try

                Else
                    ' Tr_Bal "No" is what makes the opening and closing balance step after the
                    ' sheet build run.
                    Tr_Bal = "No"
                    Globals.ThisAddIn.Application.Workbooks(Org).Activate()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Activate()
                    ' In Worksheets.Add(Before, After), Before is omitted, so the new sheet is
                    ' inserted after the currently active sheet and becomes active. Every later
                    ' ActiveSheet reference in this branch targets it.
                    Dim NewSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim GFileName As String = GFName
                    Try

                        SheetFileName = ListOfSheetNames(GFileName)

                        Try
                            ' The sheet name is derived from Ledger. Only "&amp;" is undone, so
                            ' references such as "&#234;" or "&lt;" are still present when
                            ' REMOVEALPHANUMERIC runs. Spaces then become underscores and the
                            ' first 25 characters are kept. Substring throws for shorter names,
                            ' and the Catch keeps them whole. If REMOVEALPHANUMERIC returned
                            ' "Petty Cash", the sheet would be "TV_NegCash_Petty_Cash".
                            LedgerName1 = Ledger.Replace("&amp;", "&")
                            LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)

                            LedgerName1 = LedgerName1.Replace(" ", "_")


                            Try
                                LedgerName1 = LedgerName1.Substring(0, 25)


                            Catch ex As Exception
                                LedgerName1 = LedgerName1

                            End Try
                            LedgerName1 = "TV_NegCash_" & LedgerName1
                            Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1

                        Catch ex As Exception
                            ' If the rename throws, for example because Excel already has a sheet
                            ' of that name or rejects a character, the name is rebuilt from 20
                            ' characters plus "_" and the current millisecond (0–999). A non-empty
                            ' LedgerName2 is what later code checks to decide which sheet to
                            ' return to.
                            LedgerName2 = Ledger.Replace("&amp;", "&")
                            LedgerName2 = REMOVEALPHANUMERIC(LedgerName2)
                            LedgerName2 = LedgerName2.Replace(" ", "_")


                            Try
                                LedgerName2 = LedgerName2.Substring(0, 20)
                            Catch
                                LedgerName2 = LedgerName2
                            End Try

                            LedgerName2 = LedgerName2 & "_" & Now.Millisecond
                            LedgerName2 = "TV_NegCash_" & LedgerName2

                            Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName2
                        End Try
                    Catch ex As Exception

                    End Try
                    Try
                        Delimiters()

                    Catch EX As Exception

                    End Try

                    ' Row 1 receives the grid's column header texts. The data itself arrives in
                    ' the clipboard paste at A2.
                    For c As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = DGV_DisplayExt.Columns(c).HeaderText.ToString
                    Next
                    Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim misValue As Object = System.Reflection.Missing.Value
                    With xlWorkSheet
                        ''Making the Heading or Top Row Bold 
                        .Range("A1", misValue).EntireRow.Font.Bold = True
                        '''Copying the Datavalues in Data GRidview .Net
                        DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        ' EnableWithoutHeaderText with SelectAll makes GetClipboardContent produce
                        ' tab-separated rows with no header line. Clipboard.SetText replaces the
                        ' user's clipboard contents. Pasting at A2 lets Excel split the tabs back
                        ' into columns A–H.
                        DGV_DisplayExt.SelectAll()
                        'Add the selection to the clipboard.
                        Dim data As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        'Add the data to the system clipboard.
                        Clipboard.SetText(data, TextDataFormat.UnicodeText)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Paste
                    End With
                    ' The formatting below works through ActiveSheet again rather than through
                    ' xlWorkSheet.
                    releaseObject1(xlWorkSheet)
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    ' Each used column is selected in turn. Any column autofit wider than 80 is
                    ' capped at 80 and set to wrap, so long ledger names or narrations do not
                    ' stretch the sheet.
                    For b As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, b + 1).entirecolumn.select
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, b + 1).entirecolumn.WrapText = True
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, b + 1).select
                    Next

                    ' Column A (dates) and columns D, E and F (voucher number and the two amount
                    ' columns) are right-aligned. The Cells calls go through Application, so they
                    ' act on the active sheet.
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Cells(1, 1).select
                    Catch ex As Exception

                    End Try

                End If
                ' This runs after the If, so it applies the Comma style to E:F of whatever sheet
                ' is active at this point, which is the new ledger sheet when one was created.
                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Try
                    HormoniseColName()
                Catch ex As Exception

                End Try
                Call EndProgressBar()

                ''To delete XML file
                Try
                    ' The fallback file used when the in-memory parse failed is removed. Errors
                    ' from the delete are ignored.
                    If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then

                        File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception
                End Try
                ' This pauses the UI thread for two seconds for every ledger processed.
                Threading.Thread.Sleep(2000)

                Dim StartDate As String = Nothing
                Dim EndDate As String = Nothing

                StartDate = Trim(Txt_StartingPeriod1.Text)
                EndDate = Trim(Txt_EndingPeriod1.Text)

                If Tr_Bal = "Yes" Then

                ElseIf Tr_Bal = "No" Then
                    ' NextRow is measured while the ledger sheet is still active, before the
                    ' temporary sheet is added. With a header and five voucher rows, UsedRange
                    ' covers six rows and NextRow is 7. The balance rows are pasted there.
                    Dim NextRow As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1)
                    Dim OpeningQuery As String = Nothing
                    Dim ClosingQuery As String = Nothing
                    ' Both queries return the same seven columns: Date, Ledger Name, VrcType ("OB"
                    ' or "CB"), a blank VrcNo, the balance, and blank Debit and Credit. The date
                    ' here is only the text from the period box. Real dates are written over it
                    ' later from StartDate1 and EndDate1, and the balance in column 5 is moved
                    ' into Debit or Credit.
                    OpeningQuery = "'" & Txt_StartingPeriod1.Text & "' as [Date] ,$Name as [Ledger Name],'OB' as [VrcType],' ' as [VrcNo], $OpeningBalance,' ' as Debit,' ' as Credit"
                    ClosingQuery = "'" & Txt_EndingPeriod1.Text & "' as [Date] ,$Name as [Ledger Name],'CB' as [VrcType],' ' as [VrcNo], $_ClosingBalance,' ' as Debit, ' ' as Credit"
                    Try
                        STartProgressBar()
                        Dim qt As Excel.QueryTable
                        Dim conn As Object = Nothing
                        Dim rs As Object = Nothing
                        Dim i As Integer
                        Dim LastRow As Integer
                        Try
                            ' The DSN is chosen by process bitness: IntPtr.Size is 4 in a 32-bit
                            ' process and 8 in a 64-bit one. If the connection fails, the whole
                            ' run ends with a message.
                            If IntPtr.Size = 4 Then
                                conn = CreateObject("ADODB.Connection")
                                conn.Open("DSN=TallyODBC_9000;")
                            ElseIf IntPtr.Size = 8 Then
                                conn = CreateObject("ADODB.Connection")
                                conn.Open("DSN=TallyODBC64_9000;")
                            End If
                        Catch ex As Exception
                            Call EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End Try
                        i = 1
                        Try
                            rs = CreateObject("ADODB.Recordset")
                            rs.CursorLocation = 3
                            Try
                                ' Tr_Led loses its dots and has commas turned into spaces. It is
                                ' then placed directly after "$Name =" without quotes, so "Cash,
                                ' Main." becomes "Cash  Main" in the query. Tr_Led is reset from
                                ' the raw item text for every ledger.
                                Tr_Led = Tr_Led.Replace(".", "")
                                Tr_Led = Tr_Led.Replace(",", " ")
                            Catch ex As Exception
                            End Try
                            ' If opening the recordset fails, the user is told, the connection is
                            ' closed and the run ends.
                            rs.Open("Select " & OpeningQuery & " from  Ledger Where $Name = " & Tr_Led & "", conn, 1, 3)
                            Try
                                HttpReplace()
                            Catch ex As Exception
                            End Try
                        Catch ex As Exception
                            Call EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            conn.Close()
                            Exit Sub
                        End Try
                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try
                        ' A temporary sheet receives the two balance rows. When "TrlBal" is
                        ' already taken, the name gets the hour, minute and second without
                        ' padding, so 9:05:07 gives "TrlBal_957". TblName is used to delete this
                        ' sheet later.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                        Try
                            TblName = "TrlBal"
                            Globals.ThisAddIn.Application.ActiveSheet.Name = TblName
                        Catch ex As Exception
                            TblName = "TrlBal_" & Now.Hour & Now.Minute & Now.Second
                            Globals.ThisAddIn.Application.ActiveSheet.Name = TblName
                        End Try
                        Try
                            Delimiters()
                        Catch ex As Exception
                        End Try
                        ' The first QueryTable writes its field-name header in row 1 and the
                        ' opening balance row in row 2.
                        qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                        qt.Refresh()
                        Try
                            rs = CreateObject("ADODB.Recordset")
                            rs.CursorLocation = 3
                            Try
                                Tr_Led = Tr_Led.Replace(".", "")
                                Tr_Led = Tr_Led.Replace(",", " ")
                            Catch ex As Exception
                            End Try
                            ' The closing query repeats the same name cleaning and the same error
                            ' exit as the opening query.
                            rs.Open("Select " & ClosingQuery & " from  Ledger Where $Name =" & Tr_Led & "", conn, 1, 3)
                            Try
                                HttpReplace()
                            Catch ex As Exception
                            End Try
                        Catch ex As Exception
                            Call EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            conn.Close()
                            Exit Sub
                        End Try
                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try
                        ' LastRow is the used rows plus one, which is 3 after the opening query.
                        ' The closing QueryTable writes its own header in row 3 and the closing
                        ' row in row 4. Row 3 is deleted below, so the closing row moves up to row
                        ' 3.
                        LastRow = CInt(Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1)
                        qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A" & LastRow & ""))
                        cDs = New DataSet()
                        qt.Refresh()
                        ' The connection stays open until both QueryTables have refreshed, because
                        ' the refresh reads from the recordset.
                        conn.Close()
                        conn = Nothing
                        Try
                            ' The dates come from the StartDate1 and EndDate1 fields. If either
                            ' conversion fails, everything else in this Try is skipped, including
                            ' the merge into the ledger sheet and the deletion of the temporary
                            ' sheet.
                            Dim FromDate As Date = CDate(StartDate1)
                            Dim ToDate As Date = CDate(EndDate1)
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.Cells(1, 1).select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                            Dim HeadRange As String
                            Dim LedTabName As String
                            Dim LedAddress() As String
                            Try
                                ' The header row from A1 to its right end is selected. When
                                ' msoffice equals "Excel.Application.14", every "$" in it is
                                ' removed, so "$OpeningBalance" reads "OpeningBalance".
                                If msoffice = "Excel.Application.14" Then
                                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                                End If
                            Catch ex As Exception
                            End Try

                            ' This deletes the second header row written by the closing
                            ' QueryTable.
                            Globals.ThisAddIn.Application.Rows(LastRow & ":" & LastRow & "").select()
                            Globals.ThisAddIn.Application.Selection.entirerow.delete(Shift:=Excel.XlDirection.xlUp)

                            Dim LRow As Integer

                            LRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count

                            ' Rows above LastRow receive FromDate and the rest receive ToDate.
                            ' With LastRow 3, row 2 (opening) gets FromDate and row 3 (closing)
                            ' gets ToDate, replacing the text dates with real Date values.
                            For i = 2 To LRow

                                If Not i < LastRow Then
                                    Globals.ThisAddIn.Application.Cells(i, 1).value = ToDate
                                Else
                                    Globals.ThisAddIn.Application.Cells(i, 1).value = FromDate

                                End If
                                Try
                                    ' A balance above zero goes to Credit (column 7) with Debit
                                    ' set to 0. Anything else goes to Debit (column 6) as its
                                    ' absolute value with Credit set to 0. So -5000 gives Debit
                                    ' 5000, 12000 gives Credit 12000, and 0 gives 0 in both. A
                                    ' non-numeric cell throws, and that row is left as it is.
                                    If Globals.ThisAddIn.Application.Cells(i, 5).value > 0 Then
                                        Globals.ThisAddIn.Application.Cells(i, 7).value = Globals.ThisAddIn.Application.Cells(i, 5).value
                                        Globals.ThisAddIn.Application.Cells(i, 6).value = 0
                                    Else

                                        Globals.ThisAddIn.Application.Cells(i, 7).value = 0
                                        Globals.ThisAddIn.Application.Cells(i, 6).value = Math.Abs(Globals.ThisAddIn.Application.Cells(i, 5).value)
                                    End If
                                Catch ex As Exception

                                End Try

                            Next

                            ' Deleting the balance column shifts Debit and Credit into E and F.
                            ' These line up with the ledger sheet's amount columns, where negative
                            ' entry amounts sit in E and positive ones in F.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(5).EntireColumn.Delete
                            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                            ' HeadRange is the used range with its start moved to row 2, so
                            ' "$A$1:$F$3" becomes "$A$2:$F$3". The header stays out of both the
                            ' sort by column 2 and the copy that follows.
                            HeadRange = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                            HeadRange = HeadRange.Replace("$A$1", "$A$2")
                            Globals.ThisAddIn.Application.ActiveSheet.range(HeadRange).select()
                            Try
                                With Globals.ThisAddIn.Application.ActiveSheet.Sort
                                    .SortFields.Clear()
                                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                                    .SetRange(Globals.ThisAddIn.Application.Selection)
                                    .Apply()
                                End With

                                Globals.ThisAddIn.Application.Cells(1, 1).select()
                            Catch ex As Exception

                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.range(HeadRange).select()
                            Globals.ThisAddIn.Application.Selection.Copy()
                            ' A non-empty LedgerName2 selects that sheet, otherwise LedgerName1. A
                            ' failure is ignored, and the paste then lands on whatever sheet is
                            ' active.
                            Try
                                If LedgerName2 <> "" Then
                                    Globals.ThisAddIn.Application.Sheets(LedgerName2).Select()
                                ElseIf LedgerName2 = "" Then
                                    Globals.ThisAddIn.Application.Sheets(LedgerName1).Select()
                                End If
                            Catch ex As Exception

                            End Try
                            ' Pasting at NextRow places the opening and closing rows directly
                            ' under the vouchers. The rows below the header are then re-sorted by
                            ' column 2.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A" & NextRow & "").Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Paste()
                            HeadRange = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                            HeadRange = HeadRange.Replace("$A$1", "$A$2")
                            Globals.ThisAddIn.Application.ActiveSheet.range(HeadRange).select()
                            Try
                                With Globals.ThisAddIn.Application.ActiveSheet.Sort
                                    .SortFields.Clear()
                                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                                    .SetRange(Globals.ThisAddIn.Application.Selection)
                                    .Apply()
                                End With
                            Catch ex As Exception

                            End Try
                            ' The used-range address is turned into its two corners, so
                            ' "$A$1:$F$9" becomes {"A1", "F9"}.
                            LedTabName = Globals.ThisAddIn.Application.ActiveSheet.usedRange.address
                            LedTabName = LedTabName.Replace("$", "")
                            LedAddress = LedTabName.Split(":")
                            Try
                                If LedgerName2 = "" Then
                                    ' Clear any existing sort order.
                                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()

                                    ' Sort based on the values in the first and fourth columns.
                                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, _
                                    Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                                    ' The final sort covers the whole sheet, keyed on column A and
                                    ' then column D, both ascending. Row 1 is treated as a header
                                    ' and stays in place. The two branches differ only in which
                                    ' sheet name they address.
                                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, _
                                    Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                                        ' Set the range to be sorted.
                                        .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))

                                        .Header = Excel.XlYesNoGuess.xlYes
                                        .MatchCase = False
                                        .Orientation = Excel.Constants.xlBoth

                                        .SortMethod = Excel.XlSortMethod.xlPinYin

                                        ' Perform the sort.
                                        .Apply()
                                    End With

                                ElseIf LedgerName2 <> "" Then

                                    ' Clear any existing sort order.
                                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName2).Sort.SortFields.Clear()

                                    ' Sort based on the values in the first and fourth columns.
                                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName2).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, _
                                    Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName2).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, _
                                    Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName2).Sort
                                        ' Set the range to be sorted.
                                        .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))

                                        .Header = Excel.XlYesNoGuess.xlYes
                                        .MatchCase = False
                                        .Orientation = Excel.Constants.xlBoth

                                        .SortMethod = Excel.XlSortMethod.xlPinYin

                                        ' Perform the sort.
                                        .Apply()
                                    End With

                                End If
                            Catch ex As Exception

                            End Try

                            ' A2's formats are copied down all of column A so every date cell
                            ' shares one format. Setting CutCopyMode to False then ends Excel's
                            ' copy mode.
                            Globals.ThisAddIn.Application.Range("A2").Select()

                            Globals.ThisAddIn.Application.Selection.Copy()

                            Globals.ThisAddIn.Application.Range("A1:A1048576").Select()

                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)

                            Globals.ThisAddIn.Application.CutCopyMode = False

                            Globals.ThisAddIn.Application.Range("A2").Select()

                            ' The temporary balance sheet is removed. Because DisplayAlerts is
                            ' False, Excel deletes it without asking for confirmation.
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TblName).delete()
                            Try

                                If LedgerName2 <> "" Then
                                    Globals.ThisAddIn.Application.Sheets(LedgerName2).Select()
                                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                                ElseIf LedgerName2 = "" Then
                                    Globals.ThisAddIn.Application.Sheets(LedgerName1).Select()
                                    Globals.ThisAddIn.Application.Cells(1, 1).select()

                                End If
                            Catch ex As Exception

                            End Try

                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                                Globals.ThisAddIn.Application.Cells(1, 1).select
                            Catch ex As Exception

                            End Try

                            ' Column A is given the dd/mm/yyyy number format. This applies to both
                            ' the voucher dates and the balance dates.
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                                Globals.ThisAddIn.Application.Selection.NumberFormat = "dd/mm/yyyy"
                            Catch ex As Exception

                            End Try

                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                            Catch ex As Exception

                            End Try
                            Globals.ThisAddIn.Application.Cells(1, 1).select()
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Catch ex As Exception

                        End Try
                        Call EndProgressBar()
                    Catch ex As Exception
                        ' The progress bar is closed even when the balance step fails part way
                        ' through.
                        Call EndProgressBar()
                    End Try
                End If

                Try
                    ' Columns G:H correspond to grid cells 6 and 7, which this method never fills.
                    ' They are removed from whichever sheet is active.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try
                Try
                    EmpCol()
                    HormoniseColName()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' AutoFilter called without arguments toggles the filter on the region around A1.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                Try
                    Delete_EmptyColumns()
                Catch ex As Exception

                End Try
                FreezeHeaderRow()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Try
                    Delete_EmptyColumns()
                Catch ex As Exception

                End Try
                FreezeHeaderRow()
            Next

            ' After the last ledger, the sheet active at that point has its columns autofit and A1
            ' selected.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception

        End Try
    End Sub
End Class
