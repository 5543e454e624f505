' Gathers, for an audit, the vouchers that touch a cash ledger and writes them to a new worksheet.
' For each name in Ary_IncomeReceivedCash4Ledgers it escapes the name into the request in
' GlobalVariable1.RequestXML, takes the string from Response_TallyRequest as that ledger's XML
' reply, puts accented letters back into it, strips encoded line breaks and control character 5,
' and parses it with XmlDocument. Each VOUCHER becomes one DGV_CashDetails row per ledger entry,
' and its rows are removed again when no entry name contains "cash". Rows from all ledgers build
' up in the one grid, so it is cleared before the loop. Afterwards the amount cells are reduced to
' digits and dots, the grid reaches the sheet through the clipboard, and the sheet is formatted.
Imports System.IO
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports WINCER_PF
Imports WINCER_GRD

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each ledger in Ary_IncomeReceivedCash4Ledgers, this requests that ledger's vouchers,
    ''' keeps those with any ledger containing "cash" and lists one grid row per ledger entry. The
    ''' grid is then written to a new sheet, or a "No Records Found" sheet if it is empty.
    ''' </summary>
    Private Sub IncomeReceivedCash()
        Call GC.Collect()

        ' ScreenUpdating is set back to True only on the connection-error exit and in the outer
        ' Catch, and DisplayAlerts only in the outer Catch. The normal and no-records paths leave
        ' both as they are set here.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The data source is cleared first because Rows.Clear throws on a DataGridView that is
        ' bound to a data source.
        DGV_CashDetails.DataSource = Nothing
        ' Every ledger appends to this grid, so clearing it here keeps rows from an earlier run
        ' out of the sheet. The voucher removal further down also relies on each voucher's rows
        ' sitting at the bottom of the grid.
        DGV_CashDetails.Rows.Clear()

        ' An exception that escapes every inner Try ends the whole run here. The Catch at the end
        ' restores screen updating and alerts, and the EmpRow call after it still runs.
        Try
            ' The bar is started once for the run, but EndProgressBar is called inside the loop
            ' for every ledger. It is therefore already ended while the first ledger's vouchers
            ' are parsed.
            Call GlobalVariable1.StartProgressBar1()
            ' Result_Receipt lives outside the loop and is set to Nothing before each request, so
            ' a reply from one ledger cannot be reused for the next.
            Dim Result_Receipt As String = Nothing
            Call GC.Collect()
            GlobalVariable1.RequestXML = Nothing
            ' Each item is turned into text with ToString and handled end to end (escaping,
            ' request, reply and grid rows) before the next one is requested. An empty list goes
            ' straight to the no-records sheet.
            For Each item As Object In Ary_IncomeReceivedCash4Ledgers
                ' Ledger is a field of the form, not a local, so after the loop it still holds the
                ' last name in its escaped request form.
                Ledger = item.ToString
                ' Each check below runs in turn, so every listed character found is rewritten. The
                ' name is spliced into the request XML, so a bare "&" or "<" would make it malformed.
                If Ledger.Contains("&") Then
                    Try
                        ' The ampersand is escaped before any other step, because the later steps
                        ' add references that begin with "&". If it were escaped after them, "Â"
                        ' would end up as "&amp;#194;" instead of "&#194;".
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' Replace leaves the text unchanged when "<" is absent, so no Contains check is
                ' needed. ">" and "'" are left alone, because inside element text they do not
                ' break the XML.
                Ledger = Ledger.Replace("<", "&lt;")
                If Ledger.Contains("""") Then
                    Try
                        ' Quotes are stripped because the request wraps the name in double quotes
                        ' inside CHILDOF; an inner quote would end that value early.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Â") Then
                    Try
                        ' Each accented letter becomes its XML numeric character reference, for
                        ' example "Â" becomes "&#194;". The reply-side chain below looks for that
                        ' reference in Ledger to decide which letter to put back.
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception
                    End Try
                End If
                ' Each letter check below has the same shape and touches only its own letter, so
                ' their order among themselves does not change the result. A name holding several
                ' of these letters gets each one escaped.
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
                ' The small letters follow the capitals. For the Latin-1 letters the small
                ' letter's reference is 32 above the capital's, as with 194 and 226. For the
                ' others it is 1 above, as with 264 and 265.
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
                ' Only an exception from building the request or from Response_TallyRequest
                ' reaches the Catch below, because the reply patching and HttpReplace each swallow
                ' their own errors. That Catch stops the whole run, not just this ledger.
                Try
                    ' Both options build the same request. If neither is checked, RequestXML keeps
                    ' its earlier value: Nothing for the first ledger, otherwise the previous
                    ' ledger's request. The period runs from 1 April of gReMinVal to 31 March of
                    ' gReMaxVal in dd/MM/yyyy form. For example, 2023 and 2024 give 01/04/2023 to
                    ' 31/03/2024.
                    If Rb_TallyGateway.Checked = True Then
                        ' The period and the escaped ledger name are the only parts that change
                        ' from one ledger to the next. The dates and the name sit inside literal
                        ' double quotes within their elements.
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" & GlobalVariable1.gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & GlobalVariable1.gReMaxVal & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        ' This string matches the one above character for character, so any change
                        ' to the request must be made in both branches.
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" & GlobalVariable1.gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & GlobalVariable1.gReMaxVal & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                    Result_Receipt = Nothing
                    ' Response_TallyRequest takes no arguments, so the request has to be in
                    ' GlobalVariable1.RequestXML before this call. The returned string is treated
                    ' as the XML reply for this ledger.
                    Result_Receipt = GlobalVariable1.Response_TallyRequest()
                    Try
                        If Ledger.Contains("&#194;") Then
                            Try
                                ' The replacement runs over the whole reply, so every "?" in it
                                ' becomes the letter, not only the ones in the ledger name.
                                Result_Receipt = Result_Receipt.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                Result_Receipt = Result_Receipt.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                Result_Receipt = Result_Receipt.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ' With no escaped letter in the name, every "?" in the reply is
                            ' dropped. A reply of Nothing throws here and the outer Try ignores
                            ' it, leaving Result_Receipt as Nothing for the check below.
                            Result_Receipt = Result_Receipt.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' A failure in HttpReplace is ignored here, so it cannot reach the
                        ' connection-error Catch and stop the run.
                        Call GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    Call GlobalVariable1.EndProgressBar()
                    ' Rows already added for earlier ledgers stay in the grid but are never
                    ' written to a sheet, because the method returns before the sheet is built.
                    ' The remaining ledgers are not requested.
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    ' This call sits outside the connection-error Try, so it runs for every ledger
                    ' that got this far, and any failure in it is ignored.
                    Call GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try

                Call GlobalVariable1.EndProgressBar()
                ' The message shows the name in its escaped request form, for example "A &amp; B"
                ' rather than "A & B".
                Call processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' Comparing a String to Nothing in VB is also true for "". An empty or missing
                ' reply skips this ledger and moves on to the next one.
                If Result_Receipt = Nothing Then
                    Call GlobalVariable1.EndProgressBar()
                    ' Rows from earlier ledgers are kept, and the next ledger resets
                    ' Result_Receipt before its own request.
                    Continue For
                End If

                Try
                    Dim input As String = Result_Receipt
                    ' The encoded carriage returns, line feeds and "&quot;" entities are removed
                    ' before parsing. Narrations therefore lose their line breaks, and quote marks
                    ' disappear from every text value.
                    Dim regex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' For example, an element holding "Line1&#13;&#10;Line2" becomes "Line1Line2",
                    ' with no space where the break was.
                    Dim result As String = regex.Replace(input, "")
                    ' If the regex step throws, the reply is kept unchanged and parsing still goes
                    ' ahead.
                    Result_Receipt = result
                Catch ex As Exception
                End Try

                Try
                    ' Character 5 is a control character that XML 1.0 does not allow in a
                    ' document. Left in, it would make XmlDocument.Load reject the reply.
                    Result_Receipt = Result_Receipt.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try

                ' Any exception in this block, including a failed fallback load, skips the
                ' remaining vouchers of this ledger only. Rows added before the failure stay in
                ' the grid.
                Try
                    ' A fresh XmlDocument is made for each ledger, so nothing from the previous
                    ' reply carries over.
                    Dim objXMLDoc As New System.Xml.XmlDocument
                    Try
                        ' If the reply does not parse as it stands, the fallback loads test_Db.XML
                        ' under pfFolderPath, after GetNewXMLFile has been given the reply. If
                        ' that load also throws, the outer Catch skips every voucher of this
                        ' ledger.
                        objXMLDoc.Load(New IO.StringReader(Result_Receipt))
                    Catch ex As Exception
                        ' GetNewXMLFile receives the reply after the regex and character 5
                        ' clean-up.
                        Call GetNewXMLFile(Result_Receipt)
                        ' This is the same path that is deleted near the end of the method, so the
                        ' file can remain between ledgers within one run.
                        objXMLDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' An absolute path that matches nothing returns an empty list rather than
                    ' throwing. A reply without DATA or COLLECTION therefore adds no rows for this
                    ' ledger.
                    Dim _outerNodesMaster As XmlNodeList = objXMLDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each singleNode As XmlNode In _outerNodesMaster
                        ' k counts the grid rows this voucher has added. The check at the end
                        ' removes exactly k rows from the bottom, which works only because this
                        ' voucher's rows are always the last ones added.
                        Dim k = 0
                        ' ar gathers the lower-cased names of every entry this voucher has, from
                        ' all three entry lists. It alone decides whether the voucher's rows are
                        ' kept.
                        Dim ar As New ArrayList
                        Dim TDate As String = ""
                        Dim TType As String = ""
                        Dim TNo As String = ""
                        ' ffVDate stays Nothing when DATE is missing or empty, so every row of
                        ' that voucher gets a blank date cell.
                        Dim ffVDate As Object = Nothing
                        ' The three reads share one Try. If DATE is missing, TType and TNo stay ""
                        ' even when their nodes exist; if VOUCHERTYPENAME is missing, TNo stays
                        ' "".
                        Try
                            ' SelectSingleNode gives Nothing for a missing child, so reading
                            ' InnerText throws at that point. That is how a missing node ends the
                            ' three reads early.
                            TDate = singleNode.SelectSingleNode("DATE").InnerText
                            TType = singleNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            TNo = singleNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                            GC.Collect()
                        End Try

                        Try
                            If TDate Is Nothing Or TDate = "" Then
                            Else
                                ' DATE arrives as yyyyMMdd. For example, "20230415" is first
                                ' checked with CDate as "15/04/2023", then replaced by the text
                                ' "15 <month name> 2023". The cell therefore always gets text, not
                                ' a Date.
                                ffVDate = CDate($"{TDate.Substring(6, 2)}/{TDate.Substring(4, 2)}/{TDate.Substring(0, 4)}")
                                ' Whether the CDate check above succeeds or throws, ffVDate ends
                                ' up as this same text, because the Catch builds it again. Only a
                                ' DATE shorter than eight characters changes the outcome.
                                ' getMonthName is given the two-digit month, such as "04".
                                ffVDate = $"{TDate.Substring(6, 2)} {getMonthName(TDate.Substring(4, 2))} {TDate.Substring(0, 4)}"
                            End If
                        Catch ex As Exception
                            ' If TDate is shorter than eight characters, Substring throws here
                            ' inside the Catch. That exception reaches the Catch around the XML
                            ' work, and the remaining vouchers of this ledger are skipped.
                            ffVDate = $"{TDate.Substring(6, 2)} {getMonthName(TDate.Substring(4, 2))} {TDate.Substring(0, 4)}"
                        End Try

                        Try
                            ' The refresh and the column count run for every voucher and every
                            ' extra entry row. The count is needed before the first Rows.Add,
                            ' because a DataGridView with no columns cannot take rows.
                            DGV_CashDetails.Refresh()
                            ' Setting ColumnCount to the same value keeps the existing columns.
                            ' Columns are date, ledger, type, number, then debit in 4 and credit
                            ' in 5, matching the cells filled below.
                            DGV_CashDetails.ColumnCount = 6
                        Catch ex As Exception
                        End Try

                        ' The first row of a voucher carries its date, type and number. Each
                        ' further ledger entry adds a row that repeats them, so every row can be
                        ' read on its own in the sheet.
                        DGV_CashDetails.Rows.Add()
                        ' k is raised with every Rows.Add for this voucher, including this first
                        ' one, so the cash check can remove exactly these rows.
                        k += 1
                        ' RowCount - 1 is the row just added only while the grid shows no new-row
                        ' placeholder at the bottom, which is the case when AllowUserToAddRows is
                        ' off.
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = ffVDate
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = TType
                        ' Column 1 is left empty here and is filled by the first ledger entry
                        ' found. A voucher with no entries keeps it empty until the cash check
                        ' removes the row.
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = TNo

                        ' SelectNodes with a relative name looks only at direct children of this
                        ' VOUCHER.
                        Dim _outerNodes As XmlNodeList = singleNode.SelectNodes("LEDGERENTRIES.LIST")
                        ' ctr is shared across all three entry lists, so only the very first entry
                        ' of the voucher, from whichever list has one, fills the row already
                        ' added. Every later entry adds its own row.
                        Dim ctr = 0
                        For Each _outerXmlElement As XmlNode In _outerNodes
                            ' ctr is 0 only for the first entry of the voucher, so this branch
                            ' fills the row added above instead of adding another.
                            If ctr = 0 Then
                                Dim ff As String = ""
                                Dim ffAmt As String = ""
                                Try
                                    ' A missing LEDGERNAME leaves ff as "" and adds nothing to ar,
                                    ' and it also stops AMOUNT from being read. A missing AMOUNT
                                    ' leaves ffAmt as "", which lands in column 5.
                                    ff = _outerXmlElement.SelectSingleNode("LEDGERNAME").InnerText
                                    ' LCase is only for the cash test; the cell below gets the
                                    ' name as received.
                                    ar.Add(LCase(ff))
                                    ffAmt = _outerXmlElement.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = ff
                                ' Negative amounts go to column 4 with the sign removed, and
                                ' others to column 5. In the "=" form only the text after the
                                ' first "=" is kept. For example, "... = -₹ 1500.00" leaves "
                                ' 1500.00" and "... = ₹ 1500.00" leaves "1500.00". Any remaining
                                ' spaces or separators are removed by the clean-up after the loop.
                                If ffAmt.Contains("-") Then
                                    ' Contains("-") looks anywhere in the text, so a hyphen
                                    ' anywhere in the value sends it to column 4.
                                    If ffAmt.Contains("=") Then
                                        Dim ffamtt As String() = ffAmt.Split("=")
                                        ' Split("=") cuts at every "=", and index 1 is the text
                                        ' between the first and second one. A value that ends in
                                        ' "=" leaves index 1 as "".
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ffamtt(1).Replace("-₹ ", "")
                                    Else
                                        ' For example, "-1500.00" is stored in column 4 as
                                        ' "1500.00".
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ffAmt.Replace("-", "")
                                    End If
                                Else
                                    If ffAmt.Contains("=") Then
                                        Dim ffamtt As String() = ffAmt.Split("=")
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ffamtt(1).Replace(" ₹ ", "")
                                    Else
                                        ' For example, "1500.00" is stored unchanged in column 5.
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ffAmt
                                    End If
                                End If
                            Else
                                Try
                                    DGV_CashDetails.Refresh()
                                    DGV_CashDetails.ColumnCount = 6
                                Catch ex As Exception
                                End Try

                                ' Every entry after the first gets its own new row, and its date,
                                ' type and number are copied from the voucher values read above.
                                DGV_CashDetails.Rows.Add()
                                k += 1
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = ffVDate
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = TType
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = TNo

                                ' From here the code repeats the first-entry branch on the new
                                ' row. The amount rules appear six times in this method, twice for
                                ' each of the three entry lists, and a change must be made in all
                                ' of them.
                                Dim ff As String = ""
                                Dim ffAmt As String = ""
                                Try
                                    ff = _outerXmlElement.SelectSingleNode("LEDGERNAME").InnerText
                                    ar.Add(LCase(ff))
                                    ffAmt = _outerXmlElement.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = ff
                                If ffAmt.Contains("-") Then
                                    If ffAmt.Contains("=") Then
                                        Dim ffamtt As String() = ffAmt.Split("=")
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ffamtt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ffAmt.Replace("-", "")
                                    End If
                                Else
                                    If ffAmt.Contains("=") Then
                                        Dim ffamtt As String() = ffAmt.Split("=")
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ffamtt(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ffAmt
                                    End If
                                End If
                            End If
                            ' ctr is not reset between the lists, so its count carries into the
                            ' two lists read next.
                            ctr += 1
                        Next

                        Try
                            ' These entries are handled the same way as LEDGERENTRIES.LIST. A
                            ' voucher that has entries in both lists gets a row for each.
                            Dim _outerNodesSub As XmlNodeList = singleNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each _outerXmlElementSub As XmlNode In _outerNodesSub
                                ' ctr is still 0 here only when the voucher had no
                                ' LEDGERENTRIES.LIST, in which case the first entry of this list
                                ' fills the voucher's first row.
                                If ctr = 0 Then
                                    Dim ff As String = ""
                                    Dim ffAmt As String = ""
                                    Try
                                        ff = _outerXmlElementSub.SelectSingleNode("LEDGERNAME").InnerText
                                        ar.Add(LCase(ff))
                                        ffAmt = _outerXmlElementSub.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = ff
                                    If ffAmt.Contains("-") Then
                                        If ffAmt.Contains("=") Then
                                            Dim ffamtt As String() = ffAmt.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ffamtt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ffAmt.Replace("-", "")
                                        End If
                                    Else
                                        If ffAmt.Contains("=") Then
                                            Dim ffamtt As String() = ffAmt.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ffamtt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ffAmt
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try

                                    ' Rows added here count toward k like the ones above, so the
                                    ' cash check removes them together.
                                    DGV_CashDetails.Rows.Add()
                                    k += 1
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = ffVDate
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = TType
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = TNo

                                    Dim ff As String = ""
                                    Dim ffAmt As String = ""
                                    Try
                                        ff = _outerXmlElementSub.SelectSingleNode("LEDGERNAME").InnerText
                                        ar.Add(LCase(ff))
                                        ffAmt = _outerXmlElementSub.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = ff
                                    If ffAmt.Contains("-") Then
                                        If ffAmt.Contains("=") Then
                                            Dim ffamtt As String() = ffAmt.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ffamtt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ffAmt.Replace("-", "")
                                        End If
                                    Else
                                        If ffAmt.Contains("=") Then
                                            Dim ffamtt As String() = ffAmt.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ffamtt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ffAmt
                                        End If
                                    End If
                                End If
                                ctr += 1
                            Next
                        Catch ex As Exception
                        End Try

                        Try
                            ' Inventory vouchers carry their ledger lines under each inventory
                            ' entry's accounting allocations. These rows count toward k and ar
                            ' like the others.
                            Dim _outerNodess As XmlNodeList = singleNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            ' The path picks ACCOUNTINGALLOCATIONS.LIST under every
                            ' ALLINVENTORYENTRIES.LIST of this voucher, in document order.
                            For Each _outerXmlElements As XmlNode In _outerNodess
                                ' ctr is 0 here only if both earlier lists were empty for this
                                ' voucher.
                                If ctr = 0 Then
                                    Dim ff As String = ""
                                    Dim ffAmt As String = ""
                                    Try
                                        ff = _outerXmlElements.SelectSingleNode("LEDGERNAME").InnerText
                                        ar.Add(LCase(ff))
                                        ffAmt = _outerXmlElements.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = ff
                                    If ffAmt.Contains("-") Then
                                        If ffAmt.Contains("=") Then
                                            Dim ffamtt As String() = ffAmt.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ffamtt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ffAmt.Replace("-", "")
                                        End If
                                    Else
                                        If ffAmt.Contains("=") Then
                                            Dim ffamtt As String() = ffAmt.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ffamtt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ffAmt
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try

                                    DGV_CashDetails.Rows.Add()
                                    k += 1
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = ffVDate
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = TType
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = TNo

                                    Dim ff As String = ""
                                    Dim ffAmt As String = ""
                                    Try
                                        ff = _outerXmlElements.SelectSingleNode("LEDGERNAME").InnerText
                                        ar.Add(LCase(ff))
                                        ffAmt = _outerXmlElements.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = ff
                                    If ffAmt.Contains("-") Then
                                        If ffAmt.Contains("=") Then
                                            Dim ffamtt As String() = ffAmt.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ffamtt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = ffAmt.Replace("-", "")
                                        End If
                                    Else
                                        If ffAmt.Contains("=") Then
                                            Dim ffamtt As String() = ffAmt.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ffamtt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = ffAmt
                                        End If
                                    End If
                                End If
                                ctr += 1
                            Next
                        Catch ex As Exception
                        End Try

                        Try
                            ' A voucher is kept only if some ledger name contains "cash". Names
                            ' are lower-cased, so "Cash", "CASH" and "Petty Cash" all match, as
                            ' does any name that merely contains the word. A voucher with no
                            ' entries at all has an empty list, so its single row is removed.
                            Dim ssd = ar.ToArray.Any(Function(x) x.ToString.Contains("cash"))
                            ' For example, entries "Sales" and "Cash" give ar the values "sales"
                            ' and "cash", k is 2 and both rows stay. Entries "Sales" and "Bank"
                            ' remove both rows. A name that failed to read adds nothing to ar, so
                            ' it never counts as cash.
                            If ssd = True Then
                            Else
                                For i As Integer = 1 To k
                                    ' Each pass removes the current last row. This voucher's rows
                                    ' were added last, so k passes take away exactly those rows.
                                    DGV_CashDetails.Rows.RemoveAt(DGV_CashDetails.Rows.Count - 1)
                                Next
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                End Try

            Next
            Try
                ' The clean-up keeps only "." (code 46) and the digits 0 to 9 (codes 48 to 57).
                ' Signs, commas, currency symbols, spaces and letters are all removed. For
                ' example, " 1,500.00" becomes "1500.00". Amounts in both columns are therefore
                ' never negative.
                For i As Integer = 0 To DGV_CashDetails.Rows.Count - 1
                    ' A cell that was never filled stays Nothing and is skipped, so a debit-only
                    ' row keeps an empty credit cell, and the reverse.
                    If DGV_CashDetails.Rows(i).Cells(4).Value IsNot Nothing Then
                        DGV_CashDetails.Rows(i).Cells(4).Value = DGV_CashDetails.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        ' Value is an Object holding text here, and the assignment turns it into a
                        ' String.
                        Dim b As String = DGV_CashDetails.Rows(i).Cells(4).Value
                        ' b = Nothing is also true for "", so an empty amount passes through
                        ' unchanged.
                        If b = Nothing Then
                        Else
                            Dim stringInput As String = b
                            ' The loop walks stringInput, a fixed copy, while b shrinks. Replace
                            ' removes every occurrence of a rejected character at once, so later
                            ' repeats of that character find nothing left to remove.
                            For Each character As Char In stringInput
                                ' Convert.ToInt32 gives the UTF-16 code of the character, so "₹"
                                ' (8377) and a comma (44) fall outside the kept codes and are
                                ' removed.
                                Dim asciiCode As Integer = Convert.ToInt32(character)
                                If asciiCode = 46 OrElse
                                    asciiCode >= 48 AndAlso asciiCode <= 57 Then
                                Else
                                    b = b.Replace(character, String.Empty)
                                End If
                            Next
                        End If
                        ' The cleaned text, such as "1500.00", replaces the cell value as a
                        ' String.
                        DGV_CashDetails.Rows(i).Cells(4).Value = b
                    End If
                    ' Column 5 gets the same clean-up without the separate "-" step; the character
                    ' loop removes "-" anyway.
                    If DGV_CashDetails.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim d As String = DGV_CashDetails.Rows(i).Cells(5).Value
                        If d = Nothing Then
                        Else
                            Dim stringInput As String = d
                            For Each character As Char In stringInput
                                Dim asciiCode As Integer = Convert.ToInt32(character)
                                If asciiCode = 46 OrElse
                                    asciiCode >= 48 AndAlso asciiCode <= 57 Then
                                Else
                                    d = d.Replace(character, String.Empty)
                                End If
                            Next
                        End If
                        DGV_CashDetails.Rows(i).Cells(5).Value = d
                    End If
                Next
            Catch ex As Exception
            End Try

            ' These alignments change only how the form's grid displays. The sheet's alignment is
            ' set separately after the paste.
            DGV_CashDetails.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_CashDetails.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' An empty grid still produces a new sheet, holding only the "No Records Found" note.
            If DGV_CashDetails.RowCount = 0 Then
                Call GlobalVariable1.EndProgressBar()
                Try
                    ' Passing an empty first argument and the active sheet as the second adds the
                    ' new sheet after it. Excel makes the added sheet active, which the
                    ' ActiveSheet calls below rely on.
                    Dim ExcelSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    ' GFName is passed to ListOfSheetNames, and the result, kept in the form field
                    ' SheetFileName, becomes the sheet name after "Vch_".
                    Dim TextFILEnameRA As String = GlobalVariable1.GFName
                    Try
                        ' A failed rename is ignored, for example a duplicate name or one longer
                        ' than Excel's 31 characters. In that case the sheet keeps Excel's default
                        ' name.
                        SheetFileName = GlobalVariable1.ListOfSheetNames(TextFILEnameRA)
                        Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                    Catch ex As Exception
                    End Try

                    ' The selection stays on the whole sheet, so the bold font below applies to
                    ' every cell, not only A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True

                    ' Autofit widens column A to fit the note.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                Catch ex As Exception
                End Try
                Exit Sub
            End If

            ' ExcelSheet and ActiveSheet refer to the same new sheet only while nothing else
            ' changes the active sheet. The rest of the formatting goes through ActiveSheet.
            Dim ExcelSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            ' For example, if ListOfSheetNames returns "Cash", the sheet is named "Vch_Cash".
            Dim TextFILEname As String = GlobalVariable1.GFName
            Try
                SheetFileName = GlobalVariable1.ListOfSheetNames(TextFILEname)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Try
                ' Delimiters runs before the paste, and any failure in it is ignored so the paste
                ' still goes ahead.
                Call GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            ' Headers go to row 1 and the data is pasted at A3, so row 2 stays blank.
            For i As Integer = 0 To DGV_CashDetails.Columns.Count - 1
                ' With the grid's six columns, the headers fill A1 to F1. Each HeaderText is
                ' written exactly as it is set on the grid.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_CashDetails.Columns(i).HeaderText.ToString
            Next

            With ExcelSheet
                ' The header row is bolded through ExcelSheet, which is the new sheet only as long
                ' as it is still the active one.
                .Range("A1").EntireRow.Font.Bold = True
            End With

            ' The grid is copied as tab-separated text without headers and put on the system
            ' clipboard, replacing whatever it held. Excel splits the tabs into columns when it
            ' pastes at A3.
            DGV_CashDetails.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            ' SelectAll takes every cell, so the copy holds all rows of every ledger in grid
            ' order.
            DGV_CashDetails.SelectAll()

            ' GetClipboardContent builds the copy from the selected cells. Its Unicode text form
            ' has tabs between cells and a line break between rows.
            Dim sd As String = DGV_CashDetails.GetClipboardContent().GetData(DataFormats.UnicodeText)
            ' Clipboard.SetText rejects an empty string. With at least one row of six cells the
            ' text holds tabs, so it is not empty here.
            Clipboard.SetText(sd, TextDataFormat.UnicodeText)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select
            ' The paste lands at A3, the cell selected just above, so data rows start on row 3.
            Globals.ThisAddIn.Application.ActiveSheet.Paste

            ' After the release, ExcelSheet is not used again; all later formatting goes through
            ' ActiveSheet.
            releaseObject1(ExcelSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' Top and left alignment cover the whole used range, header and data alike. The steps
            ' below then override parts of it.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            ' With row 2 selected, FreezePanes keeps row 1, the header row, in view.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            ' The header row is centred both ways, overriding the top-left alignment set for the
            ' used range.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            ' A second autofit runs after the header formatting, so the widths reflect the final
            ' content.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' After autofit, any used column wider than 80 is capped at 80 and wrapped, so long
            ' ledger names or narrations do not stretch the sheet.
            For bb As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, bb + 1).entirecolumn.select
                ' ColumnWidth is read from the selected column. A width over 80 is cut to 80, and
                ' wrapping is turned on for that column.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, bb + 1).entirecolumn.WrapText = True
                Else
                End If
                ' Selecting row 1 of the column leaves a single cell selected before the next
                ' pass.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, bb + 1).select
            Next

            Try
                ' This right-aligns column A, overriding the left alignment set just above.
                ' Columns D, E and F (number, debit, credit) are then right-aligned too.
                ' Application.Cells refers to the active sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 1).select

            Catch ex As Exception
            End Try

            Try
                ' Columns E and F hold the pasted debit and credit amounts.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                ' Comma is a built-in Excel style. Applied to whole columns, it formats the
                ' amounts in E and F as numbers with thousands separators.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Call GlobalVariable1.EndProgressBar()


            Try
                ' The temporary XML file from the fallback load is removed only on this path. The
                ' early exits and the no-records path leave it on disk.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    Try
                        ' A failed delete is ignored, so a locked file does not stop the remaining
                        ' steps.
                        System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try

            ' Unlike the calls around it, FreezeHeaderRow has no Try of its own. An exception from
            ' it goes to the outer Catch and skips the column-name step.
            Call GlobalVariable1.FreezeHeaderRow()

            Try
                ' Errors from HormoniseColName are ignored; it is the last step before A1 is
                ' selected.
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception
            End Try

            ' The run ends with A1 of the new sheet selected.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' Restoring both settings here lets Excel redraw and show alerts again after a
            ' failure.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

        Try
            ' EmpRow runs after a finished run or a caught failure, but not after the
            ' connection-error or no-records exits, since those leave the method
            ' directly.
            Call EmpRow()
        Catch ex As Exception
        End Try

    End Sub

End Class
