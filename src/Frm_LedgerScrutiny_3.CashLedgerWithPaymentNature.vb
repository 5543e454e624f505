' Builds a worksheet of Receipt-voucher ledger lines for the ledgers checked on the form. For each
' ledger, the name is escaped into an XML export request placed in GlobalVariable1.RequestXML. The
' response call returns the voucher collection as text, which is repaired and parsed into rows of
' DGV_DisplayExt, whose six fixed columns hold date, ledger, type, number and the amount split by
' its sign. After the loop, the amount cells are cut down to digits and dots, the grid is pasted
' into a new sheet through the clipboard, and the sheet is formatted. The method shares state with
' the rest of the form through fields such as Ledger, End_hit_count and SheetFileName, and with
' GlobalVariable1 for the request, the progress bar and the sheet-name lookup.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Partial Public Class Frm_LedgerScrutiny_3
    Inherits Form

    ''' <summary>
    ''' Fetches vouchers for every checked ledger in the date range and keeps only Receipt vouchers.
    ''' It lists one grid row per ledger line, writes the grid to a new sheet, and reduces the sheet
    ''' to the positive-amount rows under one "Amount" column. A ledger whose request throws ends
    ''' the whole run with a message and no sheet.
    ''' </summary>
    Private Sub CashLedgerWithPaymentNature()
        ' Screen updating and alerts are turned off for the whole build so Excel prompts do not
        ' interrupt the sheet steps.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The condition is a constant, so this block always runs; the matching test before the
        ' sheet steps is constant too.
        If 1 = 1 Then
            '------Start: Dgv Setup
            DGV_DisplayExt.DataSource = Nothing
            DGV_DisplayExt.Rows.Clear()
            Dim xmlData As String
            ' This outer Try spans the whole ledger loop. Its catch is empty, so an exception that
            ' no inner handler takes, such as one from the progress calls, stops the loop quietly,
            ' and the method goes on to build the sheet from the rows already in the grid.
            Try
                '------Progress Bar
                GlobalVariable1.StartProgressBar1()
                ' xmlData is declared outside the loop. It is set to Nothing here and again before
                ' each request, so each ledger parses only its own response.
                xmlData = Nothing
                ' RequestXML is shared with GlobalVariable1, which reads it for the request. It is
                ' cleared once here and then rebuilt for each ledger before the response call.
                GlobalVariable1.RequestXML = Nothing
                ' CheckedItems is walked in list order. With nothing checked, the loop body never
                ' runs, the grid stays empty and the no-records sheet is produced. Ledger is a
                ' form field, not a local, so after the loop it still holds the last escaped name.
                For Each Item In Chk_SelectLedger.CheckedItems
                    Ledger = Item.ToString()
                    ' The "&" replace runs before the "<" replace so that the "&" inside the new
                    ' "&lt;" is not escaped a second time. In the other order, a name such as A<B
                    ' would be sent as A&amp;lt;B. The accented-letter steps below also run after
                    ' this one, so the "&" of their references stays as it is.
                    If Ledger.Contains("&") Or Ledger.Contains("<") Then
                        Try
                            ' The name is spliced into the XML request text, so a bare "&" or "<"
                            ' would make the request malformed.
                            Ledger = Ledger.Replace("&", "&amp;").Replace("<", "&lt;")
                        Catch ex As Exception

                        End Try
                    End If
                    ' Quotes are checked after the XML escaping, so a name holding both "&" and a
                    ' quote loses its quotes but keeps its &amp;.
                    If Ledger.Contains("""") Then
                        Try
                            ' Quotes are removed because CHILDOF places the name inside quotes,
                            ' and a quote in the name would end the value early.
                            Ledger = Ledger.Replace("""", "")
                        Catch ex As Exception

                        End Try
                    End If
                    If Ledger.Contains("Â") Then
                        Try
                            ' Accented letters are sent as numeric character references, so the
                            ' request holds them as ASCII text. The response handling below keys
                            ' on these same references.
                            Ledger = Ledger.Replace("Â", "&#194;")
                        Catch ex As Exception

                        End Try
                    End If
                    ' Each reference is the decimal code point of its letter. For example, U+0108
                    ' is 264 and U+1E90 is 7824, so the request carries the same characters
                    ' written as plain ASCII text.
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
                    ' Every check in this chain is its own If, so a name holding several different
                    ' letters has all of them replaced. For example, Ĉ followed by ê becomes
                    ' &#264;&#234;.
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
                        ' Dates are written Day/Month/Year with no leading zeros and wrapped in
                        ' quotes; day 5 of month 4 becomes "5/4/" followed by the four-digit year.
                        ' CHILDOF limits the collection to vouchers of this one ledger, and every
                        ' ledger gets the same date range.
                        GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                         "<HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER>" & _
                         "<BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE></STATICVARIABLES>" & _
                         "<TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                        ' For a checked name such as A & B, CHILDOF now holds A &amp; B, which is
                        ' well-formed XML whose text value is A & B again.
                        xmlData = Nothing
                        ' The request reaches this call only through GlobalVariable1.RequestXML,
                        ' so that must be assigned first.
                        xmlData = GlobalVariable1.Response_TallyRequest()
                        ' If the response is Nothing, the first Replace below throws. The error is
                        ' caught here or in the branch's own Try, and the empty check further down
                        ' then skips this ledger without a message.
                        Try
                            ' The branch is picked from the escaped name built above, so every
                            ' character escaped there needs a matching branch here. A name with
                            ' none of these references falls to the Else, which deletes every "?"
                            ' instead.
                            If Ledger.Contains("&#194;") Then
                                ' Each Replace sits in its own Try, so a failure in the "?" pass
                                ' still lets the U+FFFD pass run.
                                Try
                                    ' This replaces every "?" and every U+FFFD in the whole
                                    ' response, not only inside the ledger name. A question mark
                                    ' in a narration or in another ledger's name also becomes this
                                    ' character.
                                    xmlData = xmlData.Replace("?", "Â")
                                Catch ex As Exception

                                End Try

                                Try
                                    ' Only the first matching branch runs. A name holding both Â
                                    ' and ê takes this branch, so every "?" and U+FFFD becomes Â,
                                    ' including the one that stood for ê.
                                    xmlData = xmlData.Replace("�", "Â")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#264;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "Ĉ")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "Ĉ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#202;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "Ê")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "Ê")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#284;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "Ĝ")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "Ĝ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#292;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "Ĥ")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "Ĥ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#206;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "Î")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "Î")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#308;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "Ĵ")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "Ĵ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#212;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "Ô")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "Ô")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#348;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "Ŝ")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "Ŝ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#219;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "Û")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "Û")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#372;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "Ŵ")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "Ŵ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#374;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "Ŷ")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "Ŷ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#7824;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "Ẑ")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "Ẑ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#226;") Then
                                ' The lower-case branches are tested only after all the upper-case
                                ' ones, so a name holding both Ô and â is repaired with Ô
                                ' throughout.
                                Try
                                    xmlData = xmlData.Replace("?", "â")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "â")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#265;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "ĉ")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "ĉ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#234;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "ê")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "ê")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#285;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "ĝ")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "ĝ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#293;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "ĥ")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "ĥ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#238;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "î")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "î")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#309;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "ĵ")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "ĵ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#244;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "ô")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "ô")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#349;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "ŝ")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "ŝ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#251;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "û")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "û")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#373;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "ŵ")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "ŵ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#375;") Then
                                Try
                                    xmlData = xmlData.Replace("?", "ŷ")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "ŷ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#7825;") Then
                                ' ẑ is the last branch. A name whose only escapes are &amp; or
                                ' &lt;, or that has none at all, goes to the Else below.
                                Try
                                    xmlData = xmlData.Replace("?", "ẑ")
                                Catch ex As Exception

                                End Try

                                Try
                                    xmlData = xmlData.Replace("�", "ẑ")
                                Catch ex As Exception

                                End Try
                            Else
                                ' This branch is also reached for names that held "&" or quotes.
                                ' Every "?" in the response is removed, including those in
                                ' narrations.
                                xmlData = xmlData.Replace("?", "")
                            End If
                        Catch ex As Exception

                        End Try

                        Try
                            ' HttpReplace takes no argument and xmlData is a local of this method,
                            ' so the call cannot change the text parsed below. It is called again
                            ' right after this Try, and errors from both calls are ignored.
                            GlobalVariable1.HttpReplace()
                        Catch ex As Exception

                        End Try

                    Catch ex As Exception
                        ' This is reached only when building the request or fetching the response
                        ' throws, because the replace steps inside catch their own errors. Exiting
                        ' here skips all later ledgers and produces no sheet.
                        GlobalVariable1.EndProgressBar()
                        MessageBox.Show("Error in Tally Connection: " & ex.Message & "", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Only ScreenUpdating is set back on this exit; DisplayAlerts stays False.
                        ' Rows added for earlier ledgers are left in the grid, and no sheet is
                        ' written.
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Exit Sub
                    End Try
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                    ' The progress bar started before the loop is ended after each ledger's fetch
                    ' and is not started again for the next ledger; the ProcessThread message then
                    ' names the ledger being parsed. That message uses the escaped name, so A & B
                    ' is shown as A &amp; B.
                    GlobalVariable1.EndProgressBar()
                    WINCER_PF.ProcessThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                    ' On a String, "= Nothing" is also true for an empty string. An empty response
                    ' therefore skips just this ledger.
                    If xmlData = Nothing Then
                        ' The progress bar is ended again before skipping, and nothing is added to
                        ' the grid for this ledger.
                        GlobalVariable1.EndProgressBar()
                        Continue For
                    End If
                    Try
                        ' xmlData is replaced only after the Regex succeeds, so on an error the
                        ' text stays as it was before this step.
                        Dim valueCheck As String = xmlData

                        ' Encoded line breaks and &quot; are removed from the raw text before
                        ' parsing. Narrations therefore come out on one line, and quotes vanish
                        ' from all values.
                        Dim lineBreakRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                        ' Replace removes every match in one pass. The CR LF pair is listed first,
                        ' so it goes as one match. &quot; is matched only in its entity form, so a
                        ' literal quote character in the text is kept.
                        Dim result = lineBreakRegex.Replace(valueCheck, "")
                        xmlData = result
                    Catch ex As Exception

                    End Try
                    Try
                        ' Character 5 is a control character that XML 1.0 does not allow, so Load
                        ' would reject the document. It is turned into a space.
                        xmlData = xmlData.Replace(ChrW(5), " ")
                    Catch ex As Exception

                    End Try
                    ' Everything from the parse to the last voucher sits in this Try. A failure
                    ' that is not caught more locally ends this ledger with the message at its
                    ' catch, and the rows already added for this ledger stay in the grid.
                    Try
                        Dim xmlDoc As XmlDocument = New XmlDocument()
                        ' With no resolver, Load does not fetch any external DTD or entity that
                        ' the response refers to.
                        xmlDoc.XmlResolver = Nothing
                        Try
                            xmlDoc.Load(New System.IO.StringReader(xmlData))
                        Catch ex As Exception
                            ' If the string does not parse, GetNewXMLFile is called with the same
                            ' data and test_Db.XML is loaded instead. If that load also fails, the
                            ' outer catch reports it and skips the rest of this ledger. The file is
                            ' deleted after the sheet is formatted.
                            GetNewXMLFile(xmlData)
                            xmlDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                        End Try
                        ' The XPath is absolute, so only VOUCHER elements directly under
                        ' ENVELOPE/BODY/DATA/COLLECTION are read. A response laid out any other
                        ' way gives an empty list, no rows and no message.
                        Dim voucherNodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")


                        ' This counts every voucher returned, including the non-Receipt ones
                        ' skipped below.
                        End_hit_count = voucherNodes.Count

                        ' End_hit_count is a form field that is overwritten for each ledger, so
                        ' after the loop it holds the voucher count of the last ledger that
                        ' reached this point.
                        For Each xn As XmlNode In voucherNodes
                            ' These four values start empty for each voucher, so a field missing
                            ' from one voucher is left blank rather than carried over from the
                            ' previous voucher.
                            Dim Date_1 As String = ""
                            Dim VoucherNo As String = ""
                            Dim accVoucherDate As String = ""
                            Dim VoucherType As String = ""

                            ' The reads share one Try. If DATE or VOUCHERTYPENAME is missing, the
                            ' exception jumps past the Receipt test, so that voucher is still
                            ' listed with a blank type and number, and with its date when DATE is
                            ' present.
                            Try
                                Date_1 = xn.SelectSingleNode("DATE").InnerText
                                VoucherType = xn.SelectSingleNode("VOUCHERTYPENAME").InnerText
                                Try
                                    ' Only vouchers whose type name is exactly "Receipt" are
                                    ' listed, and any other type name is skipped.
                                    If VoucherType <> ("Receipt") Then
                                        ' Continue For moves to the next voucher, because the
                                        ' voucher loop is the innermost For even though two Try
                                        ' blocks surround this line.
                                        Continue For
                                    End If
                                Catch ex As Exception

                                End Try
                                ' VOUCHERNUMBER is read only once the type has passed the test.
                                ' When it is missing, the catch leaves the number blank and the
                                ' voucher is still listed.
                                VoucherNo = xn.SelectSingleNode("VOUCHERNUMBER").InnerText

                            Catch ex As Exception

                            End Try

                            Try
                                If Date_1 IsNot Nothing Or Date_1 <> Nothing Then
                                    ' DATE is read as yyyyMMdd: characters 7-8 are the day, 5-6
                                    ' the month and 1-4 the year. The shown value is "day
                                    ' MonthName year", with the month name from getMonthName. If
                                    ' DATE is shorter than eight characters, the catch leaves the
                                    ' date blank.
                                    accVoucherDate = CDate(Date_1.Substring(6, 2) & "/" & Date_1.Substring(4, 2) & "/" & Date_1.Substring(0, 4))
                                    ' For DATE text in yyyyMMdd form, the day keeps its two
                                    ' digits, so day 5 shows as 05, followed by the month name and
                                    ' the year.
                                    accVoucherDate = Date_1.Substring(6, 2) & " " & getMonthName(Date_1.Substring(4, 2)) & " " & Date_1.Substring(0, 4)
                                End If
                            Catch ex As Exception
                                ' The catch rebuilds the same text as the try, so the shown date
                                ' does not depend on CDate, which parses by the current culture.
                                ' CDate only decides which of the two lines produces the text.
                                If Date_1.Length >= 8 Then accVoucherDate = Date_1.Substring(6, 2) & " " & getMonthName(Date_1.Substring(4, 2)) & " " & Date_1.Substring(0, 4)
                            End Try

                            Try
                                ' ColumnCount sets the grid to six columns, adding or removing
                                ' columns as needed. Setting it again with six already present
                                ' changes nothing.
                                DGV_DisplayExt.Refresh()
                                ' Grid layout: 0 date, 1 ledger name, 2 voucher type, 3 voucher
                                ' number, 4 negative amounts with the sign dropped, 5 positive
                                ' amounts. The Excel steps at the end rely on this order.
                                DGV_DisplayExt.ColumnCount = 6
                            Catch ex As Exception

                            End Try

                            ' This row belongs to the voucher's first ledger line. Each later line
                            ' adds its own row with the date, type and number repeated.
                            DGV_DisplayExt.Rows.Add()
                            ' RowCount - 1 serves as the index of the row just added. The three
                            ' writes fill columns 0, 2 and 3, and columns 1, 4 and 5 are filled
                            ' from the voucher's first ledger line.
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = accVoucherDate
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType ' Voucher Type
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNo                    ' Voucher No

                            ' Ledger lines may sit under LEDGERENTRIES.LIST, ALLLEDGERENTRIES.LIST
                            ' or inventory accounting allocations, and all three are read in turn.
                            Dim xn1 As XmlNodeList = xn.SelectNodes("LEDGERENTRIES.LIST")

                            ' This counter is shared by all three entry lists below. Whichever
                            ' list yields the first line fills the row added above, and every line
                            ' after that adds a new row. A voucher with no lines keeps a row with
                            ' no amount, which the final filter deletes.
                            Dim LastRwNOInc As Integer = 0
                            ' This first loop has no Try of its own, so an error in it goes to the
                            ' per-ledger catch and skips the remaining vouchers of this ledger.
                            ' The two loops below catch their own errors.
                            For Each xn2 As XmlNode In xn1
                                If LastRwNOInc = 0 Then
                                    Dim VchLedName As String = ""
                                    Dim VchLedAmount As String = ""

                                    ' If LEDGERNAME is found but AMOUNT is not, the name is kept
                                    ' and the amount stays empty. An empty amount holds no "-", so
                                    ' it is stored as an empty string in column 5, and the final
                                    ' filter later treats it as blank.
                                    Try
                                        VchLedName = xn2.SelectSingleNode("LEDGERNAME").InnerText
                                        VchLedAmount = xn2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = VchLedName

                                    ' A "-" anywhere in the text sends the amount to column 4,
                                    ' otherwise it goes to column 5. Text with "=" is cut to the
                                    ' part after the first "=", and then the rupee marker is
                                    ' stripped. For example, " -₹ 800.00" after the "=" becomes "
                                    ' 800.00", and the cleanup after the loop reduces it to
                                    ' "800.00".
                                    If VchLedAmount.Contains("-") Then
                                        If VchLedAmount.Contains("=") Then
                                            Dim Amt() As String
                                            Amt = VchLedAmount.Split("=")
                                            ' Amt(1) is the text between the first and second "=",
                                            ' so anything after a second "=" is dropped. Only "-₹
                                            ' " with its trailing space is removed here; other
                                            ' leftover signs are cleared by the cleanup loop.
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt(1).Replace("-₹ ", "")

                                        Else
                                            ' Without "=", every "-" is removed, so -800.00 is
                                            ' stored as 800.00 in column 4.
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = VchLedAmount.Replace("-", "")
                                        End If
                                    Else
                                        ' The "=" test is the same on both sides. Only the marker
                                        ' removed after the split differs.
                                        If VchLedAmount.Contains("=") Then
                                            Dim Amt() As String
                                            Amt = VchLedAmount.Split("=")
                                            ' On the positive side, the marker removed is " ₹ "
                                            ' with a space on both sides. For example, " ₹
                                            ' 1,250.50" after the "=" becomes "1,250.50", and the
                                            ' cleanup then turns it into 1250.50.
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt(1).Replace(" ₹ ", "")

                                        Else
                                            ' Text with neither "-" nor "=" is stored as read, for
                                            ' example 1250.50. The cleanup keeps that unchanged
                                            ' because it holds only digits and a dot.
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = VchLedAmount
                                        End If
                                    End If

                                Else
                                    ' Each later line adds its own row and repeats the voucher's
                                    ' date, type and number. A row therefore still carries them
                                    ' after the final filter deletes the voucher's other rows.
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = accVoucherDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType ' Voucher Type
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNo                    ' Voucher No


                                    Dim AllVchLedgerName As String = ""
                                    Dim AllVchLedgerAmount As String = ""

                                    Try
                                        AllVchLedgerName = xn2.SelectSingleNode("LEDGERNAME").InnerText
                                        AllVchLedgerAmount = xn2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = AllVchLedgerName
                                    If AllVchLedgerAmount.Contains("-") Then
                                        If AllVchLedgerAmount.Contains("=") Then
                                            Dim Amt() As String
                                            Amt = AllVchLedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt(1).Replace("-₹ ", "")

                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AllVchLedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If AllVchLedgerAmount.Contains("=") Then
                                            Dim Amt() As String
                                            Amt = AllVchLedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt(1).Replace(" ₹ ", "")

                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AllVchLedgerAmount
                                        End If
                                    End If
                                End If
                                ' The counter rises for every line, including one whose name or
                                ' amount could not be read, so such a line still takes the
                                ' voucher's first row.
                                LastRwNOInc = LastRwNOInc + 1
                            Next

                            Try
                                ' Each list is read inside its own Try, so a failure in one list
                                ' still lets the next one be read.
                                Dim xn3 As XmlNodeList = xn.SelectNodes("ALLLEDGERENTRIES.LIST")
                                ' Lines found under both LEDGERENTRIES.LIST and
                                ' ALLLEDGERENTRIES.LIST give rows from each list. A voucher whose
                                ' response repeats a line in both lists therefore shows that line
                                ' twice.
                                For Each xn4 As XmlNode In xn3
                                    If LastRwNOInc = 0 Then
                                        Dim AccEntry_LedgerName As String = ""
                                        Dim AccEntry_Amount As String = ""
                                        Try
                                            AccEntry_LedgerName = xn4.SelectSingleNode("LEDGERNAME").InnerText
                                            AccEntry_Amount = xn4.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = AccEntry_LedgerName
                                        If AccEntry_Amount.Contains("-") Then
                                            If AccEntry_Amount.Contains("=") Then
                                                Dim Amt() As String
                                                Amt = AccEntry_Amount.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt(1).Replace("-₹ ", "")

                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AccEntry_Amount.Replace("-", "")
                                            End If
                                        Else
                                            If AccEntry_Amount.Contains("=") Then
                                                Dim Amt() As String
                                                Amt = AccEntry_Amount.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt(1).Replace(" ₹ ", "")

                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AccEntry_Amount
                                            End If
                                        End If
                                    Else
                                        ' From the second line on, the steps match the first
                                        ' loop's later-line branch: a new row, the voucher fields
                                        ' repeated, then the name and the amount sorted by its
                                        ' sign.
                                        Try
                                            DGV_DisplayExt.Refresh()
                                            DGV_DisplayExt.ColumnCount = 6
                                        Catch ex As Exception

                                        End Try

                                        DGV_DisplayExt.Rows.Add()
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = accVoucherDate
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType ' Voucher Type
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNo                    ' Voucher No


                                        Dim AllVchLedgerName As String = ""
                                        Dim AllVchLedgerAmount As String = ""

                                        Try
                                            AllVchLedgerName = xn4.SelectSingleNode("LEDGERNAME").InnerText
                                            AllVchLedgerAmount = xn4.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try

                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = AllVchLedgerName
                                        If AllVchLedgerAmount.Contains("-") Then
                                            If AllVchLedgerAmount.Contains("=") Then
                                                Dim Amt() As String
                                                Amt = AllVchLedgerAmount.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt(1).Replace("-₹ ", "")

                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AllVchLedgerAmount.Replace("-", "")
                                            End If
                                        Else
                                            If AllVchLedgerAmount.Contains("=") Then
                                                Dim Amt() As String
                                                Amt = AllVchLedgerAmount.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt(1).Replace(" ₹ ", "")

                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AllVchLedgerAmount
                                            End If
                                        End If
                                    End If
                                    LastRwNOInc = LastRwNOInc + 1
                                Next
                            Catch ex As Exception

                            End Try

                            Try
                                ' These are the ledger lines attached to inventory entries of the
                                ' voucher.
                                Dim xn3 As XmlNodeList = xn.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                ' The path collects the allocations under every inventory entry of
                                ' the voucher, in document order. For example, two inventory
                                ' entries with one allocation each give two lines here.
                                For Each xn4 As XmlNode In xn3
                                    If LastRwNOInc = 0 Then
                                        Dim AccEntry_LedgerName As String = ""
                                        Dim AccEntry_Amount As String = ""
                                        Try
                                            AccEntry_LedgerName = xn4.SelectSingleNode("LEDGERNAME").InnerText
                                            AccEntry_Amount = xn4.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = AccEntry_LedgerName
                                        If AccEntry_Amount.Contains("-") Then
                                            If AccEntry_Amount.Contains("=") Then
                                                Dim Amt() As String
                                                Amt = AccEntry_Amount.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt(1).Replace("-₹ ", "")

                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AccEntry_Amount.Replace("-", "")
                                            End If
                                        Else
                                            If AccEntry_Amount.Contains("=") Then
                                                Dim Amt() As String
                                                Amt = AccEntry_Amount.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt(1).Replace(" ₹ ", "")

                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AccEntry_Amount
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_DisplayExt.Refresh()
                                            DGV_DisplayExt.ColumnCount = 6
                                        Catch ex As Exception

                                        End Try

                                        DGV_DisplayExt.Rows.Add()
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = accVoucherDate
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType ' Voucher Type
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNo                    ' Voucher No


                                        Dim AllVchLedgerName As String = ""
                                        Dim AllVchLedgerAmount As String = ""

                                        Try
                                            AllVchLedgerName = xn4.SelectSingleNode("LEDGERNAME").InnerText
                                            AllVchLedgerAmount = xn4.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try

                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = AllVchLedgerName
                                        If AllVchLedgerAmount.Contains("-") Then
                                            If AllVchLedgerAmount.Contains("=") Then
                                                Dim Amt() As String
                                                Amt = AllVchLedgerAmount.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt(1).Replace("-₹ ", "")

                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AllVchLedgerAmount.Replace("-", "")
                                            End If
                                        Else
                                            If AllVchLedgerAmount.Contains("=") Then
                                                Dim Amt() As String
                                                Amt = AllVchLedgerAmount.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt(1).Replace(" ₹ ", "")

                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AllVchLedgerAmount
                                            End If
                                        End If
                                    End If
                                    ' The counter carries on from the two lists above, so these
                                    ' lines add new rows unless neither earlier list had any line.
                                    LastRwNOInc = LastRwNOInc + 1
                                Next
                            Catch ex As Exception

                            End Try
                        Next
                    Catch ex As Exception
                        ' Ledger here is the escaped name, as in the progress message. After this
                        ' message, the loop moves on to the next checked ledger.
                        MessageBox.Show("Some transactions of " & Ledger & " could not be read: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try
                Next
            Catch ex As Exception
            End Try

            Try
                ' Only digits and "." are kept in both amount columns, so commas, currency signs,
                ' spaces, letters and the minus all go. For example, "1,250.50" becomes "1250.50".
                For n As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                    ' Cells that were never written are Nothing and are skipped. Column 4 first
                    ' loses "-" explicitly, though the character filter below would drop it as
                    ' well.
                    If DGV_DisplayExt.Rows(n).Cells(4).Value IsNot Nothing Then
                        Dim amountText As String = DGV_DisplayExt.Rows(n).Cells(4).Value.ToString()
                        amountText = amountText.Replace("-", "")
                        DGV_DisplayExt.Rows(n).Cells(4).Value = amountText
                        ' An empty string compares equal to Nothing, so empty text skips the
                        ' filter and is written back as an empty string.
                        Dim numericString = CStr(DGV_DisplayExt.Rows(n).Cells(4).Value)
                        If numericString <> Nothing Then
                            ' The loop walks the string as it was before any Replace, and each
                            ' Replace removes every copy of that character.
                            For Each c As Char In numericString
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                        Exit Select
                                    Case Else
                                        ' For " ₹ 800.00", the loop meets " " and then "₹", and
                                        ' each Replace removes all copies of its character,
                                        ' leaving 800.00. A value with two dots, such as 1.250.50,
                                        ' is kept as it is.
                                        numericString = numericString.Replace(CStr(c), String.Empty)
                                End Select
                            Next

                        End If
                        ' The cleaned value stays a String in the grid, so the paste below carries
                        ' text made only of digits and dots.
                        DGV_DisplayExt.Rows(n).Cells(4).Value = numericString
                    End If
                    ' Column 5 gets only the character filter. A value with no digits, such as a
                    ' lone "₹", becomes empty, and the final filter counts it as blank.
                    If DGV_DisplayExt.Rows(n).Cells(5).Value IsNot Nothing Then
                        Dim numericString = CStr(DGV_DisplayExt.Rows(n).Cells(5).Value)
                        If numericString <> Nothing Then
                            For Each c As Char In numericString
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                        Exit Select
                                    Case Else
                                        numericString = numericString.Replace(CStr(c), String.Empty)
                                End Select
                            Next

                        End If
                        DGV_DisplayExt.Rows(n).Cells(5).Value = numericString
                    End If
                Next
            Catch ex As Exception

            End Try

            ' This alignment affects only the grid on the form; the sheet's alignment is set
            ' separately after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' GFName is the key used for the ListOfSheetNames lookup when the sheet is named. It
            ' is set again right before each of the two sheet-adding paths.
            GlobalVariable1.GFName = "CashLedger4PymtNature"
            If 1 = 1 Then
                '----If no Transaction Found
                If DGV_DisplayExt.RowCount = 0 Then
                    Try
                        ' With no rows, a sheet saying "No Records Found" is added and the method
                        ' ends here. This skips the paste, the formatting, the file delete and the
                        ' final filter.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
                        ' GFName already holds this value from before the test. Assigning it here
                        ' changes nothing, and it keys the sheet-name lookup below.
                        GlobalVariable1.GFName = "CashLedger4PymtNature"
                        Try
                            ' The sheet name comes from ListOfSheetNames keyed by GFName. If the
                            ' lookup or the rename fails, Excel's default sheet name is kept.
                            SheetFileName = GlobalVariable1.ListOfSheetNames(GlobalVariable1.GFName)
                            Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                        Catch ex As Exception

                        End Try
                        ' A1:XFD1048576 spans every row and column of a current-format sheet, so
                        ' the clear and the bold below cover the whole new sheet.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                        ' Bold applies to the current selection, which is still the whole sheet
                        ' selected above.
                        Globals.ThisAddIn.Application.Selection.Font.Bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try

                    GlobalVariable1.EndProgressBar()
                    Exit Sub
                End If
                ' Worksheets.Add with no arguments puts the new sheet before the active one and
                ' activates it, so each ActiveSheet call below refers to this new sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
                GlobalVariable1.GFName = "CashLedger4PymtNature"
                Try
                    ' This is the same naming step as in the no-records path. A second run in one
                    ' workbook that gets the same name from the lookup fails the rename and keeps
                    ' Excel's default name.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(GlobalVariable1.GFName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception

                End Try
                Try
                    ' Delimiters runs after the sheet is named and before the headers are written
                    ' and the grid is pasted; its errors are ignored.
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try


                ' Row 1 takes each grid column's HeaderText in grid order, so sheet column A holds
                ' grid column 0 and F holds grid column 5. The final steps address E and F by
                ' these positions.
                For i As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_DisplayExt.Columns.Item(i).HeaderText.ToString
                Next
                ' Copy
                Dim excelSheet As Object
                excelSheet = Globals.ThisAddIn.Application.ActiveSheet
                ' Missing.Value fills Range's optional second argument, so the range is A1 alone
                ' and EntireRow makes all of row 1 bold.
                Dim missingValue As Object = System.Reflection.Missing.Value
                With excelSheet
                    .Range("A1", missingValue).EntireRow.Font.Bold = True
                End With

                ' The grid is copied as tab-separated Unicode text without headers, which replaces
                ' whatever is on the clipboard.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' SelectAll is needed because GetClipboardContent returns only the selected cells.
                ' The copy mode set above keeps the column headers out of the copied text.
                DGV_DisplayExt.SelectAll()
                Dim contents As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                ' Setting the text back as Unicode text gives the clipboard one plain-text format,
                ' which Excel's Paste splits at tabs and line breaks into cells.
                System.Windows.Forms.Clipboard.SetText(contents, TextDataFormat.UnicodeText)
                'Paste
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                ' The paste is made at A3, one row below the headers, so row 2 is left empty
                ' between them.
                Globals.ThisAddIn.Application.ActiveSheet.Paste()

                ' releaseObject1 is called on excelSheet once row 1 is bold. Every later step
                ' reaches the sheet through ActiveSheet, not through excelSheet.
                releaseObject1(excelSheet)

                ' Add AutoFit column width
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Add Vertical and horizontal Alignment
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                ' These UsedRange settings cover the headers and the pasted data. Column A is then
                ' set left again, and later the header row and the number columns are realigned.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Row 2 is selected before FreezePanes so that row 1, the header row, is the one
                ' frozen.
                Globals.ThisAddIn.Application.ActiveSheet.rows(2).select

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select

                ' Add Vertical and horizontal Center Alignment
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
                ' This second AutoFit measures row 1 after it has been made bold.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Columns wider than 80 after AutoFit are capped at 80 and their text is wrapped.
                For i As Integer = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    ' UsedRange starts at A1 here because row 1 holds the headers, so index i maps
                    ' to sheet column i + 1. Selecting the whole column makes
                    ' Selection.ColumnWidth that column's width, and the cell selected afterwards
                    ' ends each pass on row 1.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.Select
                    ' Excel's ColumnWidth is counted in characters of the standard font, so the
                    ' cap of 80 is a width in characters, not pixels.
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).Select
                Next

                ' Add Right Alignmetn for Numbers
                Try
                    ' Range("A2").EntireColumn is column A, so this right alignment replaces the
                    ' left alignment set for A above. Columns D, E and F follow.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    ' Application.Cells refers to the active sheet, so these are columns D, E and
                    ' F of the new sheet: the voucher number and the two amount columns.
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    ' Selecting A1 at the end leaves a single cell selected before the Comma style
                    ' step makes its own selection.
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception

                End Try

                ' Add Data Snap E, F,
                Try
                    ' E and F hold the two amount columns, grid columns 4 and 5. The Comma style
                    ' gives them a number format with thousands separators.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select


                ' The progress bar is ended here, before the file delete and the final filter.
                GlobalVariable1.EndProgressBar()
                Try
                    ' This removes test_Db.XML, the file the parse fallback loads from.
                    If (System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")) Then

                        ' The file is deleted only on this path. The no-records path returns
                        ' before this step, so a test_Db.XML present at that point stays on disk.
                        System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                    End If
                Catch ex As Exception

                End Try
                ' Call function for Freeze Header Row
                GlobalVariable1.FreezeHeaderRow()
                ' FreezeHeaderRow, called just before this, is not in a Try. An exception from it
                ' ends the method before HormoniseColName and the final filter run.
                Try
                    GlobalVariable1.HormoniseColName()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select


            End If
        End If
        Try
            ' EmpRow is reached only when a sheet with data was built, because the no-records and
            ' connection-error paths return earlier; its errors are ignored.
            EmpRow()
        Catch ex As Exception

        End Try

        Dim JournalLastRow As Integer = 0
        ' Row 1 holds the headers, so the used range starts at row 1 and its row count is the last
        ' used row.
        JournalLastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

        ' All the filter-and-delete steps share one Try with an empty catch. If one fails, the
        ' rest are skipped and the sheet is left as it stands at that point, possibly still
        ' filtered.
        Try
            ' DisplayAlerts is set to False again just before the deletes, so Excel shows no
            ' confirmation while rows and a column are removed.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").select
            ' The sheet is new and has no filter, so AutoFilter with no arguments turns filtering
            ' on here rather than off, since that call toggles it.
            Globals.ThisAddIn.Application.Selection.AutoFilter
            ' Rows 2 to the last used row are selected, so if row 2, left empty by the paste at
            ' A3, is still empty, it is among the rows the blank filter removes. The selection
            ' stays on these rows while the filter is applied.
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & Math.Abs(JournalLastRow) & "").select
            ' Criteria "=" matches blank cells, so this shows only the rows whose column F, the
            ' positive-amount column, is empty. The delete below removes those rows, which drops
            ' every negative-amount line and any voucher row that got no amount.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & Math.Abs(JournalLastRow) & "").AutoFilter(Field:=6, Criteria1:="=") '- records
            ' While the filter is on, deleting the selected rows removes only the visible,
            ' filtered rows. The rows hidden by the filter are kept.
            Globals.ThisAddIn.Application.Selection.Delete(Microsoft.Office.Interop.Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' ShowAllData clears the criteria so the kept rows show again, while the filter arrows
            ' stay on row 1.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' Every remaining row has its amount in F, so column E is empty here and is removed,
            ' and the former column F moves into E. Field 6, "E:E" and "E1" all assume the six
            ' grid columns, so a change to the grid layout means changing them together.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete

            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
            ' E1 now heads the former column F, so "Amount" replaces its old header. FormulaR1C1
            ' given plain text stores it as a constant.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception
        End Try
    End Sub

End Class
