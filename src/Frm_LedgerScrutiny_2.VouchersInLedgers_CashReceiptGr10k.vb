' Builds one worksheet per ledger ticked in Chk_SelectLedger, listing that ledger's vouchers as
' returned in XML by GlobalVariable1.Response_TallyRequest. For each ledger, the name is escaped
' into a Ledger Vouchers export request left in GlobalVariable1.RequestXML, and the reply text is
' cleaned until an XmlDocument can load it. Elements under ENVELOPE are read into separate lists
' that are joined only by position, and the lists become rows of DGV_LedVch_Summary. The grid then
' goes through the clipboard onto a new sheet named after the ledger. That sheet is formatted and
' sorted, gets a running CumTotal column, and loses its opening and closing balance rows. The
' form-level fields Ledger, LedgerName1 and Validation, the clipboard and the active sheet are all
' reused for every ledger, and empty or failed replies jump straight to NextLedger.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Runtime.Remoting.Metadata
Imports System.Runtime.Remoting.Messaging
Imports System.Threading.Thread
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Reflection
Imports System.Xml
Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Takes no arguments and works only through form controls, form-level fields and
    ''' GlobalVariable1, so the ledger list, option buttons, date pickers and grid must be ready
    ''' before it is called. Most steps have their own empty Catch. An exception that escapes them
    ''' reaches the outer handler, which ends the loop for every remaining ledger without showing a
    ''' message.
    ''' </summary>
    Private Sub VouchersInLedgers_CashReceiptGr10k()

        ' Screen redraws and prompts stay off for the whole run because the method adds, deletes
        ' and renames many sheets. With DisplayAlerts off, ActiveSheet.Delete also goes through
        ' without asking for confirmation.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' The progress bar is started once here. EndProgressBar is then called at several
            ' points for each ledger, and once more after the outer Try.
            GlobalVariable1.StartProgressBar1()
            Dim RawXMLFile As String = Nothing
            ' RequestXML is reset only once, before the loop; each ledger writes its own request
            ' into it in the request step below.
            GlobalVariable1.RequestXML = Nothing
            For Each ChkLed As Object In Chk_SelectLedger.CheckedItems
                ' Ledger is a form-level field, not a local variable, so its escaped value is what
                ' the request, the progress message and the sheet-naming steps further down all
                ' see.
                Ledger = ChkLed.ToString
                ' Each check below runs in turn, so every listed character found is escaped. The
                ' "&" must become "&amp;" because the name is spliced into the XML request as
                ' element text.
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' &quot; and &amp; are the only two escapes reversed when the sheet name is later
                ' derived from Ledger; every character reference added below reaches the naming
                ' helpers unchanged.
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "&quot;")
                    Catch ex As Exception
                    End Try
                End If
                ' These replacements must run after the & step: if that step were moved below
                ' them, the & inside each inserted reference, such as &#194;, would be escaped
                ' again to &amp;#194; and the reference lookup on the reply would no longer match.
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
                ' Uppercase letters are handled first and lowercase letters after; each letter has
                ' its own decimal reference, so Ô becomes &#212; while ô becomes &#244;.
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

                ' NarrationReq2 is fixed to Yes and written into ExplodeNarrFlag in both request
                ' forms, so changing it changes the gateway request and the dated request alike.
                Dim NarrationReq2 As String = "Yes"
                Try
                    ' Only one request is built, checked in this order: Rb_TallyGateway sends no
                    ' date range, and Rb_Custom adds SVFROMDATE and SVTODATE. Both set ExplodeVNum
                    ' to Yes and ExplodeFlag to No, and the escaped Ledger goes into LEDGERNAME as
                    ' element text.
                    If Rb_TallyGateway.Checked = True Then
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET:ExplodeNarrFlag :""" & NarrationReq2 & """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        ' Each date is joined as day/month/year from the picker's integer parts
                        ' with no zero padding, so day 5 of month 3 is written as 5/3/ followed by
                        ' the year.
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD><ADD> SET:ExplodeNarrFlag :""" & NarrationReq2 & """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If


                    RawXMLFile = Nothing
                    ' Response_TallyRequest is called with no arguments right after RequestXML is
                    ' set, so the request reaches it through that shared field, and the whole
                    ' reply comes back as one string.
                    RawXMLFile = GlobalVariable1.Response_TallyRequest()
                    ' The escaped name decides how lost characters in the reply are restored. The
                    ' first reference found in Ledger, tested in the same order as the escaping,
                    ' picks one letter, and every ? and every U+FFFD replacement character in the
                    ' whole reply becomes that letter. Example: the name Hôtel was sent as
                    ' H&#244;tel, so H?tel in the reply reads Hôtel again. The swap covers the
                    ' whole reply, not only the ledger name, so a ? anywhere else in the text
                    ' changes too.
                    If Ledger.Contains("&#194;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "Â")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "Â")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#264;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "Ĉ")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "Ĉ")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#202;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "Ê")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "Ê")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#284;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "Ĝ")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "Ĝ")
                        Catch ex2 As Exception
                        End Try

                    ElseIf Ledger.Contains("&#292;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "Ĥ")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "Ĥ")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#206;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "Î")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "Î")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#308;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "Ĵ")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "Ĵ")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#212;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "Ô")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "Ô")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#348;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "Ŝ")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "Ŝ")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#219;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "Û")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "Û")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#372;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "Ŵ")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "Ŵ")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#374;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "Ŷ")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "Ŷ")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#7824;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "Ẑ")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "Ẑ")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#226;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "â")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "â")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#265;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "ĉ")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "ĉ")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#234;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "ê")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "ê")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#285;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "ĝ")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "ĝ")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#293;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "ĥ")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "ĥ")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#238;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "î")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "î")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#309;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "ĵ")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "ĵ")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#244;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "ô")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "ô")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#349;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "ŝ")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "ŝ")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#251;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "û")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "û")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#373;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "ŵ")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "ŵ")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#375;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "ŷ")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "ŷ")
                        Catch ex2 As Exception
                        End Try
                    ElseIf Ledger.Contains("&#7825;") Then
                        Try
                            RawXMLFile = RawXMLFile.Replace("?", "ẑ")
                        Catch ex As Exception
                        End Try
                        Try
                            RawXMLFile = RawXMLFile.Replace("�", "ẑ")
                        Catch ex2 As Exception
                        End Try
                    Else
                        ' When the name holds no escaped letter, every ? in the reply is deleted
                        ' instead and replacement characters are left alone. This line has no
                        ' inner Try, so a reply of Nothing throws here and ends up in the
                        ' no-response handler below.
                        RawXMLFile = RawXMLFile.Replace("?", "")
                    End If

                    ' An ENVELOPE with nothing inside means the ledger returned no data.
                    ' Validation is set to Yes and the ledger is skipped with no sheet made,
                    ' unlike the no-rows case further down, which still adds a No Records Found
                    ' sheet.
                    If RawXMLFile.Contains("<ENVELOPE></ENVELOPE>") Then
                        Validation = "Yes"
                        GoTo NextLedger
                    Else
                        Validation = "No"
                    End If
                    Try
                        ' HttpReplace takes no arguments and any failure in it is ignored; it runs
                        ' here inside the request Try and again just after it.
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' Any exception in the request block, such as a Nothing reply reaching Replace
                    ' or Contains, lands here. The progress bar stops, screen updating is switched
                    ' back on, a message box is shown, and the loop moves to the next ledger.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    GoTo NextLedger
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
                Dim Fulldata As String = Nothing
                Fulldata = RTxt_XML.Text
                Fulldata = RawXMLFile


                Clipboard.SetText(Fulldata)
                ' Worksheets.Add with an After sheet inserts the new sheet after the active one
                ' and makes it active. This is the sheet deleted a few steps below, once the
                ' clipboard has been cleared.
                Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Try
                    Try
                        ' CR and LF become spaces so the reply is a single line; the literal
                        ' patterns below contain only runs of spaces, so they could not match text
                        ' that still spans lines.
                        Fulldata = Fulldata.Replace(vbCr, " ")
                    Catch ex As Exception
                    End Try
                    Try
                        Fulldata = Fulldata.Replace(vbLf, " ")
                    Catch ex As Exception
                    End Try

                    ' Empty date elements are cut from the text, so the DSPVCHDATE node list,
                    ' whose count sets how many grid rows a ledger gets, does not include them.
                    If Fulldata.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                        Fulldata = Fulldata.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                    End If

                    If Fulldata.Contains("</DSPVCHCRAMT>") Then
                        ' An empty narration element is added after every credit amount. A voucher
                        ' whose reply has no narration still yields one VCHLEDNARREXPLOSION node,
                        ' which keeps the narration list in step with the amount lists.
                        Fulldata = Fulldata.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                    End If
                    ' Where the added empty element is followed, after exactly six spaces, by a
                    ' narration the reply already had, the added element is removed again, so that
                    ' voucher keeps only its own narration. With any other spacing, both elements
                    ' stay.
                    If Fulldata.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                        Fulldata = Fulldata.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                    End If

                Catch ex As Exception
                End Try
                RawXMLFile = Fulldata

                Try
                    ' Every double quote character in the reply is removed, and the text is
                    ' trimmed of leading and trailing white space before parsing.
                    RawXMLFile = RawXMLFile.Replace("""", "").Trim
                Catch ex As Exception
                End Try
                Try
                    ' The reply placed on the clipboard above is dropped here; the clipboard is
                    ' filled again later, only with the grid text for the paste.
                    Clipboard.Clear()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' The active sheet at this point is the one added above, and it is deleted
                    ' without a prompt because DisplayAlerts is off.
                    Globals.ThisAddIn.Application.ActiveSheet.Delete
                Catch ex As Exception
                End Try

                ' The progress bar is stopped before the extraction message is shown.
                GlobalVariable1.EndProgressBar()

                ' The message shows Ledger in its escaped form, so a ledger named A&B appears as
                ' A&amp;B.
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' In Visual Basic an empty string compares equal to vbNullString, so both an empty
                ' reply and a Nothing reply skip the regex step.
                If RawXMLFile = vbNullString Then
                    GlobalVariable1.EndProgressBar()
                Else

                    Try
                        Dim str As String = RawXMLFile
                        ' Removes encoded CR/LF pairs, lone CR or LF and &quot;. Narrations then
                        ' stay on one line when the grid is later copied to the clipboard as text,
                        ' where a line break would start a new sheet row.
                        Dim rgx As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                        Dim result As String
                        result = rgx.Replace(str, "")
                        RawXMLFile = result
                    Catch ex As Exception
                    End Try
                End If

                Try
                    ' Character code 5 is replaced with a space because XML 1.0 does not allow
                    ' that control character, and XmlDocument.Load would reject text containing
                    ' it.
                    RawXMLFile = RawXMLFile.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try

                ' The grid is emptied for every ledger, so the row count tested after parsing
                ' reflects only this ledger's reply.
                DGV_LedVch_Summary.Rows.Clear()

                Try
                    Dim XDoc As New XmlDocument()
                    Try
                        ' The text is parsed directly first. If that throws, GetNewXMLFile is
                        ' given the same text and the document is loaded from test_Db.XML under
                        ' pfFolderPath instead; that file is deleted near the end of the full
                        ' formatting branch. If the second load also throws, the outer handler
                        ' stops the progress bar, the grid stays empty, and a No Records Found
                        ' sheet follows.
                        XDoc.Load(New StringReader(RawXMLFile))
                    Catch ex As Exception
                        GetNewXMLFile(RawXMLFile)
                        XDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try


                    Try
                        RawXMLFile = RawXMLFile.Replace("&amp:", "&")
                    Catch ex As Exception
                    End Try

                    ' An absolute XPath of /ENVELOPE matches at most the root element. The loop
                    ' below therefore runs once when the root is ENVELOPE, and not at all
                    ' otherwise, in which case the grid stays empty.
                    Dim xmlnode As XmlNodeList = XDoc.DocumentElement.SelectNodes("/ENVELOPE")
                    Dim vchDate As String = Nothing
                    ' The lists are read separately and joined only by position: entry n of each
                    ' list is written to grid row n. A list that skips or gains an entry shifts
                    ' every later value of that field onto a neighbouring row. The lists are
                    ' declared inside the per-ledger block, so each ledger starts with empty ones.
                    Dim ary_vchDate As ArrayList = New ArrayList
                    Dim vchAccount As String = Nothing
                    Dim ary_vchAccount As ArrayList = New ArrayList
                    Dim vchType As String = Nothing
                    Dim ary_vchType As ArrayList = New ArrayList
                    Dim vchNumber As String = Nothing
                    Dim ary_vchNumber As ArrayList = New ArrayList
                    Dim vchDrAmt As String = Nothing
                    Dim ary_vchDrAmt As ArrayList = New ArrayList
                    Dim vchCrAmt As String = Nothing
                    Dim ary_vchCrAmt As ArrayList = New ArrayList
                    Dim vchNarration As String = Nothing
                    Dim ary_vchNarration As ArrayList = New ArrayList

                    For Each xRead2 As XmlNode In xmlnode
                        Dim EV_I As Integer = 0

                        ' SelectNodes with a bare element name matches only direct children, so
                        ' only DSPVCHDATE elements directly under ENVELOPE are read. The same
                        ' holds for every field below.
                        Dim xn_VchDate As XmlNodeList = xRead2.SelectNodes("DSPVCHDATE")
                        For Each xn4 As XmlNode In xn_VchDate
                            Try
                                If xn4.InnerText <> "" Then
                                    vchDate = xn4.InnerText
                                    ' Each non-empty date is stored wrapped as CDate('...') text;
                                    ' after the paste, the wrapper is stripped from column A with
                                    ' two Replace calls.
                                    vchDate = "CDate('" + vchDate + "')"
                                    ary_vchDate.Add(vchDate)

                                Else
                                    ' An empty date is not added to the list, yet its node still
                                    ' counts in xn_VchDate.Count, which decides how many rows are
                                    ' added.
                                    vchDate = "-"
                                End If

                            Catch ex As Exception
                            End Try
                        Next


                        Dim xn_VchAcc As XmlNodeList = xRead2.SelectNodes("DSPVCHLEDACCOUNT")
                        For Each xn4 As XmlNode In xn_VchAcc
                            Try
                                ' Account names are stored exactly as read, including empty text,
                                ' with no placeholder.
                                vchAccount = xn4.InnerText
                                ary_vchAccount.Add(vchAccount)
                            Catch ex As Exception
                            End Try
                        Next


                        Dim xn_VchType As XmlNodeList = xRead2.SelectNodes("DSPVCHTYPE")
                        For Each xn4 As XmlNode In xn_VchType
                            Try
                                ' An empty type is stored as -, not left blank. Rows whose column
                                ' C cell is blank are later deleted whole, so the dash keeps such
                                ' a row on the sheet.
                                If (xn4.InnerText <> "") Then
                                    vchType = xn4.InnerText
                                Else
                                    vchType = "-"
                                End If
                                ary_vchType.Add(vchType)
                            Catch ex As Exception
                            End Try
                        Next
                        Dim xn_VchNum As XmlNodeList = xRead2.SelectNodes("DSPEXPLVCHNUMBER")
                        For Each xn4 As XmlNode In xn_VchNum
                            Try
                                If (xn4.InnerText <> "") Then
                                    vchNumber = xn4.InnerText
                                    ' Drops the first six characters and then the last one.
                                    ' Example: "ABCDEF12X" gives "12X", then "12". The length used
                                    ' is taken after Trim. Text shorter than six characters
                                    ' throws, so nothing is added and later voucher numbers move
                                    ' up a row.
                                    vchNumber = vchNumber.Remove(0, 6)
                                    vchNumber = vchNumber.Trim.Remove(vchNumber.Trim.Length - 1)
                                Else
                                    vchNumber = "-"
                                End If
                                ary_vchNumber.Add(vchNumber)
                            Catch ex As Exception
                            End Try
                        Next

                        Dim xn_VchAmtDr As XmlNodeList = xRead2.SelectNodes("DSPVCHDRAMT")
                        For Each xn4 As XmlNode In xn_VchAmtDr
                            Try
                                vchDrAmt = xn4.InnerText
                                ' Every minus sign is removed from the debit amount, so -1,500.00
                                ' becomes 1,500.00; credit amounts are stored as sent.
                                vchDrAmt = vchDrAmt.Replace("-", "")
                                ary_vchDrAmt.Add(vchDrAmt)
                            Catch ex As Exception
                            End Try
                        Next

                        Dim xn_VchAmtCr As XmlNodeList = xRead2.SelectNodes("DSPVCHCRAMT")
                        For Each xn4 As XmlNode In xn_VchAmtCr
                            Try
                                vchCrAmt = xn4.InnerText
                                ary_vchCrAmt.Add(vchCrAmt)
                            Catch ex As Exception
                            End Try
                        Next
                        Try

                            Dim xn_VchNarration As XmlNodeList = xRead2.SelectNodes("VCHLEDNARREXPLOSION")
                            For Each xn4 As XmlNode In xn_VchNarration
                                Try
                                    ' These nodes include the empty ones added after each credit
                                    ' amount, and each of those becomes -.
                                    If (xn4.InnerText <> "") Then
                                        vchNarration = xn4.InnerText
                                    Else
                                        vchNarration = "-"
                                    End If
                                    ary_vchNarration.Add(vchNarration)
                                Catch ex As Exception

                                End Try
                            Next
                        Catch ex As Exception
                        End Try
                        ' One grid row is added per DSPVCHDATE node. Each cell is set in its own
                        ' Try, so when a list is shorter than the date count, the ArrayList index
                        ' throws and only that cell stays empty while the row is kept.
                        For EV_I = 0 To xn_VchDate.Count - 1
                            DGV_LedVch_Summary.Rows.Add()
                            Try
                                ' Cell indexes follow grid column order, and the paste starts at
                                ' column A, so cells 0 to 6 land in columns A to G of the sheet.
                                ' The debit and credit amounts in cells 4 and 5 thus reach E and
                                ' F, which the Comma style, sort and CumTotal steps read.
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = ary_vchDate(EV_I)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = ary_vchAccount(EV_I)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = ary_vchType(EV_I)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = ary_vchNumber(EV_I)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = ary_vchDrAmt(EV_I)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = ary_vchCrAmt(EV_I)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = ary_vchNarration(EV_I)
                            Catch ex As Exception
                            End Try
                            Try
                                ' The narration is written a second time, into cell 10.
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(10).Value = ary_vchNarration(EV_I)
                            Catch ex As Exception
                            End Try
                        Next
                    Next

                Catch ex As Exception
                    ' A failure anywhere in parsing or filling ends up here, and the grid keeps
                    ' whatever rows were added before the error.
                    GlobalVariable1.EndProgressBar()
                End Try

                ' With no rows, a sheet reading "No Records Found" is added and the jump to
                ' NextLedger moves on to the next checked ledger.
                If DGV_LedVch_Summary.RowCount = 0 Then
                    GlobalVariable1.EndProgressBar()
                    Dim newSheetName As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Try
                        ' Only the &amp; and &quot; escapes are reversed to build the sheet name;
                        ' references such as &#244; pass on unchanged to REMOVEALPHANUMERIC, and
                        ' spaces then become underscores.
                        LedgerName1 = Ledger.Replace("&amp;", "&").Replace("&quot;", """")
                        LedgerName1 = GlobalVariable1.REMOVEALPHANUMERIC(LedgerName1)
                        LedgerName1 = LedgerName1.Replace(" ", "_")
                        Try
                            ' Substring throws when the name is shorter than 31 characters, and
                            ' the catch then keeps the name whole. 31 is the longest sheet name
                            ' Excel accepts, so a 40-character name is cut to 31 while a
                            ' 12-character one stays as it is.
                            LedgerName1 = LedgerName1.Substring(0, 31)
                        Catch ex As Exception
                            LedgerName1 = LedgerName1
                        End Try
                        LedgerName1 = GlobalVariable1.RemoveSpecialCharacters(LedgerName1)

                        Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                    Catch ex As Exception
                        ' If the rename fails, for example because Excel already has a sheet with
                        ' that name, the name is rebuilt from its first 20 characters plus an
                        ' underscore and the current millisecond (0 to 999). If this second rename
                        ' also throws, the error leaves the ledger loop and ends the run for every
                        ' remaining ledger.
                        LedgerName1 = Ledger.Replace("&amp;", "&").Replace("&quot;", """")
                        LedgerName1 = GlobalVariable1.REMOVEALPHANUMERIC(LedgerName1)
                        LedgerName1 = LedgerName1.Replace(" ", "_")
                        Try
                            LedgerName1 = LedgerName1.Substring(0, 20)
                        Catch ex1 As Exception
                            LedgerName1 = LedgerName1
                        End Try
                        LedgerName1 = LedgerName1 & "_" & Now.Millisecond
                        LedgerName1 = GlobalVariable1.RemoveSpecialCharacters(LedgerName1)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                    End Try
                    ' The chosen name is recorded in Ary_PaymentAndReceiptShtNames, for a No
                    ' Records Found sheet as well as for a data sheet.
                    Ary_PaymentAndReceiptShtNames.Add(LedgerName1)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' The empty-ledger sheet gets only this bold note in A1, with no header row.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
                    GoTo NextLedger
                End If
                Globals.ThisAddIn.Application.ActiveWorkbook.Activate()
                Dim newSheet1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim GFSheetName As String = GlobalVariable1.GFName
                Try
                    ' Naming runs only if GlobalVariable1.ListOfSheetNames(GFName) returns without
                    ' throwing. If it throws, the sheet keeps Excel's default name and nothing is
                    ' added to Ary_PaymentAndReceiptShtNames. Unlike the empty-ledger path, a
                    ' failed fallback rename here is swallowed by this Try.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(GFSheetName)


                    Try
                        LedgerName1 = Ledger.Replace("&amp;", "&").Replace("&quot;", """")
                        LedgerName1 = GlobalVariable1.REMOVEALPHANUMERIC(LedgerName1)
                        LedgerName1 = LedgerName1.Replace(" ", "_")
                        Try
                            LedgerName1 = LedgerName1.Substring(0, 31)
                        Catch ex As Exception
                            LedgerName1 = LedgerName1
                        End Try
                        LedgerName1 = GlobalVariable1.RemoveSpecialCharacters(LedgerName1)

                        Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                    Catch ex As Exception
                        LedgerName1 = Ledger.Replace("&amp;", "&").Replace("&quot;", """")
                        LedgerName1 = GlobalVariable1.REMOVEALPHANUMERIC(LedgerName1)
                        LedgerName1 = LedgerName1.Replace(" ", "_")
                        Try
                            LedgerName1 = LedgerName1.Substring(0, 20)
                        Catch ex1 As Exception
                            LedgerName1 = LedgerName1
                        End Try
                        LedgerName1 = LedgerName1 & "_" & Now.Millisecond
                        LedgerName1 = GlobalVariable1.RemoveSpecialCharacters(LedgerName1)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                    End Try
                    Ary_PaymentAndReceiptShtNames.Add(LedgerName1)
                Catch ex As Exception
                End Try

                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try
                Dim SCN As Integer = 0
                ' Row 1 receives the grid's header texts, one per column, because the grid copy
                ' below leaves headers out.
                For SCN = 0 To DGV_LedVch_Summary.Columns.Count - 1     ' For Column Names
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, SCN + 1) = DGV_LedVch_Summary.Columns(SCN).HeaderText.ToString()
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' The grid is copied without headers as Unicode text, in which cells are
                    ' tab-separated and rows are on separate lines, and pasted from A2. SelectAll
                    ' is needed because GetClipboardContent copies only selected cells. The target
                    ' ends at row RowCount + 1 because row 1 holds the headers, so 50 grid rows
                    ' fill rows 2 to 51.
                    DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_LedVch_Summary.SelectAll()
                    Dim clipboardString As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(clipboardString, TextDataFormat.UnicodeText)
                    .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, misValue).Select()
                    .Paste()
                    System.Windows.Forms.Clipboard.Clear()
                End With

                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Alignment is set for the whole used range first; row 1 is then centred and
                ' bolded, so the headers stand apart from the data.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Selecting row 2 before turning on FreezePanes freezes the rows above it, keeping
                ' the header row in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Dim col As Object
                ' Each used column that is still wider than 80 after AutoFit is capped at 80 and
                ' set to wrap, so long text breaks across lines rather than widening the column.
                For col = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select
                Next
                ' Both branches strip the CDate(' and ') wrapper from column A; only the second
                ' goes on to align, style, sort and delete the temporary XML file.
                If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                    Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                        Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Catch ex As Exception
                    End Try
                Else
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                    ' Removing CDate(' and then ') from column A leaves the bare date text that
                    ' was wrapped while the reply was being read.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Try
                        GlobalVariable1.HormoniseColName()
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' AutoFilter with no arguments toggles the filter on the region around A1.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        ' Column A is aligned right, B and C left, D to F right, and G and H left.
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
                        ' Columns E and F, which hold the debit and credit amounts at this point,
                        ' get Excel's built-in Comma number style.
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
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        ' Rows are sorted by column A and then column E, both ascending, across
                        ' the whole sheet with row 1 treated as a header. The worksheet is looked
                        ' up by LedgerName1, so if no sheet has that name the lookup throws and
                        ' the sort is skipped.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                            .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                            .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                            .MatchCase = False
                            .Orientation = Microsoft.Office.Interop.Excel.Constants.xlTopToBottom
                            .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                            .Apply()
                        End With
                    Catch ex As Exception
                    End Try
                    Try
                        ' The test_Db.XML file written on the fallback parse is removed here, and
                        ' only in this branch.
                        If File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                            File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                        End If
                    Catch ex As Exception
                    End Try
                End If
                Try
                    ' Every row whose column C cell is blank is deleted. SpecialCells throws when
                    ' column C has no blank cell, and the Try then leaves all rows in place.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Try
                    GlobalVariable1.HormoniseColName()
                Catch ex As Exception
                End Try

                GlobalVariable1.FreezeHeaderRow()
                Try
                    Delete_EmptyColumns()
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' Each AutoFilter call toggles the filter, so the pair ends in the state it
                    ' started in, reapplied to the current data region.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try
                Try
                    Dim ShtNm3 As String
                    Dim ENR3 As Integer
                    Dim ENA3 As String
                    ShtNm3 = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ENR3 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    ' UsedRange.Address such as $A$1:$J$51 loses its dollar signs and is split at
                    ' the colon, leaving J51 as the far corner of the selection. A single-cell
                    ' used range has no colon, so indexing the second part throws and the sort
                    ' below is skipped.
                    ENA3 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                    ENA3 = ENA3.Replace("$", "")
                    Dim CellAdd1() As String = ENA3.Split(":")
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & CellAdd1(1).ToString).Select()

                    ' A second sort, by column A and then column D, runs through the sheet's
                    ' AutoFilter; without a filter on the sheet this throws and the sort is
                    ' skipped.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtNm3 & "").AutoFilter.Sort.SortFields.Clear()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtNm3 & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & ENR3), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtNm3 & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & ENR3), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtNm3 & "").AutoFilter.Sort
                        .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Microsoft.Office.Interop.Excel.Constants.xlTopToBottom
                        .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' GRR is the used row count taken before the OB and CB rows are moved; it marks
                ' both where the CB row is placed and where it is labelled.
                Dim GRR As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                        ' Find searches column C for a cell whose whole text is OB; if none
                        ' exists, Find returns Nothing, Select throws, and the row stays where it
                        ' is. The found cell's address passes through REMOVENUMERICAadhar and the
                        ' result is used as a row number: 2 means the OB row already sits right
                        ' under the header, and any other row is cut and inserted at row 2.
                        Globals.ThisAddIn.Application.Selection.Find(What:="OB", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, _
                            SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                        Dim OBR3 As String = Globals.ThisAddIn.Application.Selection.Address
                        OBR3 = GlobalVariable1.REMOVENUMERICAadhar(OBR3)
                        If OBR3 = "2" Then
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(OBR3 & ":" & OBR3).Select()
                            Globals.ThisAddIn.Application.Selection.Cut()
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()
                            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown)
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                        ' The CB row is found the same way, cut, and inserted at row GRR + 1, just
                        ' past the last used row, which moves it to the bottom of the data where
                        ' the next step labels row GRR.
                        Globals.ThisAddIn.Application.Selection.Find(What:="CB", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, _
                            SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                        Dim Re3Cell As String = Globals.ThisAddIn.Application.Selection.Address
                        Re3Cell = GlobalVariable1.REMOVENUMERICAadhar(Re3Cell)
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(Re3Cell & ":" & Re3Cell).Select()
                        Globals.ThisAddIn.Application.Selection.Cut()
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(GRR + 1 & ":" & GRR + 1).Select()
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try

                    Try
                        ' The OB and CB rows get their labels in column B, and their G and H cells
                        ' are cleared, when the OB row heads the data; otherwise rows 2 and the last
                        ' are vouchers and stay as they are.
                        If Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Value <> "OB" Then Exit Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "OB"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B" & GRR).Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CB"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B" & GRR).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G" & GRR).Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("H" & GRR).Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                    Catch ex As Exception
                    End Try
                    Try
                        ' ENR is one less than the used row count, so the running total stops
                        ' above the last row, the CB row. A new column G gets CumTotal in G1, E2
                        ' minus F2 in G2, and from G3 onward the previous total plus E minus F.
                        ' Example: debit 500 and credit 0 in row 2 give 500; debit 0 and credit
                        ' 200 in row 3 then give 300.
                        Dim ENR As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        ENR = ENR - 1
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CumTotal"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"

                        Globals.ThisAddIn.Application.ActiveSheet.Range("G3").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=R[-1]C+RC[-2]-RC[-1]"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G3").Select()
                        ' When ENR is 3, G3 is the only row after G2 and already holds its
                        ' formula, so AutoFill is skipped.
                        If ENR = 3 Then
                        Else
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G3:G" & ENR))
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & ENR).Select()
                        ' The totals are copied and pasted back onto themselves as values, so they
                        ' keep their numbers through the row deletions and column moves below.
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, _
                            SkipBlanks:=False, Transpose:=False)
                        Globals.ThisAddIn.Application.CutCopyMode = False
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.AutoFit

                    Catch ex As Exception
                    End Try
                    Try
                        ' Columns J and K are deleted, the column that then sits at J is headed
                        ' Narration, and it is moved in front of G, which pushes CumTotal one
                        ' column right.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("J:K").Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("J1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Narration"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("J:J").Select()
                        Globals.ThisAddIn.Application.Selection.Cut()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try
                    Try
                        ' The column now at H, pushed there from G by the previous step, is moved
                        ' back in front of G.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select()
                        Globals.ThisAddIn.Application.Selection.Cut()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try
                    Try
                        Dim Lastrow As Integer
                        Lastrow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & Lastrow).Select()
                        ' Rows 2 to the last used row are selected while column B is filtered to
                        ' Opening Balance or Closing balance, so deleting the selection removes
                        ' those filtered rows; ShowAllData then lifts the filter.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$J$" & Lastrow).AutoFilter(Field:=2, Criteria1:="=Opening Balance", Operator:=XlAutoFilterOperator.xlOr, Criteria2:="=Closing balance")
                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try

' Reached after a full ledger and by the jumps that skip a ledger.
NextLedger:
                ' Every ledger passes here, whether its sheet was finished, written as No Records
                ' Found, or skipped because the reply was empty or failed.
                GlobalVariable1.EndProgressBar()
            Next
            Try
                ' After the loop, HormoniseColName and EmpRow run once, on whichever sheet is
                ' active at that point, not on each ledger's sheet.
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception

            End Try
            Try
                EmpRow()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
        End Try
        ' The progress bar is stopped once more after the outer Try, so it also ends when an
        ' exception leaves the loop early.
        GlobalVariable1.EndProgressBar()
    End Sub
End Class
