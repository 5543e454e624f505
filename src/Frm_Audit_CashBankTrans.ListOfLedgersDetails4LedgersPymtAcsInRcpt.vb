' Builds a worksheet of receipt vouchers for every ledger checked in Chk_ListOfLedgers. Each
' ledger name is escaped for XML and sent as a Ledger Vouchers export request through
' Response_TallyRequest. The reply is cleaned, parsed and reduced to rows whose voucher type is
' "Rcpt", and those rows collect in DGV_LedVch_Summary across all ledgers. That grid carries the
' results from the request loop to the Excel stage, where it is pasted below a header row, then
' formatted, sorted, trimmed to one amount column and optionally given parent and primary group
' columns; with no rows, a "No Records Found" sheet is added instead. Form fields such as
' RequestXML, Ledger, SelectedLedgerName, Validation and NoRecord_All are written along the way
' rather than passed as arguments.
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_CashBankTrans
    Inherits Form

    Private Sub ListOfLedgersDetails4LedgersPymtAcsInRcpt()
        ' Screen updating and alerts stay off for the whole run, and alerts must be off so the
        ' worksheet deletions inside the loop go through without a confirmation prompt. In this
        ' method, ScreenUpdating is set back to True only in the catch for a failed request.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' SelectAll is applied to the ledger list before its checked items are read, and any error
        ' from it is ignored, so the loop still runs over whatever is checked.
        Try : SelectAll(Chk_ListOfLedgers) : Catch ex As Exception : End Try

        ' The grid is emptied once, before the loop. Rows from every ledger in this run are then
        ' appended to it, and its final content is what reaches the worksheet.
        DGV_LedVch_Summary.Rows.Clear()
        DGV_LedVch_Summary.DataSource = Nothing
        StartProgressBar1()
        Dim Response As String = Nothing
        ' RequestXML is reset here and is assigned again for each ledger below only when one of
        ' the two radio buttons is checked.
        RequestXML = Nothing
        For Each Selected_Item As Object In Chk_ListOfLedgers.CheckedItems
            ' Ledger is a form field, not a local. It keeps the escaped name, which is then used
            ' in the progress message, the grid rows and NoRecord_All.
            Ledger = Selected_Item.ToString
            ' Each check below runs in turn, so every listed character found is rewritten.
            If Ledger.Contains("&") Then
                Try
                    ' The ampersand is escaped first. If this ran after the replacements below,
                    ' the & that opens each inserted reference would itself be escaped, so &#194;
                    ' would become &amp;#194;.
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try
            End If
            ' Angle brackets must be escaped because the name is pasted straight inside
            ' <LEDGERNAME> in the request; for example, "A<B" becomes "A&lt;B".
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
            If Ledger.Contains("""") Then
                Try
                    ' Double quotes are dropped rather than escaped, so a name that contains them
                    ' is sent without them.
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Â") Then
                Try
                    ' Each accented character checked from here on is swapped for the numeric
                    ' character reference written in its own Replace call, so the request text
                    ' carries only the reference.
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
            ' SelectedLedgerName receives the escaped form; for example, "R&D" is stored as
            ' "R&amp;D".
            SelectedLedgerName = Ledger

            Try
                ' Both radio buttons build the same request text. The period runs from 01/04 of
                ' the year in gReMinVal to 31/03 of the year in gReMaxVal, with both values joined
                ' in as text.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" + Ledger + "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" + gReMinVal + """</ADD><ADD> SET: SVTODATE :""31/03/" + gReMaxVal + """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" + Ledger + "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" + gReMinVal + """</ADD><ADD> SET: SVTODATE :""31/03/" + gReMaxVal + """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                Response = Nothing
                ' RequestXML is assigned just above and Response_TallyRequest takes no arguments,
                ' so these two steps keep this order.
                Response = Response_TallyRequest()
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
                    Response = Response.Replace("?", "")
                End If

                ' An empty <ENVELOPE></ENVELOPE> reply sets Validation to "Yes", and Continue For
                ' moves to the next ledger, skipping the sheet and parsing steps. A Nothing reply
                ' fails here at the latest, because the Replace calls above swallow their own
                ' errors, and it goes to the catch below.
                If Response.Contains("<ENVELOPE></ENVELOPE>") = True Then
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
                ' The catch shows a message and restores screen updating, but it does not leave
                ' the loop or skip the remaining steps for this ledger.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
            End Try

            Try
                ' HttpReplace runs here for every reply that reaches this point, including replies
                ' already passed to it above, and any error from it is ignored.
                HttpReplace()
            Catch ex As Exception
            End Try

            Dim RespText As String = Nothing

            RespText = RTxt_XML.Text
            RespText = Response
            ' The reply is placed on the clipboard here and is cleared from it again before
            ' parsing starts.
            System.Windows.Forms.Clipboard.SetText(RespText)

            Dim newSheet As Object
            ' Worksheets.Add with Missing for Before and the active sheet for After inserts a
            ' sheet right after the current one and makes it active. The ActiveSheet.Delete
            ' further down removes that same sheet, so each ledger leaves no extra sheet as long
            ' as the active sheet does not change in between.
            newSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try
                Try
                    ' Carriage returns and line feeds become spaces, and the six-space match below
                    ' relies on this flattened text. For example, a CR and LF turned into two
                    ' spaces, followed by four spaces of indentation, gives the six spaces it
                    ' looks for.
                    RespText = RespText.Replace(ControlChars.Cr, " ")
                Catch ex As Exception
                End Try
                Try
                    RespText = RespText.Replace(ControlChars.Lf, " ")
                Catch ex As Exception
                End Try

                ' Empty date elements are removed so that the DSPVCHDATE query does not count
                ' them, because that count later sets how many rows are read.
                If RespText.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    RespText = RespText.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If RespText.Contains("</DSPVCHCRAMT>") Then
                    ' An empty VCHLEDNARREXPLOSION element is added after every DSPVCHCRAMT close
                    ' tag. The next step removes the added element wherever a real
                    ' VCHLEDNARREXPLOSION already follows after exactly six spaces, so each credit
                    ' amount ends up followed by one such element.
                    RespText = RespText.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                If RespText.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    RespText = RespText.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception
            End Try

            Response = RespText

            Try
                Response = Response.Replace(Chr(34), "").Trim()
            Catch ex As Exception
            End Try
            Try
                System.Windows.Forms.Clipboard.Clear()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' DisplayAlerts is set to False again just before the delete, so Excel does not
                ' ask for confirmation.
                Globals.ThisAddIn.Application.ActiveSheet.Delete

            Catch ex As Exception
            End Try
            EndProgressBar()
            ' The message shows the escaped name; for example, R&D appears as R&amp;D.
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' In Visual Basic, comparing a String with = Nothing is also true for an empty string,
            ' so an empty reply skips the regex too.
            If Response = Nothing Then
                EndProgressBar()
            Else
                Try
                    Dim input As String = Response
                    ' The regex deletes the literal entity texts for CR, LF, CR+LF and the quote;
                    ' for example, "Line1&#13;&#10;Line2" becomes "Line1Line2".
                    Dim regex As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                    Dim output As String = regex.Replace(input, "")
                    Response = output
                Catch ex As Exception
                End Try
            End If
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so it is turned into
                ' a space before the text is parsed.
                Response = Response.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            Try
                Dim xmlDoc As New XmlDocument
                Try
                    ' If the text does not parse, the reply is passed to GetNewXMLFile and the
                    ' document is loaded from test_Db.XML under pfFolderPath instead. If that load
                    ' also fails, the outer catch adds the ledger to NoRecord_All.
                    xmlDoc.Load(New System.IO.StringReader(Response))
                Catch ex As Exception
                    GetNewXMLFile(Response)
                    xmlDoc.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Try
                    Response = Response.Replace("&amp:", "&")
                Catch ex As Exception
                End Try

                Dim envelopeNodes As XmlNodeList
                ' The absolute path /ENVELOPE can match only the document root, so the loop below
                ' runs at most once per reply.
                envelopeNodes = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim strDate As String = Nothing
                ' Six parallel lists are filled in document order, and a voucher's fields are
                ' later joined by position: entry n of each list is taken to belong to the n-th
                ' date. A list with fewer entries than the date list shifts the later rows or runs
                ' out before them.
                Dim arrDate As New ArrayList()

                Dim strLedger As String = Nothing
                Dim arrLedger As New ArrayList()

                Dim strVchType As String = Nothing
                Dim arrVchType As New ArrayList()

                Dim strVchNum As String = Nothing
                Dim arrVchNum As New ArrayList()

                Dim strAmount As String = Nothing
                Dim arrAmount As New ArrayList()

                Dim strRunBal As String = Nothing
                Dim arrRunBal As New ArrayList()

                For Each xmlsingleNode As XmlNode In envelopeNodes
                    Dim Dt As Integer = 0

                    Dim iNode As XmlNodeList = xmlsingleNode.SelectNodes("DSPVCHDATE")
                    For Each tempNode As XmlNode In iNode
                        Try
                            strDate = tempNode.InnerText
                            ' The date is kept as the text CDate('...'), and the wrapper is
                            ' stripped from column A by two Replace calls after the paste.
                            strDate = "CDate('" + strDate + "')"
                            arrDate.Add(strDate)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim jNode As XmlNodeList = xmlsingleNode.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each tempNode As XmlNode In jNode
                        Try
                            strLedger = tempNode.InnerText
                            arrLedger.Add(strLedger)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim kNode As XmlNodeList = xmlsingleNode.SelectNodes("DSPVCHTYPE")
                    For Each tempNode As XmlNode In kNode
                        Try
                            ' An empty voucher type becomes "-", so every type element still adds
                            ' one entry and the positions stay aligned.
                            If tempNode.InnerText <> "" Then
                                strVchType = tempNode.InnerText
                            Else
                                strVchType = "-"
                            End If
                            arrVchType.Add(strVchType)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim lNode As XmlNodeList = xmlsingleNode.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each tempNode As XmlNode In lNode
                        Try
                            If tempNode.InnerText <> "" Then
                                strVchNum = tempNode.InnerText
                                ' The first six characters are cut, then the last character after
                                ' trimming. For example, a 10-character text keeps the 3
                                ' characters at positions 6 to 8. Text shorter than six characters
                                ' throws, and nothing is added to arrVchNum for that voucher.
                                strVchNum = strVchNum.Remove(0, 6)
                                strVchNum = strVchNum.Trim().Remove(strVchNum.Trim().Length - 1)
                            Else
                                strVchNum = "-"
                            End If
                            arrVchNum.Add(strVchNum)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim mNode As XmlNodeList = xmlsingleNode.SelectNodes("DSPVCHDRAMT")
                    For Each tempNode As XmlNode In mNode
                        Try
                            strAmount = tempNode.InnerText
                            ' Every minus sign is removed from the debit amount; for example,
                            ' "-1500.00" becomes "1500.00".
                            strAmount = strAmount.Replace("-", "")
                            arrAmount.Add(strAmount)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim nNode As XmlNodeList = xmlsingleNode.SelectNodes("DSPVCHCRAMT")
                    For Each tempNode As XmlNode In nNode
                        Try
                            strRunBal = tempNode.InnerText
                            arrRunBal.Add(strRunBal)
                        Catch ex As Exception
                        End Try
                    Next

                    ' iNode.Count sets how many positions are read, and only entries whose voucher
                    ' type is exactly "Rcpt" (case-sensitive) get a grid row. arrVchType(pRows)
                    ' sits outside any Try, so if the type list is shorter than the date list, the
                    ' exception ends this ledger's parsing in the outer catch.
                    For pRows As Integer = 0 To iNode.Count - 1
                        Dim VchType As String = arrVchType(pRows).ToString()
                        If VchType = "Rcpt" Then

                        Else
                            Continue For
                        End If
                        ' Each cell is filled in its own Try, so a missing entry in one list
                        ' leaves only that cell empty. The new row is always the last one and is
                        ' reached through RowCount - 1.
                        DGV_LedVch_Summary.Rows.Add()

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = arrDate(pRows)
                        Catch ex As Exception
                        End Try
                        Try
                            ' Only &amp; is turned back into &. Names with a character reference
                            ' keep the reference text in column B.
                            Ledger = Ledger.Replace("&amp;", "&")
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = arrLedger(pRows)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = arrVchType(pRows)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = arrVchNum(pRows)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = arrAmount(pRows)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = arrRunBal(pRows)
                        Catch ex As Exception
                        End Try

                    Next
                Next
            Catch ex As Exception
                ' A parse error or an index overrun records the ledger name, in whatever escaped
                ' form it has at that point, in NoRecord_All, and the loop continues with the next
                ' ledger.
                NoRecord_All.Add(Ledger)
                EndProgressBar()

            End Try

        Next

        ' With no rows from any ledger, a sheet holding only a bold "No Records Found" in A1 is
        ' added after the active sheet.
        If DGV_LedVch_Summary.RowCount = 0 Then
            EndProgressBar()
            Dim newSheet As Object
            newSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim tempName As String = GFName
            Try
                ' The sheet is named "Vch_" plus whatever ListOfSheetNames returns for GFName.
                ' Renaming can fail, for example when the name is already taken or exceeds Excel's
                ' 31-character limit, and the sheet then keeps the name Excel gave it.
                SheetFileName = ListOfSheetNames(tempName)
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


            Dim newSheet As Object
            newSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim tempName As String = GFName

            Try
                SheetFileName = ListOfSheetNames(tempName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            Dim clm As Integer = 0
            ' Row 1 gets one header text per grid column, so the grid cells 0 to 6 filled above
            ' land in columns A to G: date, selected ledger name, ledger account, voucher type,
            ' voucher number, debit amount and credit amount.
            For clm = 0 To DGV_LedVch_Summary.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, clm + 1) = DGV_LedVch_Summary.Columns(clm).HeaderText.ToString()
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                Dim coltext As String
                ' The grid is copied without its header row because row 1 already holds the
                ' headers. GetClipboardContent returns the selected cells as tab-separated text,
                ' which Excel splits into cells on Paste.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()

                coltext = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                System.Windows.Forms.Clipboard.SetText(coltext, TextDataFormat.UnicodeText)
                ' The target range starts at A2 and ends at row RowCount + 1; for example, with
                ' 120 grid rows the pasted block ends on row 121, one row below the header.
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & CStr(DGV_LedVch_Summary.RowCount + 1), misValue).Select()

                .Paste()

                System.Windows.Forms.Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes everything above it, which keeps
            ' the header row in view.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Any column that AutoFit made wider than 80 is capped at 80 and set to wrap its text
            ' instead.
            For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next
            FreezeHeaderRow()
            If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                Exit Sub
            End If
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            ' These two replacements remove the CDate(' prefix and the ') suffix from every cell
            ' in column A, leaving only the date text from the reply.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Try
                HormoniseColName()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' Columns A and E to G are right-aligned, and B to D are left-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select() : Globals.ThisAddIn.Application.Selection.entirecolumn.select() : Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select() : Globals.ThisAddIn.Application.Selection.entirecolumn.select() : Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select() : Globals.ThisAddIn.Application.Selection.entirecolumn.select() : Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                ' At this point F and G hold the debit and credit amounts, and they get Excel's
                ' built-in Comma style.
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
                ' Rows with a blank voucher type in column D are deleted. SpecialCells throws when
                ' there is no blank cell, and the catch lets the step pass.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The sort works on the sheet named by LedgerName1, which is not set in this
                ' method, so if no sheet has that name the catch skips sorting. The keys are date
                ' (A), voucher type (D) and voucher number (E), all ascending, with row 1 kept as
                ' the header; 1048576 and XFD are Excel's last row and last column.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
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
                ' Crnt is the number of used rows. Because the header sits in row 1, this is also
                ' the last used row, so "$A$1:$G$" & Crnt covers the header and all data.
                Dim Crnt As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)

                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & Crnt).Select

                ' The filter keeps rows whose column G cell is empty, and the rows 2 to Crnt
                ' selected beforehand are then deleted. ShowAllData clears the filter criteria
                ' afterwards.
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & Crnt).AutoFilter(Field:=7, Criteria1:="=")
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

                ' Deleting column F removes the debit amounts, so the former column G moves into F
                ' and its header is overwritten with "Amount".
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch ex As Exception
            End Try

            Try
                If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ' ActShtName is set to this sheet's name before AddingParentAndPrimaryGroup
                    ' runs, and alerts and screen updating are switched off again just before that
                    ' call.
                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    AddingParentAndPrimaryGroup()
                End If
            Catch ex As Exception
            End Try

            ' When the primary group box is unchecked, columns headed exactly
            ' "CorrLN_PrimaryGroup" or "LN_PrimaryGroup" are deleted. xlWhole keeps
            ' "LN_PrimaryGroup" from matching "CorrLN_PrimaryGroup". If Find returns Nothing, the
            ' Select call throws and the catch skips that deletion.
            If Chk_PrimaryGroup.Checked = False Then
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()

                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                    Dim cc As String = Globals.ThisAddIn.Application.Selection.Address
                    ' The found header's Address is passed to REMOVEALPHA, and the result is used
                    ' on both sides of ":" to name the single column to delete.
                    cc = REMOVEALPHA(cc)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(cc & ":" & cc + "").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                    Dim cc1 As String = Globals.ThisAddIn.Application.Selection.Address
                    cc1 = REMOVEALPHA(cc1)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(cc1 & ":" & cc1 + "").Delete()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
            End If
            ' This repeats the same search-and-delete for the two parent columns when Chk_Parent
            ' is unchecked.
            If Chk_Parent.Checked = False Then
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                    Dim cc As String = Globals.ThisAddIn.Application.Selection.Address
                    cc = REMOVEALPHA(cc)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(cc & ":" & cc + "").Delete()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                    Dim cc As String = Globals.ThisAddIn.Application.Selection.Address
                    cc = REMOVEALPHA(cc)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(cc & ":" & cc + "").Delete()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
            End If

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Range.AutoFilter with no arguments toggles the filter arrows on the region
                ' around A1.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try

            Try
                ' test_Db.XML is the file loaded when a reply did not parse directly, and it is
                ' removed only on this path, where rows were written.
                If File.Exists(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
        End If

    End Sub

End Class
