' For each ledger name in Ary_GSTLiabilities4Ledgers, an XML export request is built for that
' ledger's vouchers between the two date pickers and sent through Response_TallyRequest. Before
' the name goes into the request it is escaped into character references, and the reply is patched
' and cleaned before XmlDocument parses it. Each DSPVCHDATE element of the reply then becomes one
' row of DGV_LedVch_Summary. After all ledgers are done, the grid is pasted through the clipboard
' into a new formatted, filtered and sorted Excel worksheet, or a 'No Records Found' sheet is made
' when the grid is empty. The shared fields Ledger, RequestXML, Validation and SheetFileName carry
' state between these steps and the other methods called here.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Net.Http
Imports System.Web
Imports WINCER_CM
Imports System.Data.Odbc
Imports WINCER_TAX
Imports System.IO.File
Imports Newtonsoft
Imports Newtonsoft.Json
Imports WINCER_PF
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs an active workbook in the host Excel and a filled Ary_GSTLiabilities4Ledgers. The grid
    ''' is cleared only here at the start, so rows from every ledger pile up in one grid and land on
    ''' one sheet.
    ''' </summary>
    Private Sub GSTLiabilitiesDuringYear4LedgerOption()
        ' Screen updates and alert prompts are switched off for the run; with alerts off, the
        ' sheet deletion below goes through without a confirmation prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' DataSource is dropped before Rows.Clear because a DataGridView throws on Rows.Clear
        ' while it is bound to a data source.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()
        STartProgressBar()
        Dim Response As String = Nothing
        ' RequestXML is a class field, not a local, and each pass of the loop rebuilds it before
        ' Response_TallyRequest is called.
        RequestXML = Nothing
        For Each ST3 In Ary_GSTLiabilities4Ledgers
            ' Ledger is also a class field; it is rewritten in place by the escaping below and
            ' decoded again only when rows are written to the grid.
            Ledger = ST3.ToString

            ' Each check below runs in turn, so every listed character found is handled, and
            ' Replace changes every occurrence of it.
            If Ledger.Contains("&") Then
                Try
                    ' '&' must be escaped first: if this ran after the letters below, the '&'
                    ' inside an inserted reference such as '&#194;' would itself become
                    ' '&amp;#194;'.
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("""") Then
                Try
                    ' Double quotes are dropped outright rather than escaped, so a name written as
                    ' 'A "B" Ltd' is requested as 'A B Ltd'.
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Â") Then
                Try
                    ' Each accented letter becomes a decimal character reference of its code
                    ' point, e.g. 'Â' (194) turns 'ÂB' into '&#194;B'; the reply repair further
                    ' down searches the name for these same reference texts, so both lists must
                    ' stay in step.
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
                    ' 'Ẑ' and 'ẑ' lie outside Latin-1, so their references, 7824 and 7825, have
                    ' four digits; the matching checks on the reply use the same text.
                    Ledger = Ledger.Replace("Ẑ", "&#7824;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("â") Then
                Try
                    ' Lowercase Latin-1 letters sit 32 above their uppercase forms ('â' 226, 'Â'
                    ' 194), while the other letters here sit 1 above ('ĉ' 265, 'Ĉ' 264); a new
                    ' letter needs its own exact code point.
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
                ' The request asks for the Ledger Vouchers report in XML for the escaped name,
                ' with SET lines in the TDL block giving the date range and explode flags. Day and
                ' month are written without zero padding, e.g. day 5 and month 4 give '5/4/'
                ' followed by the year.
                RequestXML = "<ENVELOPE>" _
                    & "<HEADER>" _
                    & "<VERSION>1</VERSION>" _
                    & "<TALLYREQUEST>Export</TALLYREQUEST>" _
                    & "<TYPE>Data</TYPE>" _
                    & "<ID>Ledger Vouchers</ID>" _
                    & "</HEADER>" _
                    & "<BODY>" _
                    & "<DESC>" _
                    & "<STATICVARIABLES>" _
                    & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" _
                    & "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" _
                    & "</STATICVARIABLES>" _
                    & "<TDL>" _
                    & "<TDLMESSAGE>" _
                    & "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" _
                    & "<ADD> SET:ExplodeVNum :""Yes""</ADD>" _
                    & "<ADD> SET: ExplodeFlag :""No""</ADD>" _
                    & "<ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD>" _
                    & "<ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD>" _
                    & "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" _
                    & "</REPORT>" _
                    & "</TDLMESSAGE>" _
                    & "</TDL>" _
                    & "</DESC>" _
                    & "</BODY>" _
                    & "</ENVELOPE>"

                ' If Response_TallyRequest throws, Response keeps this Nothing and the outer Catch
                ' skips the ledger, so no earlier reply is reused.
                Response = Nothing
                Response = Response_TallyRequest()

                If Ledger.Contains("&#194;") Then
                    Try
                        Response = Response.Replace("?", "Â")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("?", "Â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        Response = Response.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        Response = Response.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        Response = Response.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        Response = Response.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        Response = Response.Replace("?", "Î")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "Î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        Response = Response.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        Response = Response.Replace("?", "Ô")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        Response = Response.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        Response = Response.Replace("?", "Û")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "Û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        Response = Response.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        Response = Response.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        Response = Response.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        Response = Response.Replace("?", "â")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        Response = Response.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        Response = Response.Replace("?", "ê")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        Response = Response.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        Response = Response.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        Response = Response.Replace("?", "î")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        Response = Response.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        Response = Response.Replace("?", "ô")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        Response = Response.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        Response = Response.Replace("?", "û")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        Response = Response.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        Response = Response.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        Response = Response.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response = Response.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try
                Else
                    ' When the name held none of the listed references, every '?' is removed from
                    ' the reply. This Replace has no inner Try, so a Nothing reply throws here and
                    ' ends in the outer Catch.
                    Response = Response.Replace("?", "")
                End If

                ' A reply that contains '<ENVELOPE></ENVELOPE>' is treated as empty: Validation
                ' becomes 'Yes' and the ledger is skipped before any worksheet is touched.
                If Response.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"
                    Try
                        ' HttpReplace runs here and once more after this Try block, so a non-empty
                        ' reply passes through it twice; its exceptions are ignored both times.
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception
                ' Any failure while building, sending or repairing the request ends here. The
                ' progress bar is closed, screen updating is turned back on and a message box is
                ' shown, once for each failing ledger, before the loop moves on.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                Continue For
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim XML As String = Nothing
            XML = RTxt_XML.Text
            XML = Response
            ' Clipboard.SetText throws on an empty or Nothing string, so the reply is copied only
            ' when it has text.
            If Not String.IsNullOrEmpty(XML) Then Clipboard.SetText(XML)
            ' Worksheets.Add with the active sheet as its After argument adds a sheet after it and
            ' makes the new sheet active; the ActiveSheet.Delete further down removes that same
            ' sheet, which is still active then.
            Dim ws4 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                ' CRLF pairs are replaced before single LFs so that 'a' CR LF 'b' becomes 'a b';
                ' in the other order the CR would stay behind in the text.
                XML = XML.Replace(vbCrLf, " ")
                Try
                    XML = XML.Replace(vbLf, " ")
                Catch ex As Exception

                End Try

                ' Empty DSPVCHDATE elements are removed because the grid gets one row per
                ' DSPVCHDATE node, and an empty one would add a row with no date.
                If XML.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    XML = XML.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If XML.Contains("</DSPVCHCRAMT>") Then
                    ' An empty VCHLEDNARREXPLOSION is put after every credit amount; the next step
                    ' takes it out again where a real VCHLEDNARREXPLOSION follows after exactly
                    ' six spaces, so those entries keep only the real one.
                    XML = XML.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                If XML.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    XML = XML.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")

                End If
            Catch ex As Exception

            End Try
            Response = XML
            Try
                ' All remaining double quotes are dropped and surrounding whitespace trimmed,
                ' before the Nothing check below.
                Response = Response.Replace("""", "").Trim
            Catch ex As Exception

            End Try
            Try
                ' The clipboard copy of the reply made above is cleared here, so it is not left
                ' behind on the clipboard.
                Clipboard.Clear()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception

            End Try
            EndProgressBar()

            ' The message names the ledger in its escaped form, e.g. 'A &amp; B', because Ledger
            ' is decoded only when rows are written.
            processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' For a String, VB treats "= Nothing" as equal to an empty string, so an empty reply
            ' takes this branch. Only this ledger is skipped; the next one is requested.
            If Response = Nothing Then
                EndProgressBar()
                Continue For
            Else
                Try
                    Dim inputStr As String = Response
                    ' Encoded line breaks and '&quot;' references are removed from the text, e.g.
                    ' 'A&#13;&#10;B' becomes 'AB'; the order of the alternatives does not change
                    ' the result because each match is replaced with nothing.
                    Dim settingsRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim outputStr As String = settingsRegex.Replace(inputStr, "")
                    Response = outputStr
                Catch ex As Exception
                End Try
            End If

            Try
                ' XML 1.0 forbids the NUL character, so each one becomes a space before
                ' XmlDocument.Load, which would otherwise reject the whole reply.
                Response = Response.Replace(ControlChars.NullChar, " ")
            Catch ex As Exception

            End Try

            Try
                Dim doc As New XmlDocument
                Try
                    ' If direct parsing fails, GetNewXMLFile is given the reply and the document
                    ' is loaded from test_Db.XML under pfFolderPath instead. If that second load
                    ' also fails, the outer Catch closes the progress bar and this ledger adds no
                    ' rows.
                    doc.Load(New StringReader(Response))
                Catch ex As Exception
                    GetNewXMLFile(Response)
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End Try
                Try
                    Response = Response.Replace("&amp:", "&")
                Catch ex As Exception

                End Try
                ' Selecting '/ENVELOPE' yields only the root element, and each field below is read
                ' from its direct children of that name, in document order.
                Dim Nodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                ' Six lists are filled in parallel, one for each grid column other than the ledger
                ' name, and grid row i takes entry i from every list.
                Dim v1 As String = Nothing
                Dim Ary_v1 As New ArrayList()
                Dim v2 As String = Nothing
                Dim Ary_v2 As New ArrayList()
                Dim v3 As String = Nothing
                Dim Ary_v3 As New ArrayList()
                Dim v4 As String = Nothing
                Dim Ary_v4 As New ArrayList()
                Dim v5 As String = Nothing
                Dim Ary_v5 As New ArrayList()
                Dim v6 As String = Nothing
                Dim Ary_v6 As New ArrayList()
                For Each properties As XmlNode In Nodes
                    Dim i As Integer = 0
                    Dim Nodes1 As XmlNodeList = properties.SelectNodes("DSPVCHDATE")

                    For Each Note As XmlNode In Nodes1
                        Try
                            v1 = Note.InnerText
                            ' The date is stored wrapped as CDate('...') text; once the data is on
                            ' the sheet, find-and-replace on column A strips the wrapper again.
                            v1 = "CDate('" & v1 & "')"
                            Ary_v1.Add(v1)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim Nodes2 As XmlNodeList = properties.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each Note As XmlNode In Nodes2
                        Try

                            v2 = Note.InnerText
                            Ary_v2.Add(v2)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim Nodes3 As XmlNodeList = properties.SelectNodes("DSPVCHTYPE")
                    For Each Note As XmlNode In Nodes3
                        Try
                            ' An empty voucher type is stored as '-'. A cell in column D is
                            ' therefore blank only when no DSPVCHTYPE entry existed for that row
                            ' index, which the row deletion near the end relies on.
                            If Note.InnerText <> "" Then
                                v3 = Note.InnerText
                            Else
                                v3 = "-"
                            End If
                            Ary_v3.Add(v3)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim Nodes8 As XmlNodeList = properties.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each Note As XmlNode In Nodes8
                        Try
                            If Note.InnerText <> "" Then
                                v4 = Note.InnerText
                                ' The first six characters are dropped, then the trimmed text
                                ' loses its last character: 'abcdef 12)' gives ' 12)' and then
                                ' '12'. Text shorter than six characters makes Remove throw, and
                                ' the Catch leaves that entry out of Ary_v4.
                                v4 = v4.Remove(0, 6)
                                v4 = v4.Trim().Remove(v4.Trim().Length - 1)
                            Else
                                v4 = "-"
                            End If
                            Ary_v4.Add(v4)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim Nodes4 As XmlNodeList = properties.SelectNodes("DSPVCHDRAMT")
                    For Each Note As XmlNode In Nodes4
                        Try
                            v5 = Note.InnerText
                            ' Minus signs are removed from debit amounts, e.g. '-1500.00' becomes
                            ' '1500.00'; credit amounts are kept as read.
                            v5 = v5.Replace("-", "")
                            Ary_v5.Add(v5)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim Nodes5 As XmlNodeList = properties.SelectNodes("DSPVCHCRAMT")
                    For Each Note As XmlNode In Nodes5
                        Try

                            v6 = Note.InnerText
                            Ary_v6.Add(v6)
                        Catch ex As Exception

                        End Try
                    Next
                    ' One grid row is added per DSPVCHDATE node. When another list is shorter,
                    ' indexing past its end throws and the Catch leaves that cell empty, but the
                    ' row is kept.
                    For i = 0 To Nodes1.Count - 1

                        ' Cells 0 to 6 hold date, ledger name, account, voucher type, voucher
                        ' number, debit and credit, which become sheet columns A to G.
                        DGV_LedVch_Summary.Rows.Add()
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = Ary_v1(i)
                        Catch ex As Exception

                        End Try
                        Try
                            ' Character references such as "&amp;" and "&#194;" are turned back for display.
                            Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                            ' Decoding runs on the shared field once per row, after the progress
                            ' message has already shown the escaped form.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = Ary_v2(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = Ary_v3(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = Ary_v4(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = Ary_v5(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = Ary_v6(i)
                        Catch ex As Exception

                        End Try
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
            End Try
        Next
        GFName = "GSTLiabilitiesDuringYear"
        ' With no rows, a new sheet is named through ListOfSheetNames, fully cleared and given 'No
        ' Records Found', and the method returns. Header freezing, date cleanup, sorting and
        ' test_Db.XML removal below do not run in that case.
        If DGV_LedVch_Summary.RowCount = 0 Then
            Try
                Dim ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim FName = "GSTLiabilitiesDuringYear"
                Try
                    SheetFileName = ListOfSheetNames(FName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                ' The selection is still the whole sheet cleared above, so the bold font applies
                ' to every cell, not only A1.
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Exit Sub
            Catch ex As Exception
                Exit Sub
            End Try
        Else
            ' Validation is reset here, so the check after FreezeHeaderRow takes its second
            ' branch, which adds filtering, alignment, sorting and file cleanup.
            Validation = "No"
            Dim ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim FName = "GSTLiabilitiesDuringYear"
            Try
                SheetFileName = ListOfSheetNames(FName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try

            Dim i As Integer = 0
            ' Row 1 takes the grid's header texts, one cell per grid column, so the pasted rows
            ' below line up under them.
            For i = 0 To DGV_LedVch_Summary.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, (i + 1)) = DGV_LedVch_Summary.Columns(i).HeaderText.ToString
            Next
            Dim xlsheet
            xlsheet = Globals.ThisAddIn.Application.ActiveSheet
            xlsheet.Range("A1").EntireRow.Font.Bold = True
            ' The rows are copied without headers as Unicode tab-separated text and pasted from
            ' A2. With 7 columns and 120 rows, the target runs from A2 to row 121 in the column
            ' that ConvertToLetter gives for 7.
            DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_LedVch_Summary.SelectAll()
            Dim dataObj As DataObject = DGV_LedVch_Summary.GetClipboardContent()
            Dim dataStr As String
            dataStr = DirectCast(dataObj.GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(dataStr, TextDataFormat.UnicodeText)
            xlsheet.Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & CInt(DGV_LedVch_Summary.RowCount + 1)).Select()
            xlsheet.paste()
            Clipboard.Clear()
            xlsheet = Nothing
            releaseObject1(xlsheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Selecting row 2 before setting FreezePanes freezes everything above it, which keeps
            ' the header row in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Dim i1 As Integer
            ' After autofit, any used column wider than 80 is capped at 80 and set to wrap, so
            ' long names break across lines instead of widening the sheet.
            For i1 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1).entirecolumn.select

                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, (i1 + 1)).select()
            Next i1
        End If
        FreezeHeaderRow()
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' The CDate(' prefix and ') suffix are removed from column A, leaving only the
                ' date text each cell received from the reply.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:= _
                   XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, _
                   SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:= _
                      XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, _
                      SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception

            End Try
        Else
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            ' The same cleanup of column A as in the first branch, run here without a surrounding
            ' Try, before the filter and formatting steps.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:= _
              XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, _
              SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:= _
                  XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, _
                  SearchFormat:=False, ReplaceFormat:=False)
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter is switched on for the block that contains A1, with row 1 as its
                ' header.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' Alignment by column: A (date) right, B and C (ledger, account) left, D to F
                ' right, G left.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").entirecolumn.Select
                ' Columns F and G hold debit and credit, grid cells 5 and 6, and get the Comma
                ' number style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                ' Rows whose voucher type in column D is blank are deleted. SpecialCells raises an
                ' error when no blank cell exists, and the Catch ignores it.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Earlier sort fields are cleared first so they do not stack with the new ones.
                ' The worksheet named by LedgerName1 is then sorted by A, then D, then E, all
                ' ascending, with row 1 kept as the header.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:= _
                                                    Excel.XlSortOrder.xlAscending, DataOption:= _
                                                    Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:= _
                                                Excel.XlSortOrder.xlAscending, DataOption:= _
                                                Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:= _
                                                Excel.XlSortOrder.xlAscending, DataOption:= _
                                                Excel.XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception

            End Try
            Try
                ' test_Db.XML is written only on the fallback parsing path above and is removed
                ' here when it exists.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

End Class
