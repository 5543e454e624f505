' Fetches the voucher list for each ledger in Ary_CrCapitalAcct4Ledegrs and collects the rows in
' DGV_LedVch_Summary. It then writes those rows to a new, formatted sheet in the active workbook.
' For each ledger it escapes the name for XML and sends an export request built in RequestXML
' through Response_TallyRequest. It cleans the response text, parses it with XmlDocument and adds
' one grid row per voucher date. After the loop the grid is pasted into the sheet through the
' clipboard and then formatted. The shared fields Ledger, RequestXML and Validation carry state
' between these steps.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

#Region " Creidt Capital ACcount Without Cash"
    ''' <summary>
    ''' Runs the whole extraction for every listed ledger, then builds a single output sheet. If the
    ''' grid stays empty, the sheet holds only a "No Records Found" line and the method returns
    ''' early. It reads the date range from Dtp_StartDate_Ext and Dtp_EndDate_Ext, and it leaves the
    ''' final sheet active in the workbook.
    ''' </summary>
    Private Sub CreditsCapitalAccountWithoutCash4LedgerOption()
        ' Screen updating and alerts are switched off before the loop adds and deletes sheets.
        ' With alerts off, Excel does not ask for confirmation when a sheet is deleted later on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' DataSource is cleared before Rows.Clear because a DataGridView does not allow its rows
        ' to be cleared while it is bound to a data source.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()
        STartProgressBar()
        Dim xdoc As String = Nothing
        RequestXML = Nothing
        ' Ledger is not a local variable. It is overwritten for each entry here, and later code
        ' (the status text and the grid's ledger column) reads the value the loop has most
        ' recently left in it.
        For Each Ledger1 In Ary_CrCapitalAcct4Ledegrs
            Ledger = Ledger1.ToString()
            ' The name goes inside the LEDGERNAME element of the request. A bare "&" would break
            ' the XML, so it is written as "&amp;". Accented letters are written as numeric
            ' character references. Every matching check below is applied.
            If Ledger.Contains("&") Then
                ' "&" must be escaped first. Otherwise the "&" inside references added later would
                ' be escaped twice. For example, a"b becomes a&quot;b. If "&" were replaced after
                ' that, the result would be a&amp;quot;b.
                Try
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
            ' Each accented capital is swapped for its decimal reference, so "Ê" becomes "&#202;".
            ' The exact reference text matters, because the ElseIf chain after the response looks
            ' for these same strings.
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
            ' The lower-case letters follow the same scheme. For example, "Rôle" becomes
            ' "R&#244;le" in the request.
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
                ' The request asks for the Ledger Vouchers report for one ledger, with voucher
                ' numbers expanded and narration off. The from and to dates are written as
                ' Day/Month/Year without zero padding, so day 5 of month 9 is sent as "5/9/"
                ' followed by the four-digit year.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD>" & " SET:ExplodeVNum :""Yes""</ADD><ADD>" & " SET: ExplodeFlag :""No""</ADD><ADD>" & " SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD><ADD>" & " SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD><ADD>" & " SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                xdoc = Nothing
                ' RequestXML is assigned just before this call, and the reply comes back as a
                ' plain string. Any exception thrown while building the request or reading the
                ' reply is handled by the outer Catch, which moves on to the next ledger.
                xdoc = Response_TallyRequest()
                ' If the escaped name holds one of the references, both "?" and the other
                ' placeholder character are replaced by that accented letter. Replace works on the
                ' whole response text, not only on the name. Because this is an ElseIf chain, only
                ' the first reference found in this order is restored. Example: the name "Ôx" was
                ' sent as "&#212;x", so a returned "?x" becomes "Ôx" again.
                If Ledger.Contains("&#194;") Then
                    Try
                        xdoc = xdoc.Replace("?", "Â")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "Â")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        xdoc = xdoc.Replace("?", "Ĉ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "Ĉ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        xdoc = xdoc.Replace("?", "Ê")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "Ê")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        xdoc = xdoc.Replace("?", "Ĝ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "Ĝ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        xdoc = xdoc.Replace("?", "Ĥ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "Ĥ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        xdoc = xdoc.Replace("?", "Î")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "Î")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        xdoc = xdoc.Replace("?", "Ĵ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "Ĵ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        xdoc = xdoc.Replace("?", "Ô")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "Ô")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        xdoc = xdoc.Replace("?", "Ŝ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "Ŝ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        xdoc = xdoc.Replace("?", "Û")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "Û")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        xdoc = xdoc.Replace("?", "Ŵ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "Ŵ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        xdoc = xdoc.Replace("?", "Ŷ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "Ŷ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        xdoc = xdoc.Replace("?", "Ẑ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "Ẑ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        xdoc = xdoc.Replace("?", "â")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "â")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        xdoc = xdoc.Replace("?", "ĉ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "ĉ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        xdoc = xdoc.Replace("?", "ê")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "ê")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        xdoc = xdoc.Replace("?", "ĝ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "ĝ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        xdoc = xdoc.Replace("?", "ĥ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "ĥ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        xdoc = xdoc.Replace("?", "î")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "î")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        xdoc = xdoc.Replace("?", "ĵ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "ĵ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        xdoc = xdoc.Replace("?", "ô")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "ô")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        xdoc = xdoc.Replace("?", "ŝ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "ŝ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        xdoc = xdoc.Replace("?", "û")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "û")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        xdoc = xdoc.Replace("?", "ŵ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "ŵ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        xdoc = xdoc.Replace("?", "ŷ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "ŷ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        xdoc = xdoc.Replace("?", "ẑ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                    Try
                        xdoc = xdoc.Replace("�", "ẑ")
                    Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    End Try
                Else
                    ' When the name has none of the listed references, every "?" is removed from
                    ' the response instead.
                    xdoc = xdoc.Replace("?", "")
                End If
                ' An empty envelope means this ledger has no vouchers in the range. Validation is
                ' set to "Yes" and the loop moves straight to the next ledger, so no grid rows are
                ' added for it.
                If xdoc.Contains("<ENVELOPE></ENVELOPE>") Then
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
                ' This runs when the request, the reply or the checks above throw. The progress
                ' bar is closed, screen updating is turned back on and a message box is shown. The
                ' loop then continues with the next ledger.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' When the request or response fails, a message is shown and the next ledger is
                ' requested.
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                Continue For
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim OutPutStr As String = Nothing
            OutPutStr = RTxt_XML.Text
            OutPutStr = xdoc

            ' The raw reply is put on the clipboard, and a sheet is added after the active one.
            ' Worksheets.Add activates the new sheet, so that added sheet is the active one
            ' deleted a few steps later.
            If Not String.IsNullOrEmpty(OutPutStr) Then Clipboard.SetText(OutPutStr)
            Dim MyNewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Type.Missing, System.Type.Missing)

            Try
                Try
                    ' Carriage returns and line feeds become spaces, which puts the whole reply on
                    ' one line. The six-space pattern checked below depends on this, because it is
                    ' built from a line break plus the indentation that follows it.
                    OutPutStr = OutPutStr.Replace(vbCr, " ")
                Catch ex As Exception
                    'COMPLIANT FOR Ticket-ID:11110
                End Try

                Try
                    OutPutStr = OutPutStr.Replace(vbLf, " ")
                Catch ex As Exception
                    'COMPLIANT FOR Ticket-ID:11110
                End Try

                ' Empty date elements are dropped. Each date element left in the reply then
                ' produces one grid row, and the row count is taken from the date list.
                If OutPutStr.Contains("<DSPVCHDATE></DSPVCHDATE>") = True Then
                    OutPutStr = OutPutStr.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If

                ' An empty narration element is placed after every credit amount. Rows that had no
                ' narration now have one, like the rows that did.
                If OutPutStr.Contains("</DSPVCHCRAMT>") Then
                    OutPutStr = OutPutStr.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT>" & "<VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                ' Where a narration element already followed the credit amount, with exactly six
                ' spaces between them, the empty element just inserted is taken out again. For
                ' example, "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>" first gains an empty pair
                ' and is then restored to its original form.
                If OutPutStr.Contains("</DSPVCHCRAMT>" & "<VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      " & "<VCHLEDNARREXPLOSION>") Then
                    OutPutStr = OutPutStr.Replace("</DSPVCHCRAMT>" & "<VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      " & "<VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>" & "      " & "<VCHLEDNARREXPLOSION>")
                End If

            Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
            End Try
            xdoc = OutPutStr
            Try
                ' Every double quote is removed and the text is trimmed before it is parsed.
                xdoc = xdoc.Replace(ControlChars.Quote, "").Trim
            Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
            End Try

            Try
                Clipboard.Clear()
            Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' DisplayAlerts is set to False again just before the delete, so Excel does not
                ' show a confirmation prompt.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()

            Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
            End Try
            EndProgressBar()
            ' The status text uses Ledger while it is still in escaped form, so "A&B" is shown as
            ' "A&amp;B".
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            If xdoc = Nothing Then
                EndProgressBar()
            Else
                Try
                    Dim input = xdoc
                    ' Encoded carriage returns, encoded line feeds and "&quot;" references are
                    ' removed from the text. For example, "A&#13;&#10;B" becomes "AB".
                    Dim rgx = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim output As String = rgx.Replace(input, "")
                    xdoc = output
                Catch ex As Exception

                End Try
            End If
            Try
                ' Character code 5 is a control character that XML 1.0 does not allow.
                ' XmlDocument.Load would reject the text if it were left in, so it is turned into
                ' a space.
                xdoc = xdoc.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim xmlTreeXDoc As XmlDocument
                xmlTreeXDoc = New XmlDocument
                Try
                    ' The reply is parsed from the string first. If that fails, GetNewXMLFile is
                    ' given the text, and the document is loaded from test_Db.XML under
                    ' pfFolderPath instead. That file is deleted at the end of the formatted
                    ' branch.
                    xmlTreeXDoc.Load(New StringReader(xdoc))
                Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                    GetNewXMLFile(xdoc)
                    xmlTreeXDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Try
                    xdoc = xdoc.Replace("&amp:", "&")
                Catch ex As Exception 'COMPLIANT FOR Ticket-ID:11110
                End Try
                ' "/ENVELOPE" is an absolute path, so it selects the root element itself when it
                ' is named ENVELOPE. All the child lists below are read from that one node.
                Dim nodesEcp As XmlNodeList = xmlTreeXDoc.DocumentElement.SelectNodes("/ENVELOPE")

                ' Six parallel lists are filled in document order, one list per kind of child
                ' element. Grid row k takes item k from each list, so the lists only line up if
                ' each voucher contributes exactly one element of every kind.
                Dim Voucher As String = vbNullString
                Dim DspVchDatelist As New ArrayList

                Dim Crdit As String = vbNullString
                Dim DspvchCrdLed As New ArrayList

                Dim VoucherT As String = vbNullString
                Dim DspVchType As New ArrayList

                Dim VoucherNum As String = vbNullString
                Dim DspVchNum As New ArrayList

                Dim VoucherDramt As String = vbNullString
                Dim DspVchcrAM As New ArrayList

                Dim VoucherCramt As String = vbNullString
                Dim DspVchcrCRAM As New ArrayList

                For Each node As XmlNode In nodesEcp
                    Dim i As Integer = 0
                    Dim nodesDspVchDate As XmlNodeList = node.SelectNodes("DSPVCHDATE")

                    For Each n As XmlNode In nodesDspVchDate
                        Try
                            Voucher = n.InnerText

                            ' The date text is wrapped as CDate('...'), so a value X is stored as
                            ' CDate('X'). Both wrappers are stripped from column A of the sheet
                            ' after the paste.
                            Voucher = "CDate('" + Voucher + "')"

                            DspVchDatelist.Add(Voucher)
                        Catch ex As Exception
                            'COMPLIANT FOR Ticket-ID:11110
                        End Try
                    Next

                    ' These account names go to the third grid column. They are also the names
                    ' checked against CASH below.
                    Dim nodesDspVchLedAcctName As XmlNodeList = node.SelectNodes("DSPVCHLEDACCOUNT")

                    For Each n As XmlNode In nodesDspVchLedAcctName
                        Try
                            Crdit = n.InnerText
                            DspvchCrdLed.Add(Crdit)
                        Catch ex As Exception
                            'COMPLIANT FOR Ticket-ID:11110
                        End Try
                    Next
                    Dim nodesDspVchType As XmlNodeList = node.SelectNodes("DSPVCHTYPE")

                    For Each n As XmlNode In nodesDspVchType
                        Try
                            If n.InnerText <> "" Then
                                VoucherT = n.InnerText
                            Else
                                ' An empty voucher type is stored as "-" rather than an empty
                                ' string. The list therefore still gains an entry for that
                                ' voucher.
                                VoucherT = "-"
                            End If
                            DspVchType.Add(VoucherT)
                        Catch ex As Exception
                            'COMPLIANT FOR Ticket-ID:11110
                        End Try
                    Next
                    Dim nodesDspNarr As XmlNodeList = node.SelectNodes("DSPEXPLVCHNUMBER")

                    For Each n As XmlNode In nodesDspNarr
                        Try
                            If n.InnerText <> "" Then
                                VoucherNum = n.InnerText
                                ' The first six characters are removed, then the trimmed text
                                ' loses its last character. For example, "ABCDEF12X" becomes "12".
                                ' Text shorter than six characters makes Remove throw, and the
                                ' Catch then skips the Add, so this list ends up shorter than the
                                ' date list.
                                VoucherNum = VoucherNum.Remove(0, 6)
                                VoucherNum = VoucherNum.Trim.Remove(VoucherNum.Trim.Length - 1)
                            Else
                                VoucherNum = "-"
                            End If
                            DspVchNum.Add(VoucherNum)
                        Catch ex As Exception
                            'COMPLIANT FOR Ticket-ID:11110
                        End Try
                    Next

                    Dim nodesDspDrAmt As XmlNodeList = node.SelectNodes("DSPVCHDRAMT")

                    For Each n As XmlNode In nodesDspDrAmt
                        Try
                            VoucherDramt = n.InnerText
                            ' Every minus sign is removed from the debit amount, so "-1500.00" is
                            ' stored as "1500.00". Credit amounts below are stored exactly as they
                            ' arrive.
                            VoucherDramt = VoucherDramt.Replace("-", "")
                            DspVchcrAM.Add(VoucherDramt)
                        Catch ex As Exception
                            'COMPLIANT FOR Ticket-ID:11110
                        End Try
                    Next
                    Dim nodesDspCrAmt As XmlNodeList = node.SelectNodes("DSPVCHCRAMT")

                    For Each n As XmlNode In nodesDspCrAmt
                        Try
                            VoucherCramt = n.InnerText
                            DspVchcrCRAM.Add(VoucherCramt)
                        Catch ex As Exception
                            'COMPLIANT FOR Ticket-ID:11110
                        End Try
                    Next

                    For k As Integer = 0 To nodesDspVchDate.Count - 1

                        Dim exp_ledVchName As String = Nothing
                        exp_ledVchName = DspvchCrdLed.Item(k).ToString
                        ' A row is skipped only when both this ledger and its account are CASH.
                        ' The comparison ignores case.
                        If LCase(exp_ledVchName) = LCase("CASH") And LCase(Ledger) = LCase("CASH") Then
                            Continue For
                        End If
                        ' Each new row is the last one in the grid, so RowCount - 1 is its index.
                        ' Each cell is filled in its own Try, which means a missing list item
                        ' leaves just that cell empty.
                        DGV_LedVch_Summary.Rows.Add()

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = DspVchDatelist.Item(k)
                        Catch ex As Exception
                            'COMPLIANT FOR Ticket-ID:11110
                        End Try

                        Try
                            ' Character references such as "&amp;" and "&#194;" are turned back for display.
                            Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception
                            'COMPLIANT FOR Ticket-ID:11110
                        End Try


                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = DspvchCrdLed.Item(k)
                        Catch ex As Exception
                            'COMPLIANT FOR Ticket-ID:11110
                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = DspVchType.Item(k)
                        Catch ex As Exception
                            'COMPLIANT FOR Ticket-ID:11110
                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = DspVchNum.Item(k)
                        Catch ex As Exception
                            'COMPLIANT FOR Ticket-ID:11110
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = DspVchcrAM.Item(k)
                        Catch ex As Exception
                            'COMPLIANT FOR Ticket-ID:11110
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = DspVchcrCRAM.Item(k)
                        Catch ex As Exception
                            'COMPLIANT FOR Ticket-ID:11110
                        End Try
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
            End Try
        Next
        ' When no rows were collected, a sheet named through ListOfSheetNames gets a "No Records
        ' Found" line. The Exit Sub then skips FreezeHeaderRow and every later formatting step.
        GFName = "CrCapitalAccounts"
        If DGV_LedVch_Summary.RowCount = 0 Then
            Try
                Dim MyNewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Type.Missing, System.Type.Missing)
                Dim FromFormGFName As String = "CrCapitalAccounts"
                Try
                    SheetFileName = ListOfSheetNames(FromFormGFName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch
                End Try
                ' The whole sheet is selected and cleared. Font.Bold is therefore applied to every
                ' cell of that selection, not just to A1.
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
            ' Validation is reset here, so the formatting branch further down is the one taken
            ' whenever rows were collected.
            Validation = "No"
            Dim MyNewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Type.Missing, System.Type.Missing)
            Dim FromFormGFName As String = "CrCapitalAccounts"
            Try
                SheetFileName = ListOfSheetNames(FromFormGFName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
                'COMPLIANT FOR Ticket-ID:11110
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            Dim j As Integer = 0
            ' Row 1 of the sheet receives the grid's column header texts, one per column.
            For j = 0 To DGV_LedVch_Summary.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DGV_LedVch_Summary.Columns(j).HeaderText.ToString()
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim newWorksheet1 As Object = xlWorkSheet
            newWorksheet1.Range("A1", misValue).EntireRow.Font.Bold = True
            ' changing clipboardcopymode of datagridview
            DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            ' selecting all the datas of datagridview
            DGV_LedVch_Summary.SelectAll()
            ' getting datas from clipboard content of datagridview
            Dim Get_Clipboard As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            ' setting datas to clipboard
            System.Windows.Forms.Clipboard.SetText(Get_Clipboard, TextDataFormat.UnicodeText)
            ' Paste clipboard value to worksheet from A2 cell
            newWorksheet1.Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, misValue).Select()
            ' The paste range runs from A2 to the column that ConvertToLetter returns for the
            ' column count, down to row RowCount + 1. With 40 rows, the range ends on row 41.
            newWorksheet1.Paste()
            ' Clear the clipboard
            System.Windows.Forms.Clipboard.Clear()
            newWorksheet1 = Nothing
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
            ' Each used column is checked after autofit. A column wider than 80 is capped at 80
            ' and has text wrapping turned on.
            For ColIndex As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColIndex + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColIndex + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColIndex + 1).select()
            Next
        End If
        FreezeHeaderRow()
        ' Rows present means Validation was reset to "No" above. So this first branch is reached
        ' only when the empty-sheet block threw before its Exit Sub, and it just strips the CDate
        ' wrappers.
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Catch ex As Exception
            End Try
        Else
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
            ' "CDate('" and "')" are removed wherever they appear in column A, which leaves only
            ' the bare date text from the reply.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            'Bug Number-107614
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                ' Column A and columns D to F are right-aligned. Columns B, C and G are
                ' left-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                ' Columns F and G hold the debit and credit amounts from grid cells 5 and 6, and
                ' both get the Comma number style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                ' Rows whose column D (voucher type) is blank are deleted. SpecialCells raises an
                ' error when there are no blank cells, and the empty Catch absorbs that error.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            'Bug Id: 108379
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The sort is applied to the sheet named by LedgerName1, which is not the loop's
                ' Ledger value. It orders the data by column A, then D, then E, all ascending, and
                ' treats row 1 as the header.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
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
                'Bug Id: 108716
                If IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region

End Class
