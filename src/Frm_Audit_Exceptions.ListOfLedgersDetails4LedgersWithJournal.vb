' Fetches the vouchers of each checked ledger from Tally as XML, keeps the journal lines in the
' DGV_LedVch_Summary grid, and then writes the grid to a new Excel worksheet formatted for review.
' For each ledger the name is escaped, a request is put in RequestXML, the reply is repaired as
' text, loaded into an XmlDocument and split into parallel lists, one per field; rows of type
' "Jrnl" are added to the grid. After the loop, a sheet is filled either with "No Records Found"
' or with the pasted grid, which is then aligned, sorted and filtered, with optional parent and
' primary-group columns. Form-level state (Ledger, RequestXML, Validation, NoRecord_All) and
' Excel's active sheet and selection are shared across these steps, so most steps rely on the ones
' before them.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop
Imports WINCER_PF

Partial Public Class Frm_Audit_Exceptions
    Inherits Form

#Region " List of Ledgers with Details - Report "
    'Individual Ledgers
    Private Sub ListOfLedgersDetails4LedgersWithJournal()
        ' Screen updating and alerts are switched off for the whole run. This lets the temporary
        ' sheets added and deleted for each ledger be removed without a confirmation prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Dim XMLResponse As String
        Try
            ' Runs before CheckedItems is read, so what it does to the list decides which ledgers
            ' the loop below processes. Any failure is ignored and the current checks are used.
            SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception

        End Try
        ' The grid gathers rows from every ledger in the loop, so it is emptied first to keep rows
        ' from an earlier run out of the new sheet.
        DGV_LedVch_Summary.Rows.Clear()
        DGV_LedVch_Summary.DataSource = Nothing
        StartProgressBar1()
        XMLResponse = Nothing
        ' RequestXML is reset here and assigned per ledger just before Response_TallyRequest is
        ' called with no arguments. If neither radio button is checked, it stays Nothing.
        RequestXML = Nothing
        Dim ItemCheck As Object

        ' Everything from here down to the matching Next runs once per checked ledger, in list
        ' order. Each pass appends to the same grid.
        For Each ItemCheck In Me.Chk_ListOfLedgers.CheckedItems '--Looping the selected ledgers automatically
            ' Ledger is a form-level field, so its value after the loop is the name of the last
            ' ledger processed.
            Ledger = ItemCheck.ToString
            ' Each check below runs in turn, so every listed character found is replaced.
            If Ledger.Contains("&") Then

                Try
                    ' The ampersand has to be escaped before the angle brackets. Otherwise "<"
                    ' would first become "&lt;" and then "&amp;lt;", and the request would ask for
                    ' the wrong name.
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex1 As Exception

                End Try
            End If
            ' Angle brackets are escaped so the name can sit inside the LEDGERNAME element without
            ' closing or opening tags in the request envelope.
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
            If Ledger.Contains("""") Then
                Try
                    ' Double quotes are dropped, not escaped, so a name such as Ab"c is sent as
                    ' Abc.
                    Ledger = Ledger.Replace("""", "")
                Catch ex2 As Exception

                End Try

            End If
            ' From here each accented capital or small letter is swapped for the decimal character
            ' reference written beside it. The name then travels as plain ASCII in the request,
            ' and the reference is matched again at the response-repair step below.
            If (Ledger.Contains("Â") = True) Then
                Try
                    Ledger = Ledger.Replace("Â", "&#194;")
                Catch ex3 As Exception

                End Try

            End If
            If (Ledger.Contains("Ĉ") = True) Then
                Try
                    Ledger = Ledger.Replace("Ĉ", "&#264;")
                Catch ex4 As Exception

                End Try

            End If
            If (Ledger.Contains("Ê") = True) Then
                Try
                    Ledger = Ledger.Replace("Ê", "&#202;")
                Catch ex5 As Exception

                End Try

            End If
            If (Ledger.Contains("Ĝ") = True) Then
                Try
                    Ledger = Ledger.Replace("Ĝ", "&#284;")
                Catch ex6 As Exception

                End Try

            End If
            If (Ledger.Contains("Ĥ") = True) Then
                Try
                    Ledger = Ledger.Replace("Ĥ", "&#292;")
                Catch ex7 As Exception

                End Try

            End If
            If (Ledger.Contains("Î") = True) Then
                Try
                    Ledger = Ledger.Replace("Î", "&#206;")
                Catch ex8 As Exception

                End Try

            End If
            If (Ledger.Contains("Ĵ") = True) Then
                Try
                    Ledger = Ledger.Replace("Ĵ", "&#308;")
                Catch ex9 As Exception

                End Try

            End If
            If (Ledger.Contains("Ô") = True) Then
                Try
                    Ledger = Ledger.Replace("Ô", "&#212;")
                Catch ex10 As Exception

                End Try

            End If
            If (Ledger.Contains("Ŝ") = True) Then
                Try
                    Ledger = Ledger.Replace("Ŝ", "&#348;")
                Catch ex11 As Exception

                End Try

            End If
            If (Ledger.Contains("Û") = True) Then
                Try
                    Ledger = Ledger.Replace("Û", "&#219;")
                Catch ex12 As Exception

                End Try

            End If
            If (Ledger.Contains("Ŵ") = True) Then
                Try
                    Ledger = Ledger.Replace("Ŵ", "&#372;")
                Catch ex13 As Exception

                End Try

            End If
            If (Ledger.Contains("Ŷ") = True) Then
                Try
                    Ledger = Ledger.Replace("Ŷ", "&#374;")
                Catch ex14 As Exception

                End Try

            End If
            If (Ledger.Contains("Ẑ") = True) Then
                Try
                    Ledger = Ledger.Replace("Ẑ", "&#7824;")
                Catch ex15 As Exception

                End Try

            End If
            If (Ledger.Contains("â") = True) Then
                Try
                    Ledger = Ledger.Replace("â", "&#226;")
                Catch ex16 As Exception

                End Try

            End If
            If (Ledger.Contains("ĉ") = True) Then
                Try
                    Ledger = Ledger.Replace("ĉ", "&#265;")
                Catch ex17 As Exception

                End Try

            End If
            If (Ledger.Contains("ê") = True) Then
                Try
                    Ledger = Ledger.Replace("ê", "&#234;")
                Catch ex18 As Exception

                End Try

            End If
            If (Ledger.Contains("ĝ") = True) Then
                Try
                    Ledger = Ledger.Replace("ĝ", "&#285;")
                Catch ex19 As Exception

                End Try

            End If
            If (Ledger.Contains("ĥ") = True) Then
                Try
                    Ledger = Ledger.Replace("ĥ", "&#293;")
                Catch ex20 As Exception

                End Try

            End If
            If (Ledger.Contains("î") = True) Then
                Try
                    Ledger = Ledger.Replace("î", "&#238;")
                Catch ex21 As Exception

                End Try

            End If
            If (Ledger.Contains("ĵ") = True) Then
                Try
                    Ledger = Ledger.Replace("ĵ", "&#309;")
                Catch ex22 As Exception

                End Try

            End If
            If (Ledger.Contains("ô") = True) Then
                Try
                    Ledger = Ledger.Replace("ô", "&#244;")
                Catch ex23 As Exception

                End Try

            End If
            If (Ledger.Contains("ŝ") = True) Then
                Try
                    Ledger = Ledger.Replace("ŝ", "&#349;")
                Catch ex24 As Exception

                End Try

            End If
            If (Ledger.Contains("û") = True) Then
                Try
                    Ledger = Ledger.Replace("û", "&#251;")
                Catch ex25 As Exception

                End Try

            End If
            If (Ledger.Contains("ŵ") = True) Then
                Try
                    Ledger = Ledger.Replace("ŵ", "&#373;")
                Catch ex26 As Exception

                End Try

            End If
            If (Ledger.Contains("ŷ") = True) Then
                Try
                    Ledger = Ledger.Replace("ŷ", "&#375;")
                Catch ex27 As Exception

                End Try

            End If
            If (Ledger.Contains("ẑ") = True) Then
                Try
                    Ledger = Ledger.Replace("ẑ", "&#7825;")
                Catch ex28 As Exception

                End Try
            Else
                ' The final Else only runs when the last letter is absent and leaves the name
                ' unchanged. The earlier replacements have already been applied by this point.
                Ledger = Ledger
            End If

            ' This holds the escaped form of the name, e.g. "A &amp; B" for "A & B".
            SelectedLedgerName = Ledger
            ' Any exception up to the matching Catch skips the rest of this block and shows the
            ' "No response received" message, but processing of the same ledger still goes on
            ' after that Catch.
            Try
                If Rb_TallyGateway.Checked = True Then
                    ' The same envelope is built for both connection choices. The strings "01/04/"
                    ' and "31/03/" are put in front of gReMinVal and gReMaxVal to form the
                    ' SVFROMDATE and SVTODATE values, and the escaped Ledger fills LEDGERNAME.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" + Ledger + "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" + gReMinVal + """</ADD><ADD> SET: SVTODATE :""31/03/" + gReMaxVal + """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" + Ledger + "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" + gReMinVal + """</ADD><ADD> SET: SVTODATE :""31/03/" + gReMaxVal + """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                XMLResponse = Nothing
                ' The reply is a single string. Every later step edits this text before it is
                ' parsed as XML.
                XMLResponse = Response_TallyRequest()

                ' Only the first accented reference found in the escaped name, in the order of
                ' this ElseIf chain, is used for the repair. For example, a name holding both
                ' "&#194;" and "&#234;" takes the first branch, so every '?' and every second
                ' search character in the whole reply becomes "Â".
                If Ledger.Contains("&#194;") = True Then
                    Try
                        ' The replacement covers the entire reply, not just the ledger name, so a
                        ' '?' anywhere in the text gets the same letter.
                        XMLResponse = XMLResponse.Replace("?", "Â")
                    Catch ex29 As Exception

                    End Try

                    Try
                        ' The second replacement uses a different search character from the '?'
                        ' above, and maps it to the same letter.
                        XMLResponse = XMLResponse.Replace("�", "Â")
                    Catch ex30 As Exception

                    End Try

                ElseIf Ledger.Contains("&#264;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Ĉ")
                    Catch ex31 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "Ĉ")
                    Catch ex32 As Exception

                    End Try

                ElseIf Ledger.Contains("&#202;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Ê")
                    Catch ex33 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "Ê")
                    Catch ex34 As Exception

                    End Try

                ElseIf Ledger.Contains("&#284;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Ĝ")
                    Catch ex35 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "Ĝ")
                    Catch ex36 As Exception

                    End Try

                ElseIf Ledger.Contains("&#292;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Ĥ")
                    Catch ex37 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "Ĥ")
                    Catch ex38 As Exception

                    End Try

                ElseIf Ledger.Contains("&#206;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Î")
                    Catch ex39 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "Î")
                    Catch ex40 As Exception

                    End Try

                ElseIf Ledger.Contains("&#308;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Ĵ")
                    Catch ex41 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "Ĵ")
                    Catch ex42 As Exception

                    End Try

                ElseIf Ledger.Contains("&#212;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Ô")
                    Catch ex43 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "Ô")
                    Catch ex44 As Exception

                    End Try

                ElseIf Ledger.Contains("&#348;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Ŝ")
                    Catch ex45 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "Ŝ")
                    Catch ex46 As Exception

                    End Try

                ElseIf Ledger.Contains("&#219;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Û")
                    Catch ex47 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "Û")
                    Catch ex48 As Exception

                    End Try

                ElseIf Ledger.Contains("&#372;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Ŵ")
                    Catch ex49 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "Ŵ")
                    Catch ex50 As Exception

                    End Try

                ElseIf Ledger.Contains("&#374;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Ŷ")
                    Catch ex51 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "Ŷ")
                    Catch ex52 As Exception

                    End Try

                ElseIf Ledger.Contains("&#7824;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "Ẑ")
                    Catch ex53 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "Ẑ")
                    Catch ex54 As Exception

                    End Try


                ElseIf Ledger.Contains("&#226;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "â")
                    Catch ex55 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "â")
                    Catch ex56 As Exception

                    End Try

                ElseIf Ledger.Contains("&#265;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "ĉ")
                    Catch ex57 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "ĉ")
                    Catch ex58 As Exception

                    End Try


                ElseIf Ledger.Contains("&#234;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "ê")
                    Catch ex59 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "ê")
                    Catch ex60 As Exception

                    End Try


                ElseIf Ledger.Contains("&#285;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "ĝ")
                    Catch ex61 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "ĝ")
                    Catch ex62 As Exception

                    End Try


                ElseIf Ledger.Contains("&#293;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "ĥ")
                    Catch ex63 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "ĥ")
                    Catch ex64 As Exception

                    End Try


                ElseIf Ledger.Contains("&#238;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "î")
                    Catch ex65 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "î")
                    Catch ex66 As Exception

                    End Try


                ElseIf Ledger.Contains("&#309;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "ĵ")
                    Catch ex67 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "ĵ")
                    Catch ex68 As Exception

                    End Try


                ElseIf Ledger.Contains("&#244;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "ô")
                    Catch ex69 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "ô")
                    Catch ex70 As Exception

                    End Try


                ElseIf Ledger.Contains("&#349;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "ŝ")
                    Catch ex71 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "ŝ")
                    Catch ex72 As Exception

                    End Try

                ElseIf Ledger.Contains("&#251;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "û")
                    Catch ex73 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "û")
                    Catch ex74 As Exception

                    End Try


                ElseIf Ledger.Contains("&#373;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "ŵ")
                    Catch ex75 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "ŵ")
                    Catch ex76 As Exception

                    End Try


                ElseIf Ledger.Contains("&#375;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "ŷ")
                    Catch ex77 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "ŷ")
                    Catch ex78 As Exception

                    End Try


                ElseIf Ledger.Contains("&#7825;") = True Then
                    Try
                        XMLResponse = XMLResponse.Replace("?", "ẑ")
                    Catch ex79 As Exception

                    End Try

                    Try
                        XMLResponse = XMLResponse.Replace("�", "ẑ")
                    Catch ex80 As Exception

                    End Try
                Else
                    ' When the name has none of the listed references, every '?' is removed from
                    ' the reply instead of being replaced.
                    XMLResponse = XMLResponse.Replace("?", "")

                End If

                ' An empty envelope means Tally returned nothing for this ledger. Validation is
                ' set to "Yes" and the loop moves to the next ledger without adding a temporary
                ' sheet or any rows.
                If XMLResponse.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else

                End If

                ' Reached only when the reply has some content, so Validation shows whether the
                ' most recent ledger came back empty.
                Validation = "No"

                Try
                    HttpReplace()
                Catch ex81 As Exception

                End Try
            Catch ex As Exception
                ' After the message the code falls through to the rest of the ledger's processing
                ' with whatever XMLResponse holds at that point.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
            End Try

            ' This HttpReplace call runs whether or not the request block above succeeded.
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Dim TallyResponse As String = Nothing

            ' The second assignment replaces the first, so TallyResponse ends up holding the
            ' repaired reply text.
            TallyResponse = RTxt_XML.Text
            TallyResponse = XMLResponse
            ' The reply is placed on the clipboard while a new sheet is added after the active
            ' one. That sheet is deleted again further down, once the text work is done.
            Clipboard.SetText(TallyResponse)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))


            Try

                Try
                    '24-06-2022
                    TallyResponse = TallyResponse.Replace(vbCr, " ")

                Catch ex83 As Exception

                End Try

                Try
                    '24-06-2022
                    TallyResponse = TallyResponse.Replace(vbLf, " ")

                Catch ex84 As Exception

                End Try

                '29-09-2022
                'added
                'Handled samples reported in Ticket ID: 6628
                'This is added because Duplicate Dates are created if added in find_Replace function
                If TallyResponse.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    ' Empty date elements are removed before the other edits. DSPVCHDATE nodes are
                    ' counted later to decide how many rows to build, so only dates with content
                    ' count.
                    TallyResponse = TallyResponse.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If

                'Find Replace function that adds < VCHLEDNARREXPLOSION ></ VCHLEDNARREXPLOSION >  in right side of </DSPVCHCRAMT> tag
                If TallyResponse.Contains("</DSPVCHCRAMT>") Then
                    ' An empty VCHLEDNARREXPLOSION element is put after every credit amount, so
                    ' each voucher line carries one, even where Tally sent none.
                    TallyResponse = TallyResponse.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If

                If TallyResponse.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    ' This undoes the insert where a narration element already followed. For
                    ' example, "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>x" first gains the empty
                    ' pair and is then put back as it was. The gap must be exactly six spaces for
                    ' this match to hit.
                    TallyResponse = TallyResponse.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If

            Catch ex85 As Exception

            End Try

            XMLResponse = TallyResponse

            Try
                ' All double quotes are stripped from the text before parsing, along with leading
                ' and trailing whitespace.
                XMLResponse = XMLResponse.Replace("""", "").Trim
            Catch ex88 As Exception

            End Try

            Try
                Clipboard.Clear()
            Catch ex89 As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The active sheet at this point is the temporary one added above. Alerts are
                ' turned off again so Excel deletes it without asking.
                Globals.ThisAddIn.Application.ActiveSheet.Delete
            Catch ex90 As Exception

            End Try

            EndProgressBar()

            ' The progress text shows the ledger name in its escaped form, for example "A &amp;
            ' B".
            processThread.Show("Extracting " + Ledger + " Transactions...Please wait...")


            ' In VB, comparing a String with Nothing is also true for an empty string, so both
            ' cases skip the entity clean-up.
            If XMLResponse = Nothing Then
                EndProgressBar()
            Else
                Try
                    '23-06-2022
                    Dim input As String = XMLResponse
                    ' Encoded line breaks and &quot; entities are removed outright. For example,
                    ' "A&#13;&#10;B" becomes "AB" and "&quot;X&quot;" becomes "X".
                    Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    Dim replacement As String = ""
                    Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)

                    XMLResponse = result
                Catch ex2 As Exception

                End Try
            End If

            Try
                ' Chr(5) is a control character that XML 1.0 does not allow in content, and
                ' XmlDocument.Load would reject it. It is turned into a space first.
                XMLResponse = XMLResponse.Replace(Chr(5), " ")
            Catch ex92 As Exception

            End Try

            Try
                Dim xmld As XmlDocument
                xmld = New XmlDocument()


                Try
                    ' If the text fails to parse, GetNewXMLFile is given the same text, and the
                    ' file test_Db.XML under pfFolderPath is loaded instead. That file is deleted
                    ' at the end of a run that produced rows.
                    xmld.Load(New StringReader(XMLResponse))
                Catch ex As Exception
                    GetNewXMLFile(XMLResponse)
                    xmld.Load(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Try
                    ' This runs after the load, so it changes only the string and not the document
                    ' that has already been parsed.
                    XMLResponse = XMLResponse.Replace("&amp:", "&")
                Catch ex As Exception

                End Try


                ' Only the root ENVELOPE element is selected, and the voucher fields are read as
                ' its direct children by name. For a normal reply this loop therefore runs once.
                Dim totalNodes As XmlNodeList = xmld.DocumentElement.SelectNodes("/ENVELOPE")

                Dim DSPVCHDATE_Vch_List As String = Nothing
                ' Six lists are filled in document order and read by the same index i further
                ' down. Position i in every list must belong to the same voucher line, and that
                ' holds only if every loop adds exactly one entry per node.
                Dim DSPVCHDATE_List As New ArrayList

                Dim DSPVCHLEDACCOUNT_Vch_List As String = Nothing
                Dim DSPVCHLEDACCOUNT_List As New ArrayList

                Dim DSPVCHTYPE_Vch_List As String = Nothing
                Dim DSPVCHTYPE_List As New ArrayList

                'Added Lines
                Dim DSPEXPLVCHNUMBER_Vch_List As String = Nothing
                Dim DSPEXPLVCHNUMBER_List As New ArrayList

                Dim DSPVCHDRAMT_Vch_List As String = Nothing
                Dim DSPVCHDRAMT_List As New ArrayList

                Dim DSPVCHCRAMT_Vch_List As String = Nothing
                Dim DSPVCHCRAMT_List As New ArrayList
                Dim Count As Integer

                For Each node As XmlNode In totalNodes

                    Count = Nothing
                    Dim DSPVCHDATENodes As XmlNodeList = node.SelectNodes("DSPVCHDATE")
                    Dim DSPVCHLEDACCOUNTNodes As XmlNodeList = node.SelectNodes("DSPVCHLEDACCOUNT")
                    Dim DSPVCHTYPENodes As XmlNodeList = node.SelectNodes("DSPVCHTYPE")

                    'Added Lines
                    Dim DSPEXPLVCHNUMBERNodes As XmlNodeList = node.SelectNodes("DSPEXPLVCHNUMBER")

                    Dim DSPVCHDRAMTNodes As XmlNodeList = node.SelectNodes("DSPVCHDRAMT")
                    Dim DSPVCHCRAMTNodes As XmlNodeList = node.SelectNodes("DSPVCHCRAMT")


                    '1
                    For Each XMLNode As XmlNode In DSPVCHDATENodes
                        Try
                            DSPVCHDATE_Vch_List = XMLNode.InnerText
                            ' The date is stored as the text CDate('...'). Once pasted into column
                            ' A, that wrapper is stripped with Excel's Replace so Excel reads what
                            ' is left as a value in the system's date format.
                            DSPVCHDATE_Vch_List = "CDate('" + DSPVCHDATE_Vch_List + "')"
                            DSPVCHDATE_List.Add(DSPVCHDATE_Vch_List)
                        Catch ex As Exception

                        End Try
                    Next


                    '2
                    For Each XMLNode As XmlNode In DSPVCHLEDACCOUNTNodes
                        Try
                            DSPVCHLEDACCOUNT_Vch_List = XMLNode.InnerText
                            DSPVCHLEDACCOUNT_List.Add(DSPVCHLEDACCOUNT_Vch_List)
                        Catch ex As Exception

                        End Try
                    Next

                    '3
                    For Each XMLNode As XmlNode In DSPVCHTYPENodes
                        Try
                            If XMLNode.InnerText <> "" Then
                                DSPVCHTYPE_Vch_List = XMLNode.InnerText
                            Else
                                ' An empty voucher type is stored as "-", so the list keeps one
                                ' entry per node and the blank-row delete on column D later does
                                ' not remove that line.
                                DSPVCHTYPE_Vch_List = "-"
                            End If

                            DSPVCHTYPE_List.Add(DSPVCHTYPE_Vch_List)
                        Catch ex As Exception

                        End Try
                    Next

                    '4
                    'Added Lines
                    For Each XMLNode As XmlNode In DSPEXPLVCHNUMBERNodes

                        Try
                            If XMLNode.InnerText <> "" Then

                                DSPEXPLVCHNUMBER_Vch_List = XMLNode.InnerText

                                ' The first six characters are dropped, then after trimming the
                                ' last character is dropped. For example, "abcdef123)" becomes
                                ' "123". Text shorter than six characters throws inside the Try,
                                ' and in that case no entry is added for that node.
                                DSPEXPLVCHNUMBER_Vch_List = DSPEXPLVCHNUMBER_Vch_List.Remove(0, 6)
                                DSPEXPLVCHNUMBER_Vch_List = DSPEXPLVCHNUMBER_Vch_List.Trim().Remove(DSPEXPLVCHNUMBER_Vch_List.Trim().Length - 1)
                            Else

                                DSPEXPLVCHNUMBER_Vch_List = "-"

                            End If

                            DSPEXPLVCHNUMBER_List.Add(DSPEXPLVCHNUMBER_Vch_List)
                        Catch ex As Exception

                        End Try
                    Next


                    '5
                    For Each XMLNode As XmlNode In DSPVCHDRAMTNodes
                        Try
                            DSPVCHDRAMT_Vch_List = XMLNode.InnerText
                            ' Every minus sign is removed from debit amounts, so "-1,500.00" is
                            ' stored as "1,500.00". Credit amounts are kept exactly as received.
                            DSPVCHDRAMT_Vch_List = DSPVCHDRAMT_Vch_List.Replace("-", "")
                            DSPVCHDRAMT_List.Add(DSPVCHDRAMT_Vch_List)
                        Catch ex As Exception

                        End Try
                    Next


                    '6
                    For Each XMLNode As XmlNode In DSPVCHCRAMTNodes
                        Try
                            DSPVCHCRAMT_Vch_List = XMLNode.InnerText
                            DSPVCHCRAMT_List.Add(DSPVCHCRAMT_Vch_List)
                        Catch ex As Exception

                        End Try
                    Next

                    ' Rows are driven by the count of date nodes. If another list has fewer
                    ' entries, reading it at index i throws: the type read on the next line has no
                    ' local handler and ends this ledger in the outer Catch, while a missing value
                    ' in the later cells only leaves that cell blank.
                    For i As Integer = 0 To DSPVCHDATENodes.Count - 1

                        Dim JournalCheck As String = DSPVCHTYPE_List(i).ToString

                        ' Only lines whose voucher type is exactly "Jrnl" reach the grid. All
                        ' other voucher types from the same ledger are skipped.
                        If JournalCheck = "Jrnl" Then
                            DGV_LedVch_Summary.Rows.Add()

                            '1
                            Try
                                ' Grid columns 0 to 6 hold date, ledger, account, type, voucher
                                ' number, debit and credit. After pasting they become sheet
                                ' columns A to G, the letters used by the formatting further down.
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = DSPVCHDATE_List(i)
                            Catch ex As Exception

                            End Try

                            '2
                            Try
                                ' Only the &lt;, &gt; and &amp; escapes are undone for display.
                                ' Character references for accented letters stay as sent.
                                Ledger = Ledger.Replace("&lt;", "<").Replace("&gt;", ">").Replace("&amp;", "&")
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                            Catch ex As Exception

                            End Try

                            '3
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = DSPVCHLEDACCOUNT_List(i)
                            Catch ex As Exception

                            End Try

                            '4
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = DSPVCHTYPE_List(i)
                            Catch ex As Exception

                            End Try

                            '5
                            'Added Lines
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = DSPEXPLVCHNUMBER_List(i)
                            Catch ex As Exception

                            End Try

                            '6
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = DSPVCHDRAMT_List(i)
                            Catch ex As Exception

                            End Try


                            '7
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = DSPVCHCRAMT_List(i)
                            Catch ex As Exception

                            End Try

                        End If

                    Next

                Next

            Catch ex As Exception
                ' A parse or indexing failure records the ledger in NoRecord_All. Rows already
                ' added for that ledger remain in the grid.
                NoRecord_All.Add(Ledger)
                EndProgressBar()
            End Try

        Next

        ' No grid rows across all ledgers yields a sheet holding only a bold "No Records Found" in
        ' A1.
        If DGV_LedVch_Summary.RowCount = 0 Then

            EndProgressBar()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim WorksheetName As String = GFName
            Try
                ' The sheet is named "Vch_" plus what ListOfSheetNames returns for GFName. If that
                ' lookup or the rename fails, Excel's default sheet name is kept.
                SheetFileName = ListOfSheetNames(WorksheetName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit

        Else
            ' Validation is reset because rows exist. The last ledger's empty-reply flag no longer
            ' applies to the sheet being built.
            Validation = "No"
            '7-6-2022
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            'End 7-6-2022
            Dim WorksheetName As String = GFName
            Try
                SheetFileName = ListOfSheetNames(WorksheetName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            Dim iCount As Integer = 0
            ' Row 1 receives the grid's header texts, one per column, starting at column A.
            For iCount = 0 To DGV_LedVch_Summary.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCount + 1) = DGV_LedVch_Summary.Columns(iCount).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True


                ' Header text is left out of the copy because row 1 was already written above. The
                ' grid's Unicode text is pasted starting at A2.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()
                Dim dataObj As String
                dataObj = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)
                ' The paste target spans the grid's column count and ends at RowCount + 1, since
                ' data starts on row 2. With 10 grid rows, for example, the range ends on row 11.
                .Range("A2:" + ConvertToLetter(DGV_LedVch_Summary.ColumnCount) + CStr(DGV_LedVch_Summary.RowCount + 1), misValue).Select
                .Paste
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            'Preview of column starting with number to text packed to left, changed code starts.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Dim I

            For I = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, I + 1).entirecolumn.select

                ' Auto-fit widths are capped at 80, and only the columns that hit the cap get
                ' wrapped text. Long narrations or names then grow the row height instead of the
                ' width.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, I + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, I + 1).select
            Next
            'Preview of column starting with number to text packed to left, changed code ends.

            FreezeHeaderRow()
            ' Exits before the date, alignment, sort and group steps when the grid is empty or
            ' Validation is "Yes".
            If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                Exit Sub
            End If

            Globals.ThisAddIn.Application.DisplayAlerts = False

            'To restore the format of the Date as per the SYSTEM format 
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
            ' Removes the CDate(' prefix and then the ') suffix from column A only. What remains
            ' in each cell is re-entered by Excel, which turns the date text into a date value.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            '3.            
            'ALINGNG THE COLUMN NAMES TO RIGHT OR LEFT AS PER COLUMN DATA TYPE
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try

            '4.ALINGNG THE COLUMN NAMES TO RIGHT OR LEFT AS PER COLUMN DATA TYPE

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            'c.	Align all the amount columns column names to the right alignment else all other to left alignment
            Try
                ' Column A (dates) is right-aligned, B to D (ledger, account, type) left-aligned,
                ' and E to G (voucher number and amounts) right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select
                ' Columns F and G hold the debit and credit amounts, so they get the Comma number
                ' style.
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
                ' Rows with a blank voucher type in column D are deleted. Excel raises an error
                ' when SpecialCells finds no blanks, and the Catch turns that into no change.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' The sort fields belong to the sheet named by LedgerName1, while the key ranges
                ' come from Application.Range, which refers to the active sheet. The order is
                ' date, then voucher type, then voucher number, all ascending, with row 1 as the
                ' header.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlTopToBottom
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply
                End With
            Catch ex As Exception

            End Try
            'Group Insert Sort
            Try
                ' Parent and primary-group columns are added only when at least one of the two
                ' boxes is checked. ActShtName records the active sheet before
                ' AddingParentAndPrimaryGroup runs.
                If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    AddingParentAndPrimaryGroup()
                End If
            Catch ex As Exception

            End Try

            'If PG is False: Delete Column CorrLN_PrimaryGroup / Higher Column will be moved top down
            If Chk_PrimaryGroup.Checked = False Then
                'Delete PrimaryGroup Column by code
                Try
                    ' Each of the four deletions below searches row 1 for an exact header match.
                    ' If the header is not there, Find returns Nothing, the Select throws, and the
                    ' Catch leaves the columns unchanged.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                    Dim PGFind As String
                    PGFind = Globals.ThisAddIn.Application.Selection.Address()
                    ' The cell address of the header found is passed through REMOVEALPHA, and its
                    ' result forms the column range to delete, for example "X:X".
                    PGFind = REMOVEALPHA(PGFind)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(PGFind & ":" & PGFind).Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try

                'Delete Entire Column
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                    Dim PGFind1 As String
                    PGFind1 = Globals.ThisAddIn.Application.Selection.Address()
                    PGFind1 = REMOVEALPHA(PGFind1)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(PGFind1 & ":" & PGFind1).Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try


            End If
            ' Both parent columns are removed when Chk_Parent is off, using the same
            ' find-then-delete steps as the primary-group columns above.
            If Chk_Parent.Checked = False Then

                'Delete entire column Parent Column by code
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                    Dim ParentFind As String
                    ParentFind = Globals.ThisAddIn.Application.Selection.Address()
                    ParentFind = REMOVEALPHA(ParentFind)

                    Globals.ThisAddIn.Application.ActiveSheet.Columns(ParentFind & ":" & ParentFind).Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try

                'Delete entire column Parent Column by code
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                    Dim ParentFind As String
                    ParentFind = Globals.ThisAddIn.Application.Selection.Address()
                    ParentFind = REMOVEALPHA(ParentFind)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(ParentFind & ":" & ParentFind).Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try

            End If
            Try
                ' The filter is applied from A1 over the region Excel detects around it, after any
                ' columns have been removed.
                Globals.ThisAddIn.Application.Range("A1").Select()
                'apply an auto filter
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try

            'THIS WILL REMOVE XML FILE CREATED IN FOLDER T_CAAT
            Try
                ' Removes the fallback file written when parsing failed, so a later run cannot
                ' load a stale copy. This happens only when the grid had rows.
                If System.IO.File.Exists(pfFolderPath + "\WINCER\T_CAAT\" & "test_Db.XML") Then

                    System.IO.File.Delete(pfFolderPath + "\WINCER\T_CAAT\" & "test_Db.XML")

                End If

            Catch ex As Exception

            End Try
        End If
    End Sub

#End Region
End Class
