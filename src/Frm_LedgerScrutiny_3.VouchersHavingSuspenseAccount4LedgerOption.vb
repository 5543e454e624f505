' For each name in Ary_SuspenseAccountLedgers, the method builds an XML export request for the
' "Ledger Vouchers" report over the date range set in the two date pickers. It gets the reply from
' Response_TallyRequest and turns it into rows of DGV_LedVch_Summary. Each name is escaped before
' it goes into the request. The reply is patched, cleaned and parsed into parallel lists, and
' entries with the same index become one grid row. After all ledgers are done, the grid is copied
' through the clipboard into a new worksheet, or a "No Records Found" sheet is written if the grid
' is empty. Form-level fields Ledger, RequestXML, Validation and SheetFileName carry state between
' these steps.
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Xml
Imports System.IO
Imports System.Drawing.Printing
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel
Imports Word = Microsoft.Office.Interop.Word

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each new row gets grid cells 0 to 6, which hold date, ledger, account, voucher type, voucher
    ''' number, debit and credit in that order. The Excel formatting further down refers to them as
    ''' columns A to G. The host application needs an active workbook, because every output step
    ''' works on ActiveWorkbook and ActiveSheet.
    ''' </summary>
    Private Sub VouchersHavingSuspenseAccount4LedgerOption()


        ' Screen updating and alerts stay off while sheets are added, filled and deleted. With
        ' alerts off, ActiveSheet.Delete also runs without Excel's confirmation prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' A DataGridView does not allow Rows.Clear while it is bound, so the data source is
        ' dropped first. The grid then starts empty and collects rows from every ledger in the
        ' loop.
        Me.DGV_LedVch_Summary.DataSource = Nothing
        With Me.DGV_LedVch_Summary
            .Rows.Clear()
        End With
        STartProgressBar()

        Dim ResponseXML As String = Nothing
        ' RequestXML is a form field, not a local. Response_TallyRequest takes no arguments and is
        ' called right after this field is rebuilt for each ledger.
        RequestXML = Nothing

        For Each Rw_SuspenseAccountLedger In Ary_SuspenseAccountLedgers
            ' Ledger is also a form field. It holds the escaped name while the request is built
            ' and the reply is patched, and the decoded name once rows are written.
            Ledger = Rw_SuspenseAccountLedger.ToString()

            ' Each check below runs in turn, so every listed character found is rewritten. Double
            ' quotes are escaped as "&quot;".
            If Ledger.Contains("&") Then
                Try
                    ' The ampersand has to be escaped before the references below are inserted.
                    ' Escaping it afterwards would turn "&#194;" into "&amp;#194;", which is no
                    ' longer read as a letter.
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("""") Then
                Try
                    Ledger = Ledger.Replace("""", "&quot;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Â") Then
                Try
                    ' Accented letters are sent as decimal character references so they survive
                    ' inside the request XML. For example, "Â" is code point 194 and becomes
                    ' "&#194;". The same pattern holds for every branch below.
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
                    ' The reference for this letter has four digits, and the restore step after
                    ' the reply looks for this exact text.
                    Ledger = Ledger.Replace("Ẑ", "&#7824;")
                Catch ex As Exception

                End Try



            End If
            ' Upper-case and lower-case letters get different references. In the restore chain
            ' after the reply, the upper-case references are tested first. So for a name holding
            ' both "Â" and "â", every "?" in the reply becomes "Â".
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


            ' Anything thrown while the request is built, fetched or patched lands in the Catch
            ' below. That Catch reports the failure and moves on to the next ledger.
            Try

                ' The envelope asks for the "Ledger Vouchers" report in XML for the escaped ledger
                ' name. It modifies the report in place to set three flags and the date range.
                ' Day, month and year are joined with "/" without zero padding, so the fifth day
                ' of the fourth month is sent as "5/4/" followed by the four-digit year.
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

                ResponseXML = Nothing
                ' If this returns Nothing, the guarded Replace calls fail silently. An unguarded
                ' call, such as the Replace in the Else branch or the Contains test after the
                ' chain, then throws. That sends control to the Catch and its "No response"
                ' message.
                ResponseXML = Response_TallyRequest()
                ' The restore letter is picked from the ledger's escaped name, and every "?" and
                ' every U+FFFD in the whole response becomes that one letter, not only those
                ' inside the ledger name. For example, a ledger sent as "&#194;" turns each "?"
                ' anywhere in the reply into "Â".
                If Ledger.Contains("&#194;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Â")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Î")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ô")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Û")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "â")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ê")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "î")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ô")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "û")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try
                Else
                    ' For names with none of the listed letters, every "?" is dropped from the
                    ' reply, so "A?B" becomes "AB". U+FFFD characters are left in place on this
                    ' path.
                    ResponseXML = ResponseXML.Replace("?", "")
                End If
                ' A reply that is only an empty envelope means nothing came back for this ledger.
                ' Validation becomes "Yes" and the jump to Nextline skips parsing, so no rows are
                ' added. After the loop, Validation holds the outcome of the last ledger only.
                If ResponseXML.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    GoTo Nextline
                Else
                    Validation = "No"
                    Try
                        ' HttpReplace runs here and once more after this Try, so for a non-empty
                        ' reply it is called twice.
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception
                ' Continue For goes straight to the next ledger, so a failed ledger adds no rows.
                ' Screen updating is turned back on here, and the loop does not turn it off again.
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
            Dim Xml_STock_Data As String = Nothing
            Xml_STock_Data = RTxt_XML.Text
            ' The text box value read just above is replaced at once. From here on, the reply held
            ' in ResponseXML is the text that gets cleaned.
            Xml_STock_Data = ResponseXML

            ' A non-empty reply is placed on the clipboard. The clipboard is cleared again a few
            ' steps later, before parsing.
            If Not String.IsNullOrEmpty(Xml_STock_Data) Then Clipboard.SetText(Xml_STock_Data)
            ' Worksheets.Add puts a new sheet after the active one and makes it active. The
            ' ActiveSheet.Delete further down removes whichever sheet is active at that point.
            ' That is this new sheet unless something in between changes the active sheet.
            Dim NewRange4Query As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(
                       After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                Try
                    ' CR and LF each become one space, so a CRLF line end turns into two spaces.
                    ' This spacing matters for the six-space pattern matched below.
                    Xml_STock_Data = Xml_STock_Data.Replace(vbCr, Chr(32))
                Catch ex As Exception

                End Try
                Try
                    Xml_STock_Data = Xml_STock_Data.Replace(vbLf, Chr(32))
                Catch ex As Exception

                End Try
                ' Empty date elements are removed so they do not count as date nodes. The number
                ' of date nodes later decides how many grid rows this ledger adds.
                If Xml_STock_Data.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    Xml_STock_Data = Xml_STock_Data.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If Xml_STock_Data.Contains("</DSPVCHCRAMT>") Then
                    ' An empty VCHLEDNARREXPLOSION element is inserted after every closing
                    ' credit-amount tag. The next step removes the inserted element wherever a
                    ' real VCHLEDNARREXPLOSION follows after exactly six spaces. Either way, each
                    ' credit amount ends up followed by one such element. Any other amount of
                    ' whitespace leaves both elements in place.
                    Xml_STock_Data = Xml_STock_Data.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                If Xml_STock_Data.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    Xml_STock_Data = Xml_STock_Data.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try
            ResponseXML = Xml_STock_Data

            Try
                ' Every double quote is removed before parsing. If the reply has quoted attribute
                ' values, they lose their quotes too. The string is then no longer valid XML, and
                ' loading falls back to the file.
                ResponseXML = ResponseXML.Replace("""", "").Trim
            Catch ex As Exception

            End Try

            Try
                Clipboard.Clear()
            Catch ex As Exception

            End Try

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Delete
            Catch ex As Exception

            End Try
            EndProgressBar()

            ' The message shows the escaped form of the name, so a ledger "A & B" appears as "A
            ' &amp; B". Decoding happens only when rows are written.
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' In Visual Basic, comparing a String to Nothing with = is true for both Nothing and
            ' "". An empty reply therefore skips the regex and goes on to the later steps.
            If ResponseXML = Nothing Then
                EndProgressBar()
            Else
                Try
                    Dim stringToProcess As String = ResponseXML
                    ' Encoded line breaks and quote entities are removed, not replaced. For
                    ' example, "A&#13;&#10;B" becomes "AB".
                    Dim regexpPatterns As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)

                    Dim Xml_data = regexpPatterns.Replace(stringToProcess, "")
                    ResponseXML = Xml_data
                Catch ex As Exception

                End Try
            End If

            Try
                ' Character code 5 is a control character that XML 1.0 does not allow.
                ' XmlDocument.Load would reject the text if it stayed.
                ResponseXML = ResponseXML.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try

            Try


                Dim doc As New XmlDocument
                Try
                    ' If the string does not parse, GetNewXMLFile is given the reply and
                    ' test_Db.XML in the WINCER\T_CAAT folder under pfFolderPath is loaded
                    ' instead. That file is deleted near the end of the method, on the path that
                    ' writes rows. If this second load also throws, the outer Catch ends the
                    ' progress bar.
                    doc.Load(New System.IO.StringReader(ResponseXML))
                Catch ex As Exception
                    GetNewXMLFile(ResponseXML)
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End Try
                Try
                    ResponseXML = ResponseXML.Replace("&amp:", "&")
                Catch ex As Exception

                End Try

                ' The absolute path "/ENVELOPE" matches only the root element, so this loop runs
                ' at most once. Field elements are read as direct children of ENVELOPE. The nth
                ' element of each name is treated as belonging to the nth voucher.
                Dim list1 As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim XY_DSPVCHDATE As String = Nothing
                ' The six lists are created inside the ledger loop, so the counter below indexes
                ' only this ledger's values. The lists are parallel: a missing or skipped entry
                ' shifts every later value in that list onto the previous row.
                Dim DSPVCHDATE_List As New ArrayList()

                Dim XY_DSPVCHLEDACCOUNT As String = Nothing
                Dim DSPVCHLEDACCOUNT_List As New ArrayList()
                Dim XY_DSPVCHTYPE As String = Nothing
                Dim DSPVCHTYPE_List As New ArrayList()

                Dim XY_DSPEXPLVCHNUMBER As String = Nothing
                Dim DSPEXPLVCHNUMBER_List As New ArrayList()
                Dim XY_DSPVCHDRAMT As String = Nothing
                Dim DSPVCHDRAMT_List As New ArrayList()
                Dim XY_DSPVCHCRAMT As String = Nothing
                Dim DSPVCHCRAMT_List As New ArrayList()

                For Each ary_Rpt As XmlNode In list1
                    Dim Index As Integer = 0
                    Dim list2 As XmlNodeList = ary_Rpt.SelectNodes("DSPVCHDATE")

                    For Each Xy_xml As XmlNode In list2
                        Try
                            XY_DSPVCHDATE = Xy_xml.InnerText
                            ' A date text t is stored as "CDate('t')". Once the grid has been
                            ' pasted, the wrapper is stripped again from column A of the output
                            ' sheet with Excel's Replace.
                            XY_DSPVCHDATE = "CDate('" & XY_DSPVCHDATE & "')"
                            DSPVCHDATE_List.Add(XY_DSPVCHDATE)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim list3 As XmlNodeList = ary_Rpt.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each Xy_xml As XmlNode In list3
                        Try
                            XY_DSPVCHLEDACCOUNT = Xy_xml.InnerText

                            DSPVCHLEDACCOUNT_List.Add(XY_DSPVCHLEDACCOUNT)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim list4 As XmlNodeList = ary_Rpt.SelectNodes("DSPVCHTYPE")
                    For Each Xy_xml As XmlNode In list4
                        Try
                            ' An empty voucher type is stored as "-". The type cell then stays
                            ' non-blank, and the row survives the later deletion of rows with a
                            ' blank column D.
                            If Not Xy_xml.InnerText = "" Then
                                XY_DSPVCHTYPE = Xy_xml.InnerText
                            Else
                                XY_DSPVCHTYPE = "-"
                            End If

                            DSPVCHTYPE_List.Add(XY_DSPVCHTYPE)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim list5 As XmlNodeList = ary_Rpt.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each Xy_xml As XmlNode In list5
                        Try
                            If Not Xy_xml.InnerText = "" Then
                                XY_DSPEXPLVCHNUMBER = Xy_xml.InnerText

                                ' The first six characters are dropped, then surrounding spaces,
                                ' then the last character. For "abcdef 42)" the steps give " 42)",
                                ' then "42)", then "42". Text of six characters or fewer makes one
                                ' of the Remove calls throw. The Catch swallows it, and no entry
                                ' is added for that voucher.
                                XY_DSPEXPLVCHNUMBER = XY_DSPEXPLVCHNUMBER.Remove(0, 6)
                                ' The end index is taken from the trimmed text that Remove acts on.
                                XY_DSPEXPLVCHNUMBER = XY_DSPEXPLVCHNUMBER.Trim.Remove(XY_DSPEXPLVCHNUMBER.Trim.Length - 1)

                            Else
                                XY_DSPEXPLVCHNUMBER = "-"
                            End If

                            DSPEXPLVCHNUMBER_List.Add(XY_DSPEXPLVCHNUMBER)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim list6 As XmlNodeList = ary_Rpt.SelectNodes("DSPVCHDRAMT")
                    For Each Xy_xml As XmlNode In list6
                        Try
                            XY_DSPVCHDRAMT = Xy_xml.InnerText

                            ' Every hyphen is stripped from the debit amount, so "-1500.00" is
                            ' stored as "1500.00". Credit amounts are kept as they arrive.
                            XY_DSPVCHDRAMT = XY_DSPVCHDRAMT.Replace("-", "")
                            DSPVCHDRAMT_List.Add(XY_DSPVCHDRAMT)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim list7 As XmlNodeList = ary_Rpt.SelectNodes("DSPVCHCRAMT")
                    For Each Xy_xml As XmlNode In list7
                        Try
                            XY_DSPVCHCRAMT = Xy_xml.InnerText

                            DSPVCHCRAMT_List.Add(XY_DSPVCHCRAMT)
                        Catch ex As Exception

                        End Try
                    Next


                    ' The count of date nodes decides how many rows this ledger adds. If another
                    ' list is shorter, indexing past its end throws inside that cell's Try and the
                    ' cell stays empty. Extra entries in a longer list are not shown.
                    Dim Qty_List_Count_1 = list2.Count - 1

                    For counter As Integer = 0 To Qty_List_Count_1
                        ' Every cell write below uses RowCount - 1 as the index of the row just
                        ' added.
                        Me.DGV_LedVch_Summary.Rows.Add()

                        Try
                            Me.DGV_LedVch_Summary.Rows(Me.DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = DSPVCHDATE_List(counter)
                        Catch ex As Exception

                        End Try
                        Try

                            ' Character references such as "&amp;" and "&#194;" are turned back for display.
                            Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                            ' Column 1 gets the same ledger name on every row of this ledger. The
                            ' loop reassigns Ledger from the array for the next ledger.
                            Me.DGV_LedVch_Summary.Rows(Me.DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception

                        End Try
                        Try
                            Me.DGV_LedVch_Summary.Rows(Me.DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = DSPVCHLEDACCOUNT_List(counter)
                        Catch ex As Exception

                        End Try
                        Try
                            Me.DGV_LedVch_Summary.Rows(Me.DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = DSPVCHTYPE_List(counter)
                        Catch ex As Exception

                        End Try
                        Try
                            Me.DGV_LedVch_Summary.Rows(Me.DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = DSPEXPLVCHNUMBER_List(counter)
                        Catch ex As Exception

                        End Try
                        Try
                            Me.DGV_LedVch_Summary.Rows(Me.DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = DSPVCHDRAMT_List(counter)
                        Catch ex As Exception

                        End Try
                        Try
                            Me.DGV_LedVch_Summary.Rows(Me.DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = DSPVCHCRAMT_List(counter)
                        Catch ex As Exception

                        End Try
                    Next

                Next
            Catch ex As Exception
                ' If parsing fails, the progress bar is ended and any rows already added for this
                ' ledger stay in the grid.
                EndProgressBar()

            End Try


' This is the target of the empty-envelope jump. It sits at the end of the loop body, so the jump
' skips parsing and goes on to the next ledger.
Nextline:


        Next
        GFName = "VchWithSuspenseAcct"


        ' A row count of zero here means no ledger produced rows, because each reply was empty or
        ' failed.
        If Me.DGV_LedVch_Summary.RowCount = 0 Then
            Try
                Dim NewRange4Query As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(
           After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim shtName4Rpt As String
                shtName4Rpt = "VchWithSuspenseAcct"

                Try


                    ' ListOfSheetNames is given the base name and returns the name used for the
                    ' new sheet. If naming throws, the sheet keeps the default name Excel gave it.
                    SheetFileName = ListOfSheetNames(shtName4Rpt)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception

                End Try
                ' The whole sheet is selected and cleared, so the Bold setting below applies to
                ' every cell, not only A1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Exit Sub skips FreezeHeaderRow and all later formatting. If anything in this Try
                ' throws first, control falls through to those steps instead.
                Exit Sub
            Catch ex As Exception

            End Try
        Else

            ' With Validation set to "No" here and the grid not empty, the later test on these
            ' values takes its Else branch, which runs the full formatting.
            Validation = "No"


            Dim NewRange4Query As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(
           After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim shtName4Rpt As String
            shtName4Rpt = "VchWithSuspenseAcct"

            Try
                SheetFileName = ListOfSheetNames(shtName4Rpt)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            Dim CIndex As Integer = 0
            Dim TotalColumn As Integer = Me.DGV_LedVch_Summary.Columns.Count - 1
            CIndex = 0


            While (CIndex <= TotalColumn)

                ' Excel cells are 1-based, so grid column CIndex goes to sheet column CIndex + 1.
                ' Row 1 holds the grid header texts.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, CIndex + 1) = Me.DGV_LedVch_Summary.Columns(CIndex).HeaderText.ToString()

                CIndex = CIndex + 1
            End While

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' GetClipboardContent copies only selected cells, so all cells are selected first.
                ' Header text is left out because row 1 already holds it. The result is
                ' tab-separated Unicode text with one line per grid row.
                Me.DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Me.DGV_LedVch_Summary.SelectAll()
                Dim DataFormat4Descreption As String = TryCast(Me.DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(DataFormat4Descreption, TextDataFormat.UnicodeText)

                ' Pasting starts at row 2, below the headers, so the end row is RowCount + 1; for
                ' example, ten grid rows fill rows 2 to 11. ConvertToLetter supplies the end
                ' column from the column count.
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & Me.DGV_LedVch_Summary.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With

            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            'Center the alignment of the header column (1st row) text
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Any used column wider than 80 after AutoFit is capped at 80 and set to wrap, so long
            ' text grows in height instead of width.
            For ColHead As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColHead + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColHead + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColHead + 1).select()
            Next
        End If

        FreezeHeaderRow()

        ' This branch is reached only with an empty grid, when the no-records block threw before
        ' its Exit Sub. The non-empty path has already set Validation to "No".
        If Me.DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' The two Replace calls strip the CDate wrapper from column A, leaving the plain
                ' date text that the reply carried. The second call removes the closing quote and
                ' parenthesis.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                    SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                    SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception

            End Try
        Else
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            ' This is the same stripping as above, but outside a Try, so a failure here passes the
            ' exception to the caller.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                    SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
               SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' Horizontal alignment by column: A right, B and C left, D to F right, G left.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try


                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                ' Given the grid's column order, columns F and G hold the debit and credit
                ' amounts. They get the workbook's "Comma" number style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' Rows with a blank voucher type in column D are deleted. Because empty types were
                ' stored as "-", these are rows whose type cell was never filled, for example when
                ' the type list ran out before the date count. SpecialCells throws when no cell is
                ' blank, and the Catch ignores that.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The Sort object comes from the sheet named by LedgerName1. The key and range
                ' arguments use Application.Range, which refers to the active sheet. An error from
                ' this pairing, or from a missing sheet name, is ignored by the Catch.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()

                ' Rows are ordered by column A, then D, then E (date text, voucher type, voucher
                ' number), each ascending. Setting Header to xlYes keeps row 1 in place.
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
                ' This removes the fallback file written when a reply failed to parse as a string.
                ' The step runs only on the path that wrote rows.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try
        End If


    End Sub


End Class
