' Fetches a voucher report for each ledger in Ary_ExpensesThroughCash4Ledgers through
' Response_TallyRequest and keeps the entries whose counter account is Cash, or every entry when
' the ledger itself is Cash. It then writes those entries to a new Excel worksheet. For each
' ledger, the name is escaped into the class-level RequestXML and the reply text is patched. The
' reply is then parsed with XmlDocument, and each voucher is appended as a row of
' DGV_LedVch_Summary. The grid collects rows across all ledgers and is copied through the
' clipboard into a sheet only after the loop, where it is formatted and sorted. Ledger,
' RequestXML, Validation, GFName and SheetFileName are class-level state that this routine
' overwrites.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments. Its inputs are Ary_ExpensesThroughCash4Ledgers, the two date pickers and
    ''' the active workbook. Its outputs are the grid rows and a new sheet named through
    ''' ListOfSheetNames("ExpensesThroughCash"). It exits early after writing a "No Records Found"
    ''' sheet when no ledger yields a row.
    ''' </summary>
    Private Sub ExpensesThroughCash4LedgerOption()

        ' Screen updating stays off while the sheets are added, deleted and selected below. Only
        ' the failure branch of the per-ledger request turns it back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' With alerts off, deleting the temporary worksheet further down does not stop for Excel's
        ' confirmation prompt.
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' A DataGridView that is bound to a data source does not allow its rows to be cleared
        ' directly, so the binding is dropped before Rows.Clear. This leaves an unbound grid that
        ' is filled with Rows.Add.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()

        GlobalVariable1.STartProgressBar()

        Dim ResponseStr As String = Nothing

        ' RequestXML is a class-level field. Response_TallyRequest takes no arguments, so the
        ' request text must be assigned to this field before every call.
        RequestXML = Nothing

        ' Each pass handles one ledger. A ledger whose reply is an empty envelope, or whose
        ' request throws, is skipped with Continue For and adds no rows.
        For Each itm In Ary_ExpensesThroughCash4Ledgers

            ' Ledger is shared class state. It is reset from the array item here, escaped below,
            ' and later decoded in place when rows are written.
            Ledger = itm.ToString

            ' Each check below runs in turn, so every listed character found is replaced, and "&"
            ' is checked first.
            If Ledger.Contains("&") Then
                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            ' Double quotes are removed rather than escaped, so the name sent can differ from the
            ' stored name, and that shorter name is what appears in the grid.
            If Ledger.Contains("""") Then
                Try
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Â") Then
                ' Accented letters are sent as numeric character references so the request text
                ' stays ASCII. For example, "Â" becomes "&#194;", its Unicode code point.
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

                ' The dates are written as day/month/year from the picker parts with no leading
                ' zeros. For example, day 5 and month 3 give 5/3/ followed by the four-digit year.
                ' The escaped ledger name is placed inside LEDGERNAME.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                ' The reset means a previous ledger's reply is not reused if the call below throws
                ' before it returns.
                ResponseStr = Nothing

                ResponseStr = Response_TallyRequest()

                If Ledger.Contains("&#194;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "Â")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "Â")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#264;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "Ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "Ĉ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#202;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "Ê")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "Ê")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#284;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "Ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "Ĝ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#292;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "Ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "Ĥ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#206;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "Î")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "Î")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#308;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "Ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "Ĵ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#212;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "Ô")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#348;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "Ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "Ŝ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#219;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "Û")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "Û")
                    Catch ex As Exception
                    End Try


                ElseIf Ledger.Contains("&#372;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "Ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "Ŵ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#374;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "Ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "Ŷ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#7824;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "Ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "Ẑ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#226;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "â")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "â")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#265;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "ĉ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#234;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "ê")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "ê")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#285;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "ĝ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#293;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "ĥ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#238;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "î")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "î")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#309;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "ĵ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#244;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "ô")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "ô")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#349;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "ŝ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#251;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "û")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "û")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#373;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "ŵ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#375;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "ŷ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#7825;") Then

                    Try
                        ResponseStr = ResponseStr.Replace("?", "ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseStr = ResponseStr.Replace("�", "ẑ")
                    Catch ex As Exception
                    End Try

                Else
                    ResponseStr = ResponseStr.Replace("?", "")
                End If

                ' A reply of an empty envelope means the ledger has no vouchers in the period.
                ' Validation becomes "Yes" and the ledger is skipped before any sheet is added for
                ' it.
                If ResponseStr.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else

                    Validation = "No"

                    Try
                        GlobalVariable1.HttpReplace()

                    Catch ex As Exception
                    End Try

                End If

            Catch ex As Exception

                GlobalVariable1.EndProgressBar()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                GlobalVariable1.EndProgressBar()
                Continue For

            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            Dim ResponseStr2 As String = Nothing

            ResponseStr2 = RTxt_XML.Text
            ' ResponseStr2 ends up holding the reply from Response_TallyRequest. The RTxt_XML text
            ' read on the previous line is replaced by this assignment.
            ResponseStr2 = ResponseStr

            ' The clipboard holds the reply only while the text is reworked, and Clipboard.Clear
            ' below empties it again. An empty reply is not copied, because SetText does not
            ' accept an empty string.
            If Not String.IsNullOrEmpty(ResponseStr2) Then Clipboard.SetText(ResponseStr2)

            ' Passing the active sheet as the After argument inserts the new sheet right after it
            ' and makes the new sheet active. The ActiveSheet.Delete further down therefore
            ' removes this same sheet.
            Dim sheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try

                Try
                    ' Carriage returns and line feeds become single spaces. This lets the
                    ' multi-space pattern tested a few lines down match text that originally
                    ' spanned lines.
                    ResponseStr2 = ResponseStr2.Replace(vbCr, " ")
                Catch ex As Exception
                End Try
                Try
                    ResponseStr2 = ResponseStr2.Replace(vbLf, " ")
                Catch ex As Exception
                End Try

                ' Empty date elements are dropped. Otherwise they would be counted as vouchers and
                ' would shift the date list out of step with the other element lists.
                If ResponseStr2.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    ResponseStr2 = ResponseStr2.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If

                ' An empty narration element is put after every credit amount so that each voucher
                ' carries one. The next check removes that filler wherever a real narration
                ' follows after six spaces. For example,
                ' "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>
                ' <VCHLEDNARREXPLOSION>" collapses back to "</DSPVCHCRAMT>
                ' <VCHLEDNARREXPLOSION>".
                If ResponseStr2.Contains("</DSPVCHCRAMT>") Then
                    ResponseStr2 = ResponseStr2.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")

                End If

                If ResponseStr2.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    ResponseStr2 = ResponseStr2.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If

            Catch ex As Exception
            End Try

            ' From here on ResponseStr holds the reworked text. Any failure inside the block above
            ' leaves the partly reworked ResponseStr2 in place rather than the raw reply.
            ResponseStr = ResponseStr2

            Try
                ' All double-quote characters are removed from the whole reply, including any
                ' inside element text, before parsing.
                ResponseStr = ResponseStr.Replace(Chr(34), "").Trim
            Catch ex As Exception
            End Try

            Try
                Clipboard.Clear()
            Catch ex As Exception
            End Try

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' Because the sheet added above is still the active one, this removes it. Alerts
                ' are set off again first so that no confirmation appears.
                Globals.ThisAddIn.Application.ActiveSheet.Delete

            Catch ex As Exception
            End Try

            GlobalVariable1.EndProgressBar()

            ' The message uses Ledger in its escaped form, so a name with an accented letter shows
            ' as its numeric reference, such as "&#244;".
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            ' In Visual Basic, a string compared with Nothing is also equal when it is empty, so
            ' the regex pass is skipped for both a null reply and an empty one.
            If ResponseStr = Nothing Then
                GlobalVariable1.EndProgressBar()
            Else

                Try
                    Dim sample As String = ResponseStr
                    ' Encoded CR, LF and CRLF sequences and "&quot;" are removed outright. The
                    ' alternation lists "&#13;&#10;" first so that a full pair is consumed in one
                    ' match.
                    Dim pattern As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                    Dim replacement As String = ""
                    Dim result As String = pattern.Replace(sample, replacement)
                    ResponseStr = result

                Catch ex As Exception

                End Try

            End If

            Try
                ' Character 5 is not allowed in XML 1.0 text and would make the parse fail. It is
                ' turned into a space first.
                ResponseStr = ResponseStr.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            Try

                Dim doc As New System.Xml.XmlDocument()

                Try
                    ' When parsing from memory throws, GetNewXMLFile is given the reply and the
                    ' document is loaded from test_Db.XML under pfFolderPath instead. A failure
                    ' there falls to the outer Catch and skips this ledger's rows. The row-filled
                    ' branch at the end deletes that file.
                    doc.Load(New System.IO.StringReader(ResponseStr))
                Catch ex As Exception
                    Call GetNewXMLFile(ResponseStr)
                    doc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Try
                    ResponseStr = ResponseStr.Replace("&amp:", "&")
                Catch ex As Exception
                End Try

                Dim ENVELOPE As System.Xml.XmlNodeList
                ' An absolute path from the document element selects the root only if it is named
                ' ENVELOPE, so this loop runs at most once per ledger.
                ENVELOPE = doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim DSPVCHDATE As String = Nothing
                ' These lists are created once per ledger. Each is filled in document order for a
                ' single element name, and position i in every list is meant to describe the same
                ' voucher.
                Dim DSPVCHDATEList As New ArrayList
                Dim DSPVCHLEDACCOUNT As String = Nothing
                Dim DSPVCHLEDACCOUNTList As New ArrayList
                Dim DSPVCHTYPE As String = Nothing
                Dim DSPVCHTYPEList As New ArrayList
                Dim DSPEXPLVCHNUMBER As String = Nothing
                Dim DSPEXPLVCHNUMBERList As New ArrayList
                Dim DSPVCHDRAMT As String = Nothing
                Dim DSPVCHDRAMTList As New ArrayList
                Dim DSPVCHCRAMT As String = Nothing
                Dim DSPVCHCRAMTList As New ArrayList

                For Each node As System.Xml.XmlNode In ENVELOPE
                    Dim TotCount As Integer = 0
                    Dim DSPVCHDATENodeList As System.Xml.XmlNodeList
                    DSPVCHDATENodeList = node.SelectNodes("DSPVCHDATE")
                    For Each node1 As System.Xml.XmlNode In DSPVCHDATENodeList
                        Try
                            DSPVCHDATE = node1.InnerText
                            ' The date text is kept wrapped as CDate('...') through the grid and
                            ' the paste. A text D becomes CDate('D'), and the column A Replace
                            ' calls near the end strip the wrapper back to D on the sheet.
                            DSPVCHDATE = ("CDate('" & DSPVCHDATE & "')")
                            DSPVCHDATEList.Add(DSPVCHDATE)
                        Catch ex As Exception
                        End Try
                    Next node1
                    Dim DSPVCHLEDACCOUNTNodeList As System.Xml.XmlNodeList
                    DSPVCHLEDACCOUNTNodeList = node.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each node1 As System.Xml.XmlNode In DSPVCHLEDACCOUNTNodeList
                        Try
                            DSPVCHLEDACCOUNT = node1.InnerText
                            DSPVCHLEDACCOUNTList.Add(DSPVCHLEDACCOUNT)
                        Catch ex As Exception
                        End Try
                    Next node1

                    Dim DSPVCHTYPENodeList As System.Xml.XmlNodeList
                    DSPVCHTYPENodeList = node.SelectNodes("DSPVCHTYPE")
                    For Each node1 As System.Xml.XmlNode In DSPVCHTYPENodeList
                        Try
                            ' For a string, comparing with Nothing also matches the empty string.
                            ' An empty voucher type is therefore stored as "-", which keeps the
                            ' row's column D from being blank.
                            If Not node1.InnerText = Nothing Then
                                DSPVCHTYPE = node1.InnerText
                            Else
                                DSPVCHTYPE = "-"
                            End If
                            DSPVCHTYPEList.Add(DSPVCHTYPE)
                        Catch ex As Exception
                        End Try
                    Next node1

                    Dim DSPEXPLVCHNUMBERNodeList As System.Xml.XmlNodeList
                    DSPEXPLVCHNUMBERNodeList = node.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each node1 As System.Xml.XmlNode In DSPEXPLVCHNUMBERNodeList
                        Try
                            If Not node1.InnerText = Nothing Then
                                DSPEXPLVCHNUMBER = node1.InnerText
                                ' The first six characters are dropped, the rest is trimmed, and
                                ' the last character is removed. For example, "ABCDEF123X "
                                ' becomes "123X " and then "123". A text shorter than six
                                ' characters throws, so no entry is added and every later index in
                                ' this list moves up by one.
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Remove(0, 6)

                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Trim.Remove(DSPEXPLVCHNUMBER.Trim.Length - 1)
                            Else
                                DSPEXPLVCHNUMBER = "-"

                            End If
                            DSPEXPLVCHNUMBERList.Add(DSPEXPLVCHNUMBER)
                        Catch ex As Exception
                        End Try

                    Next node1
                    Dim DSPVCHDRAMTNodeList As System.Xml.XmlNodeList
                    DSPVCHDRAMTNodeList = node.SelectNodes("DSPVCHDRAMT")
                    For Each node1 As System.Xml.XmlNode In DSPVCHDRAMTNodeList
                        Try
                            DSPVCHDRAMT = node1.InnerText
                            ' Every minus sign is removed from debit amounts so they are stored
                            ' unsigned. Credit amounts below are kept exactly as sent.
                            DSPVCHDRAMT = DSPVCHDRAMT.Replace("-", "")
                            DSPVCHDRAMTList.Add(DSPVCHDRAMT)
                        Catch ex As Exception
                        End Try
                    Next node1
                    Dim DSPVCHCRAMTNodeList As System.Xml.XmlNodeList
                    DSPVCHCRAMTNodeList = node.SelectNodes("DSPVCHCRAMT")
                    For Each node1 As System.Xml.XmlNode In DSPVCHCRAMTNodeList
                        Try
                            DSPVCHCRAMT = node1.InnerText
                            DSPVCHCRAMTList.Add(DSPVCHCRAMT)
                        Catch ex As Exception
                        End Try
                    Next node1

                    ' The loop runs once per date element and reads the same index from the other
                    ' lists. The account lookup is outside any Try, so a shorter account list
                    ' throws to the outer Catch and ends this ledger's rows. Shorter lists read
                    ' inside the cell Try blocks only leave that cell empty.
                    For i = 0 To DSPVCHDATENodeList.Count - 1
                        Dim Name As String = DSPVCHLEDACCOUNTList(i).ToString

                        ' A row is kept when either the counter account or the ledger is "cash",
                        ' ignoring case. For example, ledger "Rent" with account "Cash" is kept,
                        ' "Rent" with "Bank" is skipped, and ledger "Cash" keeps every account.
                        If Not LCase(Name) = LCase("CASH") And Not LCase(Ledger) = LCase("CASH") Then

                            Continue For
                        End If

                        ' Cells 0 to 6 take date, ledger, counter account, voucher type, voucher
                        ' number, debit and credit in that order. On the sheet these land in
                        ' columns A to G.
                        DGV_LedVch_Summary.Rows.Add()
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = DSPVCHDATEList(i)
                        Catch ex As Exception

                        End Try
                        Try
                            ' Character references such as "&amp;" and "&#194;" are turned back for display.
                            Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                            ' Ledger is decoded in place, so later rows of the same ledger decode
                            ' an already decoded name. The value is reset from the array item on
                            ' the next ledger.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = DSPVCHLEDACCOUNTList(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = DSPVCHTYPEList(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = DSPEXPLVCHNUMBERList(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = DSPVCHDRAMTList(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = DSPVCHCRAMTList(i)
                        Catch ex As Exception

                        End Try

                    Next


                Next node

            Catch ex As Exception

                ' Rows already added for this ledger stay in the grid, and the loop continues with
                ' the next ledger.
                GlobalVariable1.EndProgressBar()

            End Try

        Next

        ' GFName is set only after every ledger has been processed, whether or not any row was
        ' produced.
        GFName = "ExpensesThroughCash"

        ' The grid holds the rows from all ledgers, so zero here means no ledger gave a Cash entry
        ' in the period.
        If DGV_LedVch_Summary.RowCount = 0 Then
            Try

                Dim sheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Try
                    SheetFileName = ListOfSheetNames("ExpensesThroughCash")
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception
                End Try

                ' The whole sheet is selected, so the bold font set below applies to every cell,
                ' not only the message.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"

                Globals.ThisAddIn.Application.Selection.Font.Bold = True

                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' This return skips FreezeHeaderRow and all formatting below. The first branch of
                ' the later Validation check is reached only when something in this Try throws
                ' before the exit.
                Exit Sub

            Catch ex As Exception
            End Try

        Else

            ' Validation is forced to "No" because rows exist. This sends the code after
            ' FreezeHeaderRow into the full formatting branch whatever the last ledger's reply
            ' was.
            Validation = "No"

            Dim sheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                SheetFileName = ListOfSheetNames("ExpensesThroughCash")
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try
            Try
                Call Delimiters()
            Catch ex As Exception
            End Try
            Dim index As Integer = 0

            ' Row 1 takes the grid's header texts, so the pasted data below must start at row 2.
            For index = 0 To DGV_LedVch_Summary.Columns.Count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, index + 1) = DGV_LedVch_Summary.Columns(index).HeaderText.ToString()

            Next

            Dim xcel = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim xlSheet = xcel

            xlSheet.Range("A1", misValue).EntireRow.Font.Bold = True

            ' The grid is copied without headers as tab-separated Unicode text. When pasted, each
            ' cell goes to its own sheet cell starting at A2. The target range ends on row
            ' RowCount + 1, so for 10 grid rows it spans rows 2 to 11.
            DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_LedVch_Summary.SelectAll()
            Dim FinalString As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(FinalString, TextDataFormat.UnicodeText)
            xlSheet.Range("A2:" + ConvertToLetter(DGV_LedVch_Summary.ColumnCount) + (DGV_LedVch_Summary.RowCount + 1).ToString, misValue).Select()
            xlSheet.Paste()
            Clipboard.Clear()

            xlSheet = Nothing
            releaseObject1(xcel)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Dim i As Object

            ' Autofit can make a column wider than 80, for example with long account names. Any
            ' such column is capped at 80 and switched to wrapped text.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next

        End If

        Call FreezeHeaderRow()

        ' The first branch only strips the CDate wrapper. The second branch also applies the
        ' filter, alignment, number style, blank-row removal, sort and temporary file cleanup.
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' The two partial replacements remove the "CDate('" prefix and the "')" suffix
                ' from column A, leaving the bare date text in each cell.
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
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception
            End Try


            Try

                CType(Globals.ThisAddIn.Application, Excel._Application).Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                ' Column A holds dates and is right-aligned. B and C (ledger and account) are
                ' left-aligned, D to F (type, number, debit) are right-aligned, and G (credit) is
                ' left-aligned.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception
            End Try


            Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                ' Columns F and G receive the debit and credit values from grid cells 5 and 6, and
                ' the built-in Comma style gives them thousands separators.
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

            Try

                ' Rows with an empty voucher type in column D are deleted. Empty types were turned
                ' into "-", so this removes rows whose type cell was never filled. When there are
                ' no blank cells, SpecialCells raises an error, and the empty Catch absorbs it.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception
            End Try
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The sort is applied to the sheet named by LedgerName1, not through ActiveSheet.
                ' The key ranges use the application's Range, which refers to the active sheet, so
                ' both must be the same sheet for the sort to work.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear

                ' Rows are ordered by date in A, then voucher type in D, then voucher number in E.
                ' Row 1 is treated as the header through xlYes.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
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
                ' The file written for the fallback parse is removed. This runs only in this
                ' branch, so the file remains after an early exit or a run that takes the other
                ' branch.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
        End If

    End Sub

End Class
