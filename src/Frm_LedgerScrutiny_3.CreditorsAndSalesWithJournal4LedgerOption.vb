' Two form routines build a voucher listing for a list of ledgers: the creditor routine walks
' Ary_SundryCreditorsLedgers and the sales routine walks Ary_SalesAccountLedgers, and their other
' steps are nearly the same. For each ledger, a Ledger Vouchers request carrying the escaped name
' and the two date pickers' range is placed in GlobalVariable1.RequestXML and sent through
' Response_TallyRequest. The reply text is repaired, stripped of line breaks and quotes, and
' parsed into six element lists that fill one DGV_LedVch_Summary row per date. The grid is cleared
' once and gathers rows from every ledger, then it is copied through the clipboard onto a newly
' added sheet that is named, formatted, filtered, trimmed and sorted. The form fields Ledger,
' Validation, SheetFileName and LedgerName1 carry state between these steps, and both the
' temporary per-ledger sheet and the report sheet rely on a newly added sheet becoming the active
' one.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Xml

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fetches vouchers for each sundry creditor ledger over the chosen date range, lists them in
    ''' the grid, then writes them to a new sheet. That sheet is then formatted, filtered, trimmed
    ''' of rows with a blank type and sorted.
    ''' </summary>
    Private Sub SundryCreditorsWithJournal4LedgerOption()
        'B3-02022024
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Alerts stay off so the per-ledger temporary sheet deletes and the column replaces run
        ' without prompts; within this routine, screen updating is turned back on only in the
        ' no-response catch.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The grid is emptied once here, before the ledger loop, so rows from every ledger
        ' accumulate in it and the final sheet is built from the combined rows.
        DGV_LedVch_Summary.DataSource = Nothing

        ' A DataGridView that still has a DataSource throws on Rows.Clear, so the binding is
        ' removed first.
        DGV_LedVch_Summary.Rows.Clear()
        ' The bar started here is ended on each ledger pass and again on failures, so
        ' EndProgressBar can run several times for this one start.
        GlobalVariable1.STartProgressBar()

        ' Holds the current ledger's reply text; it is reset on each pass and rewritten by every
        ' clean-up step until it is parsed.
        Dim ResponseXMLstr As String = Nothing
        ' Working copy used for the line-break and narration-tag rewrites; its final text is
        ' copied back into ResponseXMLstr before quotes are removed.
        Dim ResponseXMLstr1 As String = Nothing
        ' RequestXML is a shared field on GlobalVariable1 and is rebuilt for each ledger just
        ' before the parameterless Response_TallyRequest call, so it must be assigned before that
        ' call.
        GlobalVariable1.RequestXML = Nothing
        ' Ledgers are taken in their stored order; this loop header and the ToString below sit
        ' outside every Try, so an error here ends the routine rather than skipping one ledger.
        For Each Ledger1 As Object In Ary_SundryCreditorsLedgers
            ' Ledger is a form field, not a local, so the escaped and later decoded name stays set
            ' after this routine; each pass overwrites it.
            Ledger = Ledger1.ToString
            ' Each check below runs in turn, so every listed character found is escaped. Double
            ' quotes are dropped from the name rather than escaped, so the name sent can differ
            ' from the ledger's stored name.
            If Ledger.Contains("&") Then
                Try
                    ' The ampersand is escaped first. If it ran after the accented replacements,
                    ' the '&' inside each inserted '&#...;' would itself become '&amp;#...;'. For
                    ' example, 'A & B' becomes 'A &amp; B'.
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("""") Then
                Try
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception
                End Try
            End If
            ' Each accented capital and small letter in this run is swapped for its decimal
            ' character reference, so these letters go out as ASCII references inside LEDGERNAME;
            ' other non-ASCII characters stay as they are. For example, 'Côte' is sent as
            ' 'C&#244;te'.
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
            ' The small letters follow the same pattern as the capitals; a name can hold several
            ' listed letters, and each one gets its own reference.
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
            ' Building the request, sending it and the empty-envelope check all sit in this Try,
            ' so any exception here, including a Nothing reply meeting Contains, lands in the
            ' no-response catch.
            Try

                ' The dates go out as day/month/year with no zero padding. For example, 5 April
                ' 2023 is sent as "5/4/2023".
                GlobalVariable1.RequestXML = "<ENVELOPE>" &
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
                                      "<ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD>" &
                                      "<ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD>" &
                                      "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" &
                                    "</REPORT>" &
                         "</TDLMESSAGE>" &
                       "</TDL>" &
                       "</DESC>" &
                                    "</BODY>" &
                                    "</ENVELOPE>"
                ResponseXMLstr = Nothing
                ' The reply is handled only as a string from here until it is loaded into an
                ' XmlDocument further down.
                ResponseXMLstr = GlobalVariable1.Response_TallyRequest() 'B3-02022024
                ' The escaped name decides how unreadable characters in the reply are restored.
                ' The first reference in this chain found in Ledger wins, and every '?' and U+FFFD
                ' anywhere in the reply becomes that one letter. For a name holding '&#244;',
                ' every '?' in the reply turns into 'ô', in any field.
                If Ledger.Contains("&#194;") Then
                    Try
                        ' Replace on a Nothing reply throws and this catch swallows it; the
                        ' Contains check further down then throws again into the no-response
                        ' catch.
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Â")
                    Catch ex As Exception

                    End Try
                    Try
                        ' U+FFFD is the character a decoder puts in place of bytes it cannot map,
                        ' so it is restored the same way as '?'.
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    ' The branches are tested in the same order as the escaping checks above:
                    ' capitals first, then small letters.
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Î")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Ô")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Û")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    ' The small-letter branches start here. A name holding both a listed capital
                    ' and a listed small letter uses the capital, because its branch comes first.
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "â")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "ê")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "î")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "ô")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "û")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try
                Else
                    ' Names with no listed reference, including plain names and names escaped only
                    ' for '&', get every '?' deleted instead, and U+FFFD is left in place on this
                    ' path. For example, 'Stock?' in a voucher field becomes 'Stock'. This line
                    ' has no Try of its own, so a Nothing reply throws straight to the no-response
                    ' catch.
                    ResponseXMLstr = ResponseXMLstr.Replace("?", "")
                End If

                ' An empty envelope means no vouchers for this ledger. Continue For skips the
                ' worksheet, clipboard and parsing steps for it. Validation keeps the value from
                ' the last ledger processed.
                If ResponseXMLstr.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else
                    ' Validation returns to 'No' as soon as a ledger's reply has data; a ledger
                    ' that fails in the no-response catch does not change it.
                    Validation = "No"
                End If

                Try
                    ' HttpReplace takes no argument and nothing here reads a result from it; its
                    ' errors are ignored so they cannot send the ledger to the no-response catch.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' After this message the loop skips this ledger and goes on to the next one.
                GlobalVariable1.EndProgressBar()
                ' Screen updating is turned on so the message box can be seen; it then stays on
                ' for the rest of the ledgers.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The message is shown once per failing ledger, so when no ledger gets a reply it
                ' appears once for every ledger in the list.
                MessageBox.Show(text:="No response received from Tally", caption:="eCAAT", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Information)
                GlobalVariable1.EndProgressBar()
                Continue For

            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ResponseXMLstr1 = Nothing
            ResponseXMLstr1 = RTxt_XML.Text
            ResponseXMLstr1 = ResponseXMLstr
            ' Clipboard.SetText throws on a null or empty string, so an empty response is not put
            ' there.
            If Not String.IsNullOrEmpty(ResponseXMLstr1) Then Clipboard.SetText(ResponseXMLstr1)
            ' Worksheets.Add with After set to the active sheet makes the new sheet active. The
            ' ActiveSheet.Delete below therefore removes this same sheet, and DisplayAlerts is
            ' False so the delete does not prompt.
            Dim WShtCompanyName As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
            ' The outer Try guards the tag rewrites. If one of them throws, the later rewrites are
            ' skipped and ResponseXMLstr1 keeps the text it had at that point.
            Try
                Try
                    ' CR and LF each become one space, so a CRLF pair becomes two spaces; the
                    ' six-space narration match below counts these spaces.
                    ResponseXMLstr1 = ResponseXMLstr1.Replace(vbCr, " ")
                Catch ex As Exception

                End Try
                Try
                    ResponseXMLstr1 = ResponseXMLstr1.Replace(vbLf, " ")
                Catch ex As Exception

                End Try


                ' Empty date elements are removed so they do not produce rows. The row count below
                ' comes from the date list alone, while the other lists keep their own positions.
                If ResponseXMLstr1.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    ' Only the exact empty pair is matched. A self-closing or whitespace-filled
                    ' date element stays in the text and still adds a row.
                    ResponseXMLstr1 = ResponseXMLstr1.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If

                ' Narration elements are never read into the grid, so these two rewrites only
                ' change the text the parser sees.
                If ResponseXMLstr1.Contains("</DSPVCHCRAMT>") Then
                    ' Every credit amount gets an empty narration element after it. The next
                    ' replacement removes that empty element again where a real one already
                    ' follows after exactly six spaces. That match depends on the spaces left by
                    ' the CR and LF replacements above.
                    ResponseXMLstr1 = ResponseXMLstr1.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If

                ' For example, '</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>
                ' <VCHLEDNARREXPLOSION>' collapses back to '</DSPVCHCRAMT>
                ' <VCHLEDNARREXPLOSION>'. Any other spacing keeps the added empty element.
                If ResponseXMLstr1.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    ResponseXMLstr1 = ResponseXMLstr1.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try
            ' From here ResponseXMLstr carries the rewritten text; the copy placed on the
            ' clipboard earlier was taken before these rewrites.
            ResponseXMLstr = ResponseXMLstr1
            Try
                ' Removes every double quote in the response, including any inside tags or values.
                ResponseXMLstr = ResponseXMLstr.Replace("""", "").Trim()
            Catch ex As Exception

            End Try

            Try
                ' This clears the raw reply that was put on the clipboard before the temporary
                ' sheet was added.
                Clipboard.Clear()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception

            End Try

            ' The bar is ended before the status window shows the ledger name, and nothing in the
            ' loop starts it again for the next ledger.
            GlobalVariable1.EndProgressBar()
            ' The progress text shows the escaped name, for example "&amp;" instead of "&".
            PRISAREX_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' In Visual Basic, '= Nothing' on a String is also true for an empty string, so an
            ' empty text after quote removal skips the reference clean-up.
            If ResponseXMLstr = Nothing Then
                GlobalVariable1.EndProgressBar()
            Else
                Try
                    Dim input As String = ResponseXMLstr
                    ' Removes encoded CR, LF, CRLF and &quot; references so they do not reach the
                    ' grid or sheet text.
                    Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    Dim replacement As String = ""
                    Dim regexObj As New Regex(pattern, RegexOptions.Compiled)
                    ' The alternation tries the CRLF pair first, so '&#13;&#10;' is removed as one
                    ' match, and a lone '&#10;' or '&#13;' is removed on its own. For example,
                    ' 'A&#13;&#10;B&quot;' becomes 'AB'.
                    Dim result As String = regexObj.Replace(input, replacement)
                    ResponseXMLstr = result
                Catch ex As Exception
                End Try
            End If
            Try
                ' Character U+0005 is not allowed in XML 1.0 and would make Load throw, so it
                ' becomes a space.
                ResponseXMLstr = ResponseXMLstr.Replace(ChrW(&H5), " ")
            Catch ex As Exception

            End Try
            ' This Try covers parsing and grid filling. On any failure, rows already added for
            ' this ledger stay in the grid and the progress bar is ended.
            Try


                Dim doc5op As New Xml.XmlDocument
                Dim dirsop As Xml.XmlNodeList
                Try
                    ' If the string cannot be parsed, the response is written to test_Db.XML and
                    ' loaded from that file instead. The file is deleted only at the end of the
                    ' non-empty path.
                    doc5op.Load(New IO.StringReader(ResponseXMLstr))
                Catch ex As Exception
                    ' GetNewXMLFile receives the same cleaned text, and the second Load reads
                    ' test_Db.XML under pfFolderPath. If that load also fails, the outer catch
                    ' ends this ledger.
                    GetNewXMLFile(ResponseXMLstr)
                    doc5op.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Try
                    ResponseXMLstr = ResponseXMLstr.Replace("&amp:", "&")
                Catch ex As Exception

                End Try
                ' The date, account, type, number, debit and credit elements are read as separate
                ' flat lists under ENVELOPE and joined only by position. Row n takes the nth item
                ' of each list. If one voucher lacks an element, or one item fails to be added,
                ' every later value in that column moves up a row.
                dirsop = doc5op.DocumentElement.SelectNodes("/ENVELOPE")

                Dim DSPVCHDATE As String = Nothing
                ' Each value list is an ArrayList filled in document order and declared afresh for
                ' every ledger; the paired String variable only holds the value being built.
                Dim DSPVCHDATE1 = New ArrayList()

                Dim DSPVCHLEDACCOUNT As String = Nothing
                Dim DSPVCHLEDACCOUNT1 = New ArrayList()

                Dim DSPVCHTYPE As String = Nothing
                Dim DSPVCHTYPE1 = New ArrayList()

                Dim DSPEXPLVCHNUMBER As String = Nothing
                Dim DSPEXPLVCHNUMBER1 = New ArrayList()

                Dim DSPVCHDRAMT As String = Nothing
                Dim DSPVCHDRAMT1 = New ArrayList()

                Dim DSPVCHCRAMT As String = Nothing
                Dim DSPVCHCRAMT1 = New ArrayList()

                ' Counter is reset per ENVELOPE node, but the value lists are declared outside
                ' this loop, so they keep growing across nodes.
                For Each nodeop As Xml.XmlNode In dirsop
                    Dim Counter As Integer = 0
                    ' A bare element name selects only direct children of ENVELOPE, so values
                    ' nested deeper are not collected, and the number of dates found here sets
                    ' this ledger's row count.
                    Dim nodeop1s As XmlNodeList = nodeop.SelectNodes("DSPVCHDATE")
                    For Each nodeop1 As XmlNode In nodeop1s
                        Try
                            ' The date text is never parsed here, so whatever format the reply
                            ' uses reaches the sheet unchanged once the wrapper is stripped.
                            DSPVCHDATE = nodeop1.InnerText

                            ' Dates are wrapped as CDate('...') text. Both Replace calls on column
                            ' A further down strip the wrapper after the paste, so the two places
                            ' must change together.
                            DSPVCHDATE = "CDate('" & DSPVCHDATE & "')"
                            DSPVCHDATE1.Add(DSPVCHDATE)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim nodeop2s As XmlNodeList = nodeop.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each nodeop2 As XmlNode In nodeop2s
                        Try
                            ' Account names are copied unchanged, and an empty element still adds
                            ' an empty string, so this list keeps one entry per element.
                            DSPVCHLEDACCOUNT = nodeop2.InnerText
                            DSPVCHLEDACCOUNT1.Add(DSPVCHLEDACCOUNT)

                        Catch ex As Exception
                        End Try
                    Next

                    Dim nodeop3s As XmlNodeList = nodeop.SelectNodes("DSPVCHTYPE")
                    For Each nodeop3 As XmlNode In nodeop3s
                        Try
                            If nodeop3.InnerText <> "" Then
                                DSPVCHTYPE = nodeop3.InnerText
                            Else
                                ' An empty type becomes "-" so it still fills its list slot.
                                ' Column D is therefore not blank for that row and survives the
                                ' blank-row delete at the end.
                                DSPVCHTYPE = "-"
                            End If
                            DSPVCHTYPE1.Add(DSPVCHTYPE)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim nodeop4s As XmlNodeList = nodeop.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each nodeop4 As XmlNode In nodeop4s
                        Try
                            ' The test is on '' alone, so whitespace-only text skips the '-'
                            ' fallback and goes through the trimming below.
                            If nodeop4.InnerText <> "" Then
                                DSPEXPLVCHNUMBER = nodeop4.InnerText
                                ' The first six characters are dropped, then the last character
                                ' after Trim. Example: "abcdef123)" becomes "123)", then "123". If
                                ' the value has fewer than six characters, Remove throws. The catch
                                ' then skips the Add, and later numbers shift up one row.
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Remove(0, 6)
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Trim().Remove(DSPEXPLVCHNUMBER.Trim().Length - 1)
                            Else
                                ' An empty number becomes '-', which keeps its list slot and gives
                                ' the sort on column E a value to compare.
                                DSPEXPLVCHNUMBER = "-"
                            End If
                            DSPEXPLVCHNUMBER1.Add(DSPEXPLVCHNUMBER)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim nodeop5s As XmlNodeList = nodeop.SelectNodes("DSPVCHDRAMT")
                    For Each nodeop5 As XmlNode In nodeop5s
                        Try
                            DSPVCHDRAMT = nodeop5.InnerText
                            ' Minus signs are removed from debit amounts only. Credit amounts are
                            ' kept as received.
                            DSPVCHDRAMT = DSPVCHDRAMT.Replace("-", "")
                            DSPVCHDRAMT1.Add(DSPVCHDRAMT)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim nodeop6s As XmlNodeList = nodeop.SelectNodes("DSPVCHCRAMT")
                    For Each nodeop6 As XmlNode In nodeop6s
                        Try
                            DSPVCHCRAMT = nodeop6.InnerText
                            ' Like the other lists, the credit list can be shorter than the date
                            ' list; the row loop then leaves column G empty for the missing tail.
                            DSPVCHCRAMT1.Add(DSPVCHCRAMT)
                        Catch ex As Exception
                        End Try
                    Next

                    ' One grid row is added per date element. A missing item in another list
                    ' throws inside its own Try and leaves that cell empty.
                    For Counter = 0 To nodeop1s.Count - 1
                        ' Counter indexes every list from 0, which fits because the lists are
                        ' fresh for each ledger and the outer node loop runs at most once for the
                        ' single ENVELOPE root.
                        DGV_LedVch_Summary.Rows.Add()
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = DSPVCHDATE1.Item(Counter)
                        Catch ex As Exception
                        End Try

                        ' Column 1 repeats the ledger name on every row, so after rows from all
                        ' ledgers are combined the sheet can be filtered by ledger.
                        Try
                            ' Character references such as "&amp;" and "&#194;" are turned back for display.
                            Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = DSPVCHLEDACCOUNT1.Item(Counter)
                        Catch ex As Exception
                        End Try

                        Try
                            ' Column 3 feeds sheet column D, whose blanks later decide which sheet
                            ' rows are deleted. A cell left empty here because the type list ran
                            ' short removes that whole row from the sheet.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = DSPVCHTYPE1.Item(Counter)
                        Catch ex As Exception
                        End Try
                        Try
                            ' Column 4 feeds sheet column E, the third sort key.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = DSPEXPLVCHNUMBER1.Item(Counter)
                        Catch ex As Exception
                        End Try
                        Try
                            ' Amounts are stored as the text read from the XML; any numeric
                            ' reading happens when Excel parses the pasted text.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = DSPVCHDRAMT1.Item(Counter)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = DSPVCHCRAMT1.Item(Counter)
                        Catch ex As Exception
                        End Try
                    Next
                Next

            Catch ex As Exception
                ' After a failure, rows already added for this ledger stay in the grid, and the
                ' loop goes on to the next ledger.
                GlobalVariable1.EndProgressBar()
            End Try
        Next

        ' GFName is a shared GlobalVariable1 field set to the report key before any sheet is made;
        ' the same key is passed to ListOfSheetNames below.
        GlobalVariable1.GFName = "SundryCreditorsLedgers"
        ' With no rows from any ledger, a single "No Records Found" sheet is made and Exit Sub
        ' skips FreezeHeaderRow and all formatting.
        If DGV_LedVch_Summary.RowCount = 0 Then
            ' If anything in this branch throws, Exit Sub is skipped and control falls through to
            ' FreezeHeaderRow and the column-A clean-up below.
            Try
                ' The new sheet is added after the active sheet and becomes active, so the lines
                ' below reach it through ActiveSheet.
                Dim WShtCompanyName As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
                Dim CoFname9 As String = "SundryCreditorsLedgers"
                Try
                    ' If ListOfSheetNames or the rename throws, the sheet keeps the default name
                    ' Excel gave it and the routine goes on.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(CoFname9)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception
                End Try
                ' A1:XFD1048576 spans every cell of a worksheet at Excel's current grid size.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                ' The selection is still the whole sheet from the ClearContents step, so bold
                ' applies to every cell.
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                ' Autofit runs after the message is written, so column A fits that text.
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Exit Sub
            Catch ex As Exception

            End Try
        Else
            ' Validation is forced to 'No' even when the last ledger returned an empty envelope,
            ' because other ledgers produced rows; this sends the routine into the full formatting
            ' branch after FreezeHeaderRow.
            Validation = "No"
            ' Adding after the active sheet makes the report sheet active, and every later
            ' ActiveSheet call targets it.
            Dim WShtCompanyName1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
            Dim CoFname9 As String = "SundryCreditorsLedgers"
            Try
                SheetFileName = GlobalVariable1.ListOfSheetNames(CoFname9)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try
            Try
                ' Delimiters is called before the paste; a failure in it is ignored and the paste
                ' still happens.
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            Dim l As Integer = 0
            For l = 0 To DGV_LedVch_Summary.Columns.Count - 1
                ' Row 1 takes the grid's header texts, one column per grid column. Grid cells 0 to
                ' 6 land in sheet columns A to G.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, l + 1) = DGV_LedVch_Summary.Columns(l).HeaderText.ToString
            Next
            Dim WSht As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim m1 As Object = System.Reflection.Missing.Value
            ' rsop9 and WSht refer to the same sheet object; Range("A1", Missing) is the single
            ' cell A1, and its whole row is bolded before any data arrives.
            Dim rsop9 As Object = WSht
            Dim dt2 As Object = rsop9.Range("A1", m1)
            dt2.EntireRow.Font.Bold = True


            Dim CoLName1 As String = Nothing 'B3-13022024
            ' Copying without header text means the paste at A2 lines up under the headers written
            ' in row 1.
            DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText 'B3-13022024
            ' SelectAll followed by GetClipboardContent gives tab-separated text with one line per
            ' grid row, which Excel splits into columns when pasted. This branch runs only when
            ' the grid has at least one row, so there is always content to copy.
            DGV_LedVch_Summary.SelectAll()
            CoLName1 = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            ' This replaces whatever the user had on the clipboard, and the clipboard is cleared
            ' after the paste.
            Clipboard.SetText(CoLName1, TextDataFormat.UnicodeText)
            ' The paste range starts at row 2 and spans one sheet row per grid row. For example,
            ' 50 grid rows end at row 51. Its width is the grid's column count.
            rsop9.Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, m1).Select()
            ' A worksheet Paste with no destination puts the clipboard text into the current
            ' selection, which is the A2-based range selected above.
            rsop9.Paste()
            Clipboard.Clear()
            rsop9 = Nothing
            ' releaseObject1 receives the sheet reference after the paste, and later steps reach
            ' the sheet again through ActiveSheet rather than WSht.
            releaseObject1(WSht)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            ' This alignment covers the header and the data together. Row 1 is centered further
            ' down and set back to left in the formatting branch, and the last setting wins.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' FreezePanes freezes the rows above the active cell's row, so selecting row 2 first
            ' keeps row 1 in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            ' Columns are refit after the header row is bolded, since bold text can be wider.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Dim column As Object
            ' Any column wider than 80 is capped at 80 and its text wrapped, so long names do not
            ' stretch the sheet.
            For column = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ' Each used column is selected in turn because the width test reads
                ' Selection.ColumnWidth. For example, a column autofitted to 95 is cut to 80 and
                ' wrapped, while one at 40 is left as it is.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).select
            Next column

        End If
        ' FreezeHeaderRow is reached after the formatting branch, or after the empty-result branch
        ' only if that branch threw before its Exit Sub.
        GlobalVariable1.FreezeHeaderRow()
        ' With Validation set to "No" in the branch above, this first branch runs only when the
        ' empty-result path threw before its Exit Sub.
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then


            ' Errors here are ignored, unlike the same two replaces in the Else branch, which sit
            ' outside any Try and would end the routine with an exception.
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                                                                SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                             SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try

        Else
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            ' Replace re-enters each changed cell, so Excel reads the text that is left as it
            ' would read typed input, for example as a date.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                                                            SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            ' For example, "CDate('X')" becomes "X')" after the first pass and "X" after this
            ' second one, so both passes must run.
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                         SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Try

                ' HormoniseColName runs after the headers are in row 1 and before the filter is
                ' added; its errors are ignored.
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 applies to the current region around A1, which is the header
                ' row plus the pasted rows.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try

                ' Column A (dates) and D:F are right-aligned, while B:C and G are left-aligned. D
                ' is the type column, E the number column and F the debit amounts.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                ' B and C hold the ledger name and the account, from grid cells 1 and 2.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try

                ' F and G hold debit and credit amounts, as grid cells 5 and 6.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.select

                ' Comma is the built-in number style with thousands separators. It formats numbers
                ' only, so any text values in F:G stay as they are.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Entirerow.Select
                ' Row 1 is set back to left alignment, overriding the centering applied before
                ' FreezeHeaderRow; this is the header's final alignment.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try


            Try


                ' Deletes every row whose column D is blank, such as rows beyond the end of the
                ' type list. SpecialCells throws when there are no blanks, and the catch covers
                ' that.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete


                ' Because empty types were stored as '-', the rows removed above are only those
                ' whose type cell stayed empty, for example when the type list ran short.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The sort targets the sheet named by LedgerName1, which need not be the active
                ' sheet. If no sheet has that name, the call throws and no sort happens. The keys
                ' are date, then type, then number, with row 1 treated as the header.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear
                ' Fields apply in the order they are added, so rows are ordered by column A first,
                ' with D and then E breaking ties.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    ' SetRange covers the full sheet grid, and with Header set to xlYes row 1
                    ' stays on top.
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = XlSortMethod.xlPinYin
                    ' Apply performs the sort. Any failure, such as a missing sheet name, leaves
                    ' the rows in grid order, which is ledger order and then document order within
                    ' each ledger.
                    .Apply()
                End With
            Catch ex As Exception
            End Try

            Try
                ' The fallback file from the parse step is removed here only. The empty-result
                ' path leaves it in place.
                If IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    ' The File.Exists check avoids an error when no ledger needed the file
                    ' fallback.
                    IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

        End If
    End Sub

    ''' <summary>
    ''' The ledger option of SalesTransactionsWithJournal: each sales account ledger's Ledger
    ''' Vouchers for the chosen range, listed as SundryCreditorsWithJournal4LedgerOption lists the
    ''' creditors, on a "SalesTransAccountingJV" sheet.
    ''' </summary>
    Private Sub SalesTransactionsWithJournal4LedgerOption()
        ' The screen and alert switches are set before any workbook change, so the per-ledger
        ' temporary sheets are added and deleted without redraws or delete prompts.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        DGV_LedVch_Summary.DataSource = Nothing
        ' Clearing here discards rows left from any earlier listing, including a creditor run,
        ' because both routines fill DGV_LedVch_Summary.
        DGV_LedVch_Summary.Rows.Clear()
        GlobalVariable1.STartProgressBar()
        Dim ResponseXMLstr As String = Nothing
        Dim ResponseXMLstr1 As String = Nothing
        GlobalVariable1.RequestXML = Nothing
        ' Ary_SalesAccountLedgers is the input list here, and every step below runs once per sales
        ' ledger in its stored order.
        For Each Ledger1 As Object In Ary_SalesAccountLedgers
            Ledger = Ledger1.ToString
            ' The escaping order is the same: '&' first, then quotes dropped, then each listed
            ' accented letter turned into a reference. For example, 'A & Ê' is sent as 'A &amp;
            ' &#202;'.
            If Ledger.Contains("&") Then
                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try
            End If
            ' With quotes dropped, a ledger whose stored name contains a double quote is requested
            ' under a shorter name, and the grid later shows that shorter name too.
            If Ledger.Contains("""") Then
                Try
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception
                End Try
            End If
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
            ' The small-letter escapes mirror the capital ones; their reference numbers are the
            ' ones the restore chain after the request looks for.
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
            ' Request building, sending and the empty check share one Try, so a missing or failed
            ' reply ends this ledger's pass through its catch.
            Try
                ' The request differs from the creditor request only in the ledger name, and both
                ' read the same date pickers. A picker whose Day is 9 and Month is 3 gives the
                ' text '9/3/' followed by the year.
                GlobalVariable1.RequestXML = "<ENVELOPE>" &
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
                                      "<ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD>" &
                                      "<ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD>" &
                                      "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" &
                                    "</REPORT>" &
                         "</TDLMESSAGE>" &
                       "</TDL>" &
                       "</DESC>" &
                                    "</BODY>" &
                                    "</ENVELOPE>"
                ResponseXMLstr = Nothing
                ' Response_TallyRequest takes no argument, so the RequestXML assigned just above
                ' must be in place before this call.
                ResponseXMLstr = GlobalVariable1.Response_TallyRequest() 'B3-02022024
                ' In the restore chain, the first matching reference picks one letter, and every
                ' '?' and U+FFFD across the whole reply becomes that letter. For a name sent with
                ' '&#226;', every '?' becomes 'â'.
                If Ledger.Contains("&#194;") Then
                    Try
                        ' On a Nothing reply each Replace throws and these small catches hide it;
                        ' the Contains check below then throws into the no-response catch.
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Â")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Ê")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Î")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Û")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "Ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "Ẑ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    ' The small-letter branches are reached only when the name holds none of the
                    ' capital references above.
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "â")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "ê")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "î")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "ô")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "û")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("?", "ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXMLstr = ResponseXMLstr.Replace("�", "ẑ")
                    Catch ex As Exception
                    End Try
                Else
                    ' With no listed reference, '?' is deleted and U+FFFD stays. This Replace has
                    ' no Try of its own, so a Nothing reply throws straight to the no-response
                    ' catch.
                    ResponseXMLstr = ResponseXMLstr.Replace("?", "")
                End If
                ' An empty envelope sets Validation to 'Yes' and skips the sheet, clipboard and
                ' parse steps for this ledger.
                If ResponseXMLstr.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else
                    ' Any ledger with data resets Validation, so after the loop it depends on the
                    ' last ledger whose reply reached this check.
                    Validation = "No"
                End If
                Try
                    ' Errors from HttpReplace are ignored so they do not count as a missing reply.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Each failed sales ledger shows its own message and the loop moves on, with
                ' screen updating left on for the remaining ledgers.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(text:="No response received from Tally", caption:="eCAAT", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Information)
                GlobalVariable1.EndProgressBar()
                Continue For
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            ResponseXMLstr1 = Nothing
            ResponseXMLstr1 = RTxt_XML.Text
            ResponseXMLstr1 = ResponseXMLstr
            ' The clipboard text set here is cleared after the rewrites, before the temporary
            ' sheet is deleted.
            If Not String.IsNullOrEmpty(ResponseXMLstr1) Then Clipboard.SetText(ResponseXMLstr1)
            ' The added sheet becomes active, and it is the sheet deleted a few steps later.
            Dim WShtCompanyName As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
            Try
                Try
                    ' After these two replacements the reply has no line breaks, which the
                    ' six-space narration match relies on.
                    ResponseXMLstr1 = ResponseXMLstr1.Replace(vbCr, " ")
                Catch ex As Exception
                End Try
                Try
                    ResponseXMLstr1 = ResponseXMLstr1.Replace(vbLf, " ")
                Catch ex As Exception
                End Try
                ' Exact empty date pairs are removed so they cannot create rows; the remaining
                ' date count sets this ledger's number of grid rows.
                If ResponseXMLstr1.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    ResponseXMLstr1 = ResponseXMLstr1.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                ' An empty narration element is added after each credit amount; narration is not
                ' read into the grid.
                If ResponseXMLstr1.Contains("</DSPVCHCRAMT>") Then
                    ResponseXMLstr1 = ResponseXMLstr1.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                ' Where a narration element already follows after six spaces, the added empty one
                ' is taken out again.
                If ResponseXMLstr1.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    ResponseXMLstr1 = ResponseXMLstr1.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception
            End Try
            ' The rewritten copy becomes the text that is parsed.
            ResponseXMLstr = ResponseXMLstr1
            Try
                ' Trim removes leading and trailing whitespace left after the rewrites, and every
                ' double quote is dropped.
                ResponseXMLstr = ResponseXMLstr.Replace("""", "").Trim()
            Catch ex As Exception
            End Try
            Try
                Clipboard.Clear()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' ActiveSheet here is the sheet added for this ledger, so each pass ends with the
                ' sheets the workbook had before it.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception
            End Try
            ' The progress bar is ended on every pass that reaches this point, before the status
            ' window is shown.
            GlobalVariable1.EndProgressBar()
            PRISAREX_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' '= Nothing' also matches an empty string here, so an empty reply skips the reference
            ' clean-up.
            If ResponseXMLstr = Nothing Then
                GlobalVariable1.EndProgressBar()
            Else
                Try
                    Dim input As String = ResponseXMLstr
                    ' For example, 'Line1&#13;&#10;Line2' becomes 'Line1Line2', with no space left
                    ' between the parts.
                    Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    Dim replacement As String = ""
                    Dim regexObj As New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = regexObj.Replace(input, replacement)
                    ResponseXMLstr = result
                Catch ex As Exception
                End Try
            End If
            Try
                ' Character 5 becomes a space so XmlDocument.Load does not reject it.
                ResponseXMLstr = ResponseXMLstr.Replace(ChrW(&H5), " ")
            Catch ex As Exception
            End Try
            ' Parsing and grid filling share one Try; a failure keeps the rows already added for
            ' this ledger and ends the progress bar.
            Try
                Dim doc5op As New Xml.XmlDocument
                Dim dirsop As Xml.XmlNodeList
                Try
                    ' The string is parsed first, and only when that fails is the text written out
                    ' and read back from test_Db.XML.
                    doc5op.Load(New IO.StringReader(ResponseXMLstr))
                Catch ex As Exception
                    GetNewXMLFile(ResponseXMLstr)
                    ' The fallback path is fixed under pfFolderPath, so a fallback for a later
                    ' ledger reads from the same file name.
                    doc5op.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Try
                    ResponseXMLstr = ResponseXMLstr.Replace("&amp:", "&")
                Catch ex As Exception
                End Try
                ' '/ENVELOPE' is an absolute path that matches only the root element, so the loop
                ' below runs once when the root is ENVELOPE and not at all otherwise.
                dirsop = doc5op.DocumentElement.SelectNodes("/ENVELOPE")
                Dim DSPVCHDATE As String = Nothing
                ' There are six lists, one per element name, declared afresh for each ledger; row
                ' n of this ledger reads item n of each list.
                Dim DSPVCHDATE1 = New ArrayList()
                Dim DSPVCHLEDACCOUNT As String = Nothing
                Dim DSPVCHLEDACCOUNT1 = New ArrayList()
                Dim DSPVCHTYPE As String = Nothing
                Dim DSPVCHTYPE1 = New ArrayList()
                Dim DSPEXPLVCHNUMBER As String = Nothing
                Dim DSPEXPLVCHNUMBER1 = New ArrayList()
                Dim DSPVCHDRAMT As String = Nothing
                Dim DSPVCHDRAMT1 = New ArrayList()
                Dim DSPVCHCRAMT As String = Nothing
                Dim DSPVCHCRAMT1 = New ArrayList()
                For Each nodeop As Xml.XmlNode In dirsop
                    Dim Counter As Integer = 0
                    ' Only direct children named DSPVCHDATE count, and their number sets how many
                    ' rows this ledger adds.
                    Dim nodeop1s As XmlNodeList = nodeop.SelectNodes("DSPVCHDATE")
                    For Each nodeop1 As XmlNode In nodeop1s
                        Try
                            DSPVCHDATE = nodeop1.InnerText
                            ' For a date text X the cell text becomes CDate('X'), which stays text
                            ' in the grid and on the pasted sheet until column A is cleaned.
                            DSPVCHDATE = "CDate('" & DSPVCHDATE & "')"
                            DSPVCHDATE1.Add(DSPVCHDATE)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim nodeop2s As XmlNodeList = nodeop.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each nodeop2 As XmlNode In nodeop2s
                        Try
                            DSPVCHLEDACCOUNT = nodeop2.InnerText
                            ' Account names are kept as read, and an empty element adds an empty
                            ' string.
                            DSPVCHLEDACCOUNT1.Add(DSPVCHLEDACCOUNT)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim nodeop3s As XmlNodeList = nodeop.SelectNodes("DSPVCHTYPE")
                    For Each nodeop3 As XmlNode In nodeop3s
                        Try
                            ' Without the '-' fallback, an empty type would leave column D blank,
                            ' and the blank-row delete at the end would remove that voucher's
                            ' whole row.
                            If nodeop3.InnerText <> "" Then
                                DSPVCHTYPE = nodeop3.InnerText
                            Else
                                DSPVCHTYPE = "-"
                            End If
                            DSPVCHTYPE1.Add(DSPVCHTYPE)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim nodeop4s As XmlNodeList = nodeop.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each nodeop4 As XmlNode In nodeop4s
                        Try
                            If nodeop4.InnerText <> "" Then
                                DSPEXPLVCHNUMBER = nodeop4.InnerText
                                ' For an eight-character value such as 'abcdefXY', Remove(0, 6)
                                ' leaves 'XY', and dropping the last character leaves 'X'.
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Remove(0, 6)
                                ' Trim runs before the last character is dropped, so trailing
                                ' spaces do not use up that removal.
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Trim().Remove(DSPEXPLVCHNUMBER.Trim().Length - 1)
                            Else
                                DSPEXPLVCHNUMBER = "-"
                            End If
                            DSPEXPLVCHNUMBER1.Add(DSPEXPLVCHNUMBER)
                        Catch ex As Exception
                            ' Here a failed number adds '-' instead of nothing, so later numbers
                            ' stay on their own voucher rows; the creditor routine has no such
                            ' fallback.
                            DSPEXPLVCHNUMBER1.Add("-")
                        End Try
                    Next
                    Dim nodeop5s As XmlNodeList = nodeop.SelectNodes("DSPVCHDRAMT")
                    For Each nodeop5 As XmlNode In nodeop5s
                        Try
                            DSPVCHDRAMT = nodeop5.InnerText
                            ' Every minus sign in the debit text is removed, wherever it sits; for
                            ' example, '-1,500.00' becomes '1,500.00'.
                            DSPVCHDRAMT = DSPVCHDRAMT.Replace("-", "")
                            DSPVCHDRAMT1.Add(DSPVCHDRAMT)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim nodeop6s As XmlNodeList = nodeop.SelectNodes("DSPVCHCRAMT")
                    For Each nodeop6 As XmlNode In nodeop6s
                        Try
                            DSPVCHCRAMT = nodeop6.InnerText
                            ' Credit text is stored unchanged.
                            DSPVCHCRAMT1.Add(DSPVCHCRAMT)
                        Catch ex As Exception
                        End Try
                    Next
                    ' Rows follow the date count. With 3 dates and 2 credit amounts, the third row
                    ' gets an empty column G, because Item(2) throws and the error is caught.
                    For Counter = 0 To nodeop1s.Count - 1
                        DGV_LedVch_Summary.Rows.Add()
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = DSPVCHDATE1.Item(Counter)
                        Catch ex As Exception
                        End Try
                        Try
                            ' Decoding turns '&amp;' and the numeric references back into
                            ' characters, so 'A &amp; B' shows as 'A & B'.
                            Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = DSPVCHLEDACCOUNT1.Item(Counter)
                        Catch ex As Exception
                        End Try
                        Try
                            ' A missing type leaves column D empty for that row, and such rows are
                            ' later deleted from the sheet.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = DSPVCHTYPE1.Item(Counter)
                        Catch ex As Exception
                        End Try
                        Try
                            ' Numbers go to column E, the third sort key on the sheet.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = DSPEXPLVCHNUMBER1.Item(Counter)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = DSPVCHDRAMT1.Item(Counter)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = DSPVCHCRAMT1.Item(Counter)
                        Catch ex As Exception
                        End Try
                    Next
                Next
            Catch ex As Exception
                ' After a parse or fill failure, the loop goes on to the next sales ledger.
                GlobalVariable1.EndProgressBar()
            End Try
        Next
        ' GFName is set to the sales report key, which is also the base name passed to
        ' ListOfSheetNames.
        GlobalVariable1.GFName = "SalesTransAccountingJV"
        ' When no sales ledger gives any rows, the result is a single sheet with 'No Records
        ' Found' in bold.
        If DGV_LedVch_Summary.RowCount = 0 Then
            Try
                ' The message sheet is added after the active sheet and becomes active.
                Dim WShtCompanyName As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
                Dim CoFname9 As String = "SalesTransAccountingJV"
                Try
                    ' A failed name lookup or rename leaves the sheet with the default name Excel
                    ' gave it.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(CoFname9)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Exit Sub
            Catch ex As Exception
            End Try
        Else
            ' Validation is reset because rows exist, so the full clean-up branch after
            ' FreezeHeaderRow is taken.
            Validation = "No"
            Dim WShtCompanyName1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
            Dim CoFname9 As String = "SalesTransAccountingJV"
            Try
                SheetFileName = GlobalVariable1.ListOfSheetNames(CoFname9)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try
            Try
                ' Delimiters runs before the paste, and its errors do not stop the paste.
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            Dim l As Integer = 0
            For l = 0 To DGV_LedVch_Summary.Columns.Count - 1
                ' Header texts go into row 1 in grid column order.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, l + 1) = DGV_LedVch_Summary.Columns(l).HeaderText.ToString
            Next
            Dim WSht As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim m1 As Object = System.Reflection.Missing.Value
            Dim rsop9 As Object = WSht
            Dim dt2 As Object = rsop9.Range("A1", m1)
            ' Row 1 is bolded before the data goes in.
            dt2.EntireRow.Font.Bold = True
            Dim CoLName1 As String = Nothing 'B3-13022024
            ' Header text is left out of the copied text because row 1 already holds the headers.
            DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText 'B3-13022024
            DGV_LedVch_Summary.SelectAll()
            ' GetClipboardContent returns the selected cells as tab-separated text, one line per
            ' row, read here as Unicode text.
            CoLName1 = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            ' The grid text replaces whatever was on the clipboard.
            Clipboard.SetText(CoLName1, TextDataFormat.UnicodeText)
            ' The range width comes from ConvertToLetter of the column count, and its height is
            ' one row per grid row starting at row 2. With 10 grid rows, the range ends on row 11.
            rsop9.Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, m1).Select()
            ' A worksheet Paste puts the clipboard text into the selected range.
            rsop9.Paste()
            Clipboard.Clear()
            rsop9 = Nothing
            ' releaseObject1 gets the sheet reference once the paste is done, and later steps use
            ' ActiveSheet.
            releaseObject1(WSht)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            ' The first autofit sizes the columns for the pasted data before the header is
            ' restyled.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Selecting row 2 before FreezePanes keeps row 1 fixed.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            ' Widths are refit after the header row is bolded.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Dim column As Object
            ' Columns wider than 80 are capped at 80 and wrapped, while narrower ones keep their
            ' autofit width.
            For column = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).select
            Next column
        End If
        ' FreezeHeaderRow runs whether or not the full formatting branch follows.
        GlobalVariable1.FreezeHeaderRow()
        ' Since Validation is reset above, this Try-guarded branch is reached only when the
        ' no-rows path failed before its Exit Sub.
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                                                                SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                             SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try
        Else
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            ' These replaces are not inside a Try on the main branch, so an error here ends the
            ' routine before the filter, styles and sort.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                                                            SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                         SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Try
                ' HormoniseColName runs once the headers and data are in place.
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter is added on the header row and the data below it.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                ' B and C hold the ledger name and the account, from grid cells 1 and 2.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                ' G holds the credit amounts and is left-aligned, while F, with the debit amounts,
                ' is right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.select
                ' Comma style applies to both amount columns.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Entirerow.Select
                ' Row 1 ends up left-aligned, replacing the center alignment set earlier.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                ' Because empty types were stored as '-', only rows whose type cell stayed empty,
                ' for instance when the type list ran out, are removed here.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Clearing the sort fields first stops fields from an earlier sort on that sheet
                ' from adding to the three keys below.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear
                ' The keys, in order, are column A, then D, then E, each ascending by value.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    ' The sort range is the whole sheet, with row 1 as the header.
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = XlSortMethod.xlPinYin
                    ' Apply runs the sort; if it fails, the rows stay in ledger order.
                    .Apply()
                End With
            Catch ex As Exception
            End Try
            Try
                ' The fallback file is removed only on this branch.
                If IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

End Class
