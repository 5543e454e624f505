' Fetches the vouchers posted to a set of ledgers through XML requests and turns them into a
' formatted Excel worksheet. For each ledger name, the code escapes the text, builds the request
' in RequestXML, calls Response_TallyRequest, patches characters in the reply, then cleans and
' parses the XML into rows of DGV_DisplayExt. After all ledgers, the amounts are cut down to
' digits and dots. The grid then reaches a new sheet through the clipboard, and an AutoFilter pass
' deletes the rows whose column F is blank. Ledger, RequestXML, SheetFileName and a temporary XML
' file under pfFolderPath are declared or kept outside this method.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Windows.Forms
Imports System.Xml.XPath
Imports WINCER_PF.processThread
Imports System.IO
Imports Microsoft.Office.Interop.Excel
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports WINCER_Tab.CustomTabControl
Imports WINCER_GRD.DataGridView
Imports System.Security.Policy
Imports System.Reflection

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For every ledger in Ary_FixedAssetsSoldDuringYearLedgers, this requests the vouchers posted
    ''' to it for the year bounded by gReMinVal and gReMaxVal. Each ledger entry becomes a row in
    ''' DGV_DisplayExt. The grid is then written to a new worksheet placed after the active one.
    ''' Rows from all ledgers build up in the same grid.
    ''' </summary>
    Private Sub FixedAssetsSoldDuringYear()
        ' ScreenUpdating and DisplayAlerts stay off for the whole run. Within this method they are
        ' turned back on only in catch paths: both of them in the outer Catch, and ScreenUpdating
        ' alone when a request fails.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' DataSource is cleared first because Rows.Clear throws on a data-bound grid.
        DGV_DisplayExt.DataSource = Nothing
        ' Rows from every ledger build up in DGV_DisplayExt, so the grid is cleared once, before
        ' the ledger loop, and never between ledgers.
        DGV_DisplayExt.Rows.Clear()
        Try
            ' StartProgressBar1 runs once for the whole run. EndProgressBar is called after each
            ' ledger's request and again before the sheet is written.
            StartProgressBar1()
            ' XMLResponse is declared outside the loop, so it holds each ledger's reply in turn.
            ' It is reset to Nothing before each request.
            Dim XMLResponse As String = Nothing
            ' RequestXML is cleared once, before the loop. With neither option button checked it
            ' stays Nothing for every ledger. With one checked it is rebuilt for each ledger.
            RequestXML = Nothing
            ' Each item is turned into text with ToString and stored in the field Ledger, which
            ' the escaping, the request and the progress message all use. If the array itself is
            ' Nothing, For Each throws and the outer Catch ends the method.
            For Each sCol0 In Ary_FixedAssetsSoldDuringYearLedgers
                Ledger = sCol0.ToString
                ' Each check below runs in turn, so every listed character found is replaced.
                ' After them "<" becomes "&lt;".
                If Ledger.Contains("&") Then
                    ' "&" is escaped before any letter becomes a character reference. In the
                    ' reverse order, each new "&#194;" would become "&amp;#194;", and an XML
                    ' reader would then see the reference text instead of the letter.
                    Try
                        ' Ledger is spliced as raw text into the CHILDOF element, so a bare "&"
                        ' would make the request ill-formed XML.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("""") Then
                    Try
                        ' Quotes are dropped rather than escaped because the name sits inside a
                        ' quoted string in CHILDOF, and a quote would end that string early.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Â") Then
                    Try
                        ' Accented letters are sent as decimal character references, so "Î"
                        ' (U+00CE) goes out as "&#206;".
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception
                    End Try
                End If
                ' Each check tests for one letter, and Replace swaps every occurrence of it. A
                ' name containing the same letter twice therefore has both copies escaped in one
                ' pass.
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
                ' Lower-case letters are handled after the upper-case ones in the same way. The
                ' inserted references contain only "&", "#", digits and ";", so no later check can
                ' match text an earlier one produced, and their order does not change the result.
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
                ' "<" is escaped after "&" for the same reason as the letters. If it were done
                ' first, its "&lt;" would be turned into "&amp;lt;".
                Ledger = Ledger.Replace("<", "&lt;")
                Try
                    ' Both options build the same envelope. SVFROMDATE and SVTODATE give an
                    ' April-to-March year: gReMinVal 2023 and gReMaxVal 2024 give "01/04/2023" to
                    ' "31/03/2024". If neither option is checked, RequestXML is not assigned in
                    ' this pass.
                    If Rb_TallyGateway.Checked = True Then
                        ' The escaped name is the only part of the request that changes between
                        ' ledgers. The year bounds are concatenated from gReMinVal and gReMaxVal
                        ' as they stand. The reply is then searched for VOUCHER elements carrying
                        ' DATE, VOUCHERTYPENAME, VOUCHERNUMBER and the entry lists read further
                        ' on.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                    XMLResponse = Nothing
                    ' Response_TallyRequest is called with no argument, right after RequestXML is
                    ' set. If it returns Nothing, the Replace calls below throw and their catches
                    ' absorb it, and the empty-response check further down then skips the ledger.
                    XMLResponse = Response_TallyRequest()
                    Try
                        If Ledger.Contains("&#194;") Then
                            Try
                                XMLResponse = XMLResponse.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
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
                            XMLResponse = XMLResponse.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try
                    ' HttpReplace takes no argument, and its failures are ignored. It runs here
                    ' inside the request Try and once more after it.
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' Any failure while building or sending a request ends the method without
                    ' writing a sheet. Only ScreenUpdating is turned back on here; DisplayAlerts
                    ' stays off.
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
                ' The message shows Ledger after escaping, so "&" appears as "&amp;".
                WINCER_PF.processThread.Show("Extracting " + Ledger + " Transactions...Please wait...")
                ' Comparing a String with Nothing is also true for an empty string. An empty
                ' response therefore skips this ledger; later ledgers are still fetched.
                If XMLResponse = Nothing Then
                    EndProgressBar()
                    ' Continue For skips parsing for this ledger only. Rows already added for
                    ' earlier ledgers stay in the grid.
                    Continue For
                End If
                Try
                    ' Cleaning happens on the text before parsing, so the same stripped text is
                    ' also what GetNewXMLFile receives if Load fails.
                    Dim input As String = XMLResponse
                    ' Encoded CR, LF and "&quot;" are removed before parsing. Multi-line text is
                    ' therefore joined with no separator, and quotes vanish from values.
                    Dim r As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' For example, "Plot&#13;&#10;No. 4" becomes "PlotNo. 4", and "&quot;A&quot;"
                    ' becomes "A".
                    Dim temp As String = r.Replace(input, "")
                    XMLResponse = temp
                Catch ex As Exception

                End Try
                Try
                    ' Character 5 is not allowed in XML 1.0, so XmlDocument.Load would reject the
                    ' response if it stayed.
                    XMLResponse = XMLResponse.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try
                Try

                    ' A new XmlDocument is built for each ledger, so nothing from an earlier
                    ' ledger's document carries over.
                    Dim xml_doc As New XmlDocument
                    Try
                        ' Loading from a StringReader reads text that is already decoded, so any
                        ' encoding declaration inside the response is not used.
                        xml_doc.Load(New StringReader(XMLResponse))
                    Catch ex As Exception
                        ' On a parse error, the document is read from test_Db.XML under
                        ' pfFolderPath\WINCER\T_CAAT instead. That file is deleted once the sheet
                        ' is formatted.
                        GetNewXMLFile(XMLResponse)
                        ' If this second Load fails too, the exception reaches the Catch at the
                        ' end of this ledger's parsing block. The ledger then adds no rows, and
                        ' the loop goes on to the next one.
                        xml_doc.Load((pfFolderPath & "\WINCER\T_CAAT") & "\test_Db.XML")
                    End Try
                    ' Only VOUCHER elements under ENVELOPE/BODY/DATA/COLLECTION are read. A
                    ' response of another shape yields no rows and raises no error.
                    Dim xml_nodes As XmlNodeList = xml_doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    ' Each VOUCHER adds at least one row. Its date, type and number are worked out
                    ' once and copied into every row the voucher adds.
                    For Each node As XmlNode In xml_nodes
                        ' The three voucher fields start as "", so a missing node leaves a blank
                        ' cell rather than Nothing.
                        Dim EvoucherDate As String = ""
                        Dim EvoucherTypeName As String = ""
                        Dim EVoucherNumber As String = ""
                        ' EaccViewDate starts as Nothing, not "". A voucher with no DATE therefore
                        ' leaves cell 0 holding Nothing, and the amount clean-up never touches
                        ' column 0.
                        Dim EaccViewDate As String = Nothing
                        ' The three reads run in order, so a missing DATE or VOUCHERTYPENAME node
                        ' skips the reads after it. Those fields stay "".
                        Try
                            EvoucherDate = node.SelectSingleNode("DATE").InnerText
                            EvoucherTypeName = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            EVoucherNumber = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            ' DATE is read as yyyyMMdd. An empty or missing DATE skips the
                            ' conversion and leaves the date blank.
                            If Not EvoucherDate Is Nothing AndAlso EvoucherDate <> "" Then
                                ' This CDate result is overwritten on the next line, and a failing
                                ' CDate reaches the same text through the Catch. For example,
                                ' "20230415" becomes "15 " & getMonthName("04") & " 2023".
                                EaccViewDate = CDate(EvoucherDate.Substring(6, 2) + "/" + EvoucherDate.Substring(4, 2) + "/" + EvoucherDate.Substring(0, 4))
                                EaccViewDate = EvoucherDate.Substring(6, 2) + " " + getMonthName(EvoucherDate.Substring(4, 2)) + " " + EvoucherDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' A DATE shorter than 8 characters throws again here. That leaves the
                            ' voucher loop for this ledger, so its remaining vouchers are skipped.
                            EaccViewDate = EvoucherDate.Substring(6, 2) + " " + getMonthName(EvoucherDate.Substring(4, 2)) + " " + EvoucherDate.Substring(0, 4)
                        End Try
                        Try
                            ' Refresh and ColumnCount sit in a Try whose failure is ignored, so
                            ' the row is still added even if setting the count throws.
                            DGV_DisplayExt.Refresh()
                            ' The column count is set to 6 before each added row. The columns are:
                            ' 0 date, 1 ledger, 2 voucher type, 3 voucher number, 4 amounts with
                            ' "-", 5 other amounts.
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception
                        End Try
                        ' One row is added per voucher before its entries are read. If the voucher
                        ' has no entry in any of the three lists, the row keeps only date, type
                        ' and number.
                        DGV_DisplayExt.Rows.Add()
                        ' RowCount - 1 is taken as the row just added, and every cell write for
                        ' this voucher's first entry goes to that index.
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = EaccViewDate
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = EvoucherTypeName
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = EVoucherNumber
                        ' The three entry lists are walked in turn: LEDGERENTRIES.LIST, then
                        ' ALLLEDGERENTRIES.LIST, then ACCOUNTINGALLOCATIONS.LIST under
                        ' ALLINVENTORYENTRIES.LIST. Each path is relative to the current VOUCHER
                        ' node, so entries of other vouchers are not picked up.
                        Dim nodes = node.SelectNodes("LEDGERENTRIES.LIST")
                        ' i is declared inside the voucher loop, so it starts at 0 for every
                        ' VOUCHER.
                        Dim i As Integer = 0
                        For Each nodeI As XmlNode In nodes
                            ' The first entry writes into the row added above instead of adding
                            ' another. A voucher with n entries over all three lists therefore
                            ' yields n rows, or one row when n is 0.
                            If i = 0 Then
                                Dim ELedgerName As String = ""
                                Dim EAmount As String = ""
                                Try
                                    ' LEDGERNAME is read before AMOUNT, so a missing LEDGERNAME
                                    ' leaves both blank. An empty EAmount has no "-" or "=", so it
                                    ' reaches column 5 as "", and the later blank filter on column
                                    ' F deletes that row.
                                    ELedgerName = nodeI.SelectSingleNode("LEDGERNAME").InnerText
                                    EAmount = nodeI.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                ' The ledger name is written before the amount is parsed, so a row
                                ' keeps its ledger name even when the amount text is empty.
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ELedgerName
                                ' Amounts containing "-" go to column 4 and the rest to column 5.
                                ' With "=", only the text between the first and second "=" is
                                ' kept. For example, "X = -₹ 850.00" gives " 850.00", and the
                                ' leading space is removed later.
                                If EAmount.Contains("-") Then
                                    If EAmount.Contains("=") Then
                                        Dim strArr() As String = EAmount.Split(New Char() {"="c})
                                        ' "-₹ " is removed only where the sign, the symbol and the
                                        ' space appear together in that order. Any other leftover
                                        ' characters are stripped in the clean-up after all
                                        ' ledgers.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = strArr(1).Replace("-₹ ", "")
                                    Else
                                        ' Replace drops every "-", so "-15000.00" lands in column
                                        ' 4 as "15000.00".
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = EAmount.Replace("-", "")
                                    End If
                                Else
                                    ' For example, "X = ₹ 850.00" splits to " ₹ 850.00", and
                                    ' removing " ₹ " leaves "850.00" in column 5.
                                    If EAmount.Contains("=") Then
                                        Dim strArr() As String = EAmount.Split(New Char() {"="c})
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = strArr(1).Replace(" ₹ ", "")
                                    Else
                                        ' Text such as "1,500.00" goes to column 5 unchanged here.
                                        ' Commas and other non-digits are removed only in the
                                        ' clean-up after all ledgers.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = EAmount
                                    End If
                                End If
                            Else
                                ' This branch mirrors the first-entry branch, except that it adds
                                ' a fresh row before writing. The amount rules are the same.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = EaccViewDate
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = EvoucherTypeName
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = EVoucherNumber
                                Dim EleaName As String = ""
                                Dim EAmount As String = ""
                                Try
                                    EleaName = nodeI.SelectSingleNode("LEDGERNAME").InnerText
                                    EAmount = nodeI.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = EleaName
                                If EAmount.Contains("-") Then
                                    If EAmount.Contains("=") Then
                                        Dim strArr() As String = EAmount.Split(New Char() {"="c})
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = strArr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = EAmount.Replace("-", "")
                                    End If
                                Else
                                    If EAmount.Contains("=") Then
                                        Dim strArr() As String = EAmount.Split(New Char() {"="c})
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = strArr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = EAmount
                                    End If
                                End If
                            End If

                            ' i is not reset between LEDGERENTRIES.LIST, ALLLEDGERENTRIES.LIST and
                            ' the inventory allocations. So only the first entry found across all
                            ' three lists fills the row added for the voucher. Every later entry
                            ' adds its own row, repeating date, type and number.
                            i = i + 1
                        Next
                        Try
                            ' Unlike the LEDGERENTRIES loop, whose exceptions end the whole
                            ' ledger, this list runs inside its own Try. An exception here stops
                            ' only the remaining ALLLEDGERENTRIES entries, and the voucher still
                            ' goes on to its inventory allocations.
                            Dim itemL As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each nodeI As XmlNode In itemL
                                ' i is still 0 here only when the voucher had no
                                ' LEDGERENTRIES.LIST entry. In that case this list fills the
                                ' voucher's own row.
                                If i = 0 Then
                                    Dim ELedgerName As String = ""
                                    Dim EAmount As String = ""
                                    Try
                                        ELedgerName = nodeI.SelectSingleNode("LEDGERNAME").InnerText
                                        EAmount = nodeI.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ELedgerName
                                    If EAmount.Contains("-") Then
                                        If EAmount.Contains("=") Then
                                            Dim strArr() As String = EAmount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = strArr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = EAmount.Replace("-", "")
                                        End If
                                    Else
                                        If EAmount.Contains("=") Then
                                            Dim strArr() As String = EAmount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = strArr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = EAmount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = EaccViewDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = EvoucherTypeName
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = EVoucherNumber
                                    Dim EleaName As String = ""
                                    Dim EAmount As String = ""
                                    Try
                                        EleaName = nodeI.SelectSingleNode("LEDGERNAME").InnerText
                                        EAmount = nodeI.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = EleaName
                                    If EAmount.Contains("-") Then
                                        If EAmount.Contains("=") Then
                                            Dim strArr() As String = EAmount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = strArr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = EAmount.Replace("-", "")
                                        End If
                                    Else
                                        If EAmount.Contains("=") Then
                                            Dim strArr() As String = EAmount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = strArr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = EAmount
                                        End If
                                    End If
                                End If

                                i = i + 1
                            Next
                        Catch ex As Exception
                        End Try
                        Try
                            ' Ledger allocations nested under inventory entries are listed too,
                            ' one row each.
                            Dim itemIA As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            ' As with the list above, a failure ends only this list. i is 0 here
                            ' only if neither earlier list had an entry.
                            For Each nodeI As XmlNode In itemIA
                                If i = 0 Then
                                    Dim ELedgerName As String = ""
                                    Dim EAmount As String = ""
                                    Try
                                        ELedgerName = nodeI.SelectSingleNode("LEDGERNAME").InnerText
                                        EAmount = nodeI.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ELedgerName
                                    If EAmount.Contains("-") Then
                                        If EAmount.Contains("=") Then
                                            Dim strArr() As String = EAmount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = strArr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = EAmount.Replace("-", "")
                                        End If
                                    Else
                                        If EAmount.Contains("=") Then
                                            Dim strArr() As String = EAmount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = strArr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = EAmount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = EaccViewDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = EvoucherTypeName
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = EVoucherNumber
                                    Dim EleaName As String = ""
                                    Dim EAmount As String = ""
                                    Try
                                        EleaName = nodeI.SelectSingleNode("LEDGERNAME").InnerText
                                        EAmount = nodeI.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = EleaName
                                    If EAmount.Contains("-") Then
                                        If EAmount.Contains("=") Then
                                            Dim strArr() As String = EAmount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = strArr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = EAmount.Replace("-", "")
                                        End If
                                    Else
                                        If EAmount.Contains("=") Then
                                            Dim strArr() As String = EAmount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = strArr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = EAmount
                                        End If
                                    End If
                                End If

                                i = i + 1
                            Next
                        Catch ex As Exception
                        End Try
                    Next

                Catch ex As Exception
                End Try
            Next
            ' This clean-up runs once, after the loop, over the rows of all ledgers together. A
            ' failure in it is ignored and leaves the remaining rows as they were.
            Try
                Dim i1 As Integer
                ' Only digits and "." are kept in both amount columns, so signs, commas, currency
                ' symbols and spaces are dropped. For example, "1,23,456.50" becomes "123456.50".
                ' A cell that is Nothing is left alone.
                For i1 = 0 To DGV_DisplayExt.Rows.Count - 1 Step +1
                    If DGV_DisplayExt.Rows(i1).Cells(4).Value IsNot Nothing Then
                        DGV_DisplayExt.Rows(i1).Cells(4).Value = DGV_DisplayExt.Rows(i1).Cells(4).Value.ToString().Replace("-", "")
                        Dim Amount As String = DGV_DisplayExt.Rows(i1).Cells(4).Value
                        ' An empty amount counts as Nothing in this comparison, so it skips the
                        ' filter and is written back unchanged.
                        If Amount <> Nothing Then
                            ' For Each walks the original string, so reassigning Amount inside the
                            ' loop does not disturb the iteration.
                            For Each c As Char In Amount
                                Select Case c
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                    Case Else
                                        ' Replace removes every copy of c at once. In
                                        ' "1,23,456.50" the first visit to "," removes both
                                        ' commas, and the second visit finds nothing left to
                                        ' replace.
                                        Amount = Amount.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        ' The result, only digits and dots, goes back into the cell as text. The
                        ' sheet receives it later through the clipboard.
                        DGV_DisplayExt.Rows(i1).Cells(4).Value = Amount
                    End If
                    ' Column 5 only ever receives text without "-", so it goes straight to the
                    ' character filter.
                    If DGV_DisplayExt.Rows(i1).Cells(5).Value IsNot Nothing Then
                        Dim Amount As String = DGV_DisplayExt.Rows(i1).Cells(5).Value
                        If Amount <> Nothing Then
                            For Each c As Char In Amount
                                Select Case c
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                    Case Else
                                        Amount = Amount.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(i1).Cells(5).Value = Amount
                    End If
                Next
            Catch ex As Exception
            End Try
            ' Alignment set on the grid does not travel with the clipboard text. The sheet's
            ' amount columns are aligned separately further on.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' GFName is set before either sheet path runs, so it holds this report's name on both
            ' the empty and the filled path.
            GFName = "FixedAssetsSoldDuringYear"
            ' This check runs after the clean-up, so it sees the rows of every ledger together
            ' rather than ledger by ledger.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()
                Try
                    Dim newSheet As Object
                    ' The second argument is After, so the new sheet goes right after the active
                    ' one. It becomes the active sheet that the following ActiveSheet calls refer
                    ' to.
                    newSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Missing.Value, Missing.Value)
                    Dim sheetBaseName As String = "FixedAssetsSoldDuringYear"
                    Try
                        ' ListOfSheetNames receives the fixed base name. Its result is kept in
                        ' SheetFileName and used, with a "Vch_" prefix, as the sheet name.
                        SheetFileName = ListOfSheetNames(sheetBaseName)
                        ' If the rename fails, the sheet keeps the name Excel gave it.
                        Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                    Catch ex As Exception
                    End Try
                    ' All cells of the new sheet are cleared before the message is written into
                    ' A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    ' Selection is still the whole-sheet range, so bold applies to every cell, not
                    ' only A1.
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                ' Leaving here skips the filter and column steps at the end, which would otherwise
                ' run against the "No Records Found" sheet.
                Exit Sub
            End If
            Dim newSheet1 As Object
            ' The same insertion as on the empty path puts the report sheet right after the active
            ' one and makes it active. Every later ActiveSheet call depends on that.
            newSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Missing.Value, Missing.Value)
            Dim sheetfilename1 As String = "FixedAssetsSoldDuringYear"
            Try
                ' Naming follows the empty path. If it fails, the sheet keeps Excel's name and the
                ' report is still written.
                SheetFileName = ListOfSheetNames(sheetfilename1)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Try
                ' Delimiters runs before anything is written to the new sheet, and any failure in
                ' it is ignored.
                Delimiters()
            Catch ex As Exception
            End Try
            ' Grid column i goes to sheet column i + 1 because Excel cells count from 1, so grid
            ' columns 0 to 5 fill A1 to F1.
            For i = 0 To DGV_DisplayExt.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_DisplayExt.Columns(i).HeaderText.ToString
            Next
            Dim oSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim oMissing As Object = Missing.Value
            With oSheet
                ' Row 1 is made bold before the paste. The header formatting is applied again
                ' later, after the whole used range has been aligned.
                .Range("A1", oMissing).EntireRow.Font.Bold = True
                ' Header text is left out of the copy because the headers are already in row 1.
                ' The paste at A3 leaves row 2 empty, and the blank-column filter at the end
                ' removes it. The user's clipboard is replaced with the grid text.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                ' The UnicodeText form of the grid's clipboard content separates cells with tabs
                ' and rows with line breaks. The paste at A3 therefore spreads each grid row
                ' across columns A to F.
                Dim stringcopydataformat As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(stringcopydataformat, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            ' oSheet is handed to releaseObject1 after its last use. Later steps reach the sheet
            ' through ActiveSheet again.
            releaseObject1(oSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Left alignment over the used range is applied first, and the header row and columns
            ' A, D, E and F are realigned after it. The order of these steps therefore decides the
            ' final alignment.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' With row 2 selected, FreezePanes keeps row 1 in view while scrolling.
            ' FreezeHeaderRow is also called near the end.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' Row 1 is centred here. The later whole-column right alignment of A, D, E and F also
            ' covers their header cells, so only the headers of B and C stay centred.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.Bold = True
            ' Autofit is repeated after the header row turns bold, because bold text can need more
            ' width.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' i is declared As Object, so i + 1 is worked out at run time. The loop covers every
            ' column of the used range, starting from A.
            For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                ' Columns still wider than 80 after autofit are capped at 80 and wrapped.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next

            Try
                ' The column of A2 is column A, so this right-aligns column A over the left
                ' alignment set above. Columns D, E and F follow.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                ' Application.Cells, with no sheet named, addresses the active sheet, which is
                ' still the report sheet at this point.
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                ' Only E and F get the Comma style. Column D, the voucher number, is right-aligned
                ' but keeps the pasted format.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' The progress display ends before the temporary file is removed and the last
            ' formatting helpers run.
            EndProgressBar()

            Try
                ' The file is deleted whether or not the fallback read it.
                If System.IO.File.Exists((pfFolderPath & "\WINCER\T_CAAT") & "\test_Db.XML") = True Then
                    System.IO.File.Delete((pfFolderPath & "\WINCER\T_CAAT") & "\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' FreezeHeaderRow and HormoniseColName run after the temporary file is removed. A
            ' failure in HormoniseColName is ignored, while one in FreezeHeaderRow reaches the
            ' outer Catch.
            FreezeHeaderRow()
            Try
                HormoniseColName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' Screen updating and alerts are turned back on only when an exception reaches this
            ' Catch. The clean-up below is then skipped, as the active sheet may not be the
            ' report's.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Exit Sub
        End Try

        Try
            ' EmpRow runs only when the report sheet was written, because both the empty path and
            ' the outer Catch leave the method before this point.
            EmpRow()
        Catch ex As Exception
        End Try
        ' Row 1 holds the headers, so the used-range row count equals the last used row number.
        Dim lastRowsA As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        ' The filter, delete and rename steps share one Try, so a failure at any step skips the
        ' ones after it. The sheet may then keep the filter or both amount columns.
        Try
            ' Alerts are off so that Excel does not ask before deleting rows.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Selection.AutoFilter on A1 sets the filter over the data region around A1, which row
            ' 1 heads.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter
            ' Rows 2 to lastRowsA are selected before the filter is applied, and the Delete below
            ' acts on that selection.
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & lastRowsA & "").Select
            ' Field 6 is column F, and Criteria1 "=" matches blank cells.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & lastRowsA & "").Autofilter(Field:=6, Criteria1:="=")
            ' With the filter on, Excel deletes only the selected rows the filter leaves visible,
            ' which are those whose column F is blank. This drops rows whose amount went to column
            ' E (text containing "-"). It also drops voucher rows with no ledger entry and the
            ' empty row 2 left by pasting at A3.
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' ShowAllData clears the filter so all kept rows show. It throws when nothing is
            ' filtered, and the Catch absorbs that.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' The kept rows have nothing in column E, because each row carries one amount only, so
            ' the column is deleted. Column F shifts into E and is renamed "Amount".
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete
            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try
    End Sub
End Class
