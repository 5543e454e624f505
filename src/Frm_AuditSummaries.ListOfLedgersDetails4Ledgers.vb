' For every ledger left checked in Chk_ListOfLedgers, builds an XML export request for that
' ledger's vouchers between the two period text boxes, cleans the reply, parses the children of
' its ENVELOPE root into Dgv_ResultsWithLedgers and pastes the grid onto a new worksheet named
' after the ledger. It then reads opening and closing balances over an ADODB ODBC connection,
' appends them as OB and CB rows, re-sorts, places them first and last, and adds a CumTotal
' running balance. Form fields such as Ledger, RequestXML, LedgerName1, Validation, NoRecord_All
' and ShtArrangement carry state between steps and are overwritten for each ledger. Most steps
' swallow their own errors, but a failed ODBC connection ends the whole run.
Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions
Imports excel = Microsoft.Office.Interop.Excel     ' add a reference to Microsoft.Office.Interop.Excel 
Imports Microsoft.Office.Core
Imports System.IO
Imports System.Data.OleDb
Imports System.Xml
Imports System.Reflection
Imports Microsoft.VisualBasic.Logging
Imports System.Threading
Imports System.Data.SqlClient
Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns off screen redraw and Excel alert dialogs before any sheet work. With DisplayAlerts
    ''' off, the later Delete calls on the scratch sheet and on the balance sheet run without a
    ''' confirmation prompt, which the unattended per-ledger loop depends on.
    ''' </summary>
    Private Sub ListOfLedgersDetails4Ledgers()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' The checklist is rebuilt from Ary_Extract_SelectedLedgerName on each call, one item
            ' per entry, in array order. Clearing it first keeps ledgers from an earlier call from
            ' being processed again.
            Chk_ListOfLedgers.Items.Clear()

            For int1 = 0 To Ary_Extract_SelectedLedgerName.Count - 1
                Chk_ListOfLedgers.Items.Add(Ary_Extract_SelectedLedgerName(int1).ToString)

            Next

        Catch ex As Exception

        End Try
        Try

            ' The loop below walks CheckedItems, not Items, so only ledgers that are checked at
            ' this point get extracted; if SelectAll fails, its error is swallowed and any
            ' unchecked entry is skipped.
            SelectAll(Chk_ListOfLedgers) 'Select all ledger names at first

        Catch ex As Exception

        End Try
        Try
            ' StartProgressBar1 opens the progress display once for the run; EndProgressBar is
            ' called at several exits inside the loop, at Exit1 for each ledger, and once more
            ' after the outer Try.
            StartProgressBar1()
            Dim LedgerDetails As String = Nothing
            RequestXML = Nothing
            ' Each pass handles one ledger from start to finish: request, reply cleanup, grid
            ' fill, transaction sheet, balance rows, then layout. Ledger is a form field that is
            ' rewritten several times in the pass, first into XML-encoded form and later into the
            ' form used for the ODBC query, so code late in the pass sees the last form.
            For Each A In Chk_ListOfLedgers.CheckedItems
                Ledger = A.ToString


                ' The name is placed as element text inside the XML request, so "&" must become
                ' "&amp;" for the request to be well formed. The listed accented characters are
                ' sent as numeric character references. Each check below runs in turn, so every
                ' listed character found is replaced.
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("'") Then
                    Try

                    Catch ex As Exception

                    End Try

                End If
                ' Double quotes are dropped from the name rather than encoded, so the name sent in
                ' LEDGERNAME differs from the listed name for any ledger that contains them.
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

                    ' Builds the export request in RequestXML. Ledger goes in as element text, so
                    ' it must already be encoded by the steps above. The two period text boxes are
                    ' placed inside double-quoted SET values without escaping, so their text must
                    ' not contain a double quote. ExplodeVNum is set to Yes and the other explode
                    ' flags to No.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & Txt_StartingPeriod.Text & """</ADD><ADD> SET: SVTODATE :""" & Txt_EndingPeriod.Text & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                    LedgerDetails = Nothing

                    ' Response_TallyRequest takes no argument; the request built on the line above
                    ' is left in RequestXML just before the call, so these two steps must stay in
                    ' this order.
                    LedgerDetails = Response_TallyRequest()
                    ' Restores accented characters in the reply. Only the first matching branch
                    ' runs, keyed on the encoded reference still in Ledger, and it turns every "?"
                    ' and every Unicode replacement character in the whole reply into that one
                    ' character. Example: for a name encoded with &#212;, each "?" anywhere in
                    ' LedgerDetails becomes Ô. When no listed reference is present, the Else
                    ' branch deletes every "?" from the reply.
                    If Ledger.Contains("&#194;") Then
                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "Â")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "Â")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#264;") Then
                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "Ĉ")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "Ĉ")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#202;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "Ê")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "Ê")

                        Catch ex As Exception

                        End Try


                    ElseIf Ledger.Contains("&#284;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "Ĝ")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "Ĝ")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#292;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "Ĥ")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "Ĥ")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#206;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "Î")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "Î")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#308;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "Ĵ")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "Ĵ")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#212;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "Ô")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "Ô")

                        Catch ex As Exception

                        End Try


                    ElseIf Ledger.Contains("&#348;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "Ŝ")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "Ŝ")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#219;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "Û")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "Û")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#372;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "Ŵ")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "Ŵ")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#374;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "Ŷ")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "Ŷ")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#7824;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "Ẑ")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "Ẑ")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#226;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "â")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "â")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#265;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "ĉ")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "ĉ")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#234;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "ê")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "ê")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#285;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "ĝ")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "ĝ")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#293;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "ĥ")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "ĥ")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#238;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "î")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "î")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#309;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "ĵ")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "ĵ")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#244;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "ô")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "ô")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#349;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "ŝ")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "ŝ")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#251;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "û")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "û")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#373;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "ŵ")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "ŵ")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#375;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "ŷ")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "ŷ")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#7825;") Then

                        Try
                            LedgerDetails = LedgerDetails.Replace("?", "ẑ")
                        Catch ex As Exception

                        End Try
                        Try
                            LedgerDetails = LedgerDetails.Replace("�", "ẑ")

                        Catch ex As Exception

                        End Try

                    Else

                        LedgerDetails = LedgerDetails.Replace("?", "")

                    End If


                    ' An envelope with no content means no vouchers came back for this ledger.
                    ' Validation is set and control jumps to Exit1, skipping the sheet, balance
                    ' and layout steps for this ledger and moving straight on to the next one.
                    If LedgerDetails.Contains("<ENVELOPE></ENVELOPE>") Then
                        Validation = "Yes"
                        GoTo Exit1
                    Else
                        Validation = "No"

                    End If
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                    MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                Dim rText As String = Nothing

                rText = RTxt_XML.Text

                rText = LedgerDetails

                Clipboard.SetText(rText)

                ' Adds a worksheet after the active sheet; the new sheet becomes active, and it is
                ' the one removed by the ActiveSheet.Delete further down, since nothing in between
                ' changes the active sheet. The reply text is placed on the clipboard here and
                ' cleared again before that delete.
                Dim xlSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Try
                    Try
                        ' Carriage returns and line feeds become spaces so the reply is on one
                        ' line; the tag patterns matched next rely on this, including the run of
                        ' six spaces between two tags.
                        rText = rText.Replace(vbCr, " ")
                    Catch ex As Exception

                    End Try
                    Try
                        rText = rText.Replace(vbLf, " ")
                    Catch ex As Exception

                    End Try
                    ' Entries whose date element is empty have that element removed. Grid rows are
                    ' created per DSPVCHDATE node later, so an empty date left here would still
                    ' produce a row.
                    If rText.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                        rText = rText.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                    End If
                    If rText.Contains("</DSPVCHCRAMT>") Then
                        ' Gives each credit amount a following empty VCHLEDNARREXPLOSION element.
                        ' Where the reply already had one after the amount, the next check finds
                        ' the inserted empty pair followed by six spaces and the original element,
                        ' and removes the inserted pair, so such entries keep exactly one.
                        rText = rText.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                    End If
                    If rText.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                        rText = rText.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                    End If
                Catch ex As Exception

                End Try
                LedgerDetails = rText
                Try
                    ' All double quotes are removed from the reply and the ends are trimmed before
                    ' it is parsed as XML.
                    LedgerDetails = LedgerDetails.Replace("""", "").Trim
                Catch ex As Exception

                End Try
                Try
                    Clipboard.Clear()
                Catch ex As Exception

                End Try
                Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Removes the scratch sheet added above; DisplayAlerts is set False again
                    ' right before so Excel does not ask for confirmation.
                    Globals.ThisAddIn.Application.ActiveSheet.Delete()
                Catch ex As Exception
                End Try
                EndProgressBar()

                ' The progress message shows Ledger in its XML-encoded form, so a name with &
                ' appears here as &amp;.
                PRISAREX_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                If LedgerDetails = vbNullString Then ' this mean "if (str is null or str = ""String)
                    EndProgressBar()

                Else

                    Try
                        Dim input As String = LedgerDetails
                        ' The encoded CR/LF and &quot; references are removed so that cell values
                        ' stay on one line and carry no quote marks.
                        Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                        ' Example: "Cash&#13;&#10;Sales&quot;" becomes "CashSales". The combined
                        ' CR-LF reference is listed first, so at each position it is removed as
                        ' one match before the single references are tried.
                        Dim result As String = pattern.Replace(input, "")


                        LedgerDetails = result
                    Catch ex As Exception

                    End Try

                End If

                Try
                    ' Character code 5 is a control character that XML 1.0 does not allow, so it
                    ' is turned into a space before loading; left in place it would make the load
                    ' below throw.
                    LedgerDetails = LedgerDetails.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try


                ' The grid is cleared for each ledger, so it holds only the current ledger's rows
                ' when its RowCount is checked and when it is copied onto the sheet.
                Dgv_ResultsWithLedgers.Rows.Clear()

                Try

                    Dim xmlDoc As XmlDocument = New XmlDocument()
                    Try
                        ' Loads the cleaned reply from memory. If parsing throws, GetNewXMLFile is
                        ' given the text and the document is loaded instead from test_Db.XML under
                        ' pfFolderPath; that file is deleted after the sheet is built. A second
                        ' failure falls to the outer Catch, which records the ledger in
                        ' NoRecord_All.
                        xmlDoc.Load(New StringReader(LedgerDetails))

                    Catch ex As Exception
                        GetNewXMLFile(LedgerDetails)

                        ' Another XML document
                        xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                    End Try

                    Try
                        LedgerDetails = LedgerDetails.Replace("&amp:", "&")

                    Catch ex As Exception

                    End Try

                    ' The absolute path returns only the root element when it is named ENVELOPE,
                    ' so the loop below runs at most once. Each SelectNodes inside it returns the
                    ' flat list of that child name in document order, and the i-th item of each
                    ' list is taken to belong to the same voucher entry.
                    Dim nodeList As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                    ' ary_VoucherNumber collects dates, ary_Amt collects voucher numbers and
                    ' ary_Ptys collects account names; the grid column each list fills is set in
                    ' the row loop further down.
                    Dim A2 As String = Nothing
                    Dim ary_Ptys As New ArrayList
                    Dim A3 As String = Nothing
                    Dim ary_Amt As New ArrayList
                    Dim A1 As String = Nothing
                    Dim ary_VoucherNumber As New ArrayList
                    Dim A4 As String = Nothing
                    Dim ary_VType As New ArrayList
                    Dim Amt1 As String = Nothing
                    Dim ary_Debits As New ArrayList
                    Dim Amt2 As String = Nothing
                    Dim ary_Credits As New ArrayList
                    For Each O As XmlNode In nodeList

                        Dim Int As Integer = 0


                        Dim nodeList12 As XmlNodeList = O.SelectNodes("DSPVCHDATE")
                        For Each O12 As XmlNode In nodeList12
                            Try

                                ' Non-empty dates are wrapped as the text CDate('...') and added;
                                ' empty ones set A1 to "-" but are not added. The wrapper is
                                ' stripped again on the sheet by the Replace calls on column A.
                                If O12.InnerText <> "" Then
                                    A1 = O12.InnerText

                                    A1 = "CDate('" & A1 & "')"
                                    ary_VoucherNumber.Add(A1)
                                Else
                                    A1 = "-"

                                End If

                            Catch ex As Exception

                            End Try
                        Next

                        Dim nodeList11 As XmlNodeList = O.SelectNodes("DSPVCHLEDACCOUNT")
                        For Each O11 As XmlNode In nodeList11
                            Try

                                A2 = O11.InnerText

                                ary_Ptys.Add(A2)

                            Catch ex As Exception

                            End Try

                        Next
                        Dim nodeList14 As XmlNodeList = O.SelectNodes("DSPVCHTYPE")
                        For Each O14 As XmlNode In nodeList14
                            Try

                                ' Empty voucher types are stored as "-" and still added, so this
                                ' list keeps one item per node.
                                If O14.InnerText <> "" Then

                                    A4 = O14.InnerText
                                Else
                                    A4 = "-"

                                End If
                                ary_VType.Add(A4)

                            Catch ex As Exception

                            End Try

                        Next

                        Dim nodeList15 As XmlNodeList = O.SelectNodes("DSPEXPLVCHNUMBER")
                        For Each O15 As XmlNode In nodeList15
                            Try
                                ' Keeps the text after the first six characters, trimmed, minus
                                ' its last character. Example: "ABCDEF 42)" gives " 42)", then
                                ' "42)", then "42". A value of six characters or fewer throws in
                                ' Remove, the Catch swallows it and nothing is added for that
                                ' node.
                                If O15.InnerText <> "" Then
                                    A3 = O15.InnerText
                                    A3 = A3.Remove(0, 6)
                                    A3 = A3.Trim
                                    A3 = A3.Remove(A3.Length - 1)
                                Else
                                    A3 = "-"

                                End If
                                ary_Amt.Add(A3)

                            Catch ex As Exception

                            End Try

                        Next

                        Dim nodeList12345 As XmlNodeList = O.SelectNodes("DSPVCHDRAMT")
                        For Each O0 As XmlNode In nodeList12345
                            Try

                                Amt1 = O0.InnerText

                                ' Every minus sign is removed from the debit text, so debits are
                                ' stored unsigned; credits below are stored as received.
                                Amt1 = Amt1.Replace("-", "")
                                ary_Debits.Add(Amt1)

                            Catch ex As Exception

                            End Try

                        Next

                        Dim nodeList1234 As XmlNodeList = O.SelectNodes("DSPVCHCRAMT")
                        For Each O2 As XmlNode In nodeList1234
                            Try


                                Amt2 = O2.InnerText

                                ary_Credits.Add(Amt2)

                            Catch ex As Exception

                            End Try

                        Next

                        ' One grid row is added per DSPVCHDATE node. Each cell is set in its own
                        ' Try, so when a list has fewer items than there are date nodes the index
                        ' throws, that cell stays empty and the other cells of the row are still
                        ' filled. Columns 0 to 5 take date, account, type, voucher number, debit
                        ' and credit.
                        For i As Integer = 0 To nodeList12.Count - 1

                            Dgv_ResultsWithLedgers.Rows.Add()
                            Try
                                Dgv_ResultsWithLedgers.Rows(Dgv_ResultsWithLedgers.RowCount - 1).Cells(0).Value = ary_VoucherNumber(i)

                            Catch ex As Exception

                            End Try

                            Try
                                Dgv_ResultsWithLedgers.Rows(Dgv_ResultsWithLedgers.RowCount - 1).Cells(1).Value = ary_Ptys(i)

                            Catch ex As Exception

                            End Try

                            Try
                                Dgv_ResultsWithLedgers.Rows(Dgv_ResultsWithLedgers.RowCount - 1).Cells(2).Value = ary_VType(i)

                            Catch ex As Exception

                            End Try


                            Try
                                Dgv_ResultsWithLedgers.Rows(Dgv_ResultsWithLedgers.RowCount - 1).Cells(3).Value = ary_Amt(i)
                            Catch ex As Exception

                            End Try
                            Try

                                Dgv_ResultsWithLedgers.Rows(Dgv_ResultsWithLedgers.RowCount - 1).Cells(4).Value = ary_Debits(i)

                            Catch ex As Exception

                            End Try

                            Try

                                Dgv_ResultsWithLedgers.Rows(Dgv_ResultsWithLedgers.RowCount - 1).Cells(5).Value = ary_Credits(i)
                            Catch ex As Exception

                            End Try
                        Next


                    Next

                Catch ex As Exception
                    ' Any parse or grid error for this ledger records it in NoRecord_All and
                    ' closes the progress bar; the pass then carries on with the RowCount check
                    ' below.
                    NoRecord_All.Add(Ledger)

                    EndProgressBar()

                End Try

                ' No rows means no transaction sheet is created for this ledger; it is recorded as
                ' having no records and screen updating is turned back on.
                If Dgv_ResultsWithLedgers.RowCount = 0 Then
                    NoRecord_All.Add(Ledger)
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                Else

                    Globals.ThisAddIn.Application.ActiveWorkbook.Activate()

                    ' The new sheet is added after the active sheet and becomes active; the
                    ' ActiveSheet calls in this branch target it until another sheet is selected.
                    Dim NewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                    Dim fileNAme As String = GFName
                    Try
                        SheetFileName = ListOfSheetNames(fileNAme)


                        Try

                            LedgerName1 = Ledger.Replace("&amp;", "&")
                            LedgerName1 = REMOVEALPHANUMERIC(Ledger)
                            LedgerName1 = Ledger.Replace(" ", "_")
                            LedgerName1 = Ledger.Replace("/", "")
                            ' Excel sheet names are limited to 31 characters. Substring throws for
                            ' a name shorter than 31, and the Catch keeps it whole, so only longer
                            ' names are cut.
                            Try
                                LedgerName1 = LedgerName1.Substring(0, 31)
                            Catch ex As Exception
                                LedgerName1 = LedgerName1


                            End Try

                            Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1


                        Catch ex As Exception

                            ' Runs when naming the sheet failed, for example because a sheet with
                            ' that name already exists. The name is cut to 20 characters and the
                            ' current millisecond, 0 to 999, is appended after an underscore, so
                            ' the result is at most 24 characters long.
                            LedgerName1 = Ledger.Replace("&amp;", "&")
                            LedgerName1 = REMOVEALPHANUMERIC(Ledger)
                            LedgerName1 = Ledger.Replace(" ", "_")

                            LedgerName1 = Ledger.Replace("/", "")

                            Try
                                LedgerName1 = LedgerName1.Substring(0, 20)
                            Catch
                                LedgerName1 = LedgerName1


                            End Try

                            LedgerName1 = LedgerName1 & "_" & Now.Millisecond


                            Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1

                        End Try

                    Catch ex As Exception


                    End Try

                    Try
                        Delimiters()

                    Catch ex As Exception

                    End Try

                    Dim y As Integer = 0


                    ' Row 1 receives the grid's column header texts, one per column, starting at
                    ' column A.
                    For y = 0 To Dgv_ResultsWithLedgers.Columns.Count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, y + 1) = Dgv_ResultsWithLedgers.Columns(y).HeaderText.ToString

                    Next

                    Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim misValue As Object = System.Reflection.Missing.Value
                    With xlWorkSheet

                        .Range("A1", misValue).EntireRow.Font.Bold = True

                        ' The grid is copied without headers as tab-separated Unicode text and
                        ' pasted from A2, under the headers just written. The target range ends at
                        ' row RowCount + 1 because row 1 holds the headers; with 10 grid rows the
                        ' paste fills rows 2 to 11.
                        Dgv_ResultsWithLedgers.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        Dgv_ResultsWithLedgers.SelectAll()
                        Dim data1 As String = TryCast(Dgv_ResultsWithLedgers.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        System.Windows.Forms.Clipboard.SetText(data1, TextDataFormat.UnicodeText)

                        .Range("A2:" & ConvertToLetter(Dgv_ResultsWithLedgers.ColumnCount) & CStr(Dgv_ResultsWithLedgers.RowCount + 1), misValue).Select()
                        .Paste()

                        Clipboard.Clear()

                    End With

                    ReleaseObject1(xlWorkSheet)
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Tab.ColorIndex = 33
                        .columns.autofit()
                        .UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                        .UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                        .Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                        ' Selecting row 2 before setting FreezePanes freezes the rows above it, so
                        ' the header row stays visible while scrolling.
                        .Rows(2).Select()
                        With Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow
                            .FreezePanes = True
                        End With

                        .cells(1, 1).select()
                        With .Cells(1, 1)
                            .Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                            .EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

                        End With
                        With Globals.ThisAddIn.Application.ActiveSheet
                            'Added
                            .cells(1, 1).EntireRow.font.bold = True


                            .columns.autofit()

                            'Adjust Col Width for Particulars column

                            For intCol = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                                ' Each used column is autofit first and then capped: a column
                                ' wider than 80 character units is set to 80 and wraps its text,
                                ' so long text stays readable without a very wide column.
                                .cells(1, intCol + 1).entirecolumn.select()
                                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                                    .cells(1, intCol + 1).entirecolumn.WrapText = True
                                End If
                                .cells(1, intCol + 1).select()

                            Next

                        End With

                    End With

                End If

                ' Both branches strip the CDate(' prefix and the ') suffix from column A, leaving
                ' the plain date text in each cell. The first branch, taken for an empty grid,
                ' does only that and ignores errors; the second also filters, aligns, sorts and
                ' deletes the temporary XML file.
                If Dgv_ResultsWithLedgers.RowCount = 0 Or Validation = "Yes" Then
                    Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                        Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Catch ex As Exception

                    End Try
                Else
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Try
                        HormoniseColName()
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' Turns on AutoFilter for the block starting at A1; the later date sort
                        ' through AutoFilter.Sort needs a filter to be present on the sheet.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    Try
                        ' Aligns column A and columns D to F right, and columns B, C, G and H
                        ' left. Selecting A2 or B2:C2 and then EntireColumn applies the alignment
                        ' to whole columns.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                        ' Columns E and F hold the debit and credit amounts from grid cells 4 and
                        ' 5, and get Excel's built-in Comma style.
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try

                    Try

                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        ' Sorts the whole sheet grid, A1:XFD1048576, with row 1 treated as a
                        ' header, first by date in column A and then by debit in column E, both
                        ' ascending. The sheet is looked up by the name saved in LedgerName1.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                            .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                            .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                            .MatchCase = False
                            .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                            .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                            .Apply()
                        End With
                    Catch ex As Exception

                    End Try

                    Try
                        ' The temporary XML file used on the fallback parse path is deleted if
                        ' present, so it does not carry over to the next ledger.
                        If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML") Then
                            File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                        End If
                    Catch ex As Exception

                    End Try
                End If

                'Add Opening Balance & Closing Balance rows from the ODBC ledger master
                Try
                    ' Pauses the thread for 2000 milliseconds before the ODBC work; the form does
                    ' not respond during that time.
                    Thread.Sleep(2000)
                    Dim FromPeriod As String = Nothing
                    Dim ToPeriod As String = Nothing
                    FromPeriod = Trim(Txt_StartingPeriod.Text)
                    ToPeriod = Trim(Txt_EndingPeriod.Text)
                    ' FirstRow is the first free row on the transaction sheet, counted from its
                    ' used range; the balance rows are pasted there later. Example: a header and
                    ' 10 transactions give 11 used rows, so FirstRow is 12.
                    Dim FirstRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                    Dim OBQuery As String = Nothing
                    Dim CBQuery As String = Nothing
                    ' Each query returns seven columns: date, ledger name, type and number in the
                    ' order of the transaction sheet, then the balance and two blank columns. The
                    ' period text has its apostrophes removed so it cannot end the quoted date
                    ' literal early; 'OB' and 'CB' mark the rows so they can be found in column C
                    ' later.
                    OBQuery = "'" & Txt_StartingPeriod.Text.Replace("'", "") & "' as [Date] ,$Name as [Ledger Name],'OB' as [VrcType],' ' as [VrcNo], $OpeningBalance,' ' as Debit,' ' as Credit"
                    CBQuery = "'" & Txt_EndingPeriod.Text.Replace("'", "") & "' as [Date] ,$Name as [Ledger Name],'CB' as [VrcType],' ' as [VrcNo], $_ClosingBalance,' ' as Debit, ' ' as Credit"
                    Try
                        STartProgressBar()
                        Dim Conn As Object = Nothing
                        Dim RS As Object = Nothing
                        Try
                            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the
                            ' data source name chosen matches the bitness of the host process.
                            If IntPtr.Size = 4 Then
                                Conn = CreateObject("ADODB.Connection")
                                Conn.Open("DSN=TallyODBC_9000;")
                            ElseIf IntPtr.Size = 8 Then
                                Conn = CreateObject("ADODB.Connection")
                                Conn.Open("DSN=TallyODBC64_9000;")
                            End If
                        Catch ex As Exception
                            ' If the connection cannot be opened, the whole method ends here, so
                            ' the remaining checked ledgers are not processed and the form stays
                            ' open.
                            EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End Try

                        Dim int2 As Integer = 1
                        Try
                            RS = CreateObject("ADODB.Recordset")
                            ' CursorLocation 3 is adUseClient. The Open calls below pass
                            ' CursorType 1, adOpenKeyset, and LockType 3, adLockOptimistic.
                            RS.CursorLocation = 3
                            Try
                                ' For the ODBC query the name is normalised differently from the
                                ' XML request. Dots are dropped, commas become spaces, and "&amp;"
                                ' goes back to "&". Ledger is changed in place, so every later use
                                ' sees this form. These replacements repeat before the closing
                                ' balance query and give the same result on a second pass.
                                Ledger = Ledger.Replace(".", "")
                                Ledger = Ledger.Replace(",", " ")
                                Ledger = Ledger.Replace("&amp;", "&")
                            Catch ex As Exception

                            End Try
                            Try
                                Dim WhereClause As String = ""
                                ' A name holding an apostrophe cannot go inside the quoted literal
                                ' as is, so the filter is built from the first three
                                ' space-separated words with Contains tests instead of equality. A
                                ' word with an apostrophe loses its last two characters and is
                                ' then cut at any remaining apostrophe. Example: "Owner's Capital
                                ' Account" yields $Name Contains 'Owner' And $Name Contains
                                ' 'Capital' And $Name Contains 'Account'.
                                If Ledger.Contains("'") Then
                                    Dim Words As String() = Ledger.Split(" ")
                                    For int2 = 0 To Words.Length - 1
                                        Dim Word As String = Words(int2).ToString
                                        If int2 < 3 Then
                                            If Word.Contains("'") Then
                                                Word = Word.Substring(0, Word.Length - 2)
                                                If Word.Contains("'") Then
                                                    Word = Word.Substring(0, Word.IndexOf("'"))
                                                End If
                                            End If
                                            WhereClause = WhereClause & "$Name Contains '" & Word & "' And "
                                        End If
                                    Next
                                    ' Strips the trailing " And ": spaces, then d, n and A, then
                                    ' the space before them. The character before " And " is
                                    ' always the closing quote of a Contains term, so the trimming
                                    ' stops there.
                                    WhereClause = WhereClause.TrimEnd(" ")
                                    WhereClause = WhereClause.TrimEnd("d")
                                    WhereClause = WhereClause.TrimEnd("n")
                                    WhereClause = WhereClause.TrimEnd("A")
                                    WhereClause = WhereClause.TrimEnd(" ")
                                    RS.Open("Select " & OBQuery & " from  Ledger Where " & WhereClause, Conn, 1, 3)
                                Else
                                    ' Names without an apostrophe are matched exactly.
                                    RS.Open("Select " & OBQuery & " from  Ledger Where $Name = '" & Ledger & "'", Conn, 1, 3)
                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                HttpReplace()
                            Catch ex As Exception

                            End Try
                        Catch ex As Exception
                            ' A failure while creating the recordset ends the whole method in the
                            ' same way as a failed connection.
                            EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End Try
                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try

                        ' Adds a scratch sheet, which becomes active, to receive the balance rows.
                        ' If the name TrlBal is taken, a name with hour, minute and second
                        ' appended is used; TblName keeps whichever name succeeded so the sheet
                        ' can be deleted later.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                        Try
                            TblName = "TrlBal"
                            Globals.ThisAddIn.Application.ActiveSheet.Name = TblName
                        Catch ex As Exception
                            TblName = "TrlBal_" & Now.Hour & Now.Minute & Now.Second
                            Globals.ThisAddIn.Application.ActiveSheet.Name = TblName
                        End Try
                        Try
                            Delimiters()
                        Catch ex As Exception

                        End Try

                        Dim QryTable As Microsoft.Office.Interop.Excel.QueryTable
                        ' The opening-balance recordset is written from A1 of the scratch sheet,
                        ' with its field names in row 1 and the record rows below.
                        QryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                        QryTable.Refresh()

                        Try
                            ' A fresh recordset object is created for the closing-balance query;
                            ' the opening one stays attached to the first query table.
                            RS = CreateObject("ADODB.Recordset")
                            RS.CursorLocation = 3
                            Try
                                Ledger = Ledger.Replace(".", "")
                                Ledger = Ledger.Replace(",", " ")
                                Ledger = Ledger.Replace("&amp;", "&")
                            Catch ex As Exception

                            End Try
                            Try
                                Dim WhereClause As String = ""
                                If Ledger.Contains("'") Then
                                    Dim Words As String() = Ledger.Split(" ")
                                    For int2 = 0 To Words.Length - 1
                                        Dim Word As String = Words(int2).ToString
                                        If int2 < 3 Then
                                            If Word.Contains("'") Then
                                                Word = Word.Substring(0, Word.Length - 2)
                                                If Word.Contains("'") Then
                                                    Word = Word.Substring(0, Word.IndexOf("'"))
                                                End If
                                            End If
                                            WhereClause = WhereClause & "$Name Contains '" & Word & "' And "
                                        End If
                                    Next
                                    WhereClause = WhereClause.TrimEnd(" ")
                                    WhereClause = WhereClause.TrimEnd("d")
                                    WhereClause = WhereClause.TrimEnd("n")
                                    WhereClause = WhereClause.TrimEnd("A")
                                    WhereClause = WhereClause.TrimEnd(" ")
                                    ' The closing-balance query uses the same where clause as the
                                    ' opening one, so both return rows for the same set of
                                    ' ledgers.
                                    RS.Open("Select " & CBQuery & " from  Ledger Where " & WhereClause, Conn, 1, 3)
                                Else
                                    RS.Open("Select " & CBQuery & " from  Ledger Where $Name = '" & Ledger & "'", Conn, 1, 3)
                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                HttpReplace()
                            Catch ex As Exception

                            End Try
                        Catch ex As Exception
                            EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End Try
                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try

                        ' The closing-balance recordset is placed one row below the opening block;
                        ' the header row it writes there is deleted after the refresh. Example: a
                        ' header in row 1 and one opening row in row 2 give LastRow1 = 3, the
                        ' closing header lands in row 3 with its record in row 4, and deleting row
                        ' 3 moves that record up to row 3.
                        Dim LastRow1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                        QryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A" & LastRow1))
                        cDs = New DataSet()
                        QryTable.Refresh()
                        ' The connection is closed once both query tables are refreshed; it is
                        ' opened again for the next ledger.
                        Conn.Close()
                        Conn = Nothing

                        Try
                            ' StartDate1 and EndDate1 must convert with CDate; if either fails,
                            ' the Catch at the end of this block skips all balance formatting, the
                            ' paste onto the ledger sheet and the scratch sheet delete.
                            Dim StDate As Date = CDate(StartDate1)
                            Dim EdDate As Date = CDate(EndDate1)
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.Cells(1, 1).select()
                            ' Selects the header row from A1 to its last filled cell; the "$"
                            ' removal that follows acts only on that selection and only when
                            ' msoffice equals "Excel.Application.14".
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                            Dim SortRange As String
                            Dim UsedAddress As String
                            Dim AddressParts As String()
                            Try
                                If msoffice = "Excel.Application.14" Then
                                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                                End If
                            Catch ex As Exception

                            End Try

                            Globals.ThisAddIn.Application.Rows(LastRow1 & ":" & LastRow1).select()
                            Globals.ThisAddIn.Application.Selection.entirerow.delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)

                            Dim RowCnt As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
                            ' Rows before LastRow1 came from the opening-balance query and get
                            ' StDate; rows from LastRow1 on came from the closing-balance query
                            ' and get EdDate. Column 5 holds the signed balance: a positive value
                            ' goes to column 7 with 0 in column 6; zero or negative goes as its
                            ' absolute value to column 6 with 0 in column 7. Example: -1500 gives
                            ' 1500 and 0; 2000 gives 0 and 2000.
                            For int2 = 2 To RowCnt
                                If int2 < LastRow1 Then
                                    Globals.ThisAddIn.Application.Cells(int2, 1).value = StDate
                                Else
                                    Globals.ThisAddIn.Application.Cells(int2, 1).value = EdDate
                                End If
                                Try
                                    If Globals.ThisAddIn.Application.Cells(int2, 5).value > 0 Then
                                        Globals.ThisAddIn.Application.Cells(int2, 7).value = Globals.ThisAddIn.Application.Cells(int2, 5).value
                                        Globals.ThisAddIn.Application.Cells(int2, 6).value = 0
                                    Else
                                        Globals.ThisAddIn.Application.Cells(int2, 7).value = 0
                                        Globals.ThisAddIn.Application.Cells(int2, 6).value = Math.Abs(Globals.ThisAddIn.Application.Cells(int2, 5).value)
                                    End If
                                Catch ex As Exception

                                End Try
                            Next

                            ' Dropping the balance column leaves six columns in the transaction
                            ' sheet's layout, so the rows can be pasted under its data.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(5).EntireColumn.Delete()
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

                            SortRange = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                            ' Replacing $A$1 with $A$2 turns the used range into the same range
                            ' without its header row. Example: "$A$1:$F$3" becomes "$A$2:$F$3";
                            ' this relies on the used range starting at A1.
                            SortRange = SortRange.Replace("$A$1", "$A$2")
                            Globals.ThisAddIn.Application.ActiveSheet.range(SortRange).select()
                            Try
                                With Globals.ThisAddIn.Application.ActiveSheet.Sort
                                    .SortFields.Clear()
                                    ' Sorts the scratch rows by their second column, the ledger
                                    ' name.
                                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending)
                                    .SetRange(Globals.ThisAddIn.Application.Selection)
                                    .Apply()
                                End With
                                Globals.ThisAddIn.Application.Cells(1, 1).select()
                            Catch ex As Exception

                            End Try

                            Globals.ThisAddIn.Application.ActiveSheet.range(SortRange).select()
                            Globals.ThisAddIn.Application.Selection.Copy()
                            Try
                                Globals.ThisAddIn.Application.Sheets(LedgerName1).Select()
                            Catch ex As Exception

                            End Try
                            ' The copied balance rows are pasted on the ledger sheet starting at
                            ' FirstRow, directly under the transactions.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A" & FirstRow).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Paste()

                            SortRange = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                            SortRange = SortRange.Replace("$A$1", "$A$2")
                            Globals.ThisAddIn.Application.ActiveSheet.range(SortRange).select()
                            Try
                                With Globals.ThisAddIn.Application.ActiveSheet.Sort
                                    .SortFields.Clear()
                                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending)
                                    .SetRange(Globals.ThisAddIn.Application.Selection)
                                    .Apply()
                                End With
                            Catch ex As Exception

                            End Try

                            UsedAddress = Globals.ThisAddIn.Application.ActiveSheet.usedRange.address
                            UsedAddress = UsedAddress.Replace("$", "")
                            AddressParts = UsedAddress.Split(":")
                            Try
                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                                ' Re-sorts the ledger sheet with the balance rows included, by
                                ' date in column A and then by column D, both ascending.
                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                                    .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                                    .MatchCase = False
                                    .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                                    .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                                    .Apply()
                                End With
                            Catch ex As Exception

                            End Try

                            ' Copies only the format of A2 onto the whole of column A, so the
                            ' pasted balance dates take the same format as the transaction dates.
                            Globals.ThisAddIn.Application.Range("A2").Select()
                            Globals.ThisAddIn.Application.Selection.Copy()
                            Globals.ThisAddIn.Application.Range("A1:A1048576").Select()
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteFormats, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = False
                            Globals.ThisAddIn.Application.Range("A2").Select()

                            Try
                                ' The scratch sheet is deleted by the name saved in TblName;
                                ' alerts are already off, so no prompt appears.
                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TblName).delete()
                            Catch ex As Exception

                            End Try
                            Try
                                Globals.ThisAddIn.Application.Sheets(LedgerName1).Select()
                                Globals.ThisAddIn.Application.Cells(1, 1).select()
                            Catch ex As Exception

                            End Try
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                                Globals.ThisAddIn.Application.Cells(1, 1).select()
                            Catch ex As Exception

                            End Try
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                                ' Column A is given a day/month/year format, which covers both the
                                ' transaction and the balance dates.
                                Globals.ThisAddIn.Application.Selection.NumberFormat = "dd/mm/yyyy"
                            Catch ex As Exception

                            End Try
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                            Catch ex As Exception

                            End Try
                            Globals.ThisAddIn.Application.Cells(1, 1).select()
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Catch ex As Exception

                        End Try
                        EndProgressBar()
                    Catch ex As Exception
                        EndProgressBar()
                    End Try
                Catch ex As Exception

                End Try

                Try
                    'Code to Delete Child Acnts if Not checked
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C").SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Try
                    'Delete Blank numbered Columns
                    EmpCol()

                    HormoniseColName()
                Catch ex As Exception

                End Try
                ''Freez Row
                FreezeHeaderRow()

                Try
                    Delete_EmptyColumns()
                Catch ex As Exception

                End Try

                Try
                    AddParentAndPrimaryGroup()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()


                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' The two AutoFilter calls toggle the filter twice, leaving it present or
                    ' absent as before; when one was present, its criteria are cleared. The date
                    ' sort below goes through AutoFilter.Sort and needs a filter on the sheet.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try

                Try
                    'Sort Data by Date Ascending
                    Dim ColumnHeader1 As String
                    Dim LastRow As Integer
                    ' The active sheet's name is used to look the sheet up in Worksheets for the
                    ' sort.
                    ColumnHeader1 = Globals.ThisAddIn.Application.ActiveSheet.Name
                    LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Dim tempsheetfilename As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                    tempsheetfilename = tempsheetfilename.Replace("$", "")
                    Dim temp_sheetfilename As String() = tempsheetfilename.Split(":")
                    ' The range from A1 to the bottom-right cell of the used range is selected.
                    ' Example: used address "$A$1:$H$40" becomes "A1:H40", and the part after the
                    ' colon, "H40", closes the range.
                    Globals.ThisAddIn.Application.ActiveSheet.range("A1:" & temp_sheetfilename(1).ToString).Select
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ColumnHeader1).AutoFilter.Sort
                        .SortFields.Clear()
                        ' Sort keys are column A and then column D, ascending, over rows 2 to
                        ' LastRow, so the header stays in place.
                        .SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & LastRow & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                        .SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & LastRow & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)


                        .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                        .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' LedgerLastRow is read before the balance rows are moved; the closing-balance row
                ' is inserted after it and the labels below use it as the last data row.
                Dim LedgerLastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Try
                    'Add Opening Balance & Closing Balance Rows
                    Try
                        'Search for  "OB" and its row address
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select

                        With Globals.ThisAddIn.Application.Selection
                            ' Finds the first cell in column C whose whole content is OB. If
                            ' nothing is found, Find returns Nothing, Select throws and the move
                            ' is skipped.
                            .Find(What:="OB", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                        End With
                        Dim ttApFreObr As String = Globals.ThisAddIn.Application.Selection.Address
                        ' The result is compared with "2" and used in a Rows address, so it is
                        ' treated as the row number of the found cell. When the row is already 2
                        ' nothing moves; otherwise it is cut and inserted at row 2, so the opening
                        ' balance comes first under the header.
                        ttApFreObr = RemoveNumericAadhar(ttApFreObr)
                        ''1 record Case
                        If ttApFreObr = "2" Then

                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(ttApFreObr & ":" & ttApFreObr).Select
                            Globals.ThisAddIn.Application.Selection.Cut()
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select
                            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlDown)

                        End If


                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                    Catch ex As Exception

                    End Try


                    Try
                        'Search for  "CB" and its row address & move the Closing Balance row below the last row

                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                        With Globals.ThisAddIn.Application.Selection
                            .Find(What:="CB", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                        End With
                        Dim ttApFreCbr As String = Globals.ThisAddIn.Application.Selection.Address
                        ttApFreCbr = RemoveNumericAadhar(ttApFreCbr)
                        'Cut        
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(ttApFreCbr & ":" & ttApFreCbr).Select
                        Globals.ThisAddIn.Application.Selection.Cut()

                        ' Inserting the cut row below LedgerLastRow places it last: rows below the
                        ' cut shift up by one, so the closing balance ends at LedgerLastRow.
                        ' Example: with 10 used rows and CB in row 5, the insert at row 11 leaves
                        ' CB in row 10.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(LedgerLastRow + 1 & ":" & LedgerLastRow + 1).Select
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlDown)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                    Catch ex As Exception

                    End Try

                    ''Label OB & CB
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                        ' Row 2 and row LedgerLastRow get their labels in column B, and columns G
                        ' and H are cleared on both rows, so the balance rows carry no values
                        ' there.
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Opening Balance"

                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents

                        Globals.ThisAddIn.Application.ActiveSheet.Range("B" & LedgerLastRow).Select
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Closing Balance"

                        Globals.ThisAddIn.Application.ActiveSheet.Range("G" & LedgerLastRow).Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.Range("H" & LedgerLastRow).Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                    Catch ex As Exception

                    End Try

                    Try

                        'Ins Column G

                        Dim rcnt As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        ' rcnt is one less than the used row count, the row just above the
                        ' closing-balance row, so the running total covers the opening row and the
                        ' transactions only.
                        rcnt = rcnt - 1

                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

                        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CumTotal"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                        ' G2 starts the running total as E minus F of the opening row; G3 adds the
                        ' total above to E minus F of its own row. Example: E2 500 and F2 0 give
                        ' 500; E3 0 and F3 200 then give 300.
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G3").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=R[-1]C+RC[-2]-RC[-1]"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G3").Select()

                        ' When rcnt is 3, G3 is the last row to fill, so AutoFill is skipped;
                        ' otherwise the G3 formula is filled down to row rcnt.
                        If rcnt = 3 Then
                        Else
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G3:G" & rcnt))

                        End If


                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & rcnt & "").Select()
                        Globals.ThisAddIn.Application.Selection.Copy
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                        ' The totals are pasted back over themselves as values, so the column
                        ' moves and deletions that follow cannot change them through their
                        ' relative references.
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                        Globals.ThisAddIn.Application.CutCopyMode = False
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.AutoFit()

                    Catch ex As Exception

                    End Try

                    Try
                        'Move Columns H, I before column C
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("H:I").Select()
                        ' The two columns after CumTotal are cut and inserted before column C,
                        ' becoming columns C and D.
                        Globals.ThisAddIn.Application.Selection.Cut()

                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try

                    Try

                        ' D is deleted before C so that, when both boxes are unchecked, the second
                        ' delete still hits the intended column; deleting C first would move that
                        ' column from D to C.
                        If Chk_PrimaryGroup.Checked = False Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Delete()

                        End If

                        If Chk_Parent.Checked = False Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                        End If
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Catch ex As Exception

                End Try

                ' The finished sheet's name is recorded in ShtArrangement. Ledgers that jump to
                ' Exit1 skip this line and are not recorded.
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)

Exit1:
                ' Exit1 is the jump target for an empty reply; from here the loop goes on to the
                ' next checked ledger.
                EndProgressBar()

            Next

            Try
                ' After the loop these run once, on the sheet that is active when the loop ends.
                HormoniseColName()

            Catch ex As Exception

            End Try
            Try
                EmpRow()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            ' Closes the form once all ledgers are done; an unexpected error skips this through
            ' the outer Catch, and EndProgressBar after it still runs.
            Me.Close()
        Catch ex As Exception

        End Try
        EndProgressBar()

    End Sub
End Class
