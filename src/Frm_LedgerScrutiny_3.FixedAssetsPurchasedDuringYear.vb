' Builds an Excel report sheet of the vouchers posted to the ledgers listed in
' Ary_FixedAssetsPurchasedDuringYearLedgers between the dates in the two date pickers. For each
' ledger it escapes the name, sets the RequestXML field, calls Response_TallyRequest, repairs
' accented letters in the reply, parses the VOUCHER elements and appends rows to DGV_DisplayExt,
' which keeps rows across ledgers. Amount cells are then cut down to digits and dots. The grid is
' copied through the clipboard onto a new sheet placed after the active one, and the sheet is
' formatted. A final pass removes rows with an empty column E and drops column F.
Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing. Everything it reads comes from form fields and
    ''' controls: the ledger list, the two date pickers and pfFolderPath. Its results are the new
    ''' worksheet and the rows left in DGV_DisplayExt.
    ''' </summary>
    Private Sub FixedAssetsPurchasedDuringYear()
        ' Redraws and Excel prompts stay off while the sheet is built. The outer Catch turns both
        ' back on, and the tail of the method turns alerts off again because of that.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' DataSource is cleared before Rows.Clear because a data-bound DataGridView refuses to
        ' have its rows cleared in code. Together the two steps make this run start from an empty
        ' grid.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()
        ' Becomes True once the report sheet has been added for a non-empty grid. The outer Catch
        ' reads it: False ends the method there, while True lets the clean-up steps after the Try
        ' run on that sheet.
        Dim SheetAdded As Boolean = False

        Try
            StartProgressBar1()
            Dim ResponseXML As String = Nothing
            ' RequestXML is a form field rather than a local. It is rebuilt for each ledger just
            ' before Response_TallyRequest, which takes no arguments, is called.
            RequestXML = Nothing
            ' Ledgers are handled one at a time in list order. A ledger whose reply is empty or
            ' fails to parse adds no rows but does not stop the loop, whereas a failure while
            ' building the request or calling the server ends the whole method.
            For Each item In Ary_FixedAssetsPurchasedDuringYearLedgers
                ' Ledger is a member field and ends up holding the escaped form of the last
                ' ledger. The progress text further down shows this escaped form, for example
                ' "&amp;" for "&".
                Ledger = item.ToString
                ' The name is placed inside XML text, so special characters are escaped here. Each
                ' check below runs in turn, so every listed character found is replaced.
                If Ledger.Contains("&") Then
                    ' The ampersand is escaped first, so the &#NNN; references and the &lt; and
                    ' &gt; added later are not escaped a second time. For example "A&B Plant"
                    ' becomes "A&amp;B Plant", while "Î" later becomes "&#206;" and stays that
                    ' way.
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("""") Then
                    Try
                        ' The ledger name is placed between literal quote marks inside CHILDOF, so
                        ' a double quote is dropped rather than escaped. A name such as 12" Pipes
                        ' is therefore sent as 12 Pipes.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                ' Each listed accented letter is swapped for a decimal character reference built
                ' from its code point, so those letters travel in the request as ASCII text. For
                ' example "Rôle" becomes "R&#244;le" at the ô step further down, 244 being the
                ' code point of ô. Every letter in the list is checked, so a name holding both Ê
                ' and û has both replaced.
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
                ' The references are not limited to the Latin-1 range: Ẑ and ẑ use their code
                ' points 7824 and 7825.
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
                ' Angle brackets are escaped last, after the ampersand step, so "&lt;" and "&gt;"
                ' keep a single ampersand. A name like "Plant <Old>" is sent as "Plant
                ' &lt;Old&gt;".
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                Try
                    ' The request asks for an export of the collection "Vouchers of Party":
                    ' vouchers of type VOUCHERS:LEDGER that are children of the escaped ledger
                    ' name, with the fields listed in FETCH. Both dates are written as
                    ' day/month/year without zero padding and wrapped in quote marks. A start date
                    ' on day 5 of month 4 is therefore sent as "5/4/" followed by the year. The
                    ' pickers are read again for every ledger, so all ledgers in a run share one
                    ' period.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST>" _
            & "<TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC>" _
            & "<STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" _
            & "<SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">" _
            & """" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" _
            & "<TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF>" _
            & "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ResponseXML = Nothing
                    ' The reply is handled as plain text until the XML parse further down, so the
                    ' character repairs below act on markup and values alike.
                    ResponseXML = Response_TallyRequest()
                    Try
                        ' The escaped name is checked for the listed references. On a match, every
                        ' "?" and every U+FFFD replacement character anywhere in the reply becomes
                        ' that letter. The chain stops at the first reference found in this order,
                        ' capitals before small letters, so for a name holding both &#202; and
                        ' &#251; only Ê is restored. The Try around each Replace stops a Nothing
                        ' reply from ending the ledger here.
                        If Ledger.Contains("&#194;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                ResponseXML = ResponseXML.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseXML = ResponseXML.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ' When there is no accented letter to restore, every "?" is removed
                            ' from the response. If ResponseXML is Nothing, Replace throws, the
                            ' surrounding Catch absorbs it, and the Nothing check below then skips
                            ' this ledger.
                            ResponseXML = ResponseXML.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' Reached when building the request or calling Response_TallyRequest throws.
                    ' The method ends at once without a sheet, so rows already gathered for
                    ' earlier ledgers stay only in the grid, and the code after the outer Try does
                    ' not run.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                EndProgressBar()
                ' Called after EndProgressBar for each ledger. The message therefore switches to
                ' the ledger whose reply is about to be parsed, even when that reply is then
                ' skipped as empty.
                Call WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' In VB, "= Nothing" is also true for an empty string. Either case skips this
                ' ledger, and rows already collected for earlier ledgers are kept.
                If ResponseXML = Nothing Then
                    EndProgressBar()
                    Continue For
                End If
                Try
                    Dim input As String = ResponseXML
                    ' Character references for CR, LF, CRLF and &quot; are removed from the raw
                    ' text before parsing. As a result, parsed values carry no line breaks or
                    ' double quotes into grid cells or into the clipboard text built from them.
                    Dim pattern As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                    Dim output1 As String = pattern.Replace(input, "")
                    ResponseXML = output1
                Catch ex As Exception
                End Try
                Try
                    ' Character 5 is a control character that XML 1.0 does not allow in text, so
                    ' XmlDocument.Load would reject the reply. It is replaced by a space, which
                    ' keeps the text length unchanged.
                    ResponseXML = ResponseXML.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try
                Try
                    Dim doc As New Xml.XmlDocument
                    Try
                        ' If the string does not parse, the text is passed to GetNewXMLFile and
                        ' the document is read from a fixed path instead. That file is deleted
                        ' near the end, once the sheet is built. If this second load also throws,
                        ' the handler around this ledger names it in a message and the ledger adds
                        ' no rows.
                        doc.Load(New System.IO.StringReader(ResponseXML))
                    Catch ex As Exception
                        Call GetNewXMLFile(ResponseXML)
                        doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' Only VOUCHER elements at this exact path are read. A reply with another
                    ' layout parses without error and yields no rows for the ledger.
                    Dim node As System.Xml.XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    ' Each voucher produces at least one grid row. The row is added before its
                    ' entries are read, so a voucher with nothing in any of the three lists still
                    ' appears, with only date, type and number filled.
                    For Each node1 As Xml.XmlNode In node
                        Dim dateval As String = ""
                        Dim vouchertypename As String = ""
                        Dim vouchernumber As String = ""
                        Dim invdate As String = Nothing
                        Try
                            ' SelectSingleNode returns Nothing for an absent child, and the
                            ' InnerText call then throws. The Catch ends the three reads at that
                            ' point, so a voucher without VOUCHERTYPENAME also shows an empty
                            ' voucher number even when it has one.
                            dateval = node1.SelectSingleNode("DATE").InnerText
                            vouchertypename = node1.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            vouchernumber = node1.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            ' DATE is read as yyyymmdd: characters 0-3 are the year, 4-5 the month
                            ' and 6-7 the day, shown as "dd <getMonthName result> yyyy". An empty
                            ' DATE skips this branch and leaves the date empty. A DATE shorter
                            ' than eight characters makes Substring throw inside the Catch as
                            ' well. That exception escapes to the handler around the ledger, and
                            ' the remaining vouchers of that ledger are not listed.
                            If dateval IsNot Nothing AndAlso dateval <> "" Then
                                invdate = CDate(dateval.Substring(6, 2) & "/" & dateval.Substring(4, 2) & "/" & dateval.Substring(0, 4))
                                invdate = dateval.Substring(6, 2) & " " & getMonthName(dateval.Substring(4, 2)) & " " & dateval.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' Reached when CDate rejects the day/month/year text, for example a
                            ' DATE ending in 0230. It builds the same display string as the line
                            ' above, so such a voucher still shows a date rather than an empty
                            ' cell.
                            invdate = dateval.Substring(6, 2) & " " & getMonthName(dateval.Substring(4, 2)) & " " & dateval.Substring(0, 4)
                        End Try

                        Try
                            ' Cells 0 to 5 are written below, so the grid is set to exactly six
                            ' columns before each row is added. When it already has six, setting
                            ' the count changes nothing; a grid with more columns would lose the
                            ' extra ones here.
                            DGV_DisplayExt.Refresh()
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception
                        End Try

                        ' Cell layout of every row: 0 date, 1 ledger name, 2 voucher type, 3
                        ' voucher number, 4 an amount that carried a minus sign, 5 an amount
                        ' without one. All writes go through index RowCount - 1.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = invdate
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vouchertypename
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vouchernumber

                        ' setterm counts the entries taken so far for this voucher and is shared
                        ' by this loop and the two that follow. Only the very first entry across
                        ' LEDGERENTRIES.LIST, ALLLEDGERENTRIES.LIST and the inventory allocations
                        ' fills the row added above. A voucher with one ledger entry and two
                        ' allocations ends with three rows.
                        Dim nodeset As System.Xml.XmlNodeList = node1.SelectNodes("LEDGERENTRIES.LIST")
                        Dim setterm As Integer = 0

                        For Each node2 As Xml.XmlNode In nodeset
                            If setterm = 0 Then
                                Dim Ledgername As String = ""
                                Dim Amount As String = ""
                                Try
                                    ' An entry lacking LEDGERNAME leaves both the name and the
                                    ' amount empty, because the AMOUNT read is skipped once the
                                    ' first read throws.
                                    Ledgername = node2.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount = node2.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledgername
                                ' The sign decides the column: an AMOUNT of "-5000.00" goes to
                                ' cell 4 as "5000.00", and "5000.00" goes to cell 5 unchanged.
                                ' Text holding "=" is split there, and only SplitArray(1), the
                                ' piece after the first "=", is kept, with its currency marker
                                ' removed.
                                If Amount.Contains("-") Then
                                    If Amount.Contains("=") Then
                                        Dim SplitArray() As String
                                        SplitArray = Amount.Split(New Char() {"="c})
                                        ' For example, " 75.00 = -₹ 75.00" splits into " 75.00 "
                                        ' and " -₹ 75.00". Removing "-₹ " leaves " 75.00", and the
                                        ' leading space is stripped later by the digits-and-dots
                                        ' pass.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = SplitArray(1).Replace("-₹ ", "")
                                    Else
                                        ' Only minus signs are removed here. Other characters such
                                        ' as commas or spaces stay until the clean-up pass that
                                        ' runs after all ledgers.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                    End If
                                Else
                                    If Amount.Contains("=") Then
                                        Dim SplitArray() As String
                                        SplitArray = Amount.Split(New Char() {"="c})
                                        ' The marker removed here has a space on both sides. "x =
                                        ' ₹ 75.00" splits to " ₹ 75.00", and removing " ₹ " leaves
                                        ' "75.00".
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = SplitArray(1).Replace(" ₹ ", "")

                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                    End If
                                End If
                            Else
                                ' Every entry after the first gets its own new row, which repeats
                                ' the voucher's date, type and number in cells 0, 2 and 3.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception
                                End Try

                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = invdate
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vouchertypename
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vouchernumber
                                Dim Ledgername1 As String = ""
                                Dim Amount1 As String = ""
                                Try
                                    ' If AMOUNT alone is missing, the name is kept and Amount1
                                    ' stays empty. An empty string contains neither "-" nor "=",
                                    ' so an empty string is written to cell 5.
                                    Ledgername1 = node2.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = node2.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledgername1
                                If Amount1.Contains("-") Then
                                    If Amount1.Contains("=") Then
                                        Dim SplitArray1() As String
                                        SplitArray1 = Amount1.Split(New Char() {"="c})
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = SplitArray1(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                    End If
                                Else
                                    If Amount1.Contains("=") Then
                                        Dim SplitArray2() As String
                                        SplitArray2 = Amount1.Split(New Char() {"="c})
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = SplitArray2(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1
                                    End If

                                End If
                            End If
                            ' Incremented after every entry, whichever branch ran, so the next
                            ' entry from any of the three lists opens a new row.
                            setterm = setterm + 1
                        Next
                        ' This list, unlike LEDGERENTRIES.LIST above, sits in its own Try. A
                        ' failure on one entry drops only the rest of this list, and the inventory
                        ' allocations below are still read. A failure in the first loop instead
                        ' escapes to the per-ledger handler and ends that ledger's remaining
                        ' vouchers.
                        Try
                            Dim nodeset1 As System.Xml.XmlNodeList = node1.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each node2 As Xml.XmlNode In nodeset1
                                ' When LEDGERENTRIES.LIST held nothing, the first entry here fills
                                ' the voucher's existing row instead of adding one.
                                If setterm = 0 Then
                                    Dim Ledgername As String = ""
                                    Dim Amount As String = ""
                                    Try
                                        Ledgername = node2.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = node2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledgername
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim SplitArray() As String
                                            SplitArray = Amount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = SplitArray(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Amount.Contains("=") Then
                                            Dim SplitArray() As String
                                            SplitArray = Amount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = SplitArray(1).Replace(" ₹ ", "")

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
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = invdate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vouchertypename
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vouchernumber
                                    Dim Ledgername1 As String = ""
                                    Dim Amount1 As String = ""
                                    Try
                                        Ledgername1 = node2.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount1 = node2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledgername1
                                    If Amount1.Contains("-") Then
                                        If Amount1.Contains("=") Then
                                            Dim SplitArray1() As String
                                            SplitArray1 = Amount1.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = SplitArray1(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                        End If
                                    Else

                                        If Amount1.Contains("=") Then
                                            Dim SplitArray2() As String
                                            SplitArray2 = Amount1.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = SplitArray2(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1
                                        End If
                                    End If
                                End If
                                setterm = setterm + 1
                            Next
                        Catch ex As Exception
                        End Try
                        Try
                            ' Accounting allocations are read from under each inventory entry. A
                            ' voucher with stock lines therefore adds one row per allocation,
                            ' counted on by the same setterm.
                            Dim nodeset2 As System.Xml.XmlNodeList = node1.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each node2 As Xml.XmlNode In nodeset2
                                If setterm = 0 Then
                                    Dim Ledgername As String = ""
                                    Dim Amount As String = ""
                                    Try
                                        Ledgername = node2.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = node2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledgername
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim SplitArray() As String
                                            SplitArray = Amount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = SplitArray(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Amount.Contains("=") Then
                                            Dim SplitArray() As String
                                            SplitArray = Amount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = SplitArray(1).Replace(" ₹ ", "")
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
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = invdate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vouchertypename
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vouchernumber
                                    Dim Ledgername1 As String = ""
                                    Dim Amount1 As String = ""
                                    Try
                                        Ledgername1 = node2.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount1 = node2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Ledgername1
                                    If Amount1.Contains("-") Then
                                        If Amount1.Contains("=") Then
                                            Dim SplitArray1() As String
                                            SplitArray1 = Amount1.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = SplitArray1(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                        End If
                                    Else
                                        If Amount1.Contains("=") Then
                                            Dim SplitArray2() As String
                                            SplitArray2 = Amount1.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = SplitArray2(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1
                                        End If
                                    End If
                                End If
                                setterm = setterm + 1
                            Next
                        Catch ex As Exception
                        End Try

                    Next

                Catch ex As Exception
                    ' The message shows the name as it came from the list, not the escaped Ledger
                    ' field. Rows added for earlier vouchers of this ledger stay in the grid, and
                    ' the loop goes on with the next ledger.
                    MessageBox.Show("Error in reading " & item.ToString & " transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

            Next
            Try
                ' Runs once over the rows of every ledger. Cells never written stay Nothing and
                ' are skipped. All other amount cells are reduced to digits and dots, so "
                ' 1,234.50 Dr" becomes "1234.50".
                For rowIndex As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                    If DGV_DisplayExt.Rows(rowIndex).Cells(4).Value Is Nothing Then
                    Else
                        DGV_DisplayExt.Rows(rowIndex).Cells(4).Value = DGV_DisplayExt.Rows(rowIndex).Cells(4).Value.ToString().Replace("-", "")
                        Dim tempIndexString As String = CStr(DGV_DisplayExt.Rows(rowIndex).Cells(4).Value)
                        ' Comparing with Nothing is also true for an empty string, so "" is
                        ' written back unchanged.
                        If tempIndexString = Nothing Then
                        Else
                            ' For Each walks the string as it was when the loop began; reassigning
                            ' tempIndexString inside does not change what is enumerated. Each
                            ' Replace removes every copy of the rejected character at once, so
                            ' "1,2,3" loses both commas at the first comma.
                            For Each character As Char In tempIndexString
                                Select Case character
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                        Continue For
                                    Case Else
                                        tempIndexString = tempIndexString.Replace(CStr(character), String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(rowIndex).Cells(4).Value = tempIndexString
                    End If
                    ' Cell 5 goes through the same filter without the separate minus step. Any "-"
                    ' is neither a digit nor a dot, so the loop removes it anyway.
                    If DGV_DisplayExt.Rows(rowIndex).Cells(5).Value Is Nothing Then
                    Else
                        Dim tempIndexString As String = CStr(DGV_DisplayExt.Rows(rowIndex).Cells(5).Value)
                        If tempIndexString = Nothing Then
                        Else
                            For Each character As Char In tempIndexString
                                Select Case character
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                        Continue For
                                    Case Else
                                        tempIndexString = tempIndexString.Replace(CStr(character), String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(rowIndex).Cells(5).Value = tempIndexString
                    End If
                Next
            Catch ex As Exception
            End Try
            ' Right alignment here affects only how the grid shows the amounts. The sheet's
            ' alignment is set separately below.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            GFName = "FixedAssetsPurcDuringYear"
            ' With no rows, a sheet reading "No Records Found" in A1 is made and the method
            ' returns at once, so the row filter and column merge after the outer Try never touch
            ' it. Errors while making that sheet are ignored.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()
                Try
                    ' Worksheets.Add with Before left out and After set to the active sheet puts
                    ' the new sheet right after it, and Excel makes the added sheet active. That
                    ' is why every later step works through ActiveSheet.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim Filename As String = "FixedAssetsPurcDuringYear"
                    Try
                        ' The name returned by ListOfSheetNames is stored in SheetFileName and
                        ' given to the sheet. If naming fails, the sheet keeps the default name
                        ' Excel gave it.
                        SheetFileName = ListOfSheetNames(Filename)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception
                    End Try
                    ' A1:XFD1048576 covers every cell of the sheet, so the new sheet is emptied.
                    ' That whole range stays selected, so the Bold setting below applies to all of
                    ' it, not just A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                Exit Sub
            End If
            ' The report sheet is placed the same way as in the empty case: after the active
            ' sheet, and it becomes active. SheetAdded is set straight after, so an exception from
            ' here on still lets the clean-up tail run.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            SheetAdded = True
            Dim Filename1 As String = "FixedAssetsPurcDuringYear"
            Try
                SheetFileName = ListOfSheetNames(Filename1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            Dim i As Integer
            For i = 0 To DGV_DisplayExt.Columns.Count - 1
                ' Row 1 gets the grid's column header texts, one per grid column, from column A
                ' rightward.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_DisplayExt.Columns(i).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' The grid rows are copied without headers as tab-separated Unicode text, placed
                ' on the Windows clipboard and pasted at A3. Headers sit in row 1, so row 2 is
                ' left empty here. Whatever the user had on the clipboard is replaced.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                Dim data As String
                ' GetClipboardContent covers only selected cells, which is why SelectAll comes
                ' first. If no text form is present, TryCast yields Nothing and SetText throws,
                ' sending control to the outer Catch. Because SheetAdded is already True, the tail
                ' still runs on the half-built sheet.
                data = TryCast(DGV_DisplayExt.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(data, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes the panes above it, so the header
            ' row stays in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' Row 1 alone is centred both ways and bold, after the whole used range was set to top
            ' and left.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Dim colIndex As Object
            ' After AutoFit, any used column wider than 80 is capped at 80 and set to wrap, so
            ' long text breaks into lines instead of widening the column further.
            For colIndex = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).select
            Next
            Try
                ' Columns A, D, E and F are right-aligned. This overrides the left alignment set
                ' earlier for column A and the used range, since the later setting wins.
                ' Application.Cells here refers to the active sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                ' E and F hold the two amount columns, and both get Excel's built-in Comma style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            EndProgressBar()
            Try
                ' The fixed path is read only when a ledger's reply failed to parse as a string,
                ' and every such ledger uses the same path. The file is deleted here if present,
                ' and a failed delete is ignored.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            FreezeHeaderRow()
            Try
                HormoniseColName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' Screen updating and alerts are turned back on first. Before the report sheet exists
            ' the method ends here. Once SheetAdded is True, control falls through to the clean-up
            ' below, even though the sheet may be only partly built.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            If Not SheetAdded Then Exit Sub
        End Try

        ' This runs after the finished path and after an exception caught once the report sheet
        ' was added. It does not run after the empty-result exit or an exception caught before
        ' the sheet was added. It acts on whatever sheet is active.
        Try
            EmpRow()
        Catch ex As Exception
        End Try
        Dim rowcount As Integer
        ' When the used range begins in row 1, as the header row makes it here, its row count
        ' equals the last used row. If nothing else has changed the sheet, 40 grid rows pasted
        ' from A3 give 42.
        rowcount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            ' Alerts are switched off again because the outer Catch may have turned them on before
            ' control reached here.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & rowcount & "").Select()
            ' Field 5 of A1:F is column E, and the criterion "=" leaves only rows whose column E
            ' is blank visible. Rows 2 to rowcount were selected just before. Deleting them with
            ' the filter active removes only the visible rows, including the empty row 2. What
            ' stays are the header and the rows with an amount in column E.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & rowcount & "").AutoFilter(Field:=5, Criteria1:="=")
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' ShowAllData clears the criterion so every kept row shows. Column F is then deleted,
            ' since the kept rows hold no values there, and E1 is relabelled "Amount", leaving one
            ' amount column.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception
        End Try
    End Sub
End Class
