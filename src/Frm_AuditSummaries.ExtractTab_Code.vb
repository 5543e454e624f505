' Pulls voucher lines for ledgers chosen in Chlb_Columnar and builds an Excel sheet from them,
' then adds each ledger's opening and closing balance rows and reshapes the result. Col_LoadLedger
' first refills the checklist over ODBC. ExtractTab_Code then sends one XML export request per
' checked ledger, parses the reply into the DGV_LedVch_Summary grid, and pastes the grid onto a
' "Vch_" sheet. A second loop over the same ledgers reads the balances through ADO into a
' temporary sheet and appends them below the voucher rows. The finished sheet is grouped through
' FrmNavigate, sorted, and stripped of its narration columns. Shared state includes Ledger,
' SheetFileName, TblName, cDs, NoRecord_All and the clipboard, so these steps only work in this
' order.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports WINCER_PF
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs everything from one call: the XML pass, the balance pass, then the grouping and sorting
    ''' pass. It reads Dtp_StartDate and Dtp_EndDate for the request, StartDate1 and EndDate1 for
    ''' the balance rows, and pfFolderPath for the fallback parse file. It leaves early when no
    ''' ledger is checked, when the ODBC connection or a balance query fails, or when the grouped
    ''' result is empty. Most Excel steps sit in their own empty catch blocks, so one failed
    ''' formatting step does not stop the rest.
    ''' </summary>
    Private Sub ExtractTab_Code()

        ' Alerts stay off because this method deletes worksheets several times. With alerts on,
        ' each delete would stop and ask for confirmation.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Dim outPutxml As String = Nothing
        Dim Reg As System.Text.RegularExpressions.Regex
        Dim strTest As String
        ' RequestXML is shared with Response_TallyRequest, which takes no argument. It is cleared
        ' here and rebuilt for each ledger before that call.
        RequestXML = Nothing

        Dim VchDate_List As String
        Dim VchLedAccount_List As String
        Dim VchType_List As String
        Dim LViewCnt_List As String
        Dim VchDrAmt_List As String
        Dim VchCrAmt_list As String
        Dim LedNarr_List As String

        Try
            Dim xmldoc As XmlDocument
            Dim xmlnode As XmlNodeList
            Dim xmlnodechange As XmlNode
            Dim str As String

            STartProgressBar()

            ' Col_LoadLedger clears Chlb_Columnar and fills it again, so any checks made earlier
            ' are lost with the old items. What ends up checked depends on the SelectAll call that
            ' follows.
            Col_LoadLedger()
            Dim Checking As Integer
            GlobalVariable1.SelectAll(Chlb_Columnar)
            Try
                Dim ss As Integer
                Checking = 0
                ' Checking stays 0 when no item is checked. That includes an empty list, which is
                ' what Col_LoadLedger leaves behind when its ODBC query fails, because it swallows
                ' the error. In that case the user sees the select-a-ledger message and nothing is
                ' extracted.
                For ss = 0 To Chlb_Columnar.Items.Count - 1
                    If Chlb_Columnar.GetItemChecked(ss) Then
                        Checking = 1
                    End If
                Next
                If Checking <> 1 Then
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Please Enter/ Select a ledger name", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Catch ex As Exception

            End Try
            processThread.Show("Extracting the Results...Please wait...")
            Dim lItem As Object
            ' Ledger is a shared field, not a local. It is rewritten in place for each checked
            ' item: first escaped for XML, then partly unescaped while the grid rows are filled.
            ' NoRecord_All and the progress text receive whatever form it holds at that moment.
            For Each lItem In Chlb_Columnar.CheckedItems
                Ledger = lItem.ToString()


                ' An "&" or "<" must be escaped or the name breaks the request XML. Each check below
                ' runs in turn, so every listed character found in the name is replaced.
                If Ledger.Contains("&") Then
                    Try
                        ' "&" has to be escaped before any numeric references are added. If it
                        ' were escaped later, the ampersand in a reference such as "&#194;" would
                        ' itself become "&amp;#194;" and the request would carry the wrong name.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' "<" is replaced without a Contains test. Replace returns the text unchanged when
                ' there is nothing to replace, so the result is the same either way.
                Ledger = Ledger.Replace("<", "&lt;")
                If Ledger.Contains("'") Then
                    Try

                    Catch ex As Exception

                    End Try
                End If
                ' "&quot;" is one of only three references the grid-filling loop turns back into
                ' characters; the other two are "&lt;" and "&amp;". The numeric references added
                ' below stay in Ledger as they are.
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "&quot;")
                    Catch ex As Exception

                    End Try
                End If
                ' Each listed accented letter is written as a numeric character reference of its
                ' code point, so "Hôtel" becomes "H&#244;tel". These references are also what the
                ' reply fix-up after the request searches for, so the two lists must stay in step.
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

                ' SelectedLedgerName receives the escaped form, not the name as it appears in the
                ' list.
                SelectedLedgerName = Ledger
                Try
                    ' The request asks for an XML export of the "Ledger Vouchers" report for one
                    ' ledger name, with the from and to dates set through TDL ADD lines. Dates are
                    ' built as day/month/year without zero padding, so day 5 of month 4 gives
                    ' "5/4/" followed by the four-digit year.
                    RequestXML = "<ENVELOPE>" &
                            "<HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER>" &
                            "<BODY><DESC>" &
                            "<STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                            "<LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES>" &
                            "<TDL>" &
                            "<TDLMESSAGE>" &
                            "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" &
                            "<ADD> SET:ExplodeVNum :""Yes""</ADD>" &
                            "<ADD> SET: ExplodeFlag :""No""</ADD>" &
                            "<ADD> SET: SVFROMDATE :""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</ADD>" &
                            "<ADD> SET: SVTODATE :""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</ADD>" &
                            "<ADD> SET:ExplodeNarrFlag :No</ADD>" &
                            "</REPORT>" &
                            "</TDLMESSAGE>" &
                            "</TDL>" &
                            "</DESC></BODY>" &
                            "</ENVELOPE>"

                    outPutxml = Nothing
                    ' Response_TallyRequest sends the RequestXML built just above. If it returns
                    ' Nothing, the first Replace below throws and control goes to the no-response
                    ' catch.
                    outPutxml = Response_TallyRequest()
                    ' Only the first reference found, in this chain's order, is used. Every "?"
                    ' and every second marker character in the whole reply, not only inside the
                    ' name, is replaced by that one letter. For "H&#244;tel", each "?" in the
                    ' reply becomes "ô". A name with two different listed letters gets only the
                    ' first one restored.
                    If Ledger.Contains("&#194;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "Â")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "Â")
                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#264;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "Ĉ")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "Ĉ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#202;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "Ê")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "Ê")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#284;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "Ĝ")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "Ĝ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#292;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "Ĥ")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "Ĥ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#206;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "Î")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "Î")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#308;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "Ĵ")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "Ĵ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#212;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "Ô")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "Ô")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#348;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "Ŝ")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "Ŝ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#219;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "Û")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "Û")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#372;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "Ŵ")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "Ŵ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#374;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "Ŷ")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "Ŷ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#7824;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "Ẑ")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "Ẑ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#226;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "â")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "â")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#265;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "ĉ")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "ĉ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#234;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "ê")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "ê")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#285;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "ĝ")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "ĝ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#293;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "ĥ")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "ĥ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#238;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "î")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "î")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#309;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "ĵ")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "ĵ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#244;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "ô")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "ô")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#349;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "ŝ")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "ŝ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#251;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "û")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "û")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#373;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "ŵ")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "ŵ")
                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#375;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "ŷ")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "ŷ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#7825;") Then
                        Try
                            outPutxml = outPutxml.Replace("?", "ẑ")
                        Catch ex As Exception

                        End Try
                        Try
                            outPutxml = outPutxml.Replace("�", "ẑ")
                        Catch ex As Exception

                        End Try
                    Else
                        ' When the name has no listed letter, every "?" is dropped from the reply.
                        ' The second marker character is left as it is on this path.
                        outPutxml = outPutxml.Replace("?", "")
                    End If
                    ' An empty envelope means nothing came back for this ledger, so Validation is
                    ' set to "Yes" and the ledger is skipped. The short path at 942 depends only on
                    ' the grid row count, so the other ledgers are still cleaned up.
                    If outPutxml.Contains("<ENVELOPE></ENVELOPE>") Then
                        Validation = "Yes"
                        Continue For
                    Else
                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try

                    End If

                Catch ex As Exception
                    ' The catch does not leave the loop. Execution continues after the Try, and
                    ' because outPutxml is still Nothing, the empty-string check below skips this
                    ' ledger.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    EndProgressBar()
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                str = Nothing
                str = RTxt_XML1.Text()
                str = outPutxml

                ' If no response came back, outPutxml is Nothing here. Clipboard.SetText rejects
                ' null or empty text, so such a ledger is skipped and the loop goes on.
                If String.IsNullOrEmpty(str) Then Continue For
                Clipboard.SetText(str)
                ' Worksheets.Add with only the After argument puts a new sheet after the active
                ' one and makes it active. Nothing is written to it, and the ActiveSheet.Delete
                ' further down removes it again.
                Dim NewXlObj As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Try
                    Try
                        ' CR and LF each become one space, so the reply's indentation turns into
                        ' runs of spaces. For example, a CR LF pair followed by four spaces of
                        ' indentation becomes exactly the six spaces that the narration pattern
                        ' below looks for.
                        str = str.Replace(vbCr, " ")
                    Catch ex As Exception

                    End Try
                    Try
                        str = str.Replace(vbLf, " ")
                    Catch ex As Exception

                    End Try
                    ' Empty date elements are removed so they add no entry to the date list. The
                    ' number of DSPVCHDATE nodes decides how many grid rows this ledger gets.
                    If str.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                        str = str.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                    End If
                    If str.Contains("</DSPVCHCRAMT>") Then
                        ' An empty narration element is put after every credit-amount element, so
                        ' each voucher has one VCHLEDNARREXPLOSION node. Without it, the narration
                        ' list would be shorter than the date list and narrations would land on
                        ' the wrong rows.
                        str = str.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                    End If
                    If str.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                        ' Where a real narration already follows a credit amount, separated by
                        ' exactly six spaces, the empty element added above is removed again. This
                        ' keeps one narration node per voucher. Spacing of any other width leaves
                        ' both elements in place.
                        str = str.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                    End If
                Catch ex As Exception

                End Try

                outPutxml = str

                Try
                    ' Every double quote in the reply is removed and the ends are trimmed before
                    ' parsing.
                    outPutxml = outPutxml.Replace("""", "").Trim()
                Catch ex As Exception

                End Try
                Try
                    Clipboard.Clear()
                Catch ex As Exception

                End Try
                Try


                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' This deletes the sheet added above, which is still active. DisplayAlerts is
                    ' set to False just before so Excel does not ask for confirmation.
                    Globals.ThisAddIn.Application.ActiveSheet.Delete()

                Catch ex As Exception

                End Try

                EndProgressBar()
                ' The progress text shows Ledger in its escaped form, for example "H&#244;tel".
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' In VB, a string compared with = Nothing is also True when it is empty. So both a
                ' null and an empty reply skip the regex step.
                If outPutxml = Nothing Then
                    EndProgressBar()
                Else
                    Try
                        Dim inputString As String = outPutxml
                        ' Encoded line breaks and &quot; entities are dropped before parsing, so
                        ' narrations come out on one line without quotes.
                        Reg = New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                        strTest = Reg.Replace(inputString, "")
                        outPutxml = strTest
                    Catch ex As Exception

                    End Try

                End If
                Try
                    ' Character 5 is a control character that XML 1.0 does not allow, so Load
                    ' would reject the document. It is turned into a space first.
                    outPutxml = outPutxml.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try
                Try
                    xmldoc = New XmlDocument
                    Try
                        ' If parsing the string fails, GetNewXMLFile is given the text and the
                        ' document is loaded from test_Db.XML under pfFolderPath instead. That
                        ' file is deleted only on the non-empty-grid path further down.
                        xmldoc.Load(New StringReader(outPutxml))
                    Catch ex As Exception
                        GetNewXMLFile(outPutxml)

                        xmldoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                    End Try
                    Try
                        outPutxml = outPutxml.Replace("&amp:", "&")
                    Catch ex As Exception

                    End Try

                    ' "/ENVELOPE" is an absolute path, so the list holds just the root element.
                    ' The loop below runs once per ledger, over the root's direct children.
                    xmlnode = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")

                    VchDate_List = Nothing
                    ' Each list collects the text of one element name, in document order. Grid row
                    ' i takes entry i from every list, so a list that loses or gains an entry
                    ' shifts that column against the dates.
                    Dim VchDate_listitems As New ArrayList
                    VchLedAccount_List = Nothing

                    Dim VchLedAccount_listitems As New ArrayList

                    VchType_List = Nothing

                    Dim VchType_listitems As New ArrayList

                    LViewCnt_List = Nothing
                    Dim LViewCnt_listitems As New ArrayList


                    VchDrAmt_List = Nothing
                    Dim VchDrAmt_listitems As New ArrayList

                    VchCrAmt_list = Nothing
                    Dim VchCrAmt_listitems As New ArrayList

                    LedNarr_List = Nothing
                    Dim LedNarr_listitems As New ArrayList


                    For Each xmlnodechange In xmlnode
                        Dim Count As Integer = 0
                        Dim VchDate_Nodes As XmlNodeList
                        Dim VchLedAccount_Nodes As XmlNodeList
                        Dim VchType_Nodes As XmlNodeList
                        Dim LViewCnt_Nodes As XmlNodeList
                        Dim VchDrAmt_Nodes As XmlNodeList
                        Dim VchCrAmt_Nodes As XmlNodeList
                        Dim LedNarr_Nodes As XmlNodeList
                        VchDate_Nodes = xmlnodechange.SelectNodes("DSPVCHDATE")
                        For Each xmlnodelist As XmlNode In VchDate_Nodes
                            Try
                                VchDate_List = xmlnodelist.InnerText
                                ' The date text is wrapped as CDate('...') and kept as text in the
                                ' grid. Once the sheet is built, the wrapper is removed from
                                ' column A with two Excel Replace calls.
                                VchDate_List = "CDate('" & VchDate_List & "')"
                                VchDate_listitems.Add(VchDate_List)
                            Catch ex As Exception

                            End Try

                        Next
                        VchLedAccount_Nodes = xmlnodechange.SelectNodes("DSPVCHLEDACCOUNT")
                        For Each xmlnodelist As XmlNode In VchLedAccount_Nodes
                            Try
                                VchLedAccount_List = xmlnodelist.InnerText
                                VchLedAccount_listitems.Add(VchLedAccount_List)
                            Catch ex As Exception

                            End Try
                        Next
                        ' An empty voucher type is stored as "-". The later step that deletes rows
                        ' with a blank column D therefore never removes a voucher row because of
                        ' an empty type.
                        VchType_Nodes = xmlnodechange.SelectNodes("DSPVCHTYPE")
                        For Each xmlnodelist As XmlNode In VchType_Nodes
                            Try
                                If xmlnodelist.InnerText <> "" Then
                                    VchType_List = xmlnodelist.InnerText
                                Else
                                    VchType_List = "-"
                                End If


                                VchType_listitems.Add(VchType_List)
                            Catch ex As Exception

                            End Try

                        Next

                        LViewCnt_Nodes = xmlnodechange.SelectNodes("DSPEXPLVCHNUMBER")
                        For Each xmlnodelist As XmlNode In LViewCnt_Nodes
                            Try
                                If xmlnodelist.InnerText <> "" Then
                                    LViewCnt_List = xmlnodelist.InnerText
                                    ' The voucher number drops its first six characters, is
                                    ' trimmed, and loses its last character. For example, "ABCDEF
                                    ' 42)" becomes " 42)", then "42)", then "42". Text of six
                                    ' characters or fewer makes Remove throw, the catch swallows
                                    ' it, and no entry is added, so this list becomes shorter than
                                    ' the date list.
                                    LViewCnt_List = LViewCnt_List.Remove(0, 6)
                                    LViewCnt_List = LViewCnt_List.Trim.Remove(LViewCnt_List.Trim.Length - 1)
                                Else
                                    LViewCnt_List = "-"
                                End If


                                LViewCnt_listitems.Add(LViewCnt_List)
                            Catch ex As Exception

                            End Try
                        Next

                        VchDrAmt_Nodes = xmlnodechange.SelectNodes("DSPVCHDRAMT")
                        For Each xmlnodelist As XmlNode In VchDrAmt_Nodes
                            Try
                                VchDrAmt_List = xmlnodelist.InnerText
                                ' Every "-" is removed, so a debit of "-2500.00" is stored as
                                ' "2500.00". The credit amount below is kept exactly as received.
                                VchDrAmt_List = VchDrAmt_List.Replace("-", "")
                                VchDrAmt_listitems.Add(VchDrAmt_List)
                            Catch ex As Exception

                            End Try

                        Next
                        VchCrAmt_Nodes = xmlnodechange.SelectNodes("DSPVCHCRAMT")
                        For Each xmlnodelist As XmlNode In VchCrAmt_Nodes
                            Try
                                VchCrAmt_list = xmlnodelist.InnerText
                                VchCrAmt_listitems.Add(VchCrAmt_list)
                            Catch ex As Exception

                            End Try

                        Next


                        Try
                            LedNarr_Nodes = xmlnodechange.SelectNodes("VCHLEDNARREXPLOSION")
                            For Each xmlnodelist As XmlNode In LedNarr_Nodes
                                Try
                                    If xmlnodelist.InnerText <> "" Then
                                        LedNarr_List = xmlnodelist.InnerText
                                    Else
                                        ' An empty narration, including the empty elements added
                                        ' before parsing, is stored as "-". Every voucher
                                        ' therefore contributes exactly one narration entry.
                                        LedNarr_List = "-"
                                    End If


                                    LedNarr_listitems.Add(LedNarr_List)
                                Catch ex As Exception

                                End Try
                            Next

                        Catch ex As Exception

                        End Try

                        ' One grid row is added per date node. Each cell has its own Try, so when
                        ' a list has fewer entries than there are dates, Item throws and only that
                        ' cell stays empty.
                        For row = 0 To VchDate_Nodes.Count - 1

                            DGV_LedVch_Summary.Rows.Add()
                            Try
                                ' The new row is always the last one, at RowCount - 1, because
                                ' rows are only ever appended.
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = VchDate_listitems.Item(row)
                            Catch ex As Exception

                            End Try

                            Try
                                ' This undoes the escaping so the name column shows the characters again.
                                Ledger = Ledger.Replace("&quot;", """").Replace("&lt;", "<").Replace("&amp;", "&")
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                            Catch ex As Exception

                            End Try
                            Try

                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = VchLedAccount_listitems.Item(row)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = VchType_listitems.Item(row)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = LViewCnt_listitems.Item(row)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = VchDrAmt_listitems.Item(row)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = VchCrAmt_listitems.Item(row)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(7).Value = LedNarr_listitems.Item(row)
                            Catch ex As Exception

                            End Try


                        Next
                    Next

                Catch ex As Exception
                    ' Any failure while loading or walking the XML records the ledger in
                    ' NoRecord_All. The loop then moves on to the next ledger.
                    NoRecord_All.Add(Ledger)
                    GlobalVariable1.EndProgressBar()
                End Try

            Next

            ' GFName is the key that ListOfSheetNames uses below to pick the sheet name suffix.
            GlobalVariable1.GFName = "Ledger_Voucher"

            If DGV_LedVch_Summary.RowCount = 0 Then
                ' When the grid is empty, only the last value of Ledger is added here. Earlier
                ' ledgers with no rows were recorded in the loop only if they failed to parse.
                NoRecord_All.Add(Ledger)

                Globals.ThisAddIn.Application.ScreenUpdating = True

            Else


                Dim NewXlObj1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Qrysname2 As String = GlobalVariable1.GFName
                Try
                    ' If the lookup or the rename throws, the sheet keeps Excel's default name
                    ' while SheetFileName keeps its earlier value. Every later selection of "Vch_"
                    ' & SheetFileName relies on that value.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(Qrysname2)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName

                Catch ex As Exception

                End Try

                Sht2Delete = Globals.ThisAddIn.Application.ActiveSheet.Name
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try

                Dim VcolNo As Integer
                VcolNo = 0
                ' Row 1 takes the grid's header texts, one column per grid column. The rows pasted
                ' below line up with these columns because the grid is copied without its headers.
                For VcolNo = 0 To DGV_LedVch_Summary.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, VcolNo + 1) = DGV_LedVch_Summary.Columns(VcolNo).HeaderText.ToString()
                Next


                Dim TAmtRpt_Rng As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim TAmtRpt_Missing As Object = System.Reflection.Missing.Value
                Dim TAmtRpt_Sht As Object = TAmtRpt_Rng
                TAmtRpt_Sht.Range("A1", TAmtRpt_Missing).EntireRow.Font.Bold = True

                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()
                ' The grid's clipboard content is read as Unicode text, which DataGridView writes
                ' tab-separated, one line per row. Putting it back on the clipboard lets Excel
                ' split it into cells on paste.
                Dim LvDataInClipboard As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(LvDataInClipboard, TextDataFormat.UnicodeText)

                ' The target runs from A2 to the column letter ConvertToLetter returns for the
                ' column count, with RowCount + 1 as the last row because row 1 holds headers. For
                ' example, 50 grid rows end at row 51.
                TAmtRpt_Sht.Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, TAmtRpt_Missing).Select()
                TAmtRpt_Sht.Paste()
                Clipboard.Clear()
                TAmtRpt_Sht = Nothing
                releaseObject1(TAmtRpt_Rng)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' After autofit, any column wider than 80 is capped at 80 and set to wrap. Long
                ' narrations then grow in height instead of width.
                For col = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select()

                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True

                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select()
                Next

            End If

            ' An empty grid takes this path, which only strips the date
            ' wrapper. The alignment, column H removal, blank-row removal and temp-file delete
            ' below are skipped.
            If DGV_LedVch_Summary.RowCount = 0 Then

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()

                    Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="",
                     LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                     MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="",
                     LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                     MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Catch ex As Exception

                End Try

            Else
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()

                ' Removing "CDate('" and "')" leaves only the inner text in column A. For example,
                ' "CDate('X')" becomes "X". Excel may then read that text as a date.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="",
                 LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                 MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="",
                 LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                 MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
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

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    ' Column A is aligned right, B and C left, D to F right, and G left. The
                    ' header row is realigned left further down.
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

                    ' Column H holds the grid's eighth column, filled from the narration list.
                    ' Deleting it leaves seven columns, which matches the reshaped balance rows
                    ' added later.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete()
                Catch ex As Exception

                End Try

                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                    ' F and G hold the debit and credit amounts and get the Comma style.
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

                    ' Rows with an empty cell in column D are removed. When column D has no blank
                    ' cell, SpecialCells throws, and the catch leaves the sheet unchanged.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try

                Try
                    If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                        IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception

                End Try

            End If
            Dim ExstDt As Integer
            ' This is the next free row on the voucher sheet. It is taken again before each
            ' balance paste at 1245, so each ledger's rows go below the previous ones.
            ExstDt = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1


            Dim FStartDate As String = Nothing
            Dim FEndDate As String = Nothing
            FStartDate = Trim(Txt_StartingPeriod.Text)
            FEndDate = Trim(Txt_EndingPeriod.Text)

            For Each Item As Object In Chlb_Columnar.CheckedItems
                Ledger = Item.ToString()

                Dim OB_Query As String = Nothing
                Dim CB_Query As String = Nothing
                ' Both queries return seven columns: date text, ledger name, "OB" or "CB" as the
                ' type, a blank number, the signed balance, and blank Debit and Credit. The date
                ' text from the period boxes is overwritten below with StartDate1 and EndDate1.
                OB_Query = "'" & Txt_StartingPeriod.Text & "' as [Date] ,$Name as [Ledger Name],'OB' as [VrcType],' ' as [VrcNo], $OpeningBalance,' ' as Debit,' ' as Credit"
                CB_Query = "'" & Txt_EndingPeriod.Text & "' as [Date] ,$Name as [Ledger Name],'CB' as [VrcType],' ' as [VrcNo], $_ClosingBalance,' ' as Debit, ' ' as Credit"

                Dim Tconnection As Object = Nothing
                Dim Trecordset As Object = Nothing
                Try
                    STartProgressBar()
                    Try
                        ' IntPtr.Size tells whether the process runs as 32-bit (4) or 64-bit (8).
                        ' The DSN name is chosen to match, because an ODBC DSN is registered for
                        ' one bitness only.
                        If IntPtr.Size = 4 Then
                            Tconnection = CreateObject("ADODB.Connection")
                            Tconnection.Open("DSN=TallyODBC_9000;")


                        ElseIf IntPtr.Size = 8 Then
                            Tconnection = CreateObject("ADODB.Connection")
                            Tconnection.Open("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        ' This exit happens before any balance sheet is added. Ledgers already
                        ' appended stay on the voucher sheet.
                        Exit Sub
                    End Try
                    Dim TRecCnt As Integer = 1


                    Try

                        Ledger = Ledger.Replace(".", " ")
                        Ledger = Ledger.Replace(",", " ")
                    Catch ex As Exception

                    End Try
                    Try
                        Trecordset = CreateObject("ADODB.Recordset")
                        ' In ADO, cursor location 3 is client-side, cursor type 1 is keyset and
                        ' lock type 3 is optimistic. A client-side cursor keeps the records in
                        ' memory, so the QueryTable can read them after the connection is closed.
                        Trecordset.CursorLocation = 3
                        ' Single quotes in the raw list item are doubled for the SQL literal, so
                        ' O'Brien becomes 'O''Brien'. The dots and commas removed from Ledger
                        ' above do not reach this query.
                        Trecordset.Open("Select " & OB_Query & " from  Ledger Where $Name = '" & Item.ToString().Replace("'", "''") & "'", Tconnection, 1, 3)
                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        CloseAdoObject(Trecordset)
                        CloseAdoObject(Tconnection)

                        Exit Sub

                    End Try


                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try



                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                    Try
                        ' If a sheet named TrailBalance already exists, the rename throws. The
                        ' name then becomes "TrailBalance_" plus the current second, for example
                        ' "TrailBalance_37". TblName keeps the name actually used so the sheet can
                        ' be deleted later.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "TrailBalance"
                        TblName = "TrailBalance"
                    Catch ex As Exception
                        TblName = "TrailBalance_" & Now.Second
                        Globals.ThisAddIn.Application.ActiveSheet.Name = TblName

                    End Try

                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try

                    Dim LedQueryTable As Excel.QueryTable
                    ' A QueryTable fed by a recordset writes a row of field names and then the
                    ' records, starting at A1 of the temporary sheet.
                    LedQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Trecordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                    LedQueryTable.Refresh()

                    Try
                        Trecordset = CreateObject("ADODB.Recordset")
                        Trecordset.CursorLocation = 3
                        Trecordset.Open("Select " & CB_Query & " from  Ledger Where $Name ='" & Item.ToString().Replace("'", "''") & "'", Tconnection, 1, 3)
                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try

                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        CloseAdoObject(Trecordset)
                        CloseAdoObject(Tconnection)

                        Exit Sub

                    End Try

                    ' CBRecCnt is the first empty row, and the closing query's header lands there.
                    ' For example, header plus one opening row uses two rows, so CBRecCnt is 3,
                    ' the closing header goes to row 3 and its data to row 4.
                    Dim CBRecCnt As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                    LedQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Trecordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A" & CBRecCnt))
                    ' cDs is replaced by an empty DataSet here. The later Tables(0) check reads
                    ' whatever it holds after FrmResultsEarlyBinding returns True.
                    cDs = New DataSet
                    LedQueryTable.Refresh()

                    Tconnection.Close()
                    Tconnection = Nothing

                    Try
                        Dim OPDate As Date
                        Dim CLDate As Date
                        OPDate = StartDate1
                        CLDate = EndDate1
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.Cells(1, 1).select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                        ' Every "$" is removed from the header cells, from A1 to the last filled
                        ' cell on the right. A field name written with a leading "$" loses it.
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="",
                         LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                         MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Rows(CBRecCnt & ":" & CBRecCnt).select()
                        ' Deleting the closing query's header row moves its data up by one.
                        ' Continuing the earlier example, the closing row moves from 4 to 3, right
                        ' under the opening rows.
                        Globals.ThisAddIn.Application.Selection.entirerow.delete(Shift:=Excel.XlDirection.xlUp)

                        ' Rows above CBRecCnt are opening rows and get OPDate; the rest get
                        ' CLDate. In the example, row 2 gets OPDate and row 3 gets CLDate.
                        For TRecCnt = 2 To Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
                            If TRecCnt < CBRecCnt Then
                                Globals.ThisAddIn.Application.Cells(TRecCnt, 1).value = OPDate
                            Else
                                Globals.ThisAddIn.Application.Cells(TRecCnt, 1).value = CLDate
                            End If

                            Try
                                ' A positive balance goes to column G as a credit and F becomes 0.
                                ' Otherwise its absolute value goes to F as a debit and G becomes
                                ' 0. For example, -1500 gives F = 1500 and G = 0, and 2000 gives F
                                ' = 0 and G = 2000.
                                If Globals.ThisAddIn.Application.Cells(TRecCnt, 5).value > 0 Then
                                    Globals.ThisAddIn.Application.Cells(TRecCnt, 7).value = Globals.ThisAddIn.Application.Cells(TRecCnt, 5).value
                                    Globals.ThisAddIn.Application.Cells(TRecCnt, 6).value = 0
                                Else
                                    Globals.ThisAddIn.Application.Cells(TRecCnt, 7).value = 0
                                    Globals.ThisAddIn.Application.Cells(TRecCnt, 6).value = Math.Abs(Globals.ThisAddIn.Application.Cells(TRecCnt, 5).value)

                                End If
                            Catch ex As Exception

                            End Try

                        Next
                        ' The signed balance column is removed once it has been split, and an empty
                        ' column is inserted at C for the account, so Debit and Credit sit in F and G.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(5).EntireColumn.Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(3).EntireColumn.Insert()

                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Dim NewDate1 As String
                        NewDate1 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                        ' Replacing "$A$1" with "$A$2" drops the header row from the used range.
                        ' For example, "$A$1:$G$3" becomes "$A$2:$G$3", which is only the balance
                        ' rows.
                        NewDate1 = NewDate1.Replace("$A$1", "$A$2")
                        Globals.ThisAddIn.Application.ActiveSheet.range(NewDate1).select()

                        Try
                            With Globals.ThisAddIn.Application.ActiveSheet.Sort
                                .SortFields.Clear()
                                ' The key is the second column of the selection, the ledger name.
                                .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                                .SetRange(Globals.ThisAddIn.Application.Selection)
                                .Apply()

                            End With
                        Catch ex As Exception

                        End Try
                        Globals.ThisAddIn.Application.Cells(1, 1).select()
                        Globals.ThisAddIn.Application.ActiveSheet.range(NewDate1).select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Try
                            Globals.ThisAddIn.Application.Sheets("Vch_" & SheetFileName).Select()
                        Catch ex As Exception

                        End Try

                        ' The paste row is recomputed from the voucher sheet's used range. With a
                        ' header and 10 rows it is 12, so each ledger's balance rows land below
                        ' everything already on the sheet.
                        ExstDt = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A" & ExstDt & "").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Paste()
                        NewDate1 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                        NewDate1 = NewDate1.Replace("$A$1", "$A$2")
                        Globals.ThisAddIn.Application.ActiveSheet.range(NewDate1).select()
                        Try
                            With Globals.ThisAddIn.Application.ActiveSheet.Sort
                                .SortFields.Clear()
                                .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                                .SetRange(Globals.ThisAddIn.Application.Selection)
                                .Apply()

                            End With
                        Catch ex As Exception

                        End Try


                        Dim UsedRange1 As String = Globals.ThisAddIn.Application.ActiveSheet.usedRange.address
                        UsedRange1 = UsedRange1.Replace("$", "")

                        Dim Cell_Col() As String = UsedRange1.Split(":"c)

                        Try
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("Vch_" & SheetFileName).Sort.SortFields.Clear()
                            ' Sorting the whole sheet by date in A and then by column D keeps each
                            ' balance row among the voucher rows of the same date. Row 1 is
                            ' treated as a header.
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("Vch_" & SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues,
                                            Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("Vch_" & SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues,
                                            Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("Vch_" & SheetFileName).Sort
                                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                                .Header = Excel.XlYesNoGuess.xlYes
                                .MatchCase = False
                                .Orientation = Excel.Constants.xlTopToBottom
                                .SortMethod = Excel.XlSortMethod.xlPinYin
                                .Apply()

                            End With
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.Range("A2").Select()
                            Globals.ThisAddIn.Application.Selection.Copy()
                            Globals.ThisAddIn.Application.Range("A1:A1048576").Select()
                            ' Column A, header included, takes the number format of A2. The pasted
                            ' balance dates and the voucher dates then display the same way.
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = False
                            Globals.ThisAddIn.Application.Range("A2").Select()
                        Catch ex As Exception

                        End Try
                        ' The temporary balance sheet is deleted through TblName, which holds the
                        ' fallback name if the rename had to fall back.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TblName).delete()
                        Globals.ThisAddIn.Application.Sheets("Vch_" & SheetFileName).Select()
                        Globals.ThisAddIn.Application.Cells(1, 1).select()
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                            ' Column A and columns D to F are aligned right after the balance rows
                            ' are merged in.
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.Cells(1, 1).select()
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Catch ex As Exception

                        End Try

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"

                        Catch ex As Exception

                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    Catch ex As Exception
                        EndProgressBar()

                    End Try

                Catch ex As System.Exception
                    EndProgressBar()
                    CloseAdoObject(Trecordset)
                    CloseAdoObject(Tconnection)
                End Try

            Next
            Try
                GlobalVariable1.EndProgressBar()
                ' Del_EmpCol and HormoniseColName run on whichever sheet is active after the last
                ' ledger. On the normal path that is the voucher sheet.
                Del_EmpCol()
            Catch ex As Exception

            End Try

            Try
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception

            End Try

            Try

                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
        End Try
        Del_EmpCol()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Dim Str7 As String
        Try

            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()

            ' If row 1 has no "VchNumber" header, Find returns Nothing and Select throws, so only
            ' A1 is selected. Otherwise the value REMOVEALPHA derives from the found cell's
            ' address is used as both ends of a column range, and that column is set to General.
            Globals.ThisAddIn.Application.Selection.Find(What:="VchNumber", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas,
              LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False,
              SearchFormat:=False).Select()
            Str7 = Globals.ThisAddIn.Application.Selection.Address
            Str7 = GlobalVariable1.REMOVEALPHA(Str7)

            Globals.ThisAddIn.Application.ActiveSheet.Columns(Str7 & ":" & Str7).Select()
            Globals.ThisAddIn.Application.Selection.NumberFormat = "General"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        End Try
        Try


            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            STartProgressBar()
            Dim SheetFName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim STRs As String = ""
            Dim STR2Ts As String = ""

            Try
                For K = 1 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    Dim strcells As String

                    strcells = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, K).Value
                    Try
                        ' Each "." in a header is written as "#" in the query, and the exported
                        ' header row has "#" turned back into "." further down.
                        strcells = strcells.Replace(".", "#")
                    Catch ex As Exception

                    End Try

                    ' For a sheet "Vch_X" with headers Date and Ledger Name, this builds
                    ' "First([Vch_X$].[Date]) as [Date],First([Vch_X$].[Ledger Name]) as [Ledger
                    ' Name]". Grouping by every column and taking First of each gives one row per
                    ' distinct combination of values.
                    STRs = STRs & "First([" & SheetFName & "$].[" & strcells & "]) as [" & strcells & "],"

                    STR2Ts = STR2Ts & "[" & SheetFName & "$].[" & strcells & "],"


                Next

                ' The loop adds a comma after every item, so the last one is removed from both
                ' lists.
                STRs = STRs.TrimEnd(","c)
                STR2Ts = STR2Ts.TrimEnd(","c)

            Catch ex As Exception

            End Try
            GFName = "LedVch_Extract"
            ' The query is kept in gREQryStr before FrmResultsEarlyBinding runs.
            Dim SQLQry As String = "SELECT " & STRs & " FROM [" & SheetFName & "$] Group By " & STR2Ts & ""
            gREQryStr = SQLQry
            Dim SheetFileName1 As String = ""
            GlobalVariable1.s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

            Dim DisResults As New FrmNavigate

            With DisResults
                If FrmResultsEarlyBinding() Then

                    ' A True result with no rows in the first table of cDs ends the method. The
                    ' source sheet stays in place.
                    If cDs.Tables(0).Rows.Count = 0 Then

                        GlobalVariable1.EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    .LoadClassify()
                    .ExportToExcel()
                    SheetFileName1 = Globals.ThisAddIn.Application.ActiveSheet.Name

                End If
            End With

            Try
                ' The sheet the query read from is deleted, and the exported sheet takes its name.
                ' Code that later looks up SheetFName therefore finds the grouped result.
                Globals.ThisAddIn.Application.Sheets(SheetFName).Delete()
                Globals.ThisAddIn.Application.Sheets(SheetFileName1).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFName

                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Globals.ThisAddIn.Application.Range("A1").Select()

                Globals.ThisAddIn.Application.Rows("1:1").Select()

                Try
                    ' Only row 1 is searched, so "#" in data cells stays as it is.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#", Replacement:=".",
                        LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                        MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.Range("A1").Select()

            Catch ex As Exception
            End Try
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()

                Globals.ThisAddIn.Application.Selection.Find(What:="VchNumber", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas,
                 LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False,
                 SearchFormat:=False).Select()
                Dim Str8 As String
                Str8 = Globals.ThisAddIn.Application.Selection.Address
                Str8 = GlobalVariable1.REMOVEALPHA(Str8)

                Globals.ThisAddIn.Application.ActiveSheet.Columns(Str8 & ":" & Str8).Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "General"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            End Try

            EndProgressBar()

        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Dim Sheetnm As String

        Sheetnm = Globals.ThisAddIn.Application.ActiveSheet.Name
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Sheetnm).Sort.SortFields.Clear()
            ' The result is ordered by column A, then D, then E, then B, with row 1 treated as a
            ' header.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Sheetnm).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues,
                            Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Sheetnm).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues,
                            Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Sheetnm).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues,
                            Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Sheetnm).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("B2:B1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues,
                            Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Sheetnm).Sort
                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlTopToBottom
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()

            End With
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

        Load_CorrespondingLedgerName()

        Try
            ' The sheet name is read again because Load_CorrespondingLedgerName runs just before.
            ' This sort applies to whichever sheet is active afterwards, ordered by A, then C,
            ' then D.
            Dim SortSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SortSheetName).Sort.SortFields.Clear()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SortSheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues,
                            Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SortSheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("C2:C1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues,
                            Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SortSheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues,
                            Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SortSheetName).Sort
                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlTopToBottom
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()

            End With
        Catch ex As Exception

        End Try

        Try
            Dim CNarr As String = Nothing
            CNarr = Globals.ThisAddIn.Application.ActiveSheet.Name
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()

            ' The "Narration" column is deleted first on the active sheet and then on Sheetnm, and
            ' CNarr is selected again at the end. If either Find returns Nothing, Select throws
            ' and the rest of the block is skipped.
            Globals.ThisAddIn.Application.Selection.Find(What:="Narration", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas,
             LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False,
             SearchFormat:=False).Select()
            Dim Str5 As String
            Str5 = Globals.ThisAddIn.Application.Selection.Address
            Str5 = GlobalVariable1.REMOVEALPHA(Str5)

            Globals.ThisAddIn.Application.ActiveSheet.Columns(Str5 & ":" & Str5).EntireColumn.Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Globals.ThisAddIn.Application.Sheets(Sheetnm).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()

            Globals.ThisAddIn.Application.Selection.Find(What:="Narration", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas,
            LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False,
            SearchFormat:=False).Select()
            Dim Str6 As String
            Str6 = Globals.ThisAddIn.Application.Selection.Address
            Str6 = GlobalVariable1.REMOVEALPHA(Str6)

            Globals.ThisAddIn.Application.ActiveSheet.Columns(Str6 & ":" & Str6).EntireColumn.Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Globals.ThisAddIn.Application.Sheets(CNarr).Select()
        Catch ex As Exception

        End Try

        Del_EmpCol()

        ' CalculatingSumOfvalue runs on the active sheet after the narration columns are gone and
        ' empty columns are removed by Del_EmpCol.
        CalculatingSumOfvalue()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()


        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()


        GlobalVariable1.EndProgressBar()

    End Sub

    ''' <summary>
    ''' An ADO State of 0 means the object is closed, so Close is called only on open objects.
    ''' Nothing is ignored, and any error from Close is swallowed, so failure paths can call this on
    ''' a connection and a recordset in any state.
    ''' </summary>
    Private Sub CloseAdoObject(ByVal adoObject As Object)
        Try
            If adoObject IsNot Nothing AndAlso adoObject.State <> 0 Then adoObject.Close()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Refills Chlb_Columnar with the ledger names the ODBC query returns. The list is cleared
    ''' first, so when the connection or query fails the list stays empty and the caller's check
    ''' finds nothing selected.
    ''' </summary>
    Private Sub Col_LoadLedger()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Chlb_Columnar.Items.Clear()
        Try

            ' The connection starts as a new empty OdbcConnection and is replaced by one with the
            ' DSN for the process bitness.
            Dim TY_Connection1 As New System.Data.Odbc.OdbcConnection


            Dim TY_DataTable1 As New System.Data.DataTable

            Try
                If IntPtr.Size = 4 Then
                    TY_Connection1 = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    TY_Connection1 = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim TY_Query1 As String

            TY_Query1 = "Select $Name as [Name] From  LedgerUnderExpensesGroup"


            ' Open throws if the DSN cannot be reached. The outer catch then swallows it and the
            ' list stays empty.
            TY_Connection1.Open()
            Dim TY_Adapter1 As New System.Data.Odbc.OdbcDataAdapter(TY_Query1, TY_Connection1)
            TY_Adapter1.Fill(TY_DataTable1)
            TY_Connection1.Close()
            For Each ROW As DataRow In TY_DataTable1.Rows
                ' An entry that compares equal to Nothing is skipped; in VB this is also True for
                ' an empty string. Names containing "Profit & Loss A/c" are skipped as well, and
                ' every other name is added in query order.
                If ROW(0) = Nothing Then
                    GoTo A
                Else
                    If ROW(0).ToString.Contains("Profit & Loss A/c") Then
                        GoTo A
                    End If
                    Chlb_Columnar.Items.Add(ROW(0))
                End If

' The label sits just before Next, so GoTo A moves on to the next row without adding the current
' one.
A:
            Next

        Catch EX As Exception
        End Try
        EndProgressBar()
    End Sub

End Class
