' For each ledger ticked in Chk_SelectLedger, the routine escapes the ledger name and builds an
' XML export request for its vouchers between the two date pickers. It sends the request through
' Response_TallyRequest, patches and cleans the reply text, and parses the ENVELOPE into parallel
' lists of dates, accounts, voucher types, numbers, debits and credits. Only entries whose voucher
' type is "Rcpt" become rows in DGV_LedVch_Summary, and rows from all ledgers collect in that one
' grid. Once every ledger is done, the grid is copied through the clipboard into a new worksheet
' named by ListOfSheetNames, then formatted, sorted and cut down to rows that have a credit
' amount. The fields Ledger, RequestXML, Validation, SheetFileName and GFName carry state between
' these steps and the helpers called without arguments, so RequestXML must be assigned before
' Response_TallyRequest runs.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Core
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports Microsoft.Office.Tools.Excel
Imports WINCER.Excel.Ribbon
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerScrutiny_3
    Inherits Form

    ''' <summary>
    ''' Builds the sheet in two stages: first the grid is filled across all checked ledgers, then
    ''' the grid is written to a new worksheet. A failed request stops everything before any sheet
    ''' is written.
    ''' </summary>
    Private Sub CashLedgerWithPaymentNature4LedgerOptions()
        ' Redraw and Excel prompts are switched off so the temporary sheet and the output sheets
        ' can be added and deleted without confirmation dialogs. ScreenUpdating is switched back
        ' on only after the output sheet is formatted, or in the handler for a failed request.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The data source is released before Rows.Clear, because a DataGridView that is bound to a
        ' source does not allow its rows to be cleared directly.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()

        ' The progress bar runs for the whole loop. EndProgressBar is called again for each ledger
        ' and on each error path.
        Call STartProgressBar()
        ' zz holds the raw reply for the current ledger. It then holds the patched and cleaned
        ' text that is handed to the XML parser.
        Dim zz As String = Nothing
        RequestXML = Nothing
        ' Each checked item is handled on its own. Its value arrays are declared inside the
        ' per-ledger Try, so one ledger's values never mix with another's, while grid rows keep
        ' adding up across ledgers.
        For Each Item In Chk_SelectLedger.CheckedItems
            ' Ledger is a shared field. It holds the escaped form from here until HtmlDecode turns
            ' it back when a receipt row is written.
            Ledger = Item.ToString
            ' Each check below runs in turn, so every listed character found is converted, in
            ' every place it occurs.
            If Ledger.Contains("&") Then                ' Replace Ampersand 
                Try
                    ' The ampersand must be escaped before the accented letters below. Otherwise
                    ' the "&" inside a reference such as "&#194;" would itself become
                    ' "&amp;#194;".
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try


            End If
            If Ledger.Contains("""") Then            ' Replace Inverted Commas
                Try
                    ' Double quotes are removed rather than escaped, so the name inside LEDGERNAME
                    ' never contains a quote character.
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Â") Then
                Try
                    ' Listed accented letters become decimal character references, e.g. "Â" (code
                    ' point 194) becomes "&#194;". The checks from 185 onward look for that
                    ' reference text in Ledger to decide which letter to restore in the response.
                    Ledger = Ledger.Replace("Â", "&#194;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Ĉ") Then
                Try
                    ' Each replacement below follows the same pattern: the letter becomes its
                    ' decimal reference, so the later restore chain can tell from Ledger which
                    ' letter the ledger contained.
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
                    ' The reference can have more than three digits, for example "&#7824;". The
                    ' restore chain checks the exact text of each reference.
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

            Try
                ' Builds the export envelope. The header asks for data from the report "Ledger
                ' Vouchers", the static variables set XML output and the escaped ledger name, and
                ' the inline TDL changes that report to explode voucher numbers and to use the
                ' picker dates. Dates are written as day/month/year with no zero padding, so day 5
                ' and month 3 give "5/3/" followed by the four-digit year. Any unescaped "<" in
                ' Ledger would end up inside the request as is.
                RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Data</TYPE>" & "<ID>Ledger Vouchers</ID>" & "</HEADER>" & "<BODY>" & "<DESC>" & "<STATICVARIABLES>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" & "</STATICVARIABLES>" & "<TDL>" & "<TDLMESSAGE>" & "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" & "<ADD> SET:ExplodeVNum :""Yes""</ADD>" & "<ADD> SET: ExplodeFlag :""No""</ADD>" & "<ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD>" & "<ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD>" & "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" & "</REPORT>" & "</TDLMESSAGE>" & "</TDL>" & "</DESC>" & "</BODY>" & "</ENVELOPE>"

                zz = Nothing

                zz = Response_TallyRequest()


                If Ledger.Contains("&#194;") Then
                    Try
                        zz = zz.Replace("?", "Â")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "Â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        zz = zz.Replace("?", "Ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "Ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        zz = zz.Replace("?", "Ê")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "Ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        zz = zz.Replace("?", "Ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "Ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        zz = zz.Replace("?", "Ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "Ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        zz = zz.Replace("?", "Î")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "Î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        zz = zz.Replace("?", "Ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "Ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        zz = zz.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "Ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        zz = zz.Replace("?", "Ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "Ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        zz = zz.Replace("?", "Û")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "Û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        zz = zz.Replace("?", "Ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "Ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        zz = zz.Replace("?", "Ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "Ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        zz = zz.Replace("?", "Ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "Ẑ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        zz = zz.Replace("?", "â")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        zz = zz.Replace("?", "ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        zz = zz.Replace("?", "ê")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        zz = zz.Replace("?", "ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        zz = zz.Replace("?", "ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        zz = zz.Replace("?", "î")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        zz = zz.Replace("?", "ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        zz = zz.Replace("?", "ô")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        zz = zz.Replace("?", "ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        zz = zz.Replace("?", "û")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        zz = zz.Replace("?", "ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        zz = zz.Replace("?", "ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        zz = zz.Replace("?", "ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        zz = zz.Replace("�", "ẑ")
                    Catch ex As Exception
                    End Try
                Else
                    zz = zz.Replace("?", "")
                End If
                ' An empty ENVELOPE means the ledger returned no vouchers. Validation is set to
                ' "Yes" and the loop moves on to the next ledger without parsing anything.
                If zz.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                End If

                ' A reply with content resets Validation, so the flag reflects only the most
                ' recent ledger.
                Validation = "No"
                Try
                    ' HttpReplace is called with no arguments, and any error it raises is ignored.
                    HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception

                ' This handler catches any failure while the request is built, sent or patched. An
                ' example is a Nothing reply reaching zz.Contains. The whole routine then stops
                ' with a message, and rows already added for earlier ledgers stay in the grid but
                ' are never written to a sheet.
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Call EndProgressBar()
                Exit Sub
            End Try

            Try
                Call HttpReplace()
            Catch ex As Exception
            End Try
            ' st is loaded from RTxt_XML.Text, but the value is replaced at once by the reply text
            ' in zz.
            Dim st As String = Nothing
            st = RTxt_XML.Text
            st = zz
            ' The reply is placed on the clipboard only when it is non-empty. Clipboard.SetText
            ' does not accept an empty string.
            If Not String.IsNullOrEmpty(st) Then Clipboard.SetText(st)
            ' Adds a sheet after the active sheet, and the new sheet becomes active. It is deleted
            ' again further down, before parsing, so it lasts only for this ledger's cleanup.
            Dim worksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                ' Line breaks are turned into spaces so the reply becomes a single line. This lets
                ' the narration pattern below match across what were separate lines.
                st = st.Replace(vbNewLine, " ")

                Try

                    st = st.Replace(vbCrLf, " ")
                Catch ex As Exception
                End Try
                Try
                    st = st.Replace(vbLf, " ")
                Catch ex As Exception
                End Try
                ' Empty date elements are removed so they do not add an extra entry to the date
                ' list that drives the row loop.
                If st.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    st = st.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If st.Contains("</DSPVCHCRAMT>") Then
                    ' An empty narration element is placed after every closing credit tag, so each
                    ' credit amount is followed by one narration element.
                    st = st.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                ' Where a real narration element already followed the credit tag, the empty one
                ' just inserted is removed again. For example, "</DSPVCHCRAMT>
                ' <VCHLEDNARREXPLOSION>x" grows to include an empty pair and then goes back to its
                ' original text. The pattern matches only when exactly six spaces separate the two
                ' tags.
                If st.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    st = st.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception
            End Try
            zz = st
            Try
                ' All double quotes are removed from the cleaned text, and surrounding whitespace
                ' is trimmed.
                zz = zz.Replace("""", "").Trim()
            Catch ex As Exception
            End Try
            Try
                Clipboard.Clear()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Removes the temporary sheet added above, which is still the active sheet.
                ' Because alerts are off, Excel does not ask for confirmation.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception
            End Try

            Call EndProgressBar()

            ' The status text uses Ledger in its escaped form, so a name containing "&" shows
            ' "&amp;" here.
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            ' In Visual Basic, comparing a string with "= Nothing" is also true for an empty
            ' string, so an empty reply skips the regex cleanup too.
            If zz = Nothing Then
                Call EndProgressBar()
            Else
                Try
                    Dim input As String = zz

                    ' Removes encoded carriage returns, encoded line feeds and "&quot;" entities.
                    ' The combined "&#13;&#10;" pair is listed first, so a CR-LF pair is matched
                    ' as one unit.
                    Dim rx As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)

                    Dim result As String = rx.Replace(input, "")
                    zz = result
                Catch ex As Exception
                End Try
            End If
            Try
                ' Character 5 is a control character that XML 1.0 does not allow. Replacing it
                ' with a space keeps XmlDocument.Load from rejecting the text.
                zz = zz.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            Try
                Dim bodyText = zz
                Dim doc As XmlDocument = New XmlDocument()
                ' With no resolver, Load does not fetch any external DTD or entity that the text
                ' refers to.
                doc.XmlResolver = Nothing
                Try
                    ' The first attempt parses the cleaned reply straight from memory.
                    doc.Load(New StringReader(bodyText))
                Catch ex As Exception
                    ' If in-memory parsing fails, GetNewXMLFile receives the same text and the
                    ' document is loaded from a fixed file under pfFolderPath. That file is
                    ' deleted only at the end of the formatting branch.
                    GetNewXMLFile(bodyText)
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Try
                    ' This replacement changes zz after the document has already been loaded, so
                    ' it has no effect on the parsed values.
                    zz = zz.Replace("&amp:", "&")
                Catch ex As Exception
                End Try
                ' An XML document has only one root, so this list holds at most one ENVELOPE node.
                ' Each SelectNodes below reads that node's direct children in document order.
                Dim nodeListJonClosingBalance As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim JonDate As String = Nothing
                Dim JonDateArray As New ArrayList
                Dim AccNameLedVch As String = Nothing
                Dim AccNameArrayLedVch As New ArrayList
                Dim VchTypeLedVch As String = Nothing
                Dim VchTypeArrayLedVch As New ArrayList
                Dim VchNoLedVch As String = Nothing
                Dim VchNoArrayLedVch As New ArrayList
                Dim DrAmtLedVch As String = Nothing
                Dim DrAmtArrayLedVch As New ArrayList
                Dim CrAmtLedVch As String = Nothing
                Dim CrAmtArrayLedVch As New ArrayList

                ' The six lists are treated as parallel: entry i of each list is taken to belong
                ' to the i-th voucher line. A failed entry that is skipped shifts every later
                ' entry in that list.
                For Each NodeJonClosingbal As XmlNode In nodeListJonClosingBalance

                    Dim in_Loop As Integer = 0
                    Dim JonDatelist As XmlNodeList = NodeJonClosingbal.SelectNodes("DSPVCHDATE")
                    For Each JonDateNode As XmlNode In JonDatelist
                        Try
                            JonDate = JonDateNode.InnerText
                            ' The date text is wrapped as "CDate('...')" and stays wrapped through
                            ' the grid and the paste. Column A is stripped of "CDate('" and "')"
                            ' after pasting, so "CDate('x')" ends up as "x".
                            JonDate = "CDate('" & JonDate & "')"
                            JonDateArray.Add(JonDate)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim AccNamelist As XmlNodeList = NodeJonClosingbal.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each AccNameNode As XmlNode In AccNamelist
                        Try
                            AccNameLedVch = AccNameNode.InnerText
                            AccNameArrayLedVch.Add(AccNameLedVch)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim VchTypelist As XmlNodeList = NodeJonClosingbal.SelectNodes("DSPVCHTYPE")
                    For Each VchTypeNode As XmlNode In VchTypelist
                        Try
                            If VchTypeNode.InnerText <> "" Then
                                VchTypeLedVch = VchTypeNode.InnerText
                            Else
                                ' An empty voucher type becomes "-" so the list keeps one entry
                                ' per voucher. "-" never equals "Rcpt", so such lines are not
                                ' written.
                                VchTypeLedVch = "-"
                            End If
                            VchTypeArrayLedVch.Add(VchTypeLedVch)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim VchNolist As XmlNodeList = NodeJonClosingbal.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each VchNoNode As XmlNode In VchNolist
                        Try
                            If VchNoNode.InnerText <> "" Then
                                VchNoLedVch = VchNoNode.InnerText
                                ' The number is cut to size in three steps: the first six
                                ' characters are removed, the rest is trimmed, and the last
                                ' character is dropped. For example, "ABCDEF 123)" becomes "
                                ' 123)", then "123)", then "123". Text shorter than six characters
                                ' makes Remove throw, and that entry is left out of the list.
                                VchNoLedVch = VchNoLedVch.Remove(0, 6)
                                VchNoLedVch = VchNoLedVch.Trim()
                                VchNoLedVch = VchNoLedVch.Remove(VchNoLedVch.Length - 1)
                            Else
                                ' An empty number becomes "-" so the list stays aligned with the
                                ' dates.
                                VchNoLedVch = "-"
                            End If
                            VchNoArrayLedVch.Add(VchNoLedVch)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim DrAmtlist As XmlNodeList = NodeJonClosingbal.SelectNodes("DSPVCHDRAMT")
                    For Each DrAmtNode As XmlNode In DrAmtlist
                        Try
                            DrAmtLedVch = DrAmtNode.InnerText
                            ' Every minus sign is removed from the debit, so "-1500.00" becomes
                            ' "1500.00". Credits are kept exactly as received.
                            DrAmtLedVch = DrAmtLedVch.Replace("-", "")
                            DrAmtArrayLedVch.Add(DrAmtLedVch)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim CrAmtlist As XmlNodeList = NodeJonClosingbal.SelectNodes("DSPVCHCRAMT")
                    For Each CrAmtNode As XmlNode In CrAmtlist
                        Try
                            CrAmtLedVch = CrAmtNode.InnerText
                            CrAmtArrayLedVch.Add(CrAmtLedVch)
                        Catch ex As Exception
                        End Try
                    Next
                    ' The date count sets how many lines are read. If the type list is shorter,
                    ' the index throws and the outer Try skips that line. A shorter list for any
                    ' other cell leaves only that cell blank.
                    For i = 0 To JonDatelist.Count - 1
                        Try
                            ' The comparison is exact and case-sensitive, so only types equal to
                            ' "Rcpt" produce a row.
                            If VchTypeArrayLedVch(i).ToString = "Rcpt" Then
                                DGV_LedVch_Summary.Rows.Add()
                                Try
                                    ' Grid columns 0 to 6 receive, in order, date, ledger,
                                    ' account, voucher type, voucher number, debit and credit. The
                                    ' sheet formatting below depends on this order.
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = JonDateArray(i)
                                Catch ex As Exception
                                End Try
                                Try
                                    ' Character references such as "&amp;" and "&#194;" are turned back for display.
                                    Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                                Catch ex As Exception
                                End Try
                                Try
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = AccNameArrayLedVch(i)
                                Catch ex As Exception
                                End Try
                                Try
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = VchTypeArrayLedVch(i)
                                Catch ex As Exception
                                End Try


                                Try
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = VchNoArrayLedVch(i)
                                Catch ex As Exception
                                End Try
                                Try
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = DrAmtArrayLedVch(i)
                                Catch ex As Exception
                                End Try
                                Try
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = CrAmtArrayLedVch(i)
                                Catch ex As Exception
                                End Try

                            End If

                        Catch ex As Exception
                        End Try
                    Next
                Next
            Catch ex As Exception

                ' A parse failure ends the progress bar but does not stop the loop, so the next
                ' ledger is still requested.
                Call EndProgressBar()
            End Try

        Next

        ' The bar stays hidden while the sheet is written. ShowProgressBar shows it again
        ' afterwards.
        ProgressBar1.Visible = False
        GFName = "CashLedger4PymtNature"
        ' If no receipt rows were found for any ledger, only a marker sheet is made and the
        ' routine ends.
        If DGV_LedVch_Summary.RowCount = 0 Then
            Try
                Dim worksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim RName As String = "CashLedger4PymtNature"
                Try
                    ' ListOfSheetNames turns the base name into the sheet name. If renaming fails,
                    ' the new sheet keeps the name Excel gave it.
                    SheetFileName = ListOfSheetNames(RName)
                    Dim DupName As Excel.Worksheet = Globals.ThisAddIn.Application.ActiveSheet
                    DupName.Name = SheetFileName
                Catch ex As Exception
                End Try

                ' Clears every cell of the new sheet. The whole sheet stays selected, so the Bold
                ' setting that follows applies to the whole sheet, not only A1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try
            Exit Sub
        End If

        ' Validation is reset before the output sheet is built, so the choice of formatting branch
        ' below does not depend on the flag left by the last ledger.
        Validation = "No"


        ' The output sheet is added after the current active sheet and becomes the active sheet
        ' that every later step works on.
        Dim currentworksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
        Dim IRName As String = "CashLedger4PymtNature"

        Try
            SheetFileName = ListOfSheetNames(IRName)
            Dim DupName As Excel.Worksheet = Globals.ThisAddIn.Application.ActiveSheet
            DupName.Name = SheetFileName
        Catch ex As Exception
        End Try

        Try
            ' Delimiters runs before the paste, and any error it raises is ignored.
            Delimiters()
        Catch ex As Exception
        End Try

        Dim ered As Integer = 0

        ' Row 1 receives the grid's header texts, one per column, starting in column A.
        For i As Integer = 0 To DGV_LedVch_Summary.Columns.Count - 1
            ered = i
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_LedVch_Summary.Columns(ered).HeaderText.ToString
        Next


        'Field is bold
        With Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.Font
            .Bold = True

        End With
        'Copy to clipboard
        DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DGV_LedVch_Summary.SelectAll()
        ' GetClipboardContent returns the selected cells as tab-separated Unicode text, with no
        ' header row because of the copy mode set above.
        Dim s As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
        Clipboard.SetText(s, TextDataFormat.UnicodeText)
        'Paste to the CurrentWorkSheet

        With Globals.ThisAddIn.Application.ActiveSheet.Range(("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount)) & (DGV_LedVch_Summary.RowCount + 1))
            .Select()
        End With
        ' Paste writes the tab-separated text into the selected range, one grid row per sheet row.
        Globals.ThisAddIn.Application.ActiveSheet.Paste()
        Clipboard.Clear()

        releaseObject1(currentworksheet)
        With Globals.ThisAddIn.Application.ActiveSheet.tab
            .colorindex = 33

        End With
        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
        With Globals.ThisAddIn.Application.ActiveSheet.UsedRange
            .VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        End With

        With Globals.ThisAddIn.Application.ActiveSheet.Columns("A")

            .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

        End With

        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

        ' freeze pane
        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

        With Globals.ThisAddIn.Application.ActiveSheet

            .cells(1, 1).select()


            .Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            .Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter


            .cells(1, 1).EntireRow.font.bold = True
            .columns.autofit()
        End With

        Dim ColumnCounter As Integer
        ' Each used column wider than 80 is capped at 80 and set to wrap text, so long account
        ' names or narrations do not make very wide columns.
        For ColumnCounter = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
            With Globals.ThisAddIn.Application.ActiveSheet

                .cells(1, ColumnCounter + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    .cells(1, ColumnCounter + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColumnCounter + 1).select
            End With
        Next
        ' FreezeHeaderRow is called after the column widths are set.
        FreezeHeaderRow()

        Globals.ThisAddIn.Application.ScreenUpdating = True
        ShowProgressBar()


        ' Both branches remove the "CDate('" and "')" wrappers from column A. Only the second
        ' branch also aligns, styles, sorts and deletes the temporary XML file.
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try

        Else
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Try
                ' HormoniseColName runs after the dates are unwrapped and before the filter and
                ' alignment steps, and any error it raises is ignored.
                HormoniseColName()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter with no arguments switches the filter on or off, depending on whether
                ' it is already set.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select

                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                ' Each alignment follows the grid's column order: the date in A is right-aligned,
                ' ledger and account in B and C are left-aligned, type, number and debit in D to F
                ' are right-aligned, and credit in G is left-aligned.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                ' Columns F and G hold the debit and credit amounts, so they get the Comma number
                ' style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception
            End Try
            'Delete blank rows
            Try


                ' Removes every row whose voucher type cell in column D is blank. SpecialCells
                ' throws when there are no blank cells, and that error is ignored.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The sort is applied to the sheet named LedgerName1, while the key ranges are
                ' read from the active sheet. Rows are sorted by date, then voucher type, then
                ' voucher number, all ascending, with row 1 treated as the header.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth                                      ' Sort By Row/Columns 
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception
            End Try
            Try
                ' Removes the fallback file written when in-memory parsing failed, if it exists.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

        End If

        ' NRow is the number of used rows, including the header, and is taken after blank-type
        ' rows may have been deleted.
        Dim NRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' This call toggles the filter. If the earlier step left it on, it is turned off here
            ' before the new filter is applied.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & NRow & "").Select()

            ' Filters column G, the credit column, for blank cells, so only rows with no credit
            ' stay visible.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & NRow & "").AutoFilter(Field:=7, Criteria1:="=")
            ' Rows 2 to NRow were selected before the filter was applied. Deleting whole rows
            ' while a filter is on removes only the visible rows, which leaves just the rows that
            ' have a credit amount.
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' ShowAllData clears the filter so the rows that were kept become visible again.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' The debit column F is deleted, so the credit column moves into F and is renamed
            ' "Amount". The final sheet therefore shows receipts with their credit amounts only.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete
            Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Shows the form's progress bar again, full, once the sheet is written; it is hidden while
    ''' the grid is copied to the sheet.
    ''' </summary>
    Private Sub ShowProgressBar()
        ProgressBar1.Value = ProgressBar1.Maximum
        ProgressBar1.Visible = True
    End Sub
End Class
