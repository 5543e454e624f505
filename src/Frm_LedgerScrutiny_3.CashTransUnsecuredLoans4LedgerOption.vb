' For each ledger name in Ary_CashTransUnsecuredLoan4Ledgers, the code requests that ledger's
' vouchers for the chosen date range as XML, parses them, and writes the matching vouchers into
' one formatted worksheet in the active Excel workbook. A voucher is kept only when it is posted
' against an account named CASH, or when the ledger itself is named CASH. Each name is escaped,
' placed into RequestXML and sent through Response_TallyRequest. The response then has its
' accented letters restored, is cleaned as text and parsed into parallel lists, and those lists
' become rows of DGV_LedVch_Summary. After the loop, the grid is copied through the clipboard onto
' a new sheet, which is then formatted, filtered and sorted. Form-level state shared across these
' steps includes Ledger, RequestXML, Validation, SheetFileName and LedgerName1, and the grid's
' final row count decides which output path runs.
Imports Microsoft.Office.Interop
Imports System.Xml
Imports System.IO
Imports Microsoft.Office.Interop.Excel
Imports Mixpanel
Imports WINCERUtilities
Imports System.Text.RegularExpressions

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form


    Private Sub CashTransUnsecuredLoans4LedgerOption()

        ' Screen updating and alerts are turned off before any sheet is added or deleted. This
        ' keeps the temporary sheet made for each ledger from redrawing the window or asking for
        ' delete confirmation.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' The grid gathers rows from every ledger in the loop and is the only source for the
        ' output sheet, so it is emptied first. The data source is cleared before Rows.Clear
        ' because a data-bound grid does not allow its rows to be cleared.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()

        STartProgressBar()

        Dim Response As String = Nothing
        ' RequestXML is a form-level field that is rebuilt for each ledger just before
        ' Response_TallyRequest, which is called with no arguments.
        RequestXML = Nothing
        For Each Cash In Ary_CashTransUnsecuredLoan4Ledgers
            ' Ledger is a form-level field reset from each list item, and all of the escaping
            ' below rewrites it in place.
            Ledger = Cash.ToString

            ' Each check below runs in turn, so every listed character found is rewritten. Keep
            ' this order in step with the decode chain after the request.
            If Ledger.Contains("&") Or Ledger.Contains("<") Then
                Try
                    ' The ampersand has to be escaped before "<" and before the numeric references
                    ' added below. In the other order, the ampersand inside "&lt;" or "&#194;"
                    ' would itself become "&amp;". Example: "A & B" becomes "A &amp; B".
                    Ledger = Ledger.Replace("&", "&amp;").Replace("<", "&lt;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("""") Then
                Try
                    ' Double quotes are dropped rather than escaped, and the decode in the
                    ' row-building step does not put them back, so column B shows the name without
                    ' them.
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception
                End Try

            End If
            If Ledger.Contains("Â") Then
                Try
                    ' Each listed accented capital or small letter becomes a decimal character
                    ' reference, and the result goes straight into LEDGERNAME. For example,
                    ' "Crêpe" becomes "Cr&#234;pe" once the ê check further down runs.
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
            If Ledger.Contains("ẑ") Then
                Try
                    Ledger = Ledger.Replace("ẑ", "&#7825;")
                Catch ex As Exception
                End Try


            Else
                Ledger = Ledger
            End If
            Try


                ' The escaped name is inserted unchanged into LEDGERNAME, which is why the
                ' escaping above must come first. Both dates are written as day/month/year from
                ' the two pickers with no zero padding, so day 5 of month 4 becomes "5/4/"
                ' followed by the year. ExplodeVNum is set to Yes, and the parser below reads
                ' DSPEXPLVCHNUMBER for the voucher number column.
                RequestXML = "<ENVELOPE>" & _
                "<HEADER>" & _
                "<VERSION>1</VERSION>" & _
                "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                "<TYPE>Data</TYPE>" & _
                "<ID>Ledger Vouchers</ID>" & _
                "</HEADER>" & _
                "<BODY>" & _
                "<DESC>" & _
                "<STATICVARIABLES>" & _
                "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" & _
                "</STATICVARIABLES>" & _
                "<TDL>" & _
                "<TDLMESSAGE>" & _
                "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" & _
                "<ADD> SET:ExplodeVNum :""Yes""</ADD>" & _
                "<ADD> SET: ExplodeFlag :""No""</ADD>" & _
                "<ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD>" & _
                "<ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD>" & _
                "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" & _
                "</REPORT>" & _
                "</TDLMESSAGE>" & _
                "</TDL>" & _
                "</DESC>" & _
                "</BODY>" & _
                "</ENVELOPE>"
                Response = Nothing

                ' If this call throws, or returns Nothing, a later Contains or Replace on Response
                ' throws as well. The outer Catch then shows the message and the ledger is
                ' skipped.
                Response = Response_TallyRequest()

                ' This ElseIf chain picks the first reference it finds in the escaped Ledger. It
                ' then writes that one character in place of every "?" and every U+FFFD in the
                ' whole response. Only the first matching branch runs. Example: for "Cr&#234;pe",
                ' the &#234; branch turns "Cr?pe" back into "Crêpe".
                If Ledger.Contains("&#194;") Then
                    Try
                        Response = Response.Replace("?", "Â")
                    Catch ex As Exception
                    End Try

                    Try
                        Response = Response.Replace("�", "Â")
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


                    'Replacement of special characters(lowercase)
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
                    ' When the name holds none of the listed references, every "?" in the response
                    ' is removed instead.
                    Response = Response.Replace("?", "")
                End If


                ' An empty envelope means the ledger had no vouchers in the range. Validation is
                ' set to "Yes", and the ledger is skipped before any temporary sheet is added.
                If Response.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else

                    Validation = "No"
                    Try
                        ' HttpReplace runs here and again right after this Try on the same path,
                        ' and both calls swallow any exception.
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                End If
            Catch ex As Exception
                ' After the message, the loop moves on to the next ledger.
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

            Dim ResStr As String = Nothing

            ResStr = RTxt_XML.Text

            ResStr = Response


            Try
                ' The raw response is placed on the clipboard here and cleared again after the
                ' text cleanup, before the grid copy at the end reuses the clipboard.
                Clipboard.SetText(ResStr)
            Catch ex As Exception
            End Try
            ' Worksheets.Add with only the After argument puts a new sheet right after the active
            ' one and makes it active. The ActiveSheet.Delete further down removes this same
            ' sheet, so each ledger leaves no extra sheet behind.
            Dim xlApp As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))


            Try
                Try
                    ' Line breaks become spaces before the tag patterns below run, because the
                    ' third pattern expects closing and opening tags separated by spaces on a
                    ' single line.
                    ResStr = ResStr.Replace(vbCr, " ")
                Catch ex As Exception
                End Try
                Try
                    ResStr = ResStr.Replace(vbLf, " ")
                Catch ex As Exception
                End Try


                ' Empty date elements are removed so that the date list, whose count drives the
                ' row loop, holds only vouchers that have a date.
                If ResStr.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    ResStr = ResStr.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If

                If ResStr.Contains("</DSPVCHCRAMT>") Then
                    ' An empty VCHLEDNARREXPLOSION is inserted after every credit amount. The next
                    ' step removes it again wherever the response already had one following after
                    ' exactly six spaces.
                    ResStr = ResStr.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If

                If ResStr.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    ResStr = ResStr.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If


            Catch ex As Exception

            End Try

            Response = ResStr

            Try
                ' Quotes are stripped from the whole response and outer whitespace is trimmed
                ' before parsing.
                Response = Response.Replace("""", "").Trim
            Catch ex As Exception

            End Try


            Try
                Clipboard.Clear()
            Catch ex As Exception
            End Try


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' DisplayAlerts is set again just before the delete so that Excel does not prompt
                ' to confirm removing the temporary sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Delete
            Catch ex As Exception
            End Try

            EndProgressBar()


            ' The progress text shows the ledger name in its escaped form, for example "&amp;" for
            ' "&".
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            ' In Visual Basic, comparing a String with = Nothing is also true for an empty string,
            ' so an empty response skips the regex cleanup as well.
            If Response = Nothing Then
                EndProgressBar()
            Else

                Try
                    Dim inputString As String = Response
                    ' Removes encoded CR/LF pairs, single CR or LF references and &quot; entities
                    ' from the raw text before it is parsed.
                    Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"

                    Dim rgx As New Regex(pattern, RegexOptions.Compiled)

                    ' Example: "A&#13;&#10;B" becomes "AB", and "x&quot;y" becomes "xy".
                    Dim outputString As String = rgx.Replace(inputString, "")

                    Response = outputString
                Catch ex As Exception

                End Try

            End If

            Try
                ' ChrW(5) is a control character that XML 1.0 does not allow, so it is replaced
                ' with a space before XmlDocument.Load, which would otherwise reject the text.
                Response = Response.Replace(ChrW(5), " ")
            Catch ex As Exception
            End Try

            Try
                Dim xmldoc As New XmlDocument()
                Try
                    ' Loading through a StringReader parses the cleaned text directly from memory.
                    xmldoc.Load(New StringReader(Response))
                Catch ex As Exception
                    ' On a parse failure, GetNewXMLFile is given the text and the document is
                    ' loaded from test_Db.XML in the T_CAAT folder instead. If that load also
                    ' fails, the outer Catch skips the ledger.
                    GetNewXMLFile(Response)
                    xmldoc.Load(pfFolderPath & "\WINCER\T_CAAT" & "\test_Db.XML")
                End Try
                Try
                    Response = Response.Replace("&amp:", "&")
                Catch ex As Exception

                End Try


                Dim xmlNodes As XmlNodeList
                ' The absolute path selects the root element only when it is named ENVELOPE. The
                ' outer loop therefore runs at most once, and with any other root the ledger adds
                ' no rows.
                xmlNodes = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")

                ' Each ArrayList collects one field from every voucher in response order: dates,
                ' ledger accounts, types, voucher numbers, debit amounts and credit amounts. Rows
                ' are rebuilt later by reading the same index j from each list, so values only
                ' line up while the lists have equal lengths.
                Dim StartDate As String = Nothing
                Dim StartDateAry As New ArrayList
                Dim StkGrpName As String = Nothing
                Dim StkGrp As New ArrayList

                Dim StkGrpName1 As String = Nothing
                Dim StkGrp1 As New ArrayList

                Dim StkGrpName2 As String = Nothing
                Dim StkGrp2 As New ArrayList


                Dim StkGrpName3 As String = Nothing
                Dim StkGrp3 As New ArrayList


                Dim StkGrpName4 As String = Nothing
                Dim StkGrp4 As New ArrayList


                For Each xNode As XmlNode In xmlNodes
                    Dim I As Integer = 0
                    Dim xnodWeather As XmlNodeList
                    Dim xnodWeather1 As XmlNodeList
                    Dim xnodWeather2 As XmlNodeList
                    Dim xnodWeather3 As XmlNodeList
                    Dim xnodWeather4 As XmlNodeList
                    Dim xnodWeather5 As XmlNodeList

                    xnodWeather = xNode.SelectNodes("DSPVCHDATE")

                    For Each xn2 As XmlNode In xnodWeather
                        Try
                            StartDate = xn2.InnerText

                            ' The date text is wrapped as CDate('…') in the grid. After pasting,
                            ' the Replace calls on column A strip "CDate('" and "')" again, so
                            ' text X ends up as X in the sheet.
                            StartDate = "CDate('" & StartDate & "')"
                            StartDateAry.Add(StartDate)
                        Catch ex As Exception
                        End Try
                    Next


                    xnodWeather1 = xNode.SelectNodes("DSPVCHLEDACCOUNT")

                    For Each xn2 As XmlNode In xnodWeather1
                        Try
                            StkGrpName = xn2.InnerText
                            StkGrp.Add(StkGrpName)
                        Catch ex As Exception
                        End Try
                    Next

                    xnodWeather2 = xNode.SelectNodes("DSPVCHTYPE")

                    For Each xn2 As XmlNode In xnodWeather2
                        Try
                            If xn2.InnerText <> "" Then
                                StkGrpName1 = xn2.InnerText
                            Else
                                ' Empty voucher types become "-". This keeps the type list in step
                                ' with the others and keeps column D non-blank for the blank-row
                                ' delete near the end.
                                StkGrpName1 = "-"
                            End If
                            StkGrp1.Add(StkGrpName1)

                        Catch ex As Exception
                        End Try
                    Next

                    xnodWeather3 = xNode.SelectNodes("DSPEXPLVCHNUMBER")

                    For Each xn2 As XmlNode In xnodWeather3
                        Try
                            If xn2.InnerText <> "" Then
                                StkGrpName2 = xn2.InnerText
                                ' Worked example: "ABCDEF 123)" loses its first six characters to
                                ' become " 123)", is trimmed to "123)", then loses its last
                                ' character to become "123". Text shorter than six characters
                                ' throws, the Catch skips the Add, and this list ends up one entry
                                ' short.
                                StkGrpName2 = StkGrpName2.Remove(0, 6)
                                StkGrpName2 = StkGrpName2.Trim()
                                StkGrpName2 = StkGrpName2.Remove(StkGrpName2.Length - 1)
                            Else
                                StkGrpName2 = "-"
                            End If
                            StkGrp2.Add(StkGrpName2)

                        Catch ex As Exception
                        End Try
                    Next

                    xnodWeather4 = xNode.SelectNodes("DSPVCHDRAMT")

                    For Each xn2 As XmlNode In xnodWeather4
                        Try
                            StkGrpName3 = xn2.InnerText


                            ' Every hyphen is removed from debit amounts, so "-1500.00" is stored
                            ' as "1500.00". Credit amounts are kept as received.
                            StkGrpName3 = StkGrpName3.Replace("-", "")

                            StkGrp3.Add(StkGrpName3)
                        Catch ex As Exception
                        End Try
                    Next

                    xnodWeather5 = xNode.SelectNodes("DSPVCHCRAMT")

                    For Each xn2 As XmlNode In xnodWeather5
                        Try
                            StkGrpName4 = xn2.InnerText
                            StkGrp4.Add(StkGrpName4)
                        Catch ex As Exception
                        End Try
                    Next

                    ' j runs over the date count only. StkGrp.Item(j) sits outside any inner Try,
                    ' so if the account list is shorter, the exception reaches the outer Catch and
                    ' the rest of that ledger's rows are not added. The cell assignments below
                    ' each have their own Try, so a short list there leaves only that cell empty.
                    For j As Integer = 0 To xnodWeather.Count - 1
                        Dim StkGrp_PctVal As String = StkGrp.Item(j).ToString

                        ' A voucher is kept when its account is CASH or when the ledger itself is
                        ' CASH, compared without regard to case. Example: for ledger "Loan A", a
                        ' voucher with account "Cash" is kept and one with account "Bank" is
                        ' skipped. For a ledger named "cash", every voucher is kept.
                        If LCase(StkGrp_PctVal) <> LCase("CASH") And LCase(Ledger) <> LCase("CASH") Then
                            Continue For
                        End If


                        ' Grid columns 0 to 6 become sheet columns A to G: date, ledger, account,
                        ' type, voucher number, debit and credit. The alignment, Comma style,
                        ' blank-row delete and sort keys further down all depend on this order.
                        DGV_LedVch_Summary.Rows.Add()

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = StartDateAry(j)
                        Catch ex As Exception
                        End Try
                        Try
                            ' The numeric references from the escape chain, "&lt;" and "&amp;" are
                            ' turned back into their characters for column B.
                            Ledger = Regex.Replace(Ledger, "&#(\d+);", Function(m As Match) Char.ConvertFromUtf32(CInt(m.Groups(1).Value))).Replace("&lt;", "<").Replace("&amp;", "&")
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = StkGrp.Item(j)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = StkGrp1.Item(j)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = StkGrp2.Item(j)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = StkGrp3.Item(j)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = StkGrp4.Item(j)
                        Catch ex As Exception
                        End Try
                    Next
                Next

            Catch ex As Exception
                ' A parse or row-building failure ends this ledger without a message, and any rows
                ' it had already added stay in the grid.
                EndProgressBar()
            End Try
        Next

        GFName = "CashTransUnsecuredLoans"

        ' With no rows from any ledger, a sheet reading "No Records Found" is produced and the
        ' method returns early, skipping FreezeHeaderRow and the date cleanup.
        If DGV_LedVch_Summary.RowCount = 0 Then
            Try

                Dim xlApp As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))


                Dim shtName As String = "CashTransUnsecuredLoans"

                Try
                    ' If naming fails, the Catch leaves the new sheet with the name Excel gave it.
                    SheetFileName = ListOfSheetNames(shtName)

                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                ' The whole sheet stays selected after ClearContents, so the Bold setting below
                ' applies to every cell and not only to A1.
                Globals.ThisAddIn.Application.Selection.ClearContents()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.[Columns].Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Exit Sub
            Catch ex As Exception
            End Try

        Else
            ' Validation is reset here, so on this path the later check on RowCount and Validation
            ' always takes its Else branch.
            Validation = "No"
            ' insert in a new temporary excel sheet
            Dim xlApp As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim shtName As String = "CashTransUnsecuredLoans"

            Try
                SheetFileName = ListOfSheetNames(shtName)

                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName


            Catch ex As Exception
            End Try

            'delimiter for csv
            Try
                Delimiters()
            Catch ex As Exception
            End Try


            ' adding in columns in excel sheet
            Dim Col As Integer = 0

            For Col = 0 To DGV_LedVch_Summary.Columns.Count - 1
                ' Row 1 takes the grid's header texts, and the clipboard copy below leaves headers
                ' out so they are not pasted twice.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col + 1) = DGV_LedVch_Summary.Columns(Col).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value

            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' GetClipboardContent copies only selected cells, so every cell is selected first.
                ' The Unicode text it returns has tabs between cells and one line per row, which
                ' Paste spreads across the columns.
                DGV_LedVch_Summary.SelectAll()

                Dim dataObj As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)
                ' The target range starts at A2, just under the headers. With 40 grid rows it ends
                ' on row 41, in the column letter that ConvertToLetter returns for ColumnCount.
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, misValue).Select()
                .Paste()

                Clipboard.Clear()
            End With

            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft


            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Dim ColNo As Object

            ' Any column wider than 80 after autofit is capped at 80 and set to wrap text, so long
            ' values wrap rather than stretch the sheet.
            For ColNo = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColNo + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColNo + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColNo + 1).select()
            Next
        End If

        FreezeHeaderRow()

        ' On the data path Validation was set to "No" above. This branch is therefore taken only
        ' when the grid is empty, which means the no-records block failed before reaching its Exit
        ' Sub.
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Catch ex As Exception
            End Try

            Exit Sub
        Else
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()

            ' The CDate(' and ') wrappers added during parsing are removed from column A, leaving
            ' the bare date text.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Try
                HormoniseColName()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                ' Alignments follow the column order: date is right-aligned, ledger and account
                ' left, type through debit right, and credit left.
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


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception
            End Try

            Try
                ' Formatting IN THOUSANDS

                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                ' Columns F and G hold the debit and credit amounts and are given the workbook's
                ' Comma style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            Try
                ' Blank cells in column D, the voucher type, mark rows that received no type
                ' value, and those rows are deleted. SpecialCells throws when there are no blanks,
                ' and the Catch absorbs that.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            ' sort the sheet
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' The sort runs on the worksheet named by LedgerName1 rather than on ActiveSheet.
                ' If no sheet has that name, Worksheets throws and the Catch leaves the rows in
                ' paste order. The keys are date, then type, then voucher number, all ascending,
                ' with row 1 kept as the header.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception
            End Try

            ' deleting the XML file after using
            Try
                ' The fallback file written by GetNewXMLFile is removed here, on the data-sheet
                ' path.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT" & "\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT" & "\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

        End If

    End Sub

End Class
