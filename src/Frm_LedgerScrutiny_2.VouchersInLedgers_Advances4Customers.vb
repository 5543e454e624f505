' Fetches, for every ledger ticked in Chk_SelectLedger, the vouchers posted to it as XML, flattens
' them into DGV_DisplayExt with one grid row per ledger line, and exports the grid to a new Excel
' worksheet. For each ledger, the escaped name goes into RequestXML, Response_TallyRequest is
' called right after with no arguments, and its reply text is patched, cleaned and parsed with
' XmlDocument. Rows from all ticked ledgers collect in the one grid, which this method never
' clears. After the loop the amount columns are reduced to digits and dots, and the grid is pasted
' through the clipboard onto a sheet named from "Advances4Customers", then formatted.
Imports Microsoft.Win32
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml

Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects an active workbook in the host Excel, because both export paths add the new sheet
    ''' after the active one. With no ledger ticked the loop body never runs, the grid keeps
    ''' whatever rows it already had, and an empty grid leads to the "No Records Found" sheet. The
    ''' outer Try stops at the first exception that escapes it. The steps after it (EmpRow, the
    ''' column H formatting, the Sheet1 deletion) still run.
    ''' </summary>
    Private Sub VouchersInLedgers_Advances4Customers()

        ' Turning off ScreenUpdating and DisplayAlerts before any sheet work stops Excel from
        ' redrawing on every cell write and from raising confirmation prompts. In this method
        ' ScreenUpdating is set back to True only in the connection-failure handler and the outer
        ' Catch, and DisplayAlerts only in the outer Catch.
        WINCER_PF.processThread.Show("Extracting the Results...Please wait...")
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ''Get Tally Request XML format
        Try
            ' The progress bar is started once, before the loop. EndProgressBar is called after
            ' each ledger's request and again on each exit path.
            StartProgressBar1()
            Dim Response_Str As String = Nothing
            Dim ResponseXML As XmlNodeList
            Dim XMLResponse As XmlDocument
            ' RequestXML is a class-level field and is cleared only here, once. Each ledger
            ' overwrites it in one of the two radio-button branches. If neither Rb_TallyGateway
            ' nor Rb_Custom is checked, it stays Nothing for every ledger when
            ' Response_TallyRequest is called.
            RequestXML = Nothing


            ' CheckedItems is walked in list order, with one full request, parse and fill cycle
            ' per ledger. A failed request or an empty reply ends the whole method. A reply that
            ' cannot be parsed only loses that ledger's vouchers, and the loop moves on to the
            ' next ticked item.
            For Each i In Chk_SelectLedger.CheckedItems
                ' Ledger is a class field. From here on it holds the escaped form of the name, so
                ' the entity checks after the request and the status message below both see text
                ' such as "&#194;" rather than the original letter.
                Ledger = i.ToString
                ' Each check below runs in turn, so every listed character found is handled, and
                ' Replace changes all of its occurrences. '&' must become "&amp;" because the name
                ' is pasted into XML request text. Accented letters become numeric character
                ' references, which an XML parser reads as the same letter. Double quotes are
                ' removed because the name is wrapped in literal quotes inside CHILDOF.
                If (Ledger.Contains("&")) Then
                    Try
                        ' '&' has to be escaped before the accented letters below become "&#n;"
                        ' references. If it were escaped afterwards, the '&' of each reference
                        ' would itself become "&amp;", giving "&amp;#194;", which a parser reads
                        ' as literal text instead of the letter.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("""")) Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try
                End If
                ' Each reference carries the letter's Unicode code point in decimal. Â is U+00C2,
                ' 12×16+2 = 194, hence "&#194;". Further down, Ẑ is U+1E90, 4096+3584+144 = 7824,
                ' hence "&#7824;". Only these circumflex letters are mapped; any other non-ASCII
                ' character goes into the request unchanged.
                If (Ledger.Contains("Â")) Then
                    Try
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ĉ")) Then
                    Try
                        Ledger = Ledger.Replace("Ĉ", "&#264;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ê")) Then
                    Try
                        Ledger = Ledger.Replace("Ê", "&#202;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ĝ")) Then
                    Try
                        Ledger = Ledger.Replace("Ĝ", "&#284;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ĥ")) Then
                    Try
                        Ledger = Ledger.Replace("Ĥ", "&#292;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Î")) Then
                    Try
                        Ledger = Ledger.Replace("Î", "&#206;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ĵ")) Then
                    Try
                        Ledger = Ledger.Replace("Ĵ", "&#308;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ô")) Then
                    Try
                        Ledger = Ledger.Replace("Ô", "&#212;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ŝ")) Then
                    Try
                        Ledger = Ledger.Replace("Ŝ", "&#348;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Û")) Then
                    Try
                        Ledger = Ledger.Replace("Û", "&#219;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ŵ")) Then
                    Try
                        Ledger = Ledger.Replace("Ŵ", "&#372;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ŷ")) Then
                    Try
                        Ledger = Ledger.Replace("Ŷ", "&#374;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ẑ")) Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception

                    End Try
                End If
                ' The lowercase forms follow the same pattern, and their numbers sit at fixed
                ' offsets from the capitals. The offset is +32 for the Latin-1 letters (Â 194, â
                ' 226) and +1 for the others (Ĉ 264, ĉ 265; Ẑ 7824, ẑ 7825).
                If (Ledger.Contains("â")) Then
                    Try
                        Ledger = Ledger.Replace("â", "&#226;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ĉ")) Then
                    Try
                        Ledger = Ledger.Replace("ĉ", "&#265;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ê")) Then
                    Try
                        Ledger = Ledger.Replace("ê", "&#234;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ĝ")) Then
                    Try
                        Ledger = Ledger.Replace("ĝ", "&#285;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ĥ")) Then
                    Try
                        Ledger = Ledger.Replace("ĥ", "&#293;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("î")) Then
                    Try
                        Ledger = Ledger.Replace("î", "&#238;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ĵ")) Then
                    Try
                        Ledger = Ledger.Replace("ĵ", "&#309;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ô")) Then
                    Try
                        Ledger = Ledger.Replace("ô", "&#244;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ŝ")) Then
                    Try
                        Ledger = Ledger.Replace("ŝ", "&#349;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("û")) Then
                    Try
                        Ledger = Ledger.Replace("û", "&#251;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ŵ")) Then
                    Try
                        Ledger = Ledger.Replace("ŵ", "&#373;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ŷ")) Then
                    Try
                        Ledger = Ledger.Replace("ŷ", "&#375;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ẑ")) Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception

                    End Try
                Else
                    Ledger = Ledger
                End If
                Try
                    ' Both branches build the same VOUCHERS:LEDGER collection, with CHILDOF set to
                    ' the escaped name and the same FETCH list. Only the Rb_Custom branch adds a
                    ' date range, read from Dtp_StartDate_Ext and Dtp_EndDate_Ext.
                    If (Rb_TallyGateway.Checked = True) Then
                        ' This request carries no SVFROMDATE or SVTODATE. The ledger goes between
                        ' literal double quotes inside CHILDOF, so "A &amp; B" gives <CHILDOF>"A
                        ' &amp; B"</CHILDOF>.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf (Rb_Custom.Checked = True) Then
                        ' Each date is written as Day/Month/Year with no zero padding and wrapped
                        ' in literal double quotes. Day 5 of month 4 gives "5/4/" followed by the
                        ' four-digit year, all inside the quotes. The text is assembled from the
                        ' integer parts rather than formatted as a date, so the date pattern of
                        ' the machine's culture does not change it.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                    Response_Str = Nothing
                    ' Response_TallyRequest is called with no arguments right after RequestXML is
                    ' set. Any exception from it, or from building the request above, lands in the
                    ' connection handler below, which ends the whole method.
                    Response_Str = Response_TallyRequest()

                    'Replace the special characters enclosing Akshara
                    Try
                        If (Ledger.Contains("&#194;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#264;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#202;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#284;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try

                        ElseIf (Ledger.Contains("&#292;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#206;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#308;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#212;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#348;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#219;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#372;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#374;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#7824;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#226;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#265;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#234;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#285;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#293;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#238;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#309;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#244;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#349;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#251;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#373;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#375;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#7825;")) Then
                            Try
                                Response_Str = Response_Str.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                Response_Str = Response_Str.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            Response_Str = Response_Str.Replace("?", "")

                        End If
                    Catch ex As Exception

                    End Try

                    'Replace the Http views
                    Try
                        ' HttpReplace is called with no arguments, and any exception it raises is
                        ' ignored, so a failure here never stops the ledger.
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' Reached when building the request or Response_TallyRequest throws. The
                    ' message shows ex.Message, and Exit Sub ends the whole run, so ledgers ticked
                    ' after this one are not requested and nothing is exported.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                'End of the Series of Telly Request

                Try
                    ' HttpReplace is called a second time for every ledger, after the connection
                    ' block, and again any failure is ignored.
                    HttpReplace()
                Catch ex As Exception

                End Try

                ' The bar is stopped after each ledger's request. The status line then switches to
                ' naming the current ledger while its reply is parsed.
                EndProgressBar()

                ' Shows the escaped name, so a ledger "A & B" appears as "A &amp; B".
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")


                ' In Visual Basic, a string compared with = Nothing is also true for "". So an
                ' empty reply, as well as a missing one, ends the method at once: remaining
                ' ledgers are skipped and no sheet is created, not even the "No Records Found"
                ' one.
                If (Response_Str = Nothing) Then
                    EndProgressBar()
                    Exit Sub
                End If
                Try

                    Dim input As String = Response_Str
                    ' Encoded line breaks and &quot; are removed from the raw text before parsing,
                    ' so narrations lose their line breaks and quotation marks instead of carrying
                    ' them as characters. The CR LF pair is listed first so it is removed as one
                    ' match.
                    Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = pattern.Replace(input, "")
                    Response_Str = result
                Catch ex As Exception

                End Try

                Try
                    ' XML 1.0 does not allow control characters below 0x20 other than tab, line
                    ' feed and carriage return, so XmlDocument.Load would reject a reply
                    ' containing ChrW(5). Swapping it for a space lets the parse go ahead. The New
                    ' String(New Char(){...}) form builds the one-character search string for
                    ' Replace.
                    Response_Str = Response_Str.Replace(New String(New Char() {CChar(ChrW(5))}), " ")
                Catch ex As Exception

                End Try

                Try
                    XMLResponse = New XmlDocument()

                    ' The reply is parsed straight from memory first. If that fails, GetNewXMLFile
                    ' is given the same text and the document is loaded from test_Db.XML under
                    ' pfFolderPath. If that load fails too, the exception reaches the handler
                    ' closing this block, and only this ledger's vouchers are lost.
                    Try
                        XMLResponse.Load(New StringReader(Response_Str))
                    Catch ex As Exception
                        GetNewXMLFile(Response_Str)
                        XMLResponse.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try


                    ' The XPath is absolute, so only VOUCHER elements directly under
                    ' ENVELOPE/BODY/DATA/COLLECTION are read. A reply with another layout gives an
                    ' empty list and adds no rows for this ledger.
                    ResponseXML = XMLResponse.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each node As XmlNode In ResponseXML
                        'get values of node
                        Dim strdate As String = ""
                        Dim vouchertype As String = ""
                        Dim vouchernumber As String = ""
                        Dim partyname As String = ""
                        Dim narration As String = Nothing
                        Dim trnsdate As String = Nothing
                        Dim isoption As String = "NO"


                        ' LedgerNameContainsGST and its count are class fields reset for each
                        ' voucher. Every ledger line read below appends "name , " and adds one, so
                        ' after a voucher with lines A and B they hold "A , B , " and 2. Lines
                        ' whose LEDGERNAME is missing add nothing.
                        LedgerNameContainsGST = Nothing
                        LedgerNameContainsGST_Count = 0

                        Try
                            ' These reads share one Try and run in order, so the first missing
                            ' element stops the rest. Without DATE, VOUCHERTYPENAME is never read
                            ' and the voucher is not tested for Attendance. Without VOUCHERNUMBER
                            ' or ISOPTIONAL, the number stays blank or unprefixed.
                            strdate = node.SelectSingleNode("DATE").InnerText
                            vouchertype = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Attendance vouchers are dropped before any row is added;
                                ' Continue For moves straight to the next VOUCHER node.
                                If (vouchertype = "Attendance") Then Continue For
                            Catch ex As Exception

                            End Try
                            vouchernumber = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                            isoption = node.SelectSingleNode("ISOPTIONAL").InnerText
                            ' LCase on both sides makes the test case-insensitive, so "Yes", "YES"
                            ' and "yes" all prefix the number; "12" becomes "(Optional) 12".
                            If (LCase(isoption) = LCase("Yes")) Then
                                vouchernumber = "(Optional) " & vouchernumber
                            End If
                        Catch ex As Exception

                        End Try

                        Try
                            ' PARTYNAME and NARRATION each get their own Try, so a missing one
                            ' leaves only that cell empty.
                            partyname = node.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            narration = node.SelectSingleNode("NARRATION").InnerText
                            narration = narration.Replace("&#13;&#10;", "")
                        Catch ex As Exception

                        End Try


                        Try
                            If (strdate IsNot Nothing AndAlso strdate <> "") Then
                                ' DATE is read as eight characters: year, then month, then day.
                                ' Characters 6–7, 4–5 and 0–3 give, for example, CDate("15/04/" &
                                ' year). That CDate call only acts as a check, because its result
                                ' is overwritten at once by "15 " & getMonthName("04") & " " &
                                ' year, built from the same parts.
                                trnsdate = CDate(strdate.Substring(6, 2) & "/" & strdate.Substring(4, 2) & "/" & strdate.Substring(0, 4))
                                trnsdate = strdate.Substring(6, 2) & " " & getMonthName(strdate.Substring(4, 2)) & " " & strdate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' When CDate rejects the text, for instance on a culture that reads
                            ' day and month the other way round, the same display string is built
                            ' here, so both paths give the same result. If DATE is shorter than
                            ' eight characters, Substring throws again here. That exception
                            ' abandons all remaining vouchers of this ledger through the handler
                            ' around the parse.
                            trnsdate = strdate.Substring(6, 2) & " " & getMonthName(strdate.Substring(4, 2)) & " " & strdate.Substring(0, 4)
                        End Try

                        Try
                            DGV_DisplayExt.Refresh()
                            ' Setting ColumnCount to 8 before every row makes sure cells 0 to 7
                            ' exist when the row is filled. If the grid refuses the change, the
                            ' error is ignored and the row is added anyway.
                            DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception

                        End Try

                        ' Row layout: 0 date, 1 ledger name, 2 voucher type, 3 voucher number, 4
                        ' amount that had a minus sign, 5 amount without one, 6 party, 7
                        ' narration. The row just added is reached as RowCount - 1. Cells 1, 4 and
                        ' 5 are filled by the voucher's first ledger line below.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = trnsdate
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vouchertype
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vouchernumber
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = partyname
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(7).Value = narration


                        'get values of child node LEDGERENTRIES.LIST
                        Dim childNodeList As XmlNodeList
                        ' leginc counts ledger lines across all three lists of this voucher, not
                        ' per list. The first line found in any of them fills the row added above,
                        ' and each later line, from whichever list, gets a new row. A voucher with
                        ' no lines keeps a single row with no ledger name or amount.
                        Dim leginc As Integer = 0
                        ' LEDGERENTRIES.LIST is read first, then ALLLEDGERENTRIES.LIST, then the
                        ' inventory allocations, and that order decides which line shares the
                        ' voucher's first row.
                        childNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                        For Each childNode As XmlNode In childNodeList
                            'get values of node
                            If (leginc = 0) Then
                                Dim ledname As String = ""
                                Dim amt As String = ""

                                ' If LEDGERNAME is missing, the throw skips the count and the
                                ' AMOUNT read alike, leaving both as "", so the row shows a blank
                                ' name and an empty string in cell 5. If only AMOUNT is missing,
                                ' the name is kept and cell 5 is again blank.
                                Try
                                    ledname = childNode.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerNameContainsGST = LedgerNameContainsGST & ledname & " , "
                                    LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                    amt = childNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledname
                                ' The sign decides the column. Any '-' in the text sends the value
                                ' to cell 4 with the sign stripped; otherwise it goes to cell 5 as
                                ' it is. "-1250.00" gives 1250.00 in cell 4, and "1250.00" gives
                                ' 1250.00 in cell 5.
                                If (amt.Contains("-")) Then
                                    If (amt.Contains("=")) Then
                                        ' Text containing '=' keeps only the part after the first
                                        ' '='. For "x=-₹ 1,250.00", arr(1) is "-₹ 1,250.00", and
                                        ' removing "-₹ " leaves "1,250.00"; the comma goes in the
                                        ' clean-up pass after the loop. The positive branch
                                        ' removes " ₹ ", with a space on each side.
                                        Dim arr = amt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = arr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amt.Replace("-", "")
                                    End If
                                Else
                                    If (amt.Contains("=")) Then
                                        Dim arr = amt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = arr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amt
                                    End If
                                End If
                            Else

                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 8
                                Catch ex As Exception

                                End Try

                                ' Each later line gets a row of its own that repeats date, type,
                                ' number and party. The narration is written only on the voucher's
                                ' first row, so filtering the sheet by narration shows just that
                                ' row.
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = trnsdate
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vouchertype
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vouchernumber
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = partyname
                                Dim ledname As String = ""
                                Dim amt As String = ""
                                Try
                                    ledname = childNode.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerNameContainsGST = LedgerNameContainsGST & ledname & " , "
                                    LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                    amt = childNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledname
                                If (amt.Contains("-")) Then
                                    If (amt.Contains("=")) Then
                                        Dim arr = amt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = arr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amt.Replace("-", "")
                                    End If
                                Else
                                    If (amt.Contains("=")) Then
                                        Dim arr = amt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = arr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amt
                                    End If
                                End If
                            End If

                            ' leginc is incremented even when LEDGERNAME or AMOUNT was missing, so
                            ' such a line still takes the first row or a row of its own.
                            leginc = leginc + 1
                        Next

                        'get values of child node ALLLEDGERENTRIES.LIST
                        Try
                            Dim allchildNodeList As XmlNodeList
                            ' ALLLEDGERENTRIES.LIST, the list named in the request's FETCH, is
                            ' handled the same way as above. Because leginc carries over, its
                            ' first line goes into the voucher's first row only when
                            ' LEDGERENTRIES.LIST had none.
                            allchildNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each allchildNode As XmlNode In allchildNodeList
                                'get values of node
                                If (leginc = 0) Then
                                    Dim ledname As String = ""
                                    Dim amt As String = ""
                                    Try
                                        ledname = allchildNode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST = LedgerNameContainsGST & ledname & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                        amt = allchildNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledname
                                    If (amt.Contains("-")) Then
                                        If (amt.Contains("=")) Then
                                            Dim arr = amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = arr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amt.Replace("-", "")
                                        End If
                                    Else
                                        If (amt.Contains("=")) Then
                                            Dim arr = amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = arr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amt
                                        End If
                                    End If
                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = trnsdate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vouchertype
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vouchernumber
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = partyname
                                    Dim ledname As String = ""
                                    Dim amt As String = ""
                                    Try
                                        ledname = allchildNode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST = LedgerNameContainsGST & ledname & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                        amt = allchildNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledname
                                    If (amt.Contains("-")) Then
                                        If (amt.Contains("=")) Then
                                            Dim arr = amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = arr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amt.Replace("-", "")
                                        End If
                                    Else
                                        If (amt.Contains("=")) Then
                                            Dim arr = amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = arr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amt
                                        End If
                                    End If
                                End If

                                leginc = leginc + 1
                            Next
                        Catch ex As Exception

                        End Try


                        'ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST
                        Try
                            Dim allchildNodeList As XmlNodeList
                            ' The relative path reaches ACCOUNTINGALLOCATIONS.LIST inside every
                            ' ALLINVENTORYENTRIES.LIST of the voucher. A voucher with two
                            ' inventory entries of one allocation each therefore adds two lines
                            ' here.
                            allchildNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each allchildNode As XmlNode In allchildNodeList
                                'get values of node
                                If (leginc = 0) Then
                                    Dim ledname As String = ""
                                    Dim amt As String = ""
                                    Try
                                        ledname = allchildNode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST = LedgerNameContainsGST & ledname & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                        amt = allchildNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledname
                                    If (amt.Contains("-")) Then
                                        If (amt.Contains("=")) Then
                                            Dim arr = amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = arr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amt.Replace("-", "")
                                        End If
                                    Else
                                        If (amt.Contains("=")) Then
                                            Dim arr = amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = arr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amt
                                        End If
                                    End If
                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = trnsdate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vouchertype
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vouchernumber
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = partyname
                                    Dim ledname As String = ""
                                    Dim amt As String = ""
                                    Try
                                        ledname = allchildNode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST = LedgerNameContainsGST & ledname & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                        amt = allchildNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledname
                                    If (amt.Contains("-")) Then
                                        If (amt.Contains("=")) Then
                                            Dim arr = amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = arr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amt.Replace("-", "")
                                        End If
                                    Else
                                        If (amt.Contains("=")) Then
                                            Dim arr = amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = arr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amt
                                        End If
                                    End If
                                End If

                                leginc = leginc + 1
                            Next
                        Catch ex As Exception

                        End Try

                    Next
                Catch ex As Exception

                End Try
            Next

            'Convert amount columns into values
            Try
                ' This pass runs once, over the rows from every ledger together. Each amount cell
                ' is reduced to digits and '.', so "1,250.00" becomes "1250.00" and "₹ 99" becomes
                ' "99"; a value with two dots keeps both. An empty string counts as Nothing in the
                ' <> test and is written back unchanged.
                For i = 0 To DGV_DisplayExt.Rows.Count - 1
                    If (DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing) Then
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        Dim zz = CStr(DGV_DisplayExt.Rows(i).Cells(4).Value)
                        If (zz <> Nothing) Then
                            ' For Each walks the string as it was when the loop began, even though
                            ' zz is reassigned inside. Each Replace removes every copy of that
                            ' character, so when a later copy comes round the Replace finds
                            ' nothing.
                            For Each c As Char In zz
                                Select Case c
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        ' Do nothing...
                                    Case Else
                                        zz = zz.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(4).Value = zz

                    End If

                    ' After the routing above, cell 5 never holds a '-', so only the character
                    ' filter is applied here.
                    If (DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing) Then
                        Dim zz2 = CStr(DGV_DisplayExt.Rows(i).Cells(5).Value)
                        If (zz2 <> Nothing) Then
                            For Each c As Char In zz2
                                Select Case c
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        ' Do nothing...
                                    Case Else
                                        zz2 = zz2.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(5).Value = zz2

                    End If
                Next
            Catch ex As Exception

            End Try
            ' This alignment affects only the form's grid; the Excel sheet gets its own alignment
            ' after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' GFName is a class field that this method sets but does not read.
            GFName = "DayBook_Extract"

            ''Export to Excel Sheet
            If (DGV_DisplayExt.RowCount = 0) Then
                ' With no rows, a sheet holding only a bold "No Records Found" in A1 is created
                ' and the method returns at once. On this path the test_Db.XML deletion, EmpRow,
                ' the Sheet1 deletion and the closing header formatting are all skipped.
                EndProgressBar()
                Dim ws_LedgerName2 As Object
                ' Worksheets.Add with the first argument omitted and the active sheet as the
                ' second places the new sheet after the active one. Excel makes the new sheet
                ' active, which is why the following lines address it as ActiveSheet.
                ws_LedgerName2 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim ColumnNewName2 As String = "Advances4Customers"
                Try
                    ' ListOfSheetNames is given the base name "Advances4Customers", and its result
                    ' is kept in the class field SheetFileName. If either the call or the rename
                    ' fails, the sheet keeps Excel's default name.
                    SheetFileName = ListOfSheetNames(ColumnNewName2)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Text without a leading '=' assigned to FormulaR1C1 is stored as a plain value.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
                Exit Sub
            End If

            Dim ws_LedgerName As Object
            ' The export path adds its sheet after the active one and names it the same way as the
            ' empty case above.
            ws_LedgerName = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim ColumnNewName As String = "Advances4Customers"

            Try
                SheetFileName = ListOfSheetNames(ColumnNewName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception

            End Try

            Try
                ' Delimiters runs before any data is written to the new sheet, and a failure there
                ' is ignored.
                Delimiters()
            Catch ex As Exception

            End Try
            ' Grid column i goes to sheet column i+1. Grid columns 4 and 5 therefore land in E and
            ' F, which later get the Comma style, and column 7 lands in H, which later gets width
            ' 50 and wrapping.
            For i As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_DisplayExt.Columns(i).HeaderText.ToString()
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                ' Range("A1", Missing) is just A1, and EntireRow widens it to all of row 1.
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The grid's cells travel to Excel through the clipboard. EnableWithoutHeaderText
                ' leaves out the headers already written, GetClipboardContent returns
                ' tab-separated text for the selection, and pasting at A3 spreads it across
                ' columns from A. Row 2 stays blank between headers and data, and any text already
                ' on the clipboard is replaced.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                Dim dataObj = DGV_DisplayExt.GetClipboardContent()
                Dim s = TryCast(dataObj.GetData(DataFormats.UnicodeText),
                String)
                Clipboard.SetText(s, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With

            ' releaseObject1 is given only the local worksheet variable; later lines reach the
            ' sheet again through ActiveSheet.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 and then setting FreezePanes keeps row 1, the headers, in view while
            ' scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' Autofit can make long text columns very wide. Any column above 80 is clamped to 80
            ' and switched to wrapped text, so its cells grow in height instead.
            For icount = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, icount + 1).entirecolumn.select
                If (Globals.ThisAddIn.Application.Selection.ColumnWidth > 80) Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, icount + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, icount + 1).select
            Next
            Try
                ' These settings override the left alignment given to column A above. A, D, E and
                ' F end up right-aligned; B, C, G and H end up left-aligned.
                Globals.ThisAddIn.Application.Cells(1, 1).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 2).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 3).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 7).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 8).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                ' E and F hold the two amount columns, and the built-in Comma style shows them
                ' with thousands separators and two decimals.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            EndProgressBar()

            Try
                ' Removes the file that the parse fallback loads, so a later run does not find one
                ' left over. This runs only on the export path, not after an empty grid or an
                ' early exit.
                If (File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")) Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' FreezeHeaderRow is not wrapped in its own Try. A failure there jumps to the outer
            ' handler and skips HormoniseColName.
            FreezeHeaderRow()

            Try
                HormoniseColName()
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Screen updating and alerts are switched back on here only when an exception escapes
            ' the main block. The steps after this Try then run on whichever sheet is active.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

        Try
            ' From here on, each step runs whatever happened above, including after the outer
            ' handler, and each sits in its own Try.
            EmpRow()
        Catch ex As Exception

        End Try

        Try
            ' Column H holds the narration. It is fixed at width 50 with wrapping, so long
            ' narrations wrap instead of widening the column up to the 80 cap.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select()
            Globals.ThisAddIn.Application.Selection.ColumnWidth = 50
            With Globals.ThisAddIn.Application.Selection
                .WrapText = True
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try

        Try
            ' CheckRecordsAvailableOrNot is called with no arguments once the sheet is finished,
            ' and any error it raises is ignored.
            CheckRecordsAvailableOrNot()
        Catch ex As Exception

        End Try

        EndProgressBar()

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' DisplayAlerts is set to False again right before the delete, so Excel does not ask
            ' for confirmation. If the workbook has no sheet named "Sheet1", the error is ignored.
            Globals.ThisAddIn.Application.Sheets("Sheet1").Delete()
        Catch ex As Exception

        End Try

        ' The header-row formatting is applied once more as the last step, on whichever sheet is
        ' active after the deletion and the helper calls above.
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
    End Sub
End Class
