' Pulls the voucher listing of each interest and late-fee ledger from an accounting server as XML
' and collects the rows in DGV_LedVch_Summary. It then pastes those rows into a new, formatted
' Excel worksheet. For every name in Ary_InterestLateFeeLedgers the name is escaped for XML and
' sent through Response_TallyRequest. The reply is patched and cleaned as text, loaded into an
' XmlDocument, and read into parallel lists that are joined by position into grid rows. After the
' loop the grid goes to the sheet through the clipboard, and the sheet is cleaned, sorted and
' aligned. Ledger, Validation and the grid are shared with the rest of the class and carry state
' from one step to the next.
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    Private Sub InterestAndLateFee4LedgerOption()

        ' Alerts stay off for the whole run, so the temporary sheets added and deleted inside the
        ' loop never raise a confirmation prompt. Screen updating is switched back on only in the
        ' branch where the request fails.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The grid is filled with Rows.Add further down, which a data-bound DataGridView rejects,
        ' so the binding is dropped first. Clearing the rows keeps one run's vouchers from mixing
        ' with the next run's.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()
        STartProgressBar()
        ' Holds the reply for the ledger now being processed; it is rewritten many times as text
        ' before being parsed.
        Dim Response4LedgerMaster As String = Nothing
        '=============================================================================================================
        'To Collect Ledger Master Details of Interest and Fee Ledgers, available in Sundry Debtors/Creditors Group
        '=============================================================================================================
        GlobalVariable1.RequestXML = Nothing
        ' Each item is turned to a string and handled on its own; a failure for one ledger skips
        ' to the next rather than ending the run.
        For Each LedgerItem As Object In Ary_InterestLateFeeLedgers
            ' Ledger is a class-level field, not a local, so its value is visible to the progress
            ' message and the grid fill later in this iteration, where it is decoded back for
            ' display.
            Ledger = LedgerItem.ToString
            ' Each check below runs in turn, so every listed character found is rewritten. The
            ' restore chain below tests for the same references, so both chains stay in step.
            If Ledger.Contains("&") Then
                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try
            End If
            ' Double quotes are dropped outright rather than escaped, so a name such as 7"A is
            ' sent as 7A. The decode before display does not bring them back.
            If Ledger.Contains("""") Then
                Try
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception
                End Try
            End If
            ' Each accented capital or small letter in this chain becomes a decimal character
            ' reference, so the name sits in the request as plain ASCII; for example "Â" is sent
            ' as "&#194;".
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
            ' Last check in the chain. Its Else branch leaves the name as it is, so a name with
            ' none of these letters passes through unchanged.
            If Ledger.Contains("ẑ") Then
                Try
                    Ledger = Ledger.Replace("ẑ", "&#7825;")
                Catch ex As Exception
                End Try
            Else
                Ledger = Ledger
            End If
            ' One Try covers building the request, calling the server and the first cleanup. Any
            ' exception there lands in the handler that shows a message and moves on to the next
            ' ledger.
            Try
                ' Asks for the Ledger Vouchers report of this one ledger in XML, with voucher
                ' numbers shown and narrations hidden. The date range comes from the two pickers
                ' as day/month/year without zero padding, so day 5 of month 4 is written as 5/4/
                ' followed by the year. RequestXML must be set before Response_TallyRequest is
                ' called on the next lines.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export" &
                          "</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers" &
                          "</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML" &
                          "</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES>" &
                          "<TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""" &
                          "</ADD><ADD> SET: ExplodeFlag :""No""" &
                          "</ADD><ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """" &
                          "</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """" &
                          "</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                ' Cleared first, so if the request throws, the reply of an earlier ledger cannot
                ' stay in the variable.
                Response4LedgerMaster = Nothing
                Response4LedgerMaster = Response_TallyRequest()
                ' The escaped name tells which special letter the ledger contains, and that letter
                ' is written back wherever the reply shows "?" or the Unicode replacement
                ' character. Example: ledger "Âbc" was sent as "&#194;bc"; a reply text "?bc"
                ' becomes "Âbc". Only the first matching branch runs, so a name holding two
                ' different special letters gets only the first one tested restored. The
                ' replacement covers the entire reply text, not just the ledger name.
                If Ledger.Contains("&#194;") Then
                    Try
                        ' Inside each branch "?" is handled before the replacement character; both
                        ' calls are made, each in its own Try.
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "Â")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "Â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "Î")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "Î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "Ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "Û")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "Û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "â")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "ê")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "î")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "ô")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "û")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        Response4LedgerMaster = Response4LedgerMaster.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try
                Else
                    ' With no special letter in the name, every "?" in the reply is simply
                    ' removed.
                    Response4LedgerMaster = Response4LedgerMaster.Replace("?", "")
                End If

                ' An empty envelope means the ledger has no vouchers in the range. Validation is
                ' set and the ledger is skipped before any temporary sheet is made. Validation is
                ' a shared field, so the value set for the last ledger reached is the one left
                ' when the loop ends.
                If Response4LedgerMaster.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"
                    Try
                        ' HttpReplace is called here and again right after this Try; failures of
                        ' either call are ignored.
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
                ' After the message, the loop skips this ledger and goes on to the next one.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The message is shown once per failing ledger, so several failures give several
                ' dialogs in a row.
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                ' Skips the worksheet and parsing steps for this ledger only.
                Continue For
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' RXML takes the text box contents and is then overwritten with the reply, so the
            ' reply is what the steps below clean.
            Dim RXML As String = Nothing
            RXML = RTxt_XML.Text
            RXML = Response4LedgerMaster


            ' An empty or Nothing reply is not copied, since SetText does not accept an empty
            ' string. The clipboard is cleared again a few steps later.
            If Not String.IsNullOrEmpty(RXML) Then Clipboard.SetText(RXML)
            ' Adding a worksheet makes the new sheet the active one, which is the sheet the
            ' ActiveSheet.Delete below removes again. The two steps must stay paired, or an extra
            ' empty sheet is left behind for each ledger.
            Dim aa = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try
                ' Remove new lines and carriage returns
                Try
                    ' Carriage returns and line feeds both become single spaces, so a tag split
                    ' across lines still matches the literal patterns below.
                    RXML = RXML.Replace(vbCr, " ")
                Catch ex As Exception
                End Try
                Try
                    RXML = RXML.Replace(vbLf, " ")
                Catch ex As Exception
                End Try
                ' Empty date elements are dropped, so only vouchers with a date add a DSPVCHDATE
                ' node, and that node count later sets how many grid rows this ledger gets.
                If RXML.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    RXML = RXML.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If RXML.Contains("</DSPVCHCRAMT>") Then
                    ' An empty narration element is placed after every credit amount, so each
                    ' voucher block ends the same way whether or not it had a narration.
                    RXML = RXML.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                ' Undoes that insertion where a real narration element already follows. The
                ' pattern needs exactly six spaces between them: for example, a CR LF pair plus
                ' four spaces of indentation becomes six spaces after the step above. Any other
                ' spacing leaves the empty element in place.
                If RXML.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    RXML = RXML.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception
            End Try
            Response4LedgerMaster = RXML


            Try
                ' Removes every double quote from the whole reply and trims the ends before
                ' parsing.
                Response4LedgerMaster = Response4LedgerMaster.Replace("""", "").Trim
            Catch ex As Exception
            End Try
            Try
                Clipboard.Clear()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Alerts are switched off again just before the delete, so Excel does not ask to
                ' confirm removing the sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception
            End Try
            EndProgressBar()
            ' Ledger still holds the escaped form here, so the progress text shows "&amp;" or a
            ' numeric reference instead of the letter.
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' In Visual Basic, comparing a string to Nothing with = is also true for an empty
            ' string, so an empty reply skips the regex step as well.
            If Response4LedgerMaster = Nothing Then
                EndProgressBar()
            Else
                Try
                    Dim newstring As String = Response4LedgerMaster
                    ' Removes encoded line breaks and &quot; entities that are still in the text
                    ' after the raw CR, LF and quote removals above.
                    Dim htmlRemoval As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                    Dim textOnly As String = htmlRemoval.Replace(newstring, "")
                    Response4LedgerMaster = textOnly
                Catch ex As Exception
                End Try
            End If
            Try
                ' Character code 5 is not allowed in XML 1.0, and its presence would make Load
                ' fail, so it becomes a space.
                Response4LedgerMaster = Response4LedgerMaster.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            Try

                ' A new document is made for each ledger, so nodes from one reply never show up in
                ' the next.
                Dim XMlRESPONSE As XmlDocument = New XmlDocument
                Try
                    'Load the XML response received from Tally 
                    XMlRESPONSE.Load(New IO.StringReader(Response4LedgerMaster))
                Catch ex As Exception
                    ' If the text will not parse, GetNewXMLFile is handed the reply and the
                    ' document is loaded from test_Db.XML under the folder path instead. That file
                    ' is deleted only at the end of the sort branch. If this second load also
                    ' fails, the outer handler ends the progress bar and this ledger adds no rows.
                    GetNewXMLFile(Response4LedgerMaster)
                    XMlRESPONSE.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                'LOAD THE DATA FROM XML TO GRID FOR FURTHER CONTROL
                Try
                    Response4LedgerMaster = Response4LedgerMaster.Replace("&amp:", "&")
                Catch ex As Exception
                End Try
                ' Everything below reads the parsed document, so text changes made to
                ' Response4LedgerMaster after Load do not affect the nodes.
                Dim root = XMlRESPONSE.DocumentElement

                ' An absolute path from the root matches the ENVELOPE element itself, so the loop
                ' below runs once per reply.
                Dim xnList = root.SelectNodes("/ENVELOPE")
                Dim VDate As String = Nothing
                ' Each field goes into its own ArrayList, and the lists are joined later only by
                ' index. Entry i of every list must belong to the same voucher. These lists are
                ' created again for each ledger.
                Dim alVDate As New ArrayList
                Dim VAccount As String = Nothing
                Dim alVAccount As New ArrayList
                Dim VType As String = Nothing
                Dim alVType As New ArrayList
                Dim VNarration As String = Nothing
                Dim alVNarration As New ArrayList
                Dim VDebit As String = Nothing
                Dim alVDebit As New ArrayList
                Dim VCredit As String = Nothing
                Dim alVCredit As New ArrayList

                For Each xn As Xml.XmlNode In xnList
                    Dim MRowCount = 0
                    'To Extract Voucher DAte
                    Dim xnNodelist = xn.SelectNodes("DSPVCHDATE")
                    For Each xn1 As XmlNode In xnNodelist

                        Try
                            VDate = xn1.InnerText
                            ' The date is stored as the text CDate('…'). Column A of the sheet has
                            ' these wrappers removed again after pasting.
                            VDate = "CDate('" & VDate & "')"
                            alVDate.Add(VDate)

                        Catch ex As Exception
                        End Try
                    Next
                    'To Extract Voucher Account
                    Dim xnNodelist1 = xn.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each xn2 As XmlNode In xnNodelist1
                        Try
                            VAccount = xn2.InnerText
                            alVAccount.Add(VAccount)

                        Catch ex As Exception
                        End Try
                    Next
                    'To Extract Voucher Type
                    Dim xnNodelist2 = xn.SelectNodes("DSPVCHTYPE")
                    For Each xn3 As XmlNode In xnNodelist2
                        Try
                            If xn3.InnerText <> "" Then
                                VType = xn3.InnerText
                            Else
                                ' An empty voucher type is stored as "-", so every type node adds
                                ' exactly one entry.
                                VType = "-"
                            End If

                            alVType.Add(VType)

                        Catch ex As Exception
                        End Try
                    Next
                    'To Extract Voucher Number
                    Dim xnNodelist4 = xn.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each xn5 As XmlNode In xnNodelist4
                        Try
                            If xn5.InnerText <> "" Then
                                VNarration = xn5.InnerText
                                ' The first six characters are dropped, and then the last
                                ' character of the trimmed rest. For example, an inner text of six
                                ' characters, a space, 42 and a semicolon ends as 42. Text of six
                                ' characters or fewer makes one of the Remove calls throw, and
                                ' that entry is then left out of alVNarration.
                                VNarration = VNarration.Remove(0, 6)
                                VNarration = VNarration.Trim.Remove(VNarration.Trim.Length - 1)
                            Else
                                VNarration = "-"
                            End If


                            alVNarration.Add(VNarration)

                        Catch ex As Exception
                        End Try
                    Next
                    'To Extract Voucher Debit
                    Dim xnNodelist5 = xn.SelectNodes("DSPVCHDRAMT")
                    For Each xn6 As XmlNode In xnNodelist5
                        Try
                            VDebit = xn6.InnerText
                            ' Minus signs are removed from debit amounts, so "-500.00" is stored
                            ' as "500.00". Credit amounts below are kept exactly as received.
                            VDebit = VDebit.Replace("-", "")
                            alVDebit.Add(VDebit)

                        Catch ex As Exception
                        End Try
                    Next
                    'To Extract Voucher Credit
                    Dim xnNodelist6 = xn.SelectNodes("DSPVCHCRAMT")
                    For Each xn7 As XmlNode In xnNodelist6
                        Try
                            VCredit = xn7.InnerText

                            alVCredit.Add(VCredit)

                        Catch ex As Exception
                        End Try
                    Next
                    ' The number of grid rows comes from the count of date nodes. Where another
                    ' list is shorter, Item(i) throws inside its own Try and that cell stays empty
                    ' rather than the row being lost.
                    For i As Integer = 0 To xnNodelist.Count - 1
                        ' Rows.Add appends a row, and RowCount - 1 is then used to address it for
                        ' each of the seven cells, which become sheet columns A to G.
                        DGV_LedVch_Summary.Rows.Add()
                        'Voucher Date
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = alVDate.Item(i)
                        Catch ex As Exception
                        End Try
                        'Ledger
                        Try
                            ' Character references such as "&amp;" and "&#194;" are turned back for display.
                            Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception
                        End Try
                        'Voucher Account
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = alVAccount.Item(i)
                        Catch ex As Exception
                        End Try
                        'Voucher Type
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = alVType.Item(i)
                        Catch ex As Exception
                        End Try
                        'Voucher Number
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = alVNarration.Item(i)
                        Catch ex As Exception
                        End Try
                        'Voucher Debit Amount
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = alVDebit.Item(i)
                        Catch ex As Exception
                        End Try
                        'Voucher Credit Amount
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = alVCredit.Item(i)
                        Catch ex As Exception

                        End Try
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
            End Try

        Next
        '==============================================================================
        'To Copy the DGV Summary Data into new worksheet in a specific format
        '==============================================================================
        GlobalVariable1.GFName = "InterestAndLateFee"
        ' With no rows collected, a sheet holding only "No Records Found" is made and the method
        ' ends here, skipping the formatting and sorting below.
        If DGV_LedVch_Summary.RowCount = 0 Then
            Try
                Dim WS1 As Object
                WS1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SheetNames As String = "InterestAndLateFee"
                Try
                    ' ListOfSheetNames gives the name for this sheet. If that call or the rename
                    ' fails, the sheet keeps the name Excel gave it.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(SheetNames)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception
                End Try
                ' The whole sheet is selected before the message is written, so ClearContents and
                ' the bold setting apply to every cell, not just A1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents : Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found" : Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Exit Sub
            Catch ex As Exception
            End Try
        Else

            ' Validation is set to "No" whenever rows exist, so the later test that picks the sort
            ' branch is decided by RowCount alone.
            Validation = "No"
            Dim WS1 As Object
            WS1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetNames As String = "InterestAndLateFee"
            Try
                SheetFileName = GlobalVariable1.ListOfSheetNames(SheetNames)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            '=================================================================================================================
            'When the DGV.RowCount is not equal to '0' then start to Copy data from DGV to the new worksheet
            '=================================================================================================================

            Dim rowIndex = 0
            ' Row 1 gets the grid's column headers, one per column, starting at column A.
            For ColIndex As Integer = 0 To DGV_LedVch_Summary.Columns.Count - 1
                rowIndex = 0
                Globals.ThisAddIn.Application.ActiveSheet.cells(rowIndex + 1, ColIndex + 1) = DGV_LedVch_Summary.Columns(ColIndex).HeaderText.ToString
            Next

            Dim ActSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With ActSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                'To Copy Data from DGV to new worksheet format For TB
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()

                ' The grid's clipboard content in Unicode text form is tab-separated with one line
                ' per row, so it spreads across the cells when pasted.
                Dim pasteData As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(pasteData, TextDataFormat.UnicodeText)

                ' The target runs from A2 to the column that ConvertToLetter returns for the
                ' column count, down to row RowCount + 1. For example, 10 grid rows fill rows 2 to
                ' 11.
                .Range("A2" & ":" & GlobalVariable1.ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, misValue).Select()
                .Paste()

                Clipboard.Clear()
            End With

            ' ActSheet is handed to releaseObject1 once pasting is done; the steps after this go
            ' through ActiveSheet again and do not use this variable.
            releaseObject1(ActSheet)

            With Globals.ThisAddIn.Application.ActiveSheet.Tab
                ' Colors the sheet tab using palette index 33.
                .ColorIndex = 33
            End With
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

            ' Freeze panes splits above the selected row, so selecting row 2 keeps the header row
            ' in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            With Globals.ThisAddIn.Application.ActiveSheet
                .Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                .Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                .cells(1, 1).EntireRow.font.bold = True
            End With
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' After autofit, any column wider than 80 is capped at 80 and set to wrap its text, so
            ' long account names grow in height instead of width.
            For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next
        End If

        FreezeHeaderRow()
        ' After the rows branch above, Validation is "No", so this test only goes to the first
        ' branch when the grid is empty.
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            '==========================================================================================
            'When the RowCount is '0' then No data is extracted so no need to perform any sort or any other operations
            '==========================================================================================
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' Removes the CDate(' prefix and the ') suffix from column A, leaving only the
                ' date text that was wrapped earlier.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try
        Else
            '==========================================================================================
            'When the RowCount is not equal to "0" then Data is transffered hence there is a neeed for performing sort and other operations referring to macro recording
            '==========================================================================================
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            ' The same wrapper removal as in the empty case. It must run before the sort, because
            ' column A is the first sort key.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Try
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Turns on the filter buttons on the header row, with A1 as the anchor cell.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            '==========================================================================================
            'To Center, Align and Freeze the headers
            '==========================================================================================
            Try

                With Globals.ThisAddIn.Application.ActiveSheet
                    ' Sets alignment by whole column: A (date) right, B and C (ledger, account)
                    ' left, D to F (type, number, debit) right, and G (credit) left.
                    .Range("A2").Select()
                    .Application.Selection.entirecolumn.select()
                    .Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    .Range("B2:C2").select()
                    .Application.Selection.entirecolumn.select()
                    .Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    .Range("D2:F2").select()
                    .Application.Selection.entirecolumn.select()
                    .Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    .Range("G2").Select()
                    .Application.Selection.entirecolumn.select()
                    .Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    .cells(1, 1).select
                End With

            Catch ex As Exception
            End Try
            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Columns("F:G").EntireColumn.Select()
                    ' Columns F and G hold the debit and credit amounts and get Excel's built-in
                    ' Comma number style.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                End With
            Catch ex As Exception
            End Try
            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    ' Row 1 was centered earlier; this later left alignment replaces that setting
                    ' for the header row.
                    .Range("A1").Select()
                    .Application.Selection.EntireRow.Select()
                    .Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    .cells(1, 1).select
                End With
            Catch ex As Exception
            End Try
            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    ' Deletes every row whose column D (voucher type) is blank. Empty types were
                    ' stored as "-", so only rows whose type cell was never filled are removed.
                    ' When there are no blank cells, SpecialCells raises an error and the Try
                    ' leaves the sheet unchanged.
                    .Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    .cells(1, 1).select
                End With
            Catch ex As Exception
            End Try
            '==========================================================================================
            'To sort values in the Ledger Name in ascending order in all its worksheets
            '==========================================================================================
            Try
                With Globals.ThisAddIn.Application
                    .ActiveSheet.Range("A1").Select()
                    ' The sort object belongs to the worksheet named by LedgerName1, while the key
                    ' ranges come from the active sheet. If no sheet has that name, the error is
                    ' swallowed and nothing is sorted.
                    With .ActiveWorkbook.Worksheets(LedgerName1).Sort
                        .SortFields.Clear()
                        ' The sort keys are date, then voucher type, then voucher number, all
                        ' ascending, with row 1 treated as the header.
                        .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues,
                                               Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                        .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                        .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                        .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                        .Header = XlYesNoGuess.xlYes : .MatchCase = False : .Orientation = Excel.Constants.xlBoth : .SortMethod = Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With
                End With
            Catch ex As Exception
            End Try

            '==========================================================================================
            'To Delete XML file from the folder when all data is imported and organised
            '==========================================================================================
            Try
                ' Removes the file that the fallback parse may have loaded from, so a later run
                ' cannot read a stale copy.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then : System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") : End If
            Catch ex As Exception
            End Try
        End If
    End Sub
End Class
