' For every name in Ary_BadDebtorsLedgers, escapes the name for XML, sends Tally a "Ledger
' Vouchers" export request for the period set in the two date pickers, and repairs question-mark
' substitutions in the reply. Each reply is flattened and cleaned with string replacements, parsed
' with XmlDocument, and its date, account, voucher type, number, debit and credit values are added
' as rows to DGV_LedVch_Summary, matched by position. After the loop the grid is copied through
' the clipboard onto a new worksheet named through ListOfSheetNames, which is then formatted,
' filtered and sorted. An empty grid instead yields a sheet reading "No Records Found". Ledger,
' RequestXML and Validation are not local, and they carry state from one step to the next:
' RequestXML is set before Response_TallyRequest is called, and the grid is filled before any
' sheet is written.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Xml
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions


Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

#Region "Bad Debtors"
    ''' <summary>
    ''' Runs the whole extraction in one pass. A ledger whose request throws, or whose reply is an
    ''' empty envelope, adds no rows and is skipped. The worksheet is built only after every ledger
    ''' has been tried, so one sheet holds the rows of all ledgers.
    ''' </summary>
    Private Sub BadDebtors4LedgerOption()
        ' Alerts are turned off because Worksheet.Delete asks for confirmation while DisplayAlerts
        ' is on. Screen updating is off so the many Select calls below do not redraw the window.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The binding is removed first because Rows.Clear throws on a data-bound DataGridView.
        ' Rows are then added by hand for each ledger.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()
        STartProgressBar()

        Dim ResponseReturn As String = Nothing
        RequestXML = Nothing

        ' Ledger is reassigned on each pass and stays escaped until the row-filling step decodes
        ' it. So the request, the reference checks on the reply and the progress message all see
        ' the escaped form.
        For Each v1 In Ary_BadDebtorsLedgers
            Ledger = v1.ToString
            ' Each check below runs in turn, so every occurrence of every listed character is
            ' replaced. The name is spliced into the request XML as text, so a bare ampersand
            ' or angle bracket would make the request malformed. Double quotes are escaped as
            ' "&quot;".
            If Ledger.Contains("&") Then
                ' The ampersand is escaped before every other substitution. Done later, it would
                ' escape again the ampersands of "&lt;", "&quot;" and the numeric references; for
                ' example, "&lt;" would become "&amp;lt;".
                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try
            End If
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
            If Ledger.Contains("""") Then
                Try
                    Ledger = Ledger.Replace("""", "&quot;")
                Catch ex As Exception
                End Try
            End If
            ' Each letter with a circumflex is written as its decimal character reference; for
            ' example, "Ê" becomes "&#202;". The repair chain after the Tally call looks for
            ' exactly this reference text, so the two lists have to stay in step.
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
            If Ledger.Contains("ẑ") Then
                Try
                    Ledger = Ledger.Replace("ẑ", "&#7825;")
                Catch ex As Exception
                End Try
            Else
                Ledger = Ledger
            End If

            ' Any exception while building the request, calling Tally or repairing the reply lands
            ' in the Catch below. That Catch shows a message and moves on to the next ledger
            ' without touching the grid.
            Try
                ' The escaped name and both date pickers are spliced in as text. Dates are written
                ' as day/month/year with no zero padding, so day 5 of month 4 becomes "5/4/"
                ' followed by the year. The TDL block changes the "Ledger Vouchers" report
                ' settings for this request only.
                RequestXML = "<ENVELOPE>" +
                                  "<HEADER>" +
                                  "<VERSION>1</VERSION>" +
                                  "<TALLYREQUEST>Export</TALLYREQUEST>" +
                                  "<TYPE>Data</TYPE>" +
                                  "<ID>Ledger Vouchers</ID>" +
                                  "</HEADER>" +
                                  "<BODY>" +
                                      "<DESC>" +
                                          "<STATICVARIABLES>" +
                                              "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" +
                                              "<LEDGERNAME>" + Ledger + "</LEDGERNAME>" +
                                          "</STATICVARIABLES>" +
                                          "<TDL>" +
                                              "<TDLMESSAGE>" +
                                                  "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" +
                                                    "<ADD> SET:ExplodeVNum :""Yes""</ADD>" +
                                                    "<ADD> SET: ExplodeFlag :""No""</ADD>" +
                                                    "<ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD>" +
                                                    "<ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD>" +
                                                    "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" +
                                                  "</REPORT>" +
                                              "</TDLMESSAGE>" +
                                          "</TDL>" +
                                      "</DESC>" +
                                  "</BODY>" +
                              "</ENVELOPE>"

                ResponseReturn = Nothing
                ' RequestXML is assigned just before this parameterless call. The returned string
                ' is the one that every later step edits, and it ends up holding the grid data.
                ResponseReturn = Response_TallyRequest()
                ' Letters outside ASCII can come back as "?" or as a substitute character. Only
                ' the first branch whose reference occurs in the escaped name runs, and it turns
                ' every such character in the whole reply into that one letter. For a name holding
                ' both "&#194;" and "&#244;", the "&#194;" branch wins, so every "?" becomes "Â".
                If Ledger.Contains("&#194;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "Â")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "Â")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "Ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "Ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "Ê")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "Ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "Ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "Ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "Ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "Ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "Î")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "Î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "Ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "Ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "Ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "Ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "Ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "Û")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "Û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "Ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "Ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "Ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "Ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "Ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "Ẑ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "â")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "ê")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "î")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "ô")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "û")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        ResponseReturn = ResponseReturn.Replace("?", "ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseReturn = ResponseReturn.Replace("�", "ẑ")
                    Catch ex As Exception
                    End Try
                Else
                    ' When the name holds none of the listed references, question marks are
                    ' deleted from the reply rather than replaced.
                    ResponseReturn = ResponseReturn.Replace("?", "")
                End If

                ' A reply that is only an empty envelope sets Validation to "Yes" and skips the
                ' ledger before any grid or sheet work. Validation therefore holds the outcome of
                ' the last ledger that reached this test.
                If ResponseReturn.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"
                End If
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' The message appears once for each failing ledger, and the loop then continues
                ' with the next name. Earlier rows in the grid are kept.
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

            Dim xmlContent As String = Nothing
            xmlContent = RTxt_XML.Text
            xmlContent = ResponseReturn
            ' The clipboard is loaded only for a non-empty reply, because Clipboard.SetText throws
            ' on a null or empty string. It is cleared again a few steps later.
            If Not String.IsNullOrEmpty(xmlContent) Then Clipboard.SetText(xmlContent)

            ' Worksheets.Add makes the new sheet the active one. So the ActiveSheet.Delete further
            ' down removes this same sheet again.
            Dim newSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
               After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            ' CR and LF become spaces, so the reply turns into a single line. The tag patterns
            ' below, including the one with six spaces, are matched against this flattened text.
            Try
                Try
                    xmlContent = xmlContent.Replace(vbCr, " ")
                Catch ex As Exception
                End Try
                Try
                    xmlContent = xmlContent.Replace(vbLf, " ")
                Catch ex As Exception
                End Try
                ' Empty date elements are removed so they are not counted. The number of grid rows
                ' added for a ledger equals the number of DSPVCHDATE nodes left.
                If xmlContent.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    xmlContent = xmlContent.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                ' Each DSPVCHCRAMT close tag gets an empty VCHLEDNARREXPLOSION after it. The next
                ' step removes that inserted element wherever a real one follows after exactly six
                ' whitespace characters, so each DSPVCHCRAMT is followed by one such element. Any
                ' other gap length leaves both elements in place.
                If xmlContent.Contains("</DSPVCHCRAMT>") Then
                    xmlContent = xmlContent.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                If xmlContent.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    xmlContent = xmlContent.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception
            End Try

            ResponseReturn = xmlContent
            Try
                ' Every double quote is stripped from the text that is parsed and shown, not just
                ' those around attribute values.
                ResponseReturn = ResponseReturn.Replace(Chr(34), "").Trim
            Catch ex As Exception
            End Try

            Try
                Clipboard.Clear()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' DisplayAlerts is set again right before the delete, so Excel does not stop to
                ' ask for confirmation.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception
            End Try
            EndProgressBar()
            ' The progress text shows the ledger in its escaped form, since the name is decoded
            ' only when grid rows are written.
            WINCER_PF.processThread.Show("Extracting " + Ledger + " Transactions...Please wait...")

            ' In Visual Basic, comparing a string to Nothing with = is also true for an empty
            ' string. So an empty reply only closes the progress bar here, and the Load below then
            ' throws and goes to the fallback file.
            If ResponseReturn = Nothing Then
                EndProgressBar()
            Else
                Try
                    Dim input As String = ResponseReturn
                    ' All three encoded line-break forms and encoded quotes are removed; for
                    ' example, "Line&#13;&#10;Two" becomes "LineTwo".
                    Dim regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim output = regex.Replace(input, "")
                    ResponseReturn = output
                Catch ex As Exception
                End Try
            End If


            Try
                ' XML 1.0 forbids control characters below code 32 other than tab, CR and LF, and
                ' such a character makes XmlDocument.Load throw. This one is turned into a space
                ' before parsing.
                ResponseReturn = ResponseReturn.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            Try
                Dim Actualxmldoc As New Xml.XmlDocument
                ' With no resolver, DTDs and external entities named in the reply are not fetched
                ' while loading.
                Actualxmldoc.XmlResolver = Nothing

                ' If the string does not parse, it is passed to GetNewXMLFile, and the document is
                ' then loaded from test_Db.XML under pfFolderPath. If that also fails, the outer
                ' Catch reports the ledger as unreadable. The file is deleted only at the end of
                ' the filled-grid branch.
                Try
                    Actualxmldoc.Load(New System.IO.StringReader(ResponseReturn))
                Catch ex As Exception
                    GetNewXMLFile(ResponseReturn)
                    Actualxmldoc.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Try
                    ResponseReturn = ResponseReturn.Replace("&amp:", "&")
                Catch ex As Exception
                End Try

                ' The absolute path "/ENVELOPE" selects the root element only when it is named
                ' ENVELOPE, so the outer loop runs at most once. Every voucher field is read as a
                ' direct child of that element.
                Dim AddressLine As XmlNodeList = Actualxmldoc.DocumentElement.SelectNodes("/ENVELOPE")

                ' Each field goes into its own list in document order. The lists are matched by
                ' index when rows are built, so the nth entry of each list is placed beside the
                ' nth date.
                Dim vchDate As String = Nothing
                Dim ary_vchDate = New ArrayList()
                Dim vchLedgers As String = Nothing
                Dim ary_vchLedgers = New ArrayList()
                Dim vchType As String = Nothing
                Dim ary_vchType = New ArrayList()
                Dim mvchNo As String = Nothing
                Dim ary_vchNo = New ArrayList()
                Dim vchDrAmt As String = Nothing
                Dim ary_vchDrAmt = New ArrayList()
                Dim vchCrAmt As String = Nothing
                Dim ary_vchCrAmt = New ArrayList()

                For Each xmlnodes As XmlNode In AddressLine

                    Dim VchXmlNode1 As XmlNodeList = xmlnodes.SelectNodes("DSPVCHDATE")
                    For Each VchXmlNode As XmlNode In VchXmlNode1
                        Try
                            vchDate = VchXmlNode.InnerText
                            ' The date text is wrapped as CDate('...') in the grid. The wrapper is
                            ' stripped from column A of the sheet by the Replace calls after
                            ' FreezeHeaderRow.
                            vchDate = "CDate('" + vchDate + "')"
                            ary_vchDate.Add(vchDate)
                        Catch ex As Exception
                        End Try
                    Next


                    Dim VchXmlNode2 As XmlNodeList = xmlnodes.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each VchXmlNode As XmlNode In VchXmlNode2
                        Try
                            vchLedgers = VchXmlNode.InnerText
                            ary_vchLedgers.Add(vchLedgers)
                        Catch ex As Exception
                        End Try
                    Next


                    Dim VchXmlNode3 As XmlNodeList = xmlnodes.SelectNodes("DSPVCHTYPE")
                    For Each VchXmlNode As XmlNode In VchXmlNode3
                        Try
                            ' An empty voucher type is stored as "-" instead of being skipped,
                            ' which keeps this list as long as the node list. Column D can only be
                            ' blank where the list ran short, and such rows are deleted later.
                            If VchXmlNode.InnerText <> "" Then
                                vchType = VchXmlNode.InnerText
                            Else : vchType = "-"
                            End If
                            ary_vchType.Add(vchType)
                        Catch ex As Exception
                        End Try
                    Next


                    Dim VchXmlNode4 As XmlNodeList = xmlnodes.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each VchXmlNode As XmlNode In VchXmlNode4
                        Try
                            ' The first six characters are cut, the rest is trimmed, and its last
                            ' character is dropped. A 12-character value keeps characters 7 to 11.
                            ' A value of six characters or fewer throws inside the Try, so no
                            ' entry is added for that node and the list gets shorter than the date
                            ' list.
                            If VchXmlNode.InnerText <> "" Then
                                mvchNo = VchXmlNode.InnerText
                                mvchNo = mvchNo.Remove(0, 6)
                                mvchNo = mvchNo.Trim.Remove(mvchNo.Trim.Length - 1)
                            Else : mvchNo = "-"
                            End If
                            ary_vchNo.Add(mvchNo)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim VchXmlNode5 As XmlNodeList = xmlnodes.SelectNodes("DSPVCHDRAMT")
                    For Each VchXmlNode As XmlNode In VchXmlNode5
                        Try
                            vchDrAmt = VchXmlNode.InnerText
                            ' Minus signs are stripped, so debit amounts are stored unsigned.
                            ' Credit amounts below are kept exactly as returned.
                            vchDrAmt = vchDrAmt.Replace("-", "")
                            ary_vchDrAmt.Add(vchDrAmt)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim VchXmlNode6 As XmlNodeList = xmlnodes.SelectNodes("DSPVCHCRAMT")
                    For Each VchXmlNode As XmlNode In VchXmlNode6
                        Try
                            vchCrAmt = VchXmlNode.InnerText
                            ary_vchCrAmt.Add(vchCrAmt)
                        Catch ex As Exception
                        End Try
                    Next

                    ' One row is added for each DSPVCHDATE node. Each cell has its own Try, so
                    ' when a list has fewer entries than there are dates, that column stays empty
                    ' in the last rows while the other cells are still filled.
                    For no = 0 To VchXmlNode1.Count - 1
                        DGV_LedVch_Summary.Rows.Add()
                        Try
                            ' Columns 0 to 6 receive the date, the queried ledger, the account,
                            ' the voucher type, the number, the debit and the credit. The sheet
                            ' formatting later relies on this A to G order.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = ary_vchDate(no)
                        Catch ex As Exception
                        End Try
                        Try
                            ' Character references such as "&amp;" and "&#194;" are turned back for display.
                            Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = ary_vchLedgers(no)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = ary_vchType(no)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = ary_vchNo(no)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = ary_vchDrAmt(no)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = ary_vchCrAmt(no)
                        Catch ex As Exception
                        End Try
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                ' The name shown is Ledger as it stands, which is still escaped if no row was
                ' written for this ledger.
                MessageBox.Show("Unable to read the transactions of " + Ledger, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try


        Next
        GFName = "BadDebtors"
        ' If no ledger gave any rows, a new sheet named through ListOfSheetNames gets "No Records
        ' Found" in A1. Exit Sub then skips all later formatting and the file cleanup.
        If DGV_LedVch_Summary.RowCount = 0 Then
            Try
                Dim newSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
                     After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SheetGroupName As String = "BadDebtors"
                Try
                    SheetFileName = ListOfSheetNames(SheetGroupName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch
                End Try
                ' The selection is the whole sheet at this point, so the Bold set two lines down
                ' applies to every cell, A1 included.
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
            ' Validation is reset here, so the later test on it takes the Else branch whenever the
            ' grid has rows.
            Validation = "No"
            Dim newSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
                         After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetGroupName As String = "BadDebtors"

            Try
                SheetFileName = ListOfSheetNames(SheetGroupName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try

            Dim n As Int32 = 0
            For n = 0 To DGV_LedVch_Summary.Columns.Count - 1
                ' Row 1 takes the grid's header texts, one per column, so the sheet headings
                ' follow the grid column names.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, n + 1) = DGV_LedVch_Summary.Columns(n).HeaderText.ToString()
            Next
            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim missing As Object = System.Reflection.Missing.Value
            Dim xlSheet1 As Object = xlSheet
            Dim formula_range As Object
            formula_range = xlSheet1.Range("A1", missing)
            formula_range.EntireRow.Font.Bold = True
            ' Copying without header text puts only the data rows on the clipboard, as
            ' tab-separated Unicode text, because the headings are already in row 1.
            DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

            DGV_LedVch_Summary.SelectAll()
            Dim dataObject = DGV_LedVch_Summary.GetClipboardContent()
            Dim selectedCellsAsString As String = TryCast(dataObject.GetData(DataFormats.UnicodeText), String)

            Clipboard.SetText(selectedCellsAsString, TextDataFormat.UnicodeText)

            ' The paste target starts at A2 and ends in the column ConvertToLetter gives for
            ' ColumnCount, on row RowCount + 1. For example, 40 grid rows end on row 41.
            xlSheet1.Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & (DGV_LedVch_Summary.RowCount + 1), missing).Select()
            xlSheet1.Paste()
            Clipboard.Clear()
            xlSheet1 = Nothing
            releaseObject1(xlSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, FreezePanes keeps row 1 in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


            ' Columns wider than 80 are capped at 80 and set to wrap, so long text grows taller
            ' instead of wider.
            For j As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select
            Next
        End If

        FreezeHeaderRow()
        ' This test is reached only after a sheet was written with rows, or when the empty-grid
        ' sheet code threw before its Exit Sub.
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
            ' Removing the "CDate('" and "')" parts from column A leaves only the date text
            ' returned by Tally.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Try
                HormoniseColName()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Range.AutoFilter with no arguments toggles filter buttons on the block of data
                ' around A1.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                ' The alignments follow the grid's column order: A right, B and C left, D to F
                ' right, and G left.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                ' F and G hold the debit and credit values, so both get the Comma number style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                ' The header row was centred earlier and ends up left-aligned, because this step
                ' runs last.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            Try
                ' Rows whose column D is blank are deleted. SpecialCells throws when there are no
                ' blanks, and the Catch absorbs that.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow().Delete
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try


            Try
                ' The sort is set on the sheet named by LedgerName1, but its keys and range come
                ' from Application.Range, which points at the active sheet. The keys are date,
                ' voucher type and number, all ascending, and row 1 is treated as the header.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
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
                ' The fallback file written for unparsable replies is removed only here. The
                ' empty-grid path exits before reaching this point.
                If IO.File.Exists(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

        End If
    End Sub

#End Region
End Class
