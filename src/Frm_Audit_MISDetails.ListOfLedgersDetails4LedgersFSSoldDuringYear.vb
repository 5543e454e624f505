' Fetches a voucher list for each checked ledger of Chk_ListOfLedgers over one April-to-March
' span, turns the replies into rows of DGV_LedVch_Summary, and writes that grid to a new Excel
' worksheet. For each ledger the name is escaped, stored in the shared fields Ledger and
' SelectedLedgerName, and built into the shared RequestXML. The reply is then taken from
' Response_TallyRequest, cleaned as text and parsed with XmlDocument, and its date, account, type,
' number, debit and credit elements are lined up by position into grid rows. After the last
' ledger, an empty grid yields a sheet reading No Records Found. Otherwise the grid is pasted
' under a header row, then formatted, filtered and sorted, and the parent and primary group
' columns are kept or removed to match the two check boxes. Ledgers whose reply cannot be loaded
' or read are added to NoRecord_All and skipped.
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32.TaskScheduler
Imports Newtonsoft.Json
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Text.RegularExpressions
Imports PRISAREX_PF
Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub ListOfLedgersDetails4LedgersFSSoldDuringYear()

        ' Screen updating and alerts are switched off before the many sheet adds, deletes and
        ' selections below. Within this method, ScreenUpdating is set back to True only in the
        ' Catch that reports a missing response.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' SelectAll is called before CheckedItems is read, and any exception from it is
            ' ignored, so the loop runs over whatever items are checked at that moment.
            SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception

        End Try

        ' Rows.Add below is only allowed on a DataGridView without a DataSource, so the grid is
        ' both emptied and unbound here; rows from an earlier run do not carry over.
        DGV_LedVch_Summary.Rows.Clear()
        DGV_LedVch_Summary.DataSource = Nothing
        StartProgressBar1()
        ' FinalXML_data1 holds the current ledger's reply text. RequestXML is a shared field,
        ' cleared once here before the loop and rebuilt for each ledger.
        Dim FinalXML_data1 As String = Nothing
        RequestXML = Nothing

        ' Each checked ledger goes through the same steps: escape the name, request, clean, parse
        ' and append rows. Most steps sit in their own Try, so a failure for one ledger does not
        ' end the loop for the others.
        For Each indValue In Chk_ListOfLedgers.CheckedItems
            Ledger = indValue.ToString()
            ' The ledger name goes into the request XML as it stands, so markup characters are
            ' handled first. "&" becomes "&amp;" and "<" "&lt;" so the request stays well-formed,
            ' and double quotes are dropped. The accented letters become decimal numeric character
            ' references, e.g. "Â" is U+00C2 = 194, giving "&#194;". Each check below runs in
            ' turn, so every listed character found is replaced.
            If Ledger.Contains("&") = True Then
                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            ' "<" is replaced without a Contains check. ">" is left as it is, which XML permits in
            ' element text.
            Ledger = Ledger.Replace("<", "&lt;")
            If Ledger.Contains("""") = True Then
                Try
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Â") = True Then

                Try
                    Ledger = Ledger.Replace("Â", "&#194;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ĉ") = True Then

                Try
                    Ledger = Ledger.Replace("Ĉ", "&#264;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ê") = True Then

                Try
                    Ledger = Ledger.Replace("Ê", "&#202;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ĝ") = True Then

                Try
                    Ledger = Ledger.Replace("Ĝ", "&#284;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ĥ") = True Then

                Try
                    Ledger = Ledger.Replace("Ĥ", "&#292;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Î") = True Then

                Try
                    Ledger = Ledger.Replace("Î", "&#206;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ĵ") = True Then

                Try
                    Ledger = Ledger.Replace("Ĵ", "&#308;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ô") = True Then

                Try
                    Ledger = Ledger.Replace("Ô", "&#212;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ŝ") = True Then

                Try
                    Ledger = Ledger.Replace("Ŝ", "&#348;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Û") = True Then

                Try
                    Ledger = Ledger.Replace("Û", "&#219;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ŵ") = True Then

                Try
                    Ledger = Ledger.Replace("Ŵ", "&#372;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ŷ") = True Then

                Try
                    Ledger = Ledger.Replace("Ŷ", "&#374;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ẑ") = True Then

                Try
                    Ledger = Ledger.Replace("Ẑ", "&#7824;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("â") = True Then

                Try
                    Ledger = Ledger.Replace("â", "&#226;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ĉ") = True Then

                Try
                    Ledger = Ledger.Replace("ĉ", "&#265;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ê") = True Then

                Try
                    Ledger = Ledger.Replace("ê", "&#234;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ĝ") = True Then

                Try
                    Ledger = Ledger.Replace("ĝ", "&#285;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ĥ") = True Then

                Try
                    Ledger = Ledger.Replace("ĥ", "&#293;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("î") = True Then

                Try
                    Ledger = Ledger.Replace("î", "&#238;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ĵ") = True Then

                Try
                    Ledger = Ledger.Replace("ĵ", "&#309;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ô") = True Then

                Try
                    Ledger = Ledger.Replace("ô", "&#244;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ŝ") = True Then

                Try
                    Ledger = Ledger.Replace("ŝ", "&#349;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("û") = True Then

                Try
                    Ledger = Ledger.Replace("û", "&#251;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ŵ") = True Then

                Try
                    Ledger = Ledger.Replace("ŵ", "&#373;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ŷ") = True Then

                Try
                    Ledger = Ledger.Replace("ŷ", "&#375;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ẑ") = True Then

                Try
                    Ledger = Ledger.Replace("ẑ", "&#7825;")
                Catch ex As Exception

                End Try
            Else
                Ledger = Ledger
            End If
            ' SelectedLedgerName gets the escaped form, the same text that goes into the request.
            SelectedLedgerName = Ledger
            Try
                ' Both options build the identical Ledger Vouchers export request for this ledger,
                ' running from 01/04/ joined with gReMinVal to 31/03/ joined with gReMaxVal. If
                ' neither option is checked, RequestXML keeps its earlier value, which is Nothing
                ' for the first ledger.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                FinalXML_data1 = Nothing
                ' The reply comes back as a string. RequestXML is not passed as an argument; it is
                ' assigned immediately before this call.
                FinalXML_data1 = Response_TallyRequest()
                ' When the escaped name holds one of the listed numeric references, every "?" and
                ' every U+FFFD replacement character in the whole reply is turned back into that
                ' letter, because the reply is handled as plain text. Only the first matching
                ' branch in this order runs, so one letter is restored per ledger. Example: a name
                ' with Ô contains &#212;, so each "?" in the reply becomes Ô. A Nothing reply
                ' makes Replace throw inside the inner Try, and the reply stays Nothing.
                If Ledger.Contains("&#194;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "Â")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "Â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "Î")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "Î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "Ô")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "Û")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "Û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "â")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "ê")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "î")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "ô")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "û")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        FinalXML_data1 = FinalXML_data1.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try
                Else
                    ' When the name has none of the listed letters, question marks are simply
                    ' removed from the reply, including any inside ledger or narration text. This
                    ' Replace has no inner Try, so a Nothing reply throws straight to the outer
                    ' Catch.
                    FinalXML_data1 = FinalXML_data1.Replace("?", "")
                End If
                ' An empty ENVELOPE in the reply sets Validation to Yes and skips the rest of the
                ' loop body for this ledger, so no sheet work or rows are done for it. A Nothing
                ' reply makes this Contains throw, and the outer Catch shows the no-response
                ' message.
                If FinalXML_data1.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                End If
                ' Validation becomes No for a ledger whose reply has content. HttpReplace is
                ' called here and again just after this Try block, and errors from both calls are
                ' ignored.
                Validation = "No"
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Any exception in the request block lands here. The progress bar is ended, screen
                ' updating is restored and a message box is shown. Execution then carries on with
                ' the lines after End Try, using whatever FinalXML_data1 holds.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim xmlraw As String = Nothing
            xmlraw = RTxt_XML.Text
            xmlraw = FinalXML_data1
            Try
                ' The raw reply is placed on the clipboard and cleared again further down. SetText
                ' throws on Nothing or an empty string, and the Catch absorbs that.
                Clipboard.SetText(xmlraw)
            Catch ex As Exception

            End Try
            Dim objWorksheet As Object
            ' Worksheets.Add with only the After argument puts a new sheet right after the active
            ' one and makes it active. ActiveSheet.Delete further down removes it again, so each
            ' ledger leaves no sheet behind as long as the active sheet does not change in
            ' between.
            objWorksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim xmlTxt As String
            Try
                Try
                    ' CR and LF each become one space, so a CR LF pair between two tags turns into
                    ' two spaces. The tag patterns matched next are searched in this flattened
                    ' text. If xmlraw is Nothing, the Replace throws and the surrounding Try skips
                    ' every step in this block.
                    xmlraw = xmlraw.Replace(ControlChars.Cr, " ")
                Catch ex As Exception

                End Try
                Try
                    xmlraw = xmlraw.Replace(ControlChars.Lf, " ")
                Catch ex As Exception

                End Try
                ' Empty date elements are dropped, so the row loop below runs only once per date
                ' that has a value. The other element lists are not trimmed this way and are
                ' matched to dates by position.
                If xmlraw.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    xmlraw = xmlraw.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If xmlraw.Contains("</DSPVCHCRAMT>") Then
                    ' After this step and the next, every </DSPVCHCRAMT> is followed by one
                    ' VCHLEDNARREXPLOSION element. The inserted empty one is taken out again only
                    ' where an existing one followed after exactly six spaces; any other
                    ' whitespace leaves both in place.
                    xmlraw = xmlraw.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                If xmlraw.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    xmlraw = xmlraw.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try
            xmlTxt = xmlraw
            Try
                ' All double quotes are removed from the whole text and the ends are trimmed. On a
                ' Nothing value the Replace throws and is absorbed, leaving xmlTxt as Nothing.
                xmlTxt = xmlTxt.Replace("""", "").Trim
            Catch ex As Exception

            End Try
            Try
                Clipboard.Clear()
            Catch ex As Exception

            End Try
            Try
                ' DisplayAlerts is set off again just before the delete, so Excel does not ask for
                ' confirmation before removing the sheet added above.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception

            End Try
            EndProgressBar()
            ' The wait message uses the escaped ledger name, so a name with & shows as &amp; here.
            processThread.Show("Extracting " + Ledger + " Transactions...Please wait...")
            ' In Visual Basic string comparison, Nothing equals an empty string. A missing reply
            ' and an empty reply therefore both skip the regex and go on to the load step.
            If xmlTxt = vbNullString Then
                EndProgressBar()
            Else
                Try
                    Dim input As String = xmlTxt
                    ' Encoded line breaks and &quot; entities are removed, so narrations come out
                    ' on one line without quotes.
                    Dim lineBreaks As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim output As String = lineBreaks.Replace(input, "")
                    xmlTxt = output
                Catch ex As Exception

                End Try
            End If
            Try
                ' Character code 5 is not allowed in an XML 1.0 document, so it is turned into a
                ' space first; otherwise XmlDocument.Load would reject the text.
                xmlTxt = xmlTxt.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim xmlDoc As XmlDocument
                xmlDoc = New XmlDocument
                Try
                    ' Parsing from the string is tried first. If it fails, GetNewXMLFile gets the
                    ' same text and the document is read from test_Db.XML under pfFolderPath
                    ' instead. If that load also fails, the exception reaches the outer Catch and
                    ' the ledger goes into NoRecord_All.
                    xmlDoc.Load(New StringReader(xmlTxt))
                Catch ex As Exception
                    GetNewXMLFile(xmlTxt)
                    xmlDoc.Load(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")

                End Try
                Try
                    xmlTxt = xmlTxt.Replace("&amp:", "&")
                Catch ex As Exception

                End Try
                ' The XPath is absolute, so it matches the root only when the root element is
                ' ENVELOPE. Any other root gives an empty list and no rows for this ledger.
                Dim xmlNodeEle As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim feildval As String = Nothing
                ' The six ArrayLists work in parallel, and the row loop reads entry i of each list
                ' for row i. If one list skips an entry because of an exception in its own loop,
                ' every later pairing is shifted.
                Dim RowValue As ArrayList = New ArrayList

                Dim feildval2 As String = Nothing
                Dim RowValue2 As ArrayList = New ArrayList

                Dim feildval3 As String = Nothing
                Dim RowValue3 As ArrayList = New ArrayList

                Dim feildval4 As String = Nothing
                Dim RowValue4 As ArrayList = New ArrayList

                Dim feildval5 As String = Nothing
                Dim RowValue5 As ArrayList = New ArrayList

                Dim feildval6 As String = Nothing
                Dim RowValue6 As ArrayList = New ArrayList

                For Each xmlNode As XmlNode In xmlNodeEle

                    Dim rows As Integer = 0
                    Dim DSPVCHDATE As XmlNodeList = xmlNode.SelectNodes("DSPVCHDATE")
                    ' Each date is wrapped as text: a value X is stored as CDate('X'). The wrapper
                    ' is stripped from column A after pasting, which leaves X.
                    For Each cons As XmlNode In DSPVCHDATE
                        Try
                            feildval = cons.InnerText
                            feildval = "CDate('" + feildval + "')"
                            RowValue.Add(feildval)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DSPVCHLEDACCOUNT As XmlNodeList = xmlNode.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each cons As XmlNode In DSPVCHLEDACCOUNT
                        Try
                            feildval2 = cons.InnerText
                            RowValue2.Add(feildval2)
                        Catch ex As Exception

                        End Try
                    Next

                    ' This list reads DSPVCHTYPE elements. An empty type is stored as "-", so
                    ' column D on the sheet is not blank for that line and the blank-row delete
                    ' below keeps it.
                    Dim DSPVCHRNO As XmlNodeList = xmlNode.SelectNodes("DSPVCHTYPE")
                    For Each cons As XmlNode In DSPVCHRNO
                        Try
                            If cons.InnerText <> "" Then
                                feildval3 = cons.InnerText
                            Else
                                feildval3 = "-"
                            End If
                            RowValue3.Add(feildval3)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DSPEXPLVCHNUMBER As XmlNodeList = xmlNode.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each cons As XmlNode In DSPEXPLVCHNUMBER
                        Try
                            If cons.InnerText <> "" Then
                                feildval4 = cons.InnerText
                                ' The first six characters are dropped, then the rest is trimmed
                                ' and its last character removed. Example: "abcdef 123x" becomes "
                                ' 123x" after Remove(0, 6), "123x" after Trim, and "123" at the
                                ' end. If nothing but spaces remains after the first six
                                ' characters, Remove throws, the entry is not added and RowValue4
                                ' is one short.
                                feildval4 = feildval4.Remove(0, 6)
                                feildval4 = feildval4.Trim.Remove(feildval4.Trim.Length - 1)

                            Else
                                feildval4 = "-"
                            End If
                            RowValue4.Add(feildval4)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim DSPVCHDRAMT As XmlNodeList = xmlNode.SelectNodes("DSPVCHDRAMT")
                    For Each cons As XmlNode In DSPVCHDRAMT
                        Try
                            feildval5 = cons.InnerText
                            ' Every minus sign is removed, so a debit written as -1500.00 is
                            ' stored as 1500.00. Credit amounts below are kept unchanged.
                            feildval5 = feildval5.Replace("-", "")
                            RowValue5.Add(feildval5)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DSPVCHCRAMT As XmlNodeList = xmlNode.SelectNodes("DSPVCHCRAMT")
                    For Each cons As XmlNode In DSPVCHCRAMT
                        Try
                            feildval6 = cons.InnerText
                            RowValue6.Add(feildval6)
                        Catch ex As Exception

                        End Try
                    Next

                    ' One row is tried per date node, and the credit text at the same index
                    ' decides whether it is kept. An empty credit skips the row, so only lines
                    ' with a credit amount reach the grid. If RowValue6 has fewer entries than
                    ' there are dates, Item(i) throws outside any inner Try. The ledger then goes
                    ' into NoRecord_All, and rows already added for it stay in the grid.
                    For i As Integer = 0 To DSPVCHDATE.Count - 1
                        Dim a As String = RowValue6.Item(i).ToString
                        If a = "" Then
                            Continue For
                        End If
                        ' The new row is addressed as RowCount - 1. Each cell is set in its own
                        ' Try, so a missing entry in one list leaves only that cell empty.
                        DGV_LedVch_Summary.Rows.Add()
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = RowValue.Item(i)
                        Catch ex As Exception

                        End Try

                        Try
                            ' Column B shows the name as listed, not the escaped one.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = indValue.ToString()
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = RowValue2.Item(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = RowValue3.Item(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = RowValue4.Item(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = RowValue5.Item(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = RowValue6.Item(i)
                        Catch ex As Exception

                        End Try

                    Next



                Next
            Catch ex As Exception
                ' Any failure while loading or reading this ledger's reply records the escaped
                ' name in NoRecord_All and moves on to the next checked ledger.
                NoRecord_All.Add(Ledger)
                EndProgressBar()
                Continue For
            End Try

        Next

        ' A grid with no rows after all ledgers gives a new sheet with only No Records Found, in
        ' bold, at A1. The sheet is named Vch_ followed by what ListOfSheetNames returns for
        ' GFName; if the rename fails, Excel's default name stays.
        If DGV_LedVch_Summary.RowCount = 0 Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetFileName1 As String = GFName
            Try
                SheetFileName = ListOfSheetNames(SheetFileName1)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Else
            Validation = "No"
            ' The results sheet is added after the active sheet and becomes active. Every later
            ' step addresses ActiveSheet, so all of them act on this sheet as long as it stays
            ' active.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetFileName1 As String = GFName
            Try
                SheetFileName = ListOfSheetNames(SheetFileName1)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' Row 1 gets the grid's column header texts, one per column, starting at column A.
            Dim a As Integer = 0
            For a = 0 To DGV_LedVch_Summary.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, a + 1) = DGV_LedVch_Summary.Columns.Item(a).HeaderText.ToString()

            Next
            Dim List_ws As Object
            Dim objParameterDay As Object
            List_ws = Globals.ThisAddIn.Application.ActiveSheet()
            objParameterDay = System.Reflection.Missing.Value
            List_ws.Range("A1", objParameterDay).EntireRow.Font.Bold = True

            ' The grid is copied as Unicode text without headers and pasted from A2, below the
            ' header row. The target ends at row RowCount + 1 because row 1 holds the headers; for
            ' example, 25 grid rows fill rows 2 to 26. The clipboard is cleared afterwards.
            DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_LedVch_Summary.SelectAll()
            Dim selectedData As String = TryCast(DGV_LedVch_Summary.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(selectedData, System.Windows.Forms.TextDataFormat.UnicodeText)
            List_ws.Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & (DGV_LedVch_Summary.RowCount + 1), objParameterDay).Select()
            List_ws.Paste()
            Clipboard.Clear()

            releaseObject1(List_ws)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' Freezing panes while row 2 is selected keeps row 1 in view when scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Any used column wider than 80 after AutoFit is cut to 80 and set to wrap, so long
            ' text grows the rows instead of the column. Narrower columns keep their AutoFit
            ' width.
            For i As Integer = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next

            FreezeHeaderRow()
            ' Validation was set to No above. This branch is skipped only if a call made since
            ' then changed it or cleared the grid.
            If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' Removing CDate(' and ') from column A leaves the bare date text wrapped while
                ' reading the reply. The replace matches parts of cells and ignores case.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Try
                    HormoniseColName()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Try

                    ' Whole columns are aligned: A to the right, B to D to the left, and E to G to
                    ' the right.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try
                Try

                    ' Columns F and G took grid cells 5 and 6, the debit and credit amounts, at
                    ' the paste, and they get the Comma style.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try


                Try
                    ' Rows whose column D is blank are deleted whole. Empty types were stored as
                    ' "-", so a blank D comes only from a cell that was never filled. SpecialCells
                    ' raises an error when it finds no blank cell; the Catch absorbs it and
                    ' nothing is deleted.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try
                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' The sort uses the sheet named LedgerName1, with row 1 as the header. It
                    ' orders rows ascending on column A, then D, then E. The key ranges come from
                    ' Application.Range, which refers to the active sheet.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                        .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                        .Header = XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Constants.xlBoth
                        .SortMethod = XlSortMethod.xlPinYin
                        .Apply()
                    End With

                Catch ex As Exception

                End Try
                Try
                    ' ActShtName records the results sheet before AddingParentAndPrimaryGroup
                    ' runs. Alerts and screen updating are switched off again just before that
                    ' call.
                    If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then


                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        AddingParentAndPrimaryGroup()
                    End If
                Catch ex As Exception

                End Try
                ' When the primary group is not wanted, row 1 is searched for the headers
                ' CorrLN_PrimaryGroup and LN_PrimaryGroup, matching the whole cell and ignoring
                ' case, and their columns are deleted. The two names are separate Finds, and
                ' whole-cell matching keeps one from hitting the other. If a header is absent,
                ' Find returns Nothing and calling Select on it throws; the Catch absorbs this and
                ' no column is deleted.
                If Not Chk_PrimaryGroup.Checked Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt _
                       :=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection _
                       :=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                        Dim ColnameAddress As String = Globals.ThisAddIn.Application.Selection.Address
                        ColnameAddress = REMOVEALPHA(ColnameAddress)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ColnameAddress & ":" & ColnameAddress & "").Delete
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt _
                       :=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection _
                       :=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                        Dim ColnameAddress As String = Globals.ThisAddIn.Application.Selection.Address
                        ColnameAddress = REMOVEALPHA(ColnameAddress)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ColnameAddress & ":" & ColnameAddress & "").Delete
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try

                End If
                ' The same lookup-and-delete runs for the CorrLN_Parent and LN_Parent columns when
                ' Chk_Parent is unchecked.
                If Not Chk_Parent.Checked Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt _
                       :=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection _
                       :=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                        Dim ColnameAddress As String = Globals.ThisAddIn.Application.Selection.Address
                        ColnameAddress = REMOVEALPHA(ColnameAddress)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ColnameAddress & ":" & ColnameAddress & "").Delete
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt _
                       :=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection _
                       :=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                        Dim ColnameAddress As String = Globals.ThisAddIn.Application.Selection.Address
                        ColnameAddress = REMOVEALPHA(ColnameAddress)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ColnameAddress & ":" & ColnameAddress & "").Delete
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try
                End If

                Try
                    ' AutoFilter started from A1 filters the current region around it, which is
                    ' the header row and the pasted data.
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try
                Try
                    ' test_Db.XML, the file read by the fallback load, is removed here after all
                    ' ledgers. This happens only on this path, where rows were written.
                    If System.IO.File.Exists(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML") Then
                        ' File exists, so delete it
                        System.IO.File.Delete(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception

                End Try

            End If
            ' The Debit column is deleted first, then Credit is looked up again, because the
            ' delete moves it one column to the left; its header is then renamed Amount. The row
            ' loop kept only lines with a credit value, so the sheet ends with that single amount
            ' column. If a header is missing, its lookup fails and the Catch absorbs the error.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:="Debit", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt _
                       :=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection _
                       :=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                Dim ColnameAddress As String = Globals.ThisAddIn.Application.Selection.Address
                ColnameAddress = REMOVEALPHA(ColnameAddress)
                Globals.ThisAddIn.Application.ActiveSheet.Columns(ColnameAddress & ":" & ColnameAddress & "").Delete
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:="Credit", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt _
                           :=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection _
                           :=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                Dim ColnameAddress As String = Globals.ThisAddIn.Application.Selection.Address
                ColnameAddress = REMOVEALPHA(ColnameAddress)
                Globals.ThisAddIn.Application.ActiveSheet.Range(ColnameAddress & "1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch ex As Exception
            End Try
        End If
    End Sub
End Class
