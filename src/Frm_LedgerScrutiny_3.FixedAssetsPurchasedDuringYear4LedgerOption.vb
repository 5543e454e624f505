' Reads the voucher lines of each ledger in Ary_FixedAssetsPurchasedDuringYearLedgers from Tally
' and lays them out on a new Excel worksheet. For each ledger, the name is escaped into an XML
' export request for the Ledger Vouchers report over the range in the two date pickers. The reply
' from Response_TallyRequest is repaired as text, parsed with XmlDocument, and its elements are
' added as rows of DGV_LedVch_Summary. Only after every ledger is read is the grid copied through
' the clipboard onto a sheet named by ListOfSheetNames. That sheet is then formatted, sorted and
' cut down to debit entries. The form-level Ledger and Validation fields and the clipboard carry
' state from step to step.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs an active workbook in the host Excel application, because sheets are added next to the
    ''' active sheet. Screen updating and alerts are switched off first so the sheet work below
    ''' neither redraws nor prompts.
    ''' </summary>
    Private Sub FixedAssetsPurchasedDuringYear4LedgerOption()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The binding is dropped before clearing because DataGridView.Rows.Clear throws while a
        ' DataSource is set. Rows are then added by hand for each ledger.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()
        GlobalVariable1.STartProgressBar()

        Dim TallyRS As String
        TallyRS = Nothing
        GlobalVariable1.RequestXML = Nothing
        ' Declared without a type, so both are Object and every call made on them is late bound.
        Dim newWB, newSheet
        ' Ledger is a form-level field, not a local, so each pass overwrites it, and the later
        ' steps for this ledger read the escaped form set here.
        For Each LedgerName As Object In Ary_FixedAssetsPurchasedDuringYearLedgers
            Ledger = LedgerName.ToString
            ' Each check below runs in turn, so every listed character found is escaped: "R&D Ô"
            ' becomes "R&amp;D &#212;". The result goes straight into the LEDGERNAME element of
            ' the request, so "&" has to become "&amp;" to keep the request well formed.
            If Ledger.Contains("&") Then

                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            ' Double quotes are dropped rather than escaped, so a name written as A "B" C is
            ' requested as A B C.
            If (Ledger.Contains("""")) Then
                Try
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception

                End Try

            End If
            ' From here, each accented capital and then each small letter is replaced by its
            ' decimal character reference, one test per letter. Order matters only for "&": it is
            ' handled first, so the "&" inside each new reference is not escaped again. Were it
            ' handled last, "&#194;" would turn into "&amp;#194;".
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
            ' The Else pairs only with this last test, so it runs whenever the name has no "ẑ",
            ' and it changes nothing.
            If Ledger.Contains("ẑ") Then
                Try
                    Ledger = Ledger.Replace("ẑ", "&#7825;")
                Catch ex As Exception

                End Try

            Else
                Ledger = Ledger
            End If


            ' Any exception raised while building the request, reading the reply or repairing it
            ' is handled by the Catch at the end of this block, which reports it and moves on to
            ' the next ledger.
            Try
                ' The dates go in as day/month/year with no zero padding, so a day of 5 and a
                ' month of 4 give "5/4/" followed by the four-digit year. The escaped Ledger text
                ' is placed unquoted inside LEDGERNAME, and the REPORT block changes Ledger
                ' Vouchers to set the from date, the to date and the explode flags.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :" & """" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """" & "</ADD><ADD> SET: SVTODATE :" & """" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """" & "</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                TallyRS = Nothing
                TallyRS = Response_TallyRequest()
                ' When the name carried an escaped letter, every "?" and every U+FFFD in the whole
                ' response becomes that one letter, on the basis that those characters stand for
                ' the letter that came back unreadable. A "?" anywhere else in the response is
                ' replaced too, and only one letter is restored.
                If (Ledger.Contains("&#194;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "Â")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "Â")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#264;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try

                ElseIf (Ledger.Contains("&#202;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try

                ElseIf (Ledger.Contains("&#284;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try

                ElseIf (Ledger.Contains("&#292;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try

                ElseIf (Ledger.Contains("&#206;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "Î")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "Î")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#308;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#212;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "Ô")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#348;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#219;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "Û")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "Û")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#372;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#374;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try

                ElseIf (Ledger.Contains("&#7824;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#226;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "â")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "â")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#265;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#234;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "ê")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "ê")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#285;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#293;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#238;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "î")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "î")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#309;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#244;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "ô")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "ô")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#349;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#251;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "û")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "û")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#373;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#375;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf (Ledger.Contains("&#7825;")) Then
                    Try
                        TallyRS = TallyRS.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        TallyRS = TallyRS.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try
                Else
                    ' When the name has no escaped letter, question marks are removed from the
                    ' reply instead of replaced, so "A?B" becomes "AB". U+FFFD is left as it is in
                    ' this case.
                    TallyRS = TallyRS.Replace("?", "")
                End If
                ' A reply that is only an empty envelope is taken as no data for this ledger.
                ' Validation becomes "Yes" and the ledger is skipped, so Validation holds the
                ' result of the last ledger that reached this test.
                If (TallyRS.Contains("<ENVELOPE></ENVELOPE>")) Then

                    Validation = "Yes"
                    Continue For


                End If


                ' Validation is reset for each ledger that returned data.
                Validation = "No"
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' On any failure in the request stage, the progress bar is stopped, screen
                ' updating is turned back on and a message box is shown before moving to the next
                ' ledger. As a result, several failing ledgers produce several messages.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                GlobalVariable1.EndProgressBar()
                Continue For

            End Try



            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            Dim filePathFileName As String
            filePathFileName = Nothing
            filePathFileName = RTxt_XML.Text
            ' The working text is the repaired reply. The edits below run on this copy, and
            ' TallyRS takes it back afterwards.
            filePathFileName = TallyRS


            ' Clipboard.SetText throws on an empty string, hence the guard. The clipboard is
            ' cleared again a few steps down.
            If Not String.IsNullOrEmpty(filePathFileName) Then Clipboard.SetText(filePathFileName)
            ' Worksheets.Add with only the After argument puts a new sheet right after the active
            ' one and makes it active. That new sheet is the one deleted a few steps down.
            newWB = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try

                Try
                    ' CR and LF each become a space, so a CRLF turns into two spaces. The pattern
                    ' below that contains a run of spaces depends on this.
                    filePathFileName = filePathFileName.Replace(vbCr, " ")
                Catch ex As Exception

                End Try
                Try
                    filePathFileName = filePathFileName.Replace(vbLf, " ")
                Catch ex As Exception

                End Try

                ' Empty date elements are removed so they do not count as rows, because the row
                ' loop later runs once per DSPVCHDATE element.
                If (filePathFileName.Contains("<DSPVCHDATE></DSPVCHDATE>")) Then
                    filePathFileName = filePathFileName.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If

                If (filePathFileName.Contains("</DSPVCHCRAMT>")) Then
                    ' Every credit amount closing tag gets an empty narration element after it.
                    ' The next step takes that insert back wherever a real narration element
                    ' already follows after exactly the run of spaces in the pattern. Either way,
                    ' each credit amount ends up followed by a narration element.
                    filePathFileName = filePathFileName.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                If (filePathFileName.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>")) Then
                    filePathFileName = filePathFileName.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If

            Catch ex As Exception

            End Try

            TallyRS = filePathFileName
            Try
                ' Every double quote in the reply is dropped, not only those in text, and leading
                ' and trailing whitespace is trimmed.
                TallyRS = TallyRS.Replace("""", "").Trim
            Catch ex As Exception

            End Try

            Try
                ' The reply copied to the clipboard earlier is not left there. A failure to clear,
                ' for example while another program holds the clipboard, is ignored.
                Clipboard.Clear()
            Catch ex As Exception

            End Try

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' DisplayAlerts is set again because Worksheet.Delete otherwise asks the user to
                ' confirm. The active sheet at this point is still the one added above.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception

            End Try
            GlobalVariable1.EndProgressBar()
            ' The status text shows the name in its escaped form, so a ledger named R&D appears as
            ' "R&amp;D".
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")




            ' In Visual Basic, comparing a String with = Nothing is also true for an empty string,
            ' so both an empty reply and a missing reply skip the regex cleanup.
            If TallyRS = Nothing Then
                GlobalVariable1.EndProgressBar()
            Else
                Try
                    Dim input As String
                    input = TallyRS
                    Dim r As Regex
                    ' This removes the encoded CR and LF references and "&quot;" from the text, so
                    ' "A&#13;&#10;B" becomes "AB".
                    r = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    input = r.Replace(input, "")
                    TallyRS = input
                Catch ex As Exception

                End Try
            End If

            Try

                ' Character U+0005 is not allowed in XML 1.0, so it is replaced by a space before
                ' parsing. Without this, XmlDocument.Load would reject the reply.
                TallyRS = TallyRS.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim xml_DOC As XmlDocument
                xml_DOC = New XmlDocument()

                Try
                    ' The text is parsed from memory first. If that throws, GetNewXMLFile is
                    ' called with the same text and the document is loaded from test_Db.XML under
                    ' pfFolderPath instead. An exception from that second load goes to the outer
                    ' handler, which only stops the progress bar, so the ledger adds no rows.
                    xml_DOC.Load(New IO.StringReader(TallyRS))
                Catch ex As Exception
                    GetNewXMLFile(TallyRS)
                    xml_DOC.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Try

                    TallyRS = TallyRS.Replace("&amp:", "&")
                Catch ex As Exception

                End Try

                ' The absolute path /ENVELOPE matches the document element itself when it is named
                ' ENVELOPE. This loop therefore runs once, or not at all for any other root name.
                Dim rootNode As XmlNodeList = xml_DOC.DocumentElement.SelectNodes("/ENVELOPE")
                Dim DspVchDateVal As String
                DspVchDateVal = Nothing
                Dim DspLedAmtDrVal As String
                DspLedAmtDrVal = Nothing
                Dim DspVchTypeVal As String
                DspVchTypeVal = Nothing
                Dim DspExplVchNumberVal As String
                DspExplVchNumberVal = Nothing
                Dim DspVchDrAmtVal As String
                DspVchDrAmtVal = Nothing
                Dim DspVchCrAmtVal As String
                DspVchCrAmtVal = Nothing

                ' There is one list per grid column, created fresh for each ledger. Each list is
                ' filled in document order from the direct children of ENVELOPE that have one tag
                ' name. The zth entry of every list forms the zth row, so the lists must stay the
                ' same length for the columns to line up.
                Dim DsplistVchDate As New ArrayList
                Dim DsplistLedAmt As New ArrayList
                Dim DsplistVchType As New ArrayList
                Dim DsplistVchExplVchNumber As New ArrayList
                Dim DsplistVchDrAmt As New ArrayList
                Dim DsplistVchCrAmt As New ArrayList

                For Each rt As XmlNode In rootNode
                    Dim z As Integer = 0
                    ' dt is kept because its count, not the size of any list, sets how many rows
                    ' this ledger adds.
                    Dim dt As XmlNodeList = rt.SelectNodes("DSPVCHDATE")
                    For Each dr As XmlNode In dt
                        Try
                            DspVchDateVal = dr.InnerText
                            ' The date is stored wrapped as CDate('...'). Once the grid is pasted,
                            ' the find-and-replace on column A strips the wrapper again, leaving
                            ' only the date text.
                            DspVchDateVal = "CDate('" & DspVchDateVal & "')"
                            DsplistVchDate.Add(DspVchDateVal)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim VchLedrNarr As XmlNodeList
                    VchLedrNarr = rt.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each VchLedrNarr1 As XmlNode In VchLedrNarr
                        Try
                            ' Ledger account text is stored as received. Unlike the type and
                            ' number columns, it gets no placeholder when empty.
                            DspLedAmtDrVal = VchLedrNarr1.InnerText
                            DsplistLedAmt.Add(DspLedAmtDrVal)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim VchLedAmount As XmlNodeList
                    VchLedAmount = rt.SelectNodes("DSPVCHTYPE")
                    For Each VchLedAmount1 As XmlNode In VchLedAmount
                        Try
                            ' An empty voucher type is stored as "-". This keeps the list in step,
                            ' and it keeps such rows from being removed later when rows with a
                            ' blank column D are deleted.
                            If VchLedAmount1.InnerText <> "" Then
                                DspVchTypeVal = VchLedAmount1.InnerText
                            Else
                                DspVchTypeVal = "-"
                            End If

                            DsplistVchType.Add(DspVchTypeVal)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim DspExplVchNumber As XmlNodeList
                    DspExplVchNumber = rt.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each DspExplVchNumber1 As XmlNode In DspExplVchNumber
                        Try
                            ' An empty number becomes "-" for the same reason, while a non-empty
                            ' one is cut down as described below.
                            If DspExplVchNumber1.InnerText <> "" Then
                                DspExplVchNumberVal = DspExplVchNumber1.InnerText
                                ' The first six characters are cut, then the value is trimmed and
                                ' its last character dropped. For example, "ABCDEF42)" becomes
                                ' "42)" and then "42". The index for the second cut comes from the
                                ' trimmed value. A value of six characters or fewer throws, so
                                ' no entry is added and this list falls one behind the others.
                                DspExplVchNumberVal = DspExplVchNumberVal.Remove(0, 6)
                                DspExplVchNumberVal = DspExplVchNumberVal.Trim.Remove(DspExplVchNumberVal.Trim.Length - 1)
                            Else
                                DspExplVchNumberVal = "-"
                            End If

                            DsplistVchExplVchNumber.Add(DspExplVchNumberVal)

                        Catch ex As Exception

                        End Try
                    Next


                    Dim DspVchDrAmt As XmlNodeList
                    DspVchDrAmt = rt.SelectNodes("DSPVCHDRAMT")
                    For Each DspVchDrAmt1 As XmlNode In DspVchDrAmt
                        Try
                            DspVchDrAmtVal = DspVchDrAmt1.InnerText
                            ' Minus signs are dropped from debit amounts, so "-1500.00" is kept as
                            ' "1500.00". Credit amounts below are kept exactly as received.
                            DspVchDrAmtVal = DspVchDrAmtVal.Replace("-", "")
                            DsplistVchDrAmt.Add(DspVchDrAmtVal)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DspVchCrAmt As XmlNodeList
                    DspVchCrAmt = rt.SelectNodes("DSPVCHCRAMT")
                    For Each DspVchCrAmt1 As XmlNode In DspVchCrAmt
                        Try
                            DspVchCrAmtVal = DspVchCrAmt1.InnerText
                            DsplistVchCrAmt.Add(DspVchCrAmtVal)
                        Catch ex As Exception

                        End Try
                    Next


                    ' Each date element gives one row. If another list is shorter, indexing past
                    ' its end throws, the Catch skips that cell, and the row keeps an empty cell
                    ' there.
                    For z = 0 To dt.Count - 1
                        DGV_LedVch_Summary.Rows.Add()

                        Try
                            ' Each cell is set in its own Try, so a bad index for one column still
                            ' lets the other columns of the row be filled.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = DsplistVchDate(z)
                        Catch ex As Exception

                        End Try

                        Try
                            ' Character references such as "&amp;" and "&#194;" are turned back for display.
                            Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                            ' The field itself is overwritten with the decoded name, so every row
                            ' of this ledger gets the same plain name in the second grid column.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = DsplistLedAmt(z)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = DsplistVchType(z)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = DsplistVchExplVchNumber(z)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = DsplistVchDrAmt(z)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = DsplistVchCrAmt(z)
                        Catch ex As Exception

                        End Try

                    Next

                Next


            Catch ex As Exception
                ' A failure anywhere in parsing or filling rows ends this ledger's work with no
                ' message, apart from stopping the progress bar. Rows already added for it stay in
                ' the grid.
                GlobalVariable1.EndProgressBar()
            End Try


        Next

        GFName = "FixedAssetsPurcDuringYear"

        ' When no ledger produced a row, a new sheet is named and marked "No Records Found", and
        ' the jump to NoRecordsFound_Line ends the method, skipping all formatting below.
        If DGV_LedVch_Summary.RowCount = 0 Then
            Try
                newWB = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim srcsheet As String = "FixedAssetsPurcDuringYear"
                Try
                    ' The sheet name comes from ListOfSheetNames for this key. If naming fails,
                    ' the sheet keeps the default name Excel gave it.
                    SheetFileName = ListOfSheetNames(srcsheet)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception

                End Try

                ' The whole sheet range stays selected, so the bold setting a few steps down
                ' applies to every cell, not only A1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                GoTo NoRecordsFound_Line
            Catch ex As Exception

            End Try

        Else
            ' Validation is forced to "No" whenever rows exist, so the later test takes the full
            ' formatting path even if the last ledger came back empty.
            Validation = "No"
            newWB = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim srcsheet As String = "FixedAssetsPurcDuringYear"
            Try
                SheetFileName = ListOfSheetNames(srcsheet)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception

            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            Dim columnIndex As Integer = 0
            ' Row 1 gets each grid column's header text in grid order, because the copied content
            ' leaves headers out.
            For columnIndex = 0 To DGV_LedVch_Summary.Columns.Count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, columnIndex + 1) = DGV_LedVch_Summary.Columns(columnIndex).HeaderText.ToString
            Next
            ' newSheet holds the active sheet, which is the one just added and named.
            newSheet = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With newSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' export DGV_LedVch_Summary to clipboard
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()
                ' GetClipboardContent holds the selected cells, including a Unicode text form with
                ' cells separated by tabs and rows by line breaks. Excel splits that text into
                ' cells when it is pasted.
                Dim d As DataObject = TryCast(DGV_LedVch_Summary.GetClipboardContent(), DataObject)
                Dim s As String = TryCast(d.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(s, TextDataFormat.UnicodeText)

                ' paste result
                .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, misValue).Select()

                .Paste()
                Clipboard.Clear()
            End With

            ReleaseObject1(newSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes everything above it, which keeps
            ' the header row in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' The header row is centred and bold here. On the filled path it is later set back to
            ' left alignment.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True


            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Dim i
            ' Each used column is already autofitted. Any column wider than 80 is capped at 80
            ' with wrapping turned on, so long text wraps instead of widening the column.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.wraptext = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select

            Next

        End If
        GlobalVariable1.FreezeHeaderRow()

        ' Because the filled path sets Validation to "No", the first branch runs only when no rows
        ' were found and the no-records block failed before its jump.
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' Two partial-match replacements remove "CDate('" and then "')" from every cell in
                ' column A, leaving only the date text.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception

            End Try

        Else
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Try
                HormoniseColName()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Selection.AutoFilter with no arguments toggles the filter on the header row. It
                ' is toggled again near the end, before the filter on column F.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try


                ' Column A is right-aligned, B and C left, D to F right, and G left. Each block
                ' selects a row-2 range and widens it to whole columns.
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

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                ' Columns F and G, which hold the debit and credit amounts in grid order, get the
                ' built-in Comma number style.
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
                ' Rows with a blank cell in column D are removed. SpecialCells raises an error
                ' when there are no blank cells, and the Catch absorbs it.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The sort runs on the worksheet named by LedgerName1. Its keys are the active
                ' sheet's columns A, D and E, in that priority, all ascending, with row 1 treated
                ' as a header.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = XlSortOrientation.xlTopToBottom
                    .SortMethod = XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception

            End Try
            Try
                ' The fallback file used after a failed parse is removed only on this filled path.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

        End If
        Dim iRowCount As Integer
        ' The UsedRange row count bounds the filter range, so with 41 used rows the filter covers
        ' $A$1:$G$41.
        iRowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & iRowCount & "").Select
            ' Field 6 is column F, the debit amount. Filtering it for blanks leaves only the rows
            ' without a debit visible, and deleting the selected rows inside the filtered range
            ' removes just those visible rows.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & iRowCount & "").AutoFilter(Field:=6, Criteria1:="=")
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Once the debit-less rows are gone, the credit column G is dropped and F is renamed
            ' "Amount", so the sheet ends with debit entries only.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try
        ' Both exits end the method. The label serves only as the target of the jump from the
        ' no-records block.
        Exit Sub
NoRecordsFound_Line:
        Exit Sub

    End Sub
End Class
