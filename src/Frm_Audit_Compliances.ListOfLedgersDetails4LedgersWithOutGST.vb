' Builds an Excel sheet of voucher lines for each ledger in Ary_LedgersUnderExpenseVouchers,
' leaving out lines whose counter ledger name contains "gst". For each ledger the name is escaped
' into a Tally XML export request for 1 April gReMinVal to 31 March gReMaxVal. The reply from
' Response_TallyRequest is repaired as text, loaded into an XmlDocument, and read into parallel
' lists whose items at the same index form one row of DGV_LedVch_Summary. After all ledgers the
' grid is copied through the clipboard onto a new sheet, or a "No Records Found" sheet is made
' when the grid is empty; only with rows does formatting, sorting, optional group columns and an
' AutoFilter follow. Shared form state (RequestXML, Validation, Ledger, NoRecord_All) and the
' active Excel sheet tie the steps together, so each sheet call acts on whatever sheet is active
' at that moment.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32
Imports WINCER_PF


Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every sheet step acts on the workbook's active sheet at the time it runs, so the order of
    ''' the Add, Select and Delete calls decides which sheet is changed.
    ''' </summary>
    Private Sub ListOfLedgersDetails4LedgersWithOutGST()

        ' Screen updating and alerts stay off for the whole run. Only the no-response handler
        ' turns screen updating back on. Alerts must be off when the scratch sheet is deleted so
        ' that Excel asks nothing.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False


        ' Rows from every ledger pile up in this one grid, so it is emptied once here and never
        ' inside the loop. The final sheet is a copy of all of it.
        DGV_LedVch_Summary.Rows.Clear()
        DGV_LedVch_Summary.DataSource = Nothing

        StartProgressBar1()

        Dim sResponse As String = Nothing
        ' If neither Rb_TallyGateway nor Rb_Custom is checked, no request is built in the loop.
        ' RequestXML then stays Nothing for the first ledger and keeps the previous ledger's
        ' request after that.
        RequestXML = Nothing


        ' Each ledger is requested and parsed on its own. A failure in one goes to a handler that
        ' moves on to the next, so one bad reply does not stop the others.
        For Each XX In Ary_LedgersUnderExpenseVouchers
            ' From here Ledger holds the escaped request form. XX stays the raw name and is what
            ' goes into column B.
            Ledger = XX.ToString

            ' The name is pasted straight into the request XML, so characters that would break it
            ' are rewritten first. Each check below runs in turn, so every listed character found
            ' is handled. "&" becomes "&amp;" and a double quote is removed rather than escaped.
            ' Each listed accented letter becomes its decimal character reference, e.g.
            ' "Fête" is sent as "F&#234;te".
            If Ledger.Contains("&") Then
                Try
                    ' This must run before the < and > rewrite. If it ran later, the "&lt;" made
                    ' there would turn into "&amp;lt;".
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try
            End If
            ' For example, "A<B" is sent as "A&lt;B", so Tally receives the literal character
            ' back.
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
            If Ledger.Contains("""") Then
                Try
                    ' The grid still shows the quote, because column B is filled from XX and not
                    ' from Ledger.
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
            ' This Else belongs only to the last check, so it runs whenever the name has no ẑ and
            ' changes nothing.
            If Ledger.Contains("ẑ") Then
                Try
                    Ledger = Ledger.Replace("ẑ", "&#7825;")
                Catch ex As Exception
                End Try
            Else
                Ledger = Ledger
            End If

            ' SelectedLedgerName gets the escaped form, for example "A &amp; B", not the raw name.
            SelectedLedgerName = Ledger
            Try
                If Rb_TallyGateway.Checked = True Then
                    ' The date range is built from gReMinVal and gReMaxVal. For example, 2022 and
                    ' 2023 give SVFROMDATE 01/04/2022 and SVTODATE 31/03/2023.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' This builds exactly the same request as the gateway branch. The two radio
                    ' buttons differ only in whether a request is built at all.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If

                sResponse = Nothing
                ' Response_TallyRequest is called with no argument, after RequestXML has been set
                ' for this ledger. A Nothing reply makes the Replace in the Else branch or the
                ' envelope check throw, which lands in the no-response handler.
                sResponse = Response_TallyRequest()

                If Ledger.Contains("&#194;") Then
                    Try
                        sResponse = sResponse.Replace("?", "Â")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "Â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        sResponse = sResponse.Replace("?", "Ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "Ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        sResponse = sResponse.Replace("?", "Ê")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "Ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        sResponse = sResponse.Replace("?", "Ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "Ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        sResponse = sResponse.Replace("?", "Ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "Ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        sResponse = sResponse.Replace("?", "Î")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "Î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        sResponse = sResponse.Replace("?", "Ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "Ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        sResponse = sResponse.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "Ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        sResponse = sResponse.Replace("?", "Ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "Ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        sResponse = sResponse.Replace("?", "Û")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "Û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        sResponse = sResponse.Replace("?", "Ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "Ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        sResponse = sResponse.Replace("?", "Ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "Ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        sResponse = sResponse.Replace("?", "Ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "Ẑ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        sResponse = sResponse.Replace("?", "â")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        sResponse = sResponse.Replace("?", "ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        sResponse = sResponse.Replace("?", "ê")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        sResponse = sResponse.Replace("?", "ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        sResponse = sResponse.Replace("?", "ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        sResponse = sResponse.Replace("?", "î")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        sResponse = sResponse.Replace("?", "ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        sResponse = sResponse.Replace("?", "ô")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        sResponse = sResponse.Replace("?", "ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        sResponse = sResponse.Replace("?", "û")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        sResponse = sResponse.Replace("?", "ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        sResponse = sResponse.Replace("?", "ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        sResponse = sResponse.Replace("?", "ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        sResponse = sResponse.Replace("�", "ẑ")
                    Catch ex As Exception
                    End Try
                Else
                    sResponse = sResponse.Replace("?", "")
                End If

                ' An empty envelope means no vouchers for this ledger. Validation is set and the
                ' rest of the loop, scratch sheet included, is skipped, so no row and no
                ' NoRecord_All entry is made.
                If (sResponse).Contains("<ENVELOPE></ENVELOPE>") = True Then
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"
                End If

                Try
                    ' Any error from HttpReplace is ignored so the reply still goes on to be
                    ' parsed.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Reached when the request or the reply handling throws, for example on a Nothing
                ' reply. The message shows once for each such ledger, screen updating is switched
                ' back on, and the next ledger is tried.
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

            Dim reponseTemp As String = Nothing
            reponseTemp = RTxt_XML.Text
            reponseTemp = sResponse

            Clipboard.SetText(reponseTemp)


            Dim newSheet As Object

            ' Worksheets.Add puts the new sheet before the active one and makes it active. It is a
            ' scratch sheet removed again by the ActiveSheet.Delete further down, which relies on
            ' it still being active then.
            newSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Before:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))


            Try
                Try
                    ' Line breaks become spaces so the tag patterns below match across what were
                    ' separate lines. For example, a CR LF followed by a four-space indent becomes
                    ' six spaces, which is the gap the third pattern expects.
                    reponseTemp = reponseTemp.Replace(vbCr, " ")
                Catch ex As Exception

                End Try

                Try
                    reponseTemp = reponseTemp.Replace(vbLf, " ")
                Catch ex As Exception

                End Try

                ' Empty date elements are removed before parsing, so such lines do not count
                ' toward the row total. That total is taken from the number of DSPVCHDATE nodes.
                If reponseTemp.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    reponseTemp = reponseTemp.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If

                If reponseTemp.Contains("</DSPVCHCRAMT>") Then
                    ' Every credit amount gets an empty VCHLEDNARREXPLOSION after it, so each
                    ' voucher line ends with that element even when Tally sent none.
                    reponseTemp = reponseTemp.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If

                If reponseTemp.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    ' Where a real VCHLEDNARREXPLOSION already followed, the empty one just added
                    ' is taken out again, so no line ends up with two.
                    reponseTemp = reponseTemp.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try


            sResponse = reponseTemp


            Try
                ' Every double quote left in the reply is removed and outer spaces are trimmed
                ' before parsing.
                sResponse = sResponse.Replace("""", "").Trim
            Catch ex As Exception
            End Try


            Try
                Clipboard.Clear()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Deletes the scratch sheet added above. With alerts off Excel asks for no
                ' confirmation, and any failure is ignored.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception
            End Try
            EndProgressBar()
            ' The message shows the escaped name, for example "Extracting A &amp; B
            ' Transactions...Please wait...".
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' A VB string compared = Nothing is also true when it is empty, so both an empty and a
            ' Nothing reply skip the entity cleanup.
            If sResponse = Nothing Then
                EndProgressBar()
            Else
                Try
                    Dim findPtrn As String = sResponse
                    ' Removes encoded line breaks and &quot; entities. The combined &#13;&#10; is
                    ' listed first so a CR LF pair goes in one match.
                    Dim re As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim replace As String = re.Replace(findPtrn, "")
                    sResponse = replace
                Catch ex As Exception

                End Try
            End If

            Try
                ' Chr(5) is not allowed in XML 1.0, so it is turned into a space before the parse.
                sResponse = sResponse.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim XMLDoc As New XmlDocument
                Try
                    ' If the text does not parse, GetNewXMLFile is given the reply and the
                    ' document is read from test_Db.XML under pfFolderPath instead. An error there
                    ' passes to the outer handler, which adds the ledger to NoRecord_All.
                    XMLDoc.Load(New IO.StringReader(sResponse))
                Catch ex As Exception
                    GetNewXMLFile(sResponse)       '' Function Calling

                    XMLDoc.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Try
                    sResponse = sResponse.Replace("&amp:", "&")
                Catch ex As Exception

                End Try

                ' The path is absolute, so this selects the root only when it is named ENVELOPE.
                ' Any other root gives an empty list and this ledger adds no rows.
                Dim XMLnodes As XmlNodeList = XMLDoc.DocumentElement.SelectNodes("/ENVELOPE")

                ' The lists below are each filled from their own tag and joined later only by
                ' index, so item n of each is taken as voucher line n. A list shorter than the
                ' date list leaves cells empty or stops this ledger.
                Dim VchDate As String = Nothing
                Dim ary_VchDate As New ArrayList
                Dim Ledger_A As String = Nothing
                Dim ary_Ledger_A As New ArrayList
                Dim LedVchNumber As String = Nothing
                Dim ary_LedVchNumber As New ArrayList
                Dim ExpLedVchNumber As String = Nothing
                Dim ary_ExpLedVchNumber As New ArrayList
                Dim DebitAmount As String = Nothing
                Dim ary_DebitAmount As New ArrayList
                Dim CreditAmount As String = Nothing
                Dim ary_CreditAmount As New ArrayList


                For Each XMLNode As XmlNode In XMLnodes

                    Dim z As Integer = 0

                    Dim TotXMLNodes As XmlNodeList = XMLNode.SelectNodes("DSPVCHDATE")
                    For Each xn As XmlNode In TotXMLNodes
                        Try
                            VchDate = xn.InnerText
                            ' The date is stored wrapped as text; for example, 01-04-2022 becomes
                            ' CDate('01-04-2022'). The wrapper is stripped from column A after the
                            ' paste.
                            VchDate = "CDate('" & VchDate & "')"
                            ary_VchDate.Add(VchDate)
                        Catch ex As Exception
                        End Try
                    Next


                    ' Counter ledger names, later tested for "gst" to decide which lines are kept.
                    Dim TotXMLNodesLedA As XmlNodeList = XMLNode.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each xn As XmlNode In TotXMLNodesLedA
                        Try
                            Ledger_A = xn.InnerText
                            ary_Ledger_A.Add(Ledger_A)
                        Catch ex As Exception
                        End Try
                    Next


                    ' DSPVCHTYPE values are collected into ary_LedVchNumber and end up in column
                    ' D.
                    Dim TotXMLNodesVchNum As XmlNodeList = XMLNode.SelectNodes("DSPVCHTYPE")
                    For Each xn As XmlNode In TotXMLNodesVchNum

                        Try
                            ' An empty voucher type is stored as "-", which keeps column D
                            ' non-blank for that row so the blank-row delete later leaves it
                            ' alone.
                            If xn.InnerText <> "" Then
                                LedVchNumber = xn.InnerText
                            Else
                                LedVchNumber = "-"
                            End If
                            ary_LedVchNumber.Add(LedVchNumber)
                        Catch ex As Exception
                        End Try
                    Next


                    Dim TotXMLNodesVchExpNum As XmlNodeList = XMLNode.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each xn As XmlNode In TotXMLNodesVchExpNum
                        Try
                            If xn.InnerText <> "" Then
                                ExpLedVchNumber = xn.InnerText
                                ' Drops the first six characters and then the last one, e.g.
                                ' "ABCDEF1234X" gives "1234". A value of six characters or fewer
                                ' throws, and "-" is added for that line, so later entries keep
                                ' their place against the other lists.
                                ExpLedVchNumber = ExpLedVchNumber.Remove(0, 6)
                                ExpLedVchNumber = ExpLedVchNumber.Trim()
                                ExpLedVchNumber = ExpLedVchNumber.Remove(ExpLedVchNumber.Length - 1)
                            Else
                                ExpLedVchNumber = "-"
                            End If
                            ary_ExpLedVchNumber.Add(ExpLedVchNumber)
                        Catch ex As Exception
                            ary_ExpLedVchNumber.Add("-")
                        End Try
                    Next

                    Dim TotXMLNodesDrAmnt As XmlNodeList = XMLNode.SelectNodes("DSPVCHDRAMT")
                    For Each xn As XmlNode In TotXMLNodesDrAmnt
                        Try
                            DebitAmount = xn.InnerText
                            ' Minus signs are dropped, so "-1500.00" is stored as "1500.00".
                            ' Credit amounts below keep their text unchanged.
                            DebitAmount = DebitAmount.Replace("-", "")
                            ary_DebitAmount.Add(DebitAmount)

                        Catch ex As Exception
                        End Try
                    Next


                    Dim TotXMLNodesCrAmnt As XmlNodeList = XMLNode.SelectNodes("DSPVCHCRAMT")
                    For Each xn As XmlNode In TotXMLNodesCrAmnt
                        Try
                            CreditAmount = xn.InnerText
                            ary_CreditAmount.Add(CreditAmount)

                        Catch ex As Exception
                        End Try
                    Next

                    ' The number of date nodes sets how many rows are read, and every other list
                    ' is indexed by the same number.
                    Dim TotSubNodesCout As Integer = TotXMLNodes.Count - 1

                    For rowIndex As Integer = 0 To TotSubNodesCout
                        ' The check ignores case; for example, "Output CGST" becomes "output cgst"
                        ' and is skipped. An index past the end of ary_Ledger_A throws here,
                        ' outside any inner Try, so this ledger ends in the outer handler while
                        ' rows already added stay in the grid.
                        Dim LedAccName4Check As String = LCase(ary_Ledger_A(rowIndex).ToString)
                        If Not LedAccName4Check.Contains("gst") Then

                            ' Each cell is set in its own Try, so a list that is too short leaves
                            ' only that cell empty.
                            DGV_LedVch_Summary.Rows.Add()
                            Try
                                ' Column order is date, raw ledger name, counter ledger, voucher
                                ' type, extracted number, debit, credit. Later sheet steps address
                                ' columns A to G by these places.
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = ary_VchDate(rowIndex)
                            Catch ex As Exception
                            End Try
                            Try
                                ' Column B takes the ledger's own name, not the escaped form sent
                                ' in the request.
                                Ledger = Ledger.Replace("&amp;", "&")
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = XX.ToString
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = ary_Ledger_A(rowIndex)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = ary_LedVchNumber(rowIndex)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = ary_ExpLedVchNumber(rowIndex)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = ary_DebitAmount(rowIndex)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = ary_CreditAmount(rowIndex)
                            Catch ex As Exception
                            End Try

                        End If

                    Next

                Next
            Catch ex As Exception
                ' The name recorded here is the request form, unless a row was already written for
                ' this ledger. In that case &amp; has already been turned back into &.
                NoRecord_All.Add(Ledger)
                ' The progress bar is ended, but the loop goes on to the next ledger.
                EndProgressBar()
            End Try

        Next

        ' With no rows at all, the sheet only says "No Records Found". The method then ends at the
        ' label below without the formatting steps or the deletion of test_Db.XML.
        If DGV_LedVch_Summary.RowCount = 0 Then
            EndProgressBar()

            Dim newSheet As Object
            newSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Before:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim gfFile As String = GFName
            Try
                ' If the name built from ListOfSheetNames cannot be used for a sheet, the error is
                ' ignored and Excel's default sheet name stays.
                SheetFileName = ListOfSheetNames(gfFile)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Else
            ' Reset because a later empty ledger may have left Validation at "Yes", which would
            ' otherwise make the check after this block skip the formatting.
            Validation = "No"
            Dim newsheet3 As Object

            newsheet3 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Before:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim LgrSheet As String = GFName
            Try
                SheetFileName = ListOfSheetNames(LgrSheet)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            Dim i As Integer = 0

            For i = 0 To DGV_LedVch_Summary.Columns.Count - 1
                ' Header text goes into row 1, one cell per grid column, so the paste below starts
                ' at row 2.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_LedVch_Summary.Columns(i).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' Header text is left out of the copy because row 1 already has it. The grid
                ' content goes to the clipboard as tab-separated Unicode text, which Excel splits
                ' into cells on paste.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()
                Dim gridText As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(gridText, TextDataFormat.UnicodeText)
                ' The target runs from A2 to the last grid column and down to row RowCount + 1;
                ' for example, 120 grid rows fill rows 2 to 121.
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & (DGV_LedVch_Summary.RowCount + 1), misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With

            ' Later steps reach the sheet through ActiveSheet again, not through xlWorkSheet.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Any column that autofits wider than 80 is capped at 80 and set to wrap, so long
            ' names show on several lines.
            For c3 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, c3 + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, c3 + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, c3 + 1).select()
            Next c3
            FreezeHeaderRow()
        End If


        ' The formatting below runs only when rows were written. NoRecordAtAll simply leaves the
        ' method.
        If (DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes") Then
            GoTo NoRecordAtAll
        End If

        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
        ' Strips the CDate(' prefix and the ') suffix added when dates were read, leaving only the
        ' date text in each cell of column A.
        Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

        Try
            HormoniseColName()
        Catch ex As Exception

        End Try


        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
            ' Dates in A are right-aligned, names and type in B to D left-aligned, and the number
            ' and amounts in E to G right-aligned.
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception

        End Try


        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
            ' F and G hold debit and credit, and they get Excel's Comma number style.
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception

        End Try



        Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.EntireRow.Select()
            ' Row 1 ends up left-aligned, overriding the centring set on it earlier.
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

        Catch ex As Exception

        End Try


        Try
            ' Removes every row whose column D (voucher type) is blank. Empty types were stored as
            ' "-", so only rows where that cell was never filled are hit. With no blank cells,
            ' SpecialCells throws and nothing is deleted.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
        End Try

        Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' The sort is applied through the sheet named LedgerName1, with keys and range taken
            ' from the active sheet. It sorts by date, then voucher type, then extracted number,
            ' all ascending, with row 1 as header. If no sheet of that name exists, the error is
            ' ignored and no sort happens.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                .Header = XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Microsoft.Office.Interop.Excel.Constants.xlTopToBottom
                .SortMethod = XlSortMethod.xlPinYin
                .Apply()
            End With
        Catch ex As Exception

        End Try

        Try
            If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' ActShtName is set to the active sheet's name before AddingParentAndPrimaryGroup
                ' runs.
                ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                AddingParentAndPrimaryGroup()
            End If

        Catch ex As Exception

        End Try


        ' When primary group is not wanted, the columns headed CorrLN_PrimaryGroup and
        ' LN_PrimaryGroup are deleted if present. Whole-cell matching keeps LN_PrimaryGroup from
        ' matching CorrLN_PrimaryGroup. If Find returns Nothing, Select throws, so a missing
        ' header deletes nothing.
        If Chk_PrimaryGroup.Checked = False Then

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                Dim REMOVECOL As String = Globals.ThisAddIn.Application.Selection.Address
                ' The address from Find is passed through REMOVEALPHA, and its result is used as
                ' both ends of the column range to delete.
                REMOVECOL = REMOVEALPHA(REMOVECOL)
                Globals.ThisAddIn.Application.ActiveSheet.Columns(REMOVECOL & ":" & REMOVECOL & "").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                ' Row 1 is searched again after the first delete, so the address found reflects
                ' the shifted columns.
                Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                Dim REMOVECOL1 As String = Globals.ThisAddIn.Application.Selection.Address
                REMOVECOL1 = REMOVEALPHA(REMOVECOL1)
                Globals.ThisAddIn.Application.ActiveSheet.Columns(REMOVECOL1 & ":" & REMOVECOL1 & "").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try

        End If


        ' The same two-step removal is applied to the parent columns when Chk_Parent is off.
        If Chk_Parent.Checked = False Then

            Try

                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()

                Dim REMOVECOL As String = Globals.ThisAddIn.Application.Selection.Address
                REMOVECOL = REMOVEALPHA(REMOVECOL)
                Globals.ThisAddIn.Application.ActiveSheet.Columns(REMOVECOL & ":" & REMOVECOL & "").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()

                Dim REMOVECOL As String = Globals.ThisAddIn.Application.Selection.Address
                REMOVECOL = REMOVEALPHA(REMOVECOL)
                Globals.ThisAddIn.Application.ActiveSheet.Columns(REMOVECOL & ":" & REMOVECOL & "").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try

        End If

        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' AutoFilter on the single cell A1 covers the data region around it, meaning the
            ' header row and the pasted rows.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try


        Try
            ' Removes the fallback file that is read when a reply does not parse directly. This
            ' runs only on the path where rows were written.
            If System.IO.File.Exists(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") = True Then
                System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception
        End Try
        Exit Sub
NoRecordAtAll:

        Exit Sub

    End Sub


End Class
