' Extracts the vouchers of every ledger checked on the form for the chosen date range and writes
' them to a new Excel worksheet, one row per ledger entry. For each checked ledger, the name is
' escaped and placed in an XML collection request held in RequestXML. The reply from
' Response_TallyRequest has its accented letters restored and its line-break and quote entities
' removed, and its VOUCHER nodes are parsed into rows of the form's grid DGV_DisplayExt, whose
' amount columns are cleaned once every ledger has been read. The grid is then copied through the
' clipboard onto a sheet added after the current one, formatted, passed to the form's helper
' routines, sorted and given an AutoFilter. The form fields Ledger, RequestXML, GFName and
' SheetFileName carry values between these steps, and Excel screen updating and alerts are
' switched off while the work runs.
Imports System.Data.OleDb
Imports System.Threading.Thread
Imports System.IO
Imports System.IO.Path
Imports System.Data
Imports System.Security.Permissions
Imports System.Xml
Imports Microsoft.Office.Interop.Excel
Imports System.Collections.Generic
Imports WINCER_PF


Partial Public Class Frm_PurchaseRegisters_Columnar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each checked ledger, this builds a collection request for its vouchers within the chosen
    ''' dates and sends it. Each voucher in the reply is turned into one grid row per ledger entry.
    ''' All rows are then pasted into a new worksheet, which is formatted, filtered and sorted.
    ''' </summary>
    Private Sub PurchaseRegistersColumnar()
        ' Declared at method level because it later serves as the row index of the amount cleanup
        ' loop, which runs once after every ledger has been read.
        Dim IntLastrow As Integer
        ' Nothing is shown or switched off before this check, so leaving here needs no cleanup.
        If Chk_SelectLedger.CheckedItems.Count = 0 Then
            ' Only checked items count. An item that is highlighted in the checklist but not
            ' checked does not pass this test.
            MessageBox.Show("Please Enter/ Select a ledger name", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' This first message is replaced for each ledger further down by one that names the ledger
        ' being extracted.
        Call processThread.Show("Extracting the Results...Please wait...")
        ' Screen updating and alerts stay off for the rest of the run, unless an exception or one
        ' of the exits below sets them back.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The outer Try covers the extraction, the grid cleanup and the sheet build. The steps
        ' after its End Try (empty-row and empty-column removal, deleting an empty Sheet1, sorting
        ' and filtering) run whether this block finishes or fails.
        Try
            '------No Dates/Dates-----=
            If Ext_StrDate.Value.Date > Ext_EndDate.Value.Date Then
                ' Only the date parts are compared, so a start and end on the same day pass, and
                ' any time held by either picker plays no part.
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' This method opens its bar with StartProgressBar1. It closes it with EndProgressBar
            ' at several points, including more than once for each ledger.
            StartProgressBar1()

            ' Holds the reply text for the current ledger. It is reassigned for each request and
            ' then edited in place by the character restore and the entity removal before it is
            ' parsed.
            Dim ResponseLedgerGroup As String = Nothing
            ' Both the request and the Ledger text are shared state that each pass of the loop
            ' overwrites.
            RequestXML = Nothing
            '++++Start Chkbox colctn++++++
            For Each itemchecked In Chk_SelectLedger.CheckedItems
                ' Ledger is a form-level field, not a local. The request, the progress message and
                ' the character restore all read it, and after the loop it holds the escaped name
                ' of the last checked ledger.
                Ledger = itemchecked.ToString()
                ' Each check below runs in turn, so a name is escaped for every listed character
                ' it contains. "&", "<" and ">" must become "&amp;", "&lt;" and "&gt;" because the
                ' name is spliced into the XML request as text. A double quote is dropped because
                ' the name sits inside double quotes in CHILDOF. Accented letters are sent as
                ' numeric character references.
                If Ledger.Contains("&") Then
                    ' Ampersands are escaped before anything else. The later steps insert text
                    ' that starts with "&", such as "&lt;" and "&#194;". Running this step after
                    ' them would turn those into "&amp;lt;" and "&amp;#194;".
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' For example, "A<B" becomes "A&lt;B". Replace returns the text unchanged when the
                ' character is absent, so this step needs no Contains check.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                If Ledger.Contains("""") Then
                    Try
                        ' The quote is removed rather than escaped, so "A""B" is requested as
                        ' "AB".
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                ' The capital letters with a circumflex are handled first, then the matching
                ' lowercase ones. Each check is separate, so a name holding both "Ê" and "ê" has
                ' both replaced.
                If Ledger.Contains("Â") Then
                    Try
                        ' Each reference is the decimal code point of its letter. "Â" is U+00C2,
                        ' which is 194, so it becomes "&#194;".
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
                        ' Ẑ lies above U+00FF, so its decimal code point has four digits: U+1E90
                        ' is 7824.
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception
                    End Try
                End If
                ' The lowercase references follow the same rule. For the Latin-1 letters the
                ' lowercase code is 32 above the capital, for example "Ê" 202 and "ê" 234. For the
                ' letters above U+00FF it is one above, for example "Ĉ" 264 and "ĉ" 265.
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
                    ' The dates are sent as day/month/year with no zero padding, each wrapped in
                    ' double quotes. The ledger name is the parent in CHILDOF, which is why the
                    ' escaping above is needed.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE>" & _
                           "<ID>Vouchers of Party</ID></HEADER><BODY>" & _
                           "<DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>" & _
                           "$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Ext_StrDate.Value.Day & "/" & Ext_StrDate.Value.Month & "/" & Ext_StrDate.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Ext_EndDate.Value.Day & "/" & Ext_EndDate.Value.Month & "/" & Ext_EndDate.Value.Year & """</SVTODATE>" & _
                           "</STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ResponseLedgerGroup = Nothing
                    ' Response_TallyRequest takes no arguments. The request built just above is
                    ' placed in RequestXML before the call, and the reply comes back as a single
                    ' string.
                    ResponseLedgerGroup = Response_TallyRequest()

                    Try
                        ' The reply is restored only for the first escaped character found in the
                        ' request name. Where the ledger name appears in the reply with "?" in
                        ' place of that character, the character is put back. Every U+FFFD
                        ' replacement character in the whole reply also becomes that character.
                        ' When no escaped character was sent, every "?" in the reply is removed
                        ' instead.
                        If Ledger.Contains("&#194;") Then
                            Try
                                ' For example, the ledger "Âb" is sent as "&#194;b". This step
                                ' then replaces every "?b" in the reply with "Âb". Any "&amp;",
                                ' "&lt;" or "&gt;" in the sent name stays in both the search text
                                ' and the replacement.
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#194;", "?"), Ledger.Replace("&#194;", "Â"))
                            Catch ex As Exception
                            End Try
                            Try
                                ' This step runs over the whole reply, so a U+FFFD in a narration
                                ' or in another ledger's name also becomes "Â", whatever character
                                ' it stood for.
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            ' Only one branch runs for each ledger, in the order written, with
                            ' capitals first. For a name holding both "Ĉ" and "ĉ" this branch is
                            ' taken, and the replacement for "ĉ" is never tried.
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#264;", "?"), Ledger.Replace("&#264;", "Ĉ"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#202;", "?"), Ledger.Replace("&#202;", "Ê"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#284;", "?"), Ledger.Replace("&#284;", "Ĝ"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#292;", "?"), Ledger.Replace("&#292;", "Ĥ"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#206;", "?"), Ledger.Replace("&#206;", "Î"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#308;", "?"), Ledger.Replace("&#308;", "Ĵ"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#212;", "?"), Ledger.Replace("&#212;", "Ô"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#348;", "?"), Ledger.Replace("&#348;", "Ŝ"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#219;", "?"), Ledger.Replace("&#219;", "Û"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#372;", "?"), Ledger.Replace("&#372;", "Ŵ"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#374;", "?"), Ledger.Replace("&#374;", "Ŷ"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#7824;", "?"), Ledger.Replace("&#7824;", "Ẑ"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#226;", "?"), Ledger.Replace("&#226;", "â"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#265;", "?"), Ledger.Replace("&#265;", "ĉ"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                ' For example, "Rêve" is sent as "R&#234;ve". No earlier branch
                                ' matches, so here every "R?ve" in the reply becomes "Rêve", and
                                ' every U+FFFD in the reply becomes "ê".
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#234;", "?"), Ledger.Replace("&#234;", "ê"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#285;", "?"), Ledger.Replace("&#285;", "ĝ"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#293;", "?"), Ledger.Replace("&#293;", "ĥ"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#238;", "?"), Ledger.Replace("&#238;", "î"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#309;", "?"), Ledger.Replace("&#309;", "ĵ"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#244;", "?"), Ledger.Replace("&#244;", "ô"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#349;", "?"), Ledger.Replace("&#349;", "ŝ"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#251;", "?"), Ledger.Replace("&#251;", "û"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#373;", "?"), Ledger.Replace("&#373;", "ŵ"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#375;", "?"), Ledger.Replace("&#375;", "ŷ"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace(Ledger.Replace("&#7825;", "?"), Ledger.Replace("&#7825;", "ẑ"))
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseLedgerGroup = ResponseLedgerGroup.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ' When the name holds none of the listed references, every "?"
                            ' anywhere in the reply is deleted, in voucher text as well as in
                            ' names. A narration "Paid?" becomes "Paid".
                            ResponseLedgerGroup = ResponseLedgerGroup.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' HttpReplace takes no arguments and is called again right after this Try,
                        ' so it runs twice for every ledger whose request succeeded.
                        Call HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' Only failures while building the request or calling Response_TallyRequest
                    ' reach here, because the character restore and HttpReplace have their own
                    ' Catch blocks. The run ends for all ledgers. ScreenUpdating is restored here
                    ' but DisplayAlerts is not.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    Call HttpReplace()
                Catch ex As Exception
                End Try
                ' EndProgressBar is called here for every ledger, and once more on the skip path
                ' just below.
                Call EndProgressBar()
                ' The message shows the name as sent, so escaped characters appear in their
                ' encoded form.
                Call processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' In Visual Basic an empty string also equals Nothing, so an empty reply is
                ' skipped here too. The run moves on to the next checked ledger, and rows
                ' collected for earlier ledgers are kept.
                If ResponseLedgerGroup = Nothing Then
                    Call EndProgressBar()
                    ' The colon joins two statements on one line, so Continue For and End If
                    ' belong to the same If block, and the loop moves to the next checked ledger.
                    Continue For : End If
                Try
                    Dim sb_New As String = ResponseLedgerGroup
                    ' Entity-encoded carriage returns, line feeds and quotes are removed from the
                    ' raw text before parsing. After this, no narration or name in the grid
                    ' carries a line break or a quote from the reply.
                    Dim rx_new As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                    Dim new_str As String = rx_new.Replace(sb_New, "")
                    ' If the replace throws, the Catch keeps the reply unchanged and parsing still
                    ' goes ahead.
                    ResponseLedgerGroup = new_str
                Catch ex As Exception
                End Try
                Try
                    ' A new document is created for each ledger, so nodes from an earlier reply
                    ' are never read again.
                    Dim xmlP As New Xml.XmlDocument()
                    ' If the text does not parse, GetNewXMLFile is given the reply, and the
                    ' document is then read from test_Db.XML under pfFolderPath. That file is
                    ' deleted once the sheet is built.
                    Try
                        ' Loading from a StringReader parses the reply text directly. Any parse
                        ' error drops to the file-based fallback in the Catch.
                        xmlP.Load(New StringReader(ResponseLedgerGroup))
                    Catch ex As Exception
                        Call GetNewXMLFile(ResponseLedgerGroup)
                        ' If this load also fails, the exception leaves the inner Catch and
                        ' reaches the Catch around the whole parse. That ledger adds no rows, and
                        ' the loop moves to the next ledger.
                        xmlP.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' The XPath is absolute. A reply with any other shape gives an empty list,
                    ' which silently adds no rows for that ledger.
                    Dim xnList As XmlNodeList = xmlP.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each xn As XmlNode In xnList
                        Dim TransDate As String = ""
                        Dim VoucherType As String = ""
                        Dim InvNumber As String = ""
                        Dim FormatedDate As String = Nothing
                        ' OptionalVch starts as "NO", so a voucher whose ISOPTIONAL node cannot be
                        ' read is treated as not optional.
                        Dim OptionalVch As String = "NO"
                        ' The fields are read in order inside one Try. A missing node stops the
                        ' reads that follow it: for example, a voucher without ISOPTIONAL keeps
                        ' its number but gets no "(Optional) " prefix. Attendance vouchers are
                        ' skipped before any grid row is added.
                        Try
                            ' DATE and VOUCHERTYPENAME are direct children of the VOUCHER node. If
                            ' DATE is missing, the exception skips every later read, so the
                            ' voucher still gets a row, with an empty type and number.
                            TransDate = xn.SelectSingleNode("DATE").InnerText
                            VoucherType = xn.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                If VoucherType = "Attendance" Then
                                    ' Continue For applies to the innermost loop, the one over
                                    ' VOUCHER nodes. Only this voucher is skipped, and the other
                                    ' vouchers of the ledger are still read. The comparison is
                                    ' case-sensitive.
                                    Continue For
                                End If
                            Catch ex As Exception
                            End Try
                            InvNumber = xn.SelectSingleNode("VOUCHERNUMBER").InnerText
                            ' The ISOPTIONAL value is compared without regard to case.
                            OptionalVch = xn.SelectSingleNode("ISOPTIONAL").InnerText
                            ' "yes", "YES" and "Yes" all match. For example, the number "12"
                            ' becomes "(Optional) 12".
                            If LCase(OptionalVch) = LCase("Yes") Then
                                InvNumber = "(Optional) " & InvNumber
                            End If

                        Catch ex As Exception

                        End Try
                        Try
                            ' A date shorter than eight characters, including the empty text left
                            ' by a failed read, is not formatted. FormatedDate stays Nothing and
                            ' the date cell is left blank.
                            If TransDate IsNot Nothing AndAlso TransDate.Length >= 8 Then
                                ' TransDate is expected as YYYYMMDD. Characters 6-7 are the day,
                                ' 4-5 the month and 0-3 the year, so the cell gets "DD <month
                                ' name> YYYY". The Catch builds the same text, which means the
                                ' result does not depend on whether CDate accepts the value.
                                FormatedDate = CDate(TransDate.Substring(6, 2) & "/" & TransDate.Substring(4, 2) & "/" & TransDate.Substring(0, 4))
                                FormatedDate = TransDate.Substring(6, 2) & " " & getMonthName(TransDate.Substring(4, 2)) & " " & TransDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' If getMonthName throws here as well, the exception escapes this
                            ' Catch and is caught around the whole parse, so this voucher and
                            ' every later voucher of the ledger add no rows.
                            FormatedDate = TransDate.Substring(6, 2) & " " & getMonthName(TransDate.Substring(4, 2)) & " " & TransDate.Substring(0, 4)
                        End Try
                        Try
                            DGV_DisplayExt.Refresh()
                            ' The grid is forced to six columns before each row is added. Indexes
                            ' 0 to 5 are written below: 0 is the date, 1 the ledger, 2 the voucher
                            ' type, 3 the number, 4 the negative amounts and 5 the other amounts.
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception
                        End Try
                        ' This row holds the voucher's date, type and number. Its ledger and
                        ' amount cells stay empty until the first entry from any of the three
                        ' lists below fills them.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = FormatedDate
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                        ' InvNumber already carries the "(Optional) " prefix for an optional
                        ' voucher, so every row of that voucher shows it.
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = InvNumber

                        ' Only the direct LEDGERENTRIES.LIST children of the voucher are read
                        ' here. Allocations nested under inventory lines are reached only by the
                        ' path further down.
                        Dim xyz As XmlNodeList = xn.SelectNodes("LEDGERENTRIES.LIST")
                        ' This declaration has an initializer inside the voucher loop, so the
                        ' counter resets to 0 for each voucher. It counts entries from all three
                        ' lists together.
                        Dim incr As Integer = 0
                        For Each abc As XmlNode In xyz
                            ' The first entry found for a voucher, from any of the three lists,
                            ' fills the row added for that voucher above. Every later entry adds
                            ' its own row that repeats the date, voucher type and number. The
                            ' counter carries over into the ALLLEDGERENTRIES and
                            ' inventory-allocation loops, so once one list has supplied an entry,
                            ' every entry in the later lists gets a new row. A voucher with no
                            ' entries in any list keeps one row with an empty ledger and no
                            ' amount.
                            If incr = 0 Then
                                Dim LedgerName As String = ""
                                Dim AmountDr As String = ""
                                Try
                                    ' If LEDGERNAME is missing, both values stay "". If only
                                    ' AMOUNT is missing, the name is kept and the amount stays "",
                                    ' which then goes to column 5 as empty text.
                                    LedgerName = abc.SelectSingleNode("LEDGERNAME").InnerText
                                    AmountDr = abc.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                ' A minus sign anywhere in the amount text sends it to grid column
                                ' 4, and anything else goes to column 5. When the text holds "=",
                                ' only the part after the first "=" is kept. For example, "X = -₹
                                ' 250.00" splits to " -₹ 250.00", and removing "-₹ " leaves "
                                ' 250.00". The cleanup loop after all ledgers are read later trims
                                ' this to "250.00".
                                If AmountDr.Contains("-") Then
                                    If AmountDr.Contains("=") Then
                                        Dim CrSP As String()
                                        CrSP = AmountDr.Split("=")
                                        ' Split cuts at every "=". Index 1 is the text between the
                                        ' first and the second "=", so anything after a second "="
                                        ' is dropped.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = CrSP(1).Replace("-₹ ", "")
                                    Else
                                        ' Without "=", every minus sign is removed. For example,
                                        ' "-1250.00" becomes "1250.00".
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmountDr.Replace("-", "")
                                    End If
                                Else
                                    If AmountDr.Contains("=") Then
                                        Dim DrSP As String()
                                        DrSP = AmountDr.Split("=")
                                        ' Only " ₹ " with a space on each side is removed. The
                                        ' cleanup loop later strips any currency marks, spaces or
                                        ' commas that are left.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = DrSP(1).Replace(" ₹ ", "")
                                    Else
                                        ' A positive amount without "=" is stored exactly as it
                                        ' came. For example, "1,250.00" keeps its comma until the
                                        ' cleanup loop.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmountDr
                                    End If
                                End If
                            Else
                                ' Every later entry takes this branch: a new row repeating the
                                ' voucher's date, type and number, then the same ledger and amount
                                ' handling as the first row. The Else branches of the other two
                                ' lists follow the same pattern.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = FormatedDate
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = InvNumber

                                Dim LedgerName As String = ""
                                Dim AmountDr As String = ""
                                Try
                                    LedgerName = abc.SelectSingleNode("LEDGERNAME").InnerText
                                    AmountDr = abc.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                If AmountDr.Contains("-") Then
                                    If AmountDr.Contains("=") Then
                                        Dim CrSP As String()
                                        CrSP = AmountDr.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = CrSP(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmountDr.Replace("-", "")
                                    End If
                                Else
                                    If AmountDr.Contains("=") Then
                                        Dim DrSP As String()
                                        DrSP = AmountDr.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = DrSP(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmountDr
                                    End If
                                End If
                            End If
                            ' For example, with two LEDGERENTRIES.LIST entries and one
                            ' ALLLEDGERENTRIES.LIST entry, the counter is 2 when the second list
                            ' starts, so the voucher ends with three rows.
                            incr = incr + 1
                        Next
                        Try
                            ' A failure in this Try ends the rest of this list for the voucher,
                            ' but the inventory allocations below are still read.
                            Dim ItemNodes As XmlNodeList = xn.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each items As XmlNode In ItemNodes
                                If incr = 0 Then
                                    Dim aallitemName As String = ""
                                    Dim aallitemDr As String = ""
                                    Try
                                        aallitemName = items.SelectSingleNode("LEDGERNAME").InnerText
                                        aallitemDr = items.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    ' This list fills the voucher's first row only when
                                    ' LEDGERENTRIES.LIST had no entries, because only then is the
                                    ' counter still 0.
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = aallitemName
                                    If aallitemDr.Contains("-") Then
                                        If aallitemDr.Contains("=") Then
                                            Dim CrSP As String()
                                            CrSP = aallitemDr.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = CrSP(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = aallitemDr.Replace("-", "")
                                        End If
                                    Else
                                        If aallitemDr.Contains("=") Then
                                            Dim DrSP As String()
                                            DrSP = aallitemDr.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = DrSP(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = aallitemDr
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = FormatedDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = InvNumber

                                    Dim aallitemName As String = ""
                                    Dim aallitemDr As String = ""
                                    Try
                                        aallitemName = items.SelectSingleNode("LEDGERNAME").InnerText
                                        aallitemDr = items.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = aallitemName
                                    If aallitemDr.Contains("-") Then
                                        If aallitemDr.Contains("=") Then
                                            Dim CrSP As String()
                                            CrSP = aallitemDr.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = CrSP(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = aallitemDr.Replace("-", "")
                                        End If
                                    Else
                                        If aallitemDr.Contains("=") Then
                                            Dim DrSP As String()
                                            DrSP = aallitemDr.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = DrSP(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = aallitemDr
                                        End If
                                    End If
                                End If
                                incr = incr + 1
                            Next
                        Catch ex As Exception

                        End Try


                        Try
                            ' The path goes from each ALLINVENTORYENTRIES.LIST child into its
                            ' ACCOUNTINGALLOCATIONS.LIST children, so the allocations of every
                            ' inventory line are collected in document order.
                            Dim InvItemNodes As XmlNodeList = xn.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each InvItems As XmlNode In InvItemNodes
                                If incr = 0 Then
                                    Dim AllItems As String = ""
                                    Dim AllItemDr As String = ""
                                    Try
                                        AllItems = InvItems.SelectSingleNode("LEDGERNAME").InnerText
                                        AllItemDr = InvItems.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    ' Allocation entries fill the voucher's first row only when
                                    ' neither ledger list had any entries.
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = AllItems
                                    If AllItemDr.Contains("-") Then
                                        If AllItemDr.Contains("=") Then
                                            Dim CrSP As String()
                                            CrSP = AllItemDr.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = CrSP(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AllItemDr.Replace("-", "")
                                        End If
                                    Else
                                        If AllItemDr.Contains("=") Then
                                            Dim DrSP As String()
                                            DrSP = AllItemDr.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = DrSP(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AllItemDr
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = FormatedDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = InvNumber

                                    Dim AllItems As String = ""
                                    Dim AllItemDr As String = ""
                                    Try
                                        AllItems = InvItems.SelectSingleNode("LEDGERNAME").InnerText
                                        AllItemDr = InvItems.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = AllItems
                                    If AllItemDr.Contains("-") Then
                                        If AllItemDr.Contains("=") Then
                                            Dim CrSP As String()
                                            CrSP = AllItemDr.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = CrSP(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AllItemDr.Replace("-", "")
                                        End If
                                    Else
                                        If AllItemDr.Contains("=") Then
                                            Dim DrSP As String()
                                            DrSP = AllItemDr.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = DrSP(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AllItemDr
                                        End If
                                    End If
                                End If
                                incr = incr + 1
                            Next
                        Catch ex As Exception
                        End Try
                     Next
                Catch ex As Exception
                End Try
            Next
            Try
                ' This runs once, after every ledger has been read, so it covers the rows from all
                ' ledgers together.
                For IntLastrow = 0 To DGV_DisplayExt.Rows.Count - 1
                    ' Cells never written are skipped here. A cell given "" still enters this
                    ' block, and the inner test then passes it over.
                    If DGV_DisplayExt.Rows(IntLastrow).Cells(4).Value IsNot Nothing Then

                        ' Only column 4 has the minus sign removed here. Column 5 loses any minus
                        ' sign through the character filter below.
                        DGV_DisplayExt.Rows(IntLastrow).Cells(4).Value = DGV_DisplayExt.Rows(IntLastrow).Cells(4).Value.ToString.Replace("-", "")
                        Dim amountperticular As String = DGV_DisplayExt.Rows(IntLastrow).Cells(4).Value


                        ' In Visual Basic "" equals Nothing, so an empty amount skips the filter
                        ' and is written back unchanged.
                        If amountperticular <> Nothing Then
                            ' Keeps only digits and the decimal point, which removes grouping
                            ' commas, spaces, currency signs and any minus sign. For example,
                            ' "1,23,456.50" becomes "123456.50". The For Each walks the string as
                            ' it was when the loop started, so the Replace calls inside it do not
                            ' disturb the loop.
                            For Each c As Char In amountperticular
                                If c <> "."c AndAlso Not (c >= "0"c AndAlso c <= "9"c) Then
                                    amountperticular = amountperticular.Replace(c, String.Empty)
                                End If
                            Next
                        End If
                        ' The cleaned value is stored back in the grid as a String.
                        DGV_DisplayExt.Rows(IntLastrow).Cells(4).Value = amountperticular
                    End If
                    If DGV_DisplayExt.Rows(IntLastrow).Cells(5).Value IsNot Nothing Then
                        Dim amountperticular As String = DGV_DisplayExt.Rows(IntLastrow).Cells(5).Value


                        If amountperticular <> Nothing Then
                            For Each c As Char In amountperticular
                                If c <> "."c AndAlso Not (c >= "0"c AndAlso c <= "9"c) Then
                                    amountperticular = amountperticular.Replace(c, String.Empty)
                                End If
                            Next
                        End If
                        DGV_DisplayExt.Rows(IntLastrow).Cells(5).Value = amountperticular
                    End If
                Next

            Catch ex As Exception
            End Try
            ' The right alignment applies only to the grid. The sheet alignment is set separately
            ' below.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' GFName is a form-level field. It is used both in the no-records message and as the
            ' requested sheet name.
            GFName = "PurcReg_Extract"
            ' When no ledger returned a usable voucher, no sheet is added and screen updating is
            ' restored.
            If DGV_DisplayExt.RowCount = 0 Then
                Call EndProgressBar()
                MessageBox.Show(GFName & ": No Records meet the Criteria. Please verify whether Ledgernames contains extra spaces & If there remove from ledgernames in tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            ' Add takes Before and After. Passing only After puts the new sheet right after the
            ' current sheet, and the new sheet becomes the active sheet. Every later ActiveSheet
            ' call in this method relies on that.
            Dim workSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetName As String
            SheetName = GFName
            Try
                ' If naming fails, the sheet keeps the name Excel gave it. The rest of the method
                ' works through ActiveSheet, not by name.
                SheetFileName = ListOfSheetNames(SheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try
            Try
                ' Any error from this call is ignored, so the header writing and the paste below
                ' run either way.
                Call GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            ' Add column headers for the DataGridView to the range.
            For iColumn As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                ' Excel cells are 1-based, so grid column 0 goes to column A. Row 1 gets one
                ' header cell for each grid column, six in all after the ColumnCount settings
                ' above.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iColumn + 1) = DGV_DisplayExt.Columns(iColumn).HeaderText.ToString
            Next iColumn
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.Font.Bold = True
            ' The header text is left out of the clipboard because the headers are written to row
            ' 1 separately. The copy is tab-separated text that Excel splits into cells on paste.
            DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            ' Select and copy all cells.
            DGV_DisplayExt.SelectAll()

            ' Place the clipboard text into the Range.
            Dim st As String = TryCast(DGV_DisplayExt.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
            ' This replaces whatever the user had on the clipboard.
            Clipboard.SetText(st, TextDataFormat.UnicodeText)
            ' Pasting at A3 leaves row 2 empty between the headers and the data.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
            ' Paste puts the tab-separated text at the selection, starting at A3, with one grid
            ' row per sheet row and one grid column per sheet column.
            Globals.ThisAddIn.Application.ActiveSheet.Paste()

            ' From here on the sheet is reached only through ActiveSheet, not through workSheet.
            releaseObject1(workSheet)

            ' ColorIndex takes a palette index, not an RGB value.
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' Column A is set to right alignment in the formatting block further down, which runs
            ' later and overrides this.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft


            ' Selecting row 2 and then freezing panes keeps row 1, the headers, fixed while
            ' scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                .VerticalAlignment = XlVAlign.xlVAlignCenter
            End With
            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow
                .HorizontalAlignment = XlHAlign.xlHAlignCenter
            End With
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Each column is fitted first, then capped at width 80 with wrapping turned on. This
            ' stops long ledger names or narrations from making the sheet too wide.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                'Autofit the next column
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                ' UsedRange.columns.count is read once, when the For starts. A column fitted wider
                ' than 80 is capped, and narrower columns keep their fitted width without
                ' wrapping.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    ' Wrapping is turned on only for capped columns, so their long text runs onto
                    ' more lines instead of being cut off at the cell edge.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next

            Try
                ' Format row and cells for display.

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Starting from A2 and taking its entire column right-aligns all of column A, the
                ' header cell included. Columns D, E and F follow. The header row is centered
                ' again at the end of the method.
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                ' Application.Cells refers to the active sheet, which is still the new sheet here.
                ' Columns B and C keep the left alignment set on the used range.
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                ' I added this line to clear the selection.
                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                ' E and F hold the credit and debit amounts, which get the Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Columns("N:N").Select
                ' Column N is outside the six columns this method fills.
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
                Globals.ThisAddIn.Application.Range("A1").Select()

            Catch ex As Exception
            End Try


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Call EndProgressBar()
            Try
                ' This removes the fallback file written when a reply failed to parse, so the next
                ' run does not read stale data.
                If System.IO.File.Exists(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                    'Delete a file that does exist.
                    System.IO.File.Delete(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' FreezeHeaderRow is not in its own Try. An error from it goes to the outer Catch and
            ' skips HormoniseColName.
            Call FreezeHeaderRow()
            Try
                Call HormoniseColName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' This Catch runs only when a step in the outer block throws. It turns both settings
            ' back on, and the method then carries on with the steps below.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Try
            ' This runs after the outer Try whether it finished or failed. It has its own Try, so
            ' an error here does not stop the steps that follow.
            EmpRow()
        Catch ex As Exception
        End Try
        Call EndProgressBar()
        Try
            ' Alerts are off so Excel deletes without asking. A sheet named "Sheet1" is deleted
            ' only when it holds no values. If no sheet named "Sheet1" exists, the call throws
            ' and the error is ignored.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.Sheets("Sheet1").Cells) = 0 Then Globals.ThisAddIn.Application.Sheets("Sheet1").Delete
        Catch ex As Exception
        End Try
        ' These two calls have no Try of their own, so an exception from either leaves the method
        ' before the sort and the filter.
        Del_EmpCol()
        Delete_EmpCol()
        ' The sort reaches the sheet by this name through Worksheets(ShName), while its ranges
        ' come from ActiveSheet, so both must refer to the same sheet.
        Dim ShName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        Dim ttlRw As Integer
        ' The row count assumes the used range starts at row 1, which the header row written above
        ' ensures.
        ttlRw = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count


        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & ttlRw & "").Select
            ' SortFields keeps keys from earlier sorts on this sheet. Clearing them first makes
            ' the five keys below the only ones applied.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShName).Sort.SortFields.Clear()
            ' The sort order is date ascending, then voucher type ascending, then number
            ' ascending, then column F descending, then column E descending. Row 1 is treated as
            ' the header.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & ttlRw & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
            ' Each key range starts at row 2 because row 1 holds the headers, and each ends at
            ' ttlRw, matching the range set below.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & ttlRw & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & ttlRw & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
            ' For two rows with the same date, type and number, the row with the larger column F
            ' value comes first. If F also ties, the larger column E value comes first.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:F" & ttlRw & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlDescending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & ttlRw & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlDescending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShName).Sort
                ' SetRange includes row 1, and Header set to xlYes keeps that row at the top
                ' instead of sorting it with the data.
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & ttlRw & ""))
                .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                ' Text keys are compared without regard to case, so "abc" and "ABC" sort together.
                .MatchCase = False
                .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                ' PinYin is the sort method that applies when sorting text.
                .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                ' Apply sorts with the fields added above. If any step here throws, the Catch
                ' retries the same keys through the AutoFilter.
                .Apply()
            End With
        Catch ex As Exception
            ' If the sheet's Sort object fails and the sheet has an AutoFilter, the same keys are
            ' applied through the AutoFilter's Sort object.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & ttlRw & "").Select
            ' When the sheet has no AutoFilter, Exit Try leaves the Catch and the data keeps its
            ' pasted order.
            If Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShName).AutoFilter Is Nothing Then Exit Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShName).AutoFilter.Sort.SortFields.Clear()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShName).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & ttlRw & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShName).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & ttlRw & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShName).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & ttlRw & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShName).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:F" & ttlRw & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlDescending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShName).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & ttlRw & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlDescending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShName).AutoFilter.Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & ttlRw & ""))
                .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
        End Try

        Try
            ' The filter command is given with A1, the first header cell, selected.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' The AutoFilter command toggles the filter, so calling it on a sheet that already has
            ' a filter turns the filter off.
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select

        ' The header row is centered and made bold again after the sort and the filter, because
        ' the right alignment set on whole columns earlier also covered row 1.
        With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
            .VerticalAlignment = XlVAlign.xlVAlignCenter
        End With
        With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow
            .HorizontalAlignment = XlHAlign.xlHAlignCenter
        End With
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
    End Sub

End Class
