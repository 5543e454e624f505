' Builds an Excel report of the vouchers of every ledger checked in Chlb_Columnar over the chosen
' period. For each ledger it sends an XML export request, repairs the reply text, parses it into
' position-matched lists and fills DGV_LedVch_Summary, which is then pasted onto a new detail
' sheet. A second pass over the same ledgers reads opening and closing balances through ODBC into
' a scratch sheet, splits them into Debit and Credit, and pastes them under the vouchers on the
' sheet named by SheetFileName. The sheet is then collapsed with a grouped query, checked for
' repeated type and number pairs through an Access temp table, sorted, and stripped of narration
' columns. State moves between steps through fields such as Ledger, SheetFileName and TblName and
' members of GlobalVariable1, and most steps act on whichever sheet is active at that moment.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Data.OleDb
Imports WINCER_PF
Partial Public Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole extraction in one call: voucher export per ledger, then balance rows per
    ''' ledger, then grouping, the duplicate check, sorting and clean-up. The steps depend on their
    ''' order, because each one finds its sheet either as the active sheet or by a name that an
    ''' earlier step stored.
    ''' </summary>
    Private Sub ExtractTab_Code()
        ' Alerts are off so that the sheet deletions further down run without a confirmation
        ' prompt. Screen updating is off so that the many Select calls do not redraw the window.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Dim Response As String = Nothing
        ' RequestXML is shared state. It is cleared here and rebuilt for every ledger before each
        ' Response_TallyRequest call.
        GlobalVariable1.RequestXML = Nothing

        'DGV_LedVch_Summary added after the NoRecord_All message-----start
        Try

            ' The progress bar is started and ended several times in this method. Almost every
            ' early exit ends it before showing a message.
            GlobalVariable1.STartProgressBar()

            Col_LoadLedger()

            GlobalVariable1.SelectAll(Chlb_Columnar)

            'Checking whether atleast id checked or not.

            Try
                ' flag becomes 1 as soon as any item is checked. With none checked, the progress
                ' bar is ended and the method returns before any request is sent or any sheet is
                ' created.
                Dim flag As Integer = 0
                For counter = 0 To Chlb_Columnar.Items.Count - 1
                    If Chlb_Columnar.GetItemChecked(counter) Then
                        flag = 1
                    End If
                Next
                If flag <> 1 Then
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Please Enter/ Select a ledger name", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Catch ex As Exception

            End Try

            processThread.Show("Extracting the Results...Please wait...")

            ' Ledger is a class-level field, so its value outlives this loop. Each pass sets it
            ' from the checked item text and then edits it, and the balance pass further down sets
            ' it again from the same items.
            For Each Item In Chlb_Columnar.CheckedItems
                Ledger = Item.ToString

                'To avoid the error of invalid  characters
                If Ledger.Contains("&") = True Then
                    ' The ampersand has to be escaped before the letter replacements below,
                    ' because those insert references that begin with &. Done in the other order,
                    ' a reference such as &#212; would turn into &amp;#212;.
                    Try
                        ' &amp; keeps the name valid inside the LEDGERNAME element of the request.
                        ' It is turned back to & before the name is written to the grid.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception


                    End Try
                End If
                If Ledger.Contains("'") = True Then
                    Try
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("""") = True Then
                    Try
                        ' Double quotes are dropped from the name outright, so the request carries
                        ' the name without them.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try
                End If
                ' Each listed accented letter is swapped for its decimal character reference, so
                ' Hôtel becomes H&#244;tel and the name goes into the request as plain ASCII. The
                ' restore step on the reply looks for exactly these references in Ledger.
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
                'To avoid the error of invalid  characters-----end

                SelectedLedgerName = Ledger

                Try
                    ' The request asks for the Ledger Vouchers report as XML for one ledger, with
                    ' voucher numbers exploded and narration explosion off. The from and to dates
                    ' come from the two pickers as day/month/year without zero padding, so a day
                    ' or month below ten is written with one digit. Ledger goes in with only the
                    ' replacements made above.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</ADD><ADD> SET:ExplodeNarrFlag :No</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                    Response = Nothing
                    ' Response holds the whole reply as one string. The branches below patch that
                    ' text before any XML parsing is attempted.
                    Response = GlobalVariable1.Response_TallyRequest()

                    'XML Invalid Characters---START
                    If Ledger.Contains("&#194;") = True Then
                        Try
                            Response = Response.Replace("?", "Â")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "Â")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#264;") = True Then
                        Try
                            Response = Response.Replace("?", "Ĉ")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "Ĉ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#202;") = True Then
                        Try
                            Response = Response.Replace("?", "Ê")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "Ê")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#284;") = True Then
                        Try
                            Response = Response.Replace("?", "Ĝ")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "Ĝ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#292;") = True Then
                        Try
                            Response = Response.Replace("?", "Ĥ")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "Ĥ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#206;") = True Then
                        Try
                            Response = Response.Replace("?", "Î")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "Î")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#308;") = True Then
                        Try
                            Response = Response.Replace("?", "Ĵ")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "Ĵ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#212;") = True Then
                        Try
                            Response = Response.Replace("?", "Ô")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "Ô")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#348;") = True Then
                        Try
                            Response = Response.Replace("?", "Ŝ")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "Ŝ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#219;") = True Then
                        Try
                            Response = Response.Replace("?", "Û")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "Û")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#372;") = True Then
                        Try
                            Response = Response.Replace("?", "Ŵ")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "Ŵ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#374;") = True Then
                        Try
                            Response = Response.Replace("?", "Ŷ")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "Ŷ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#7824;") = True Then
                        Try
                            Response = Response.Replace("?", "Ẑ")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "Ẑ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#226;") = True Then
                        Try
                            Response = Response.Replace("?", "â")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "â")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#265;") = True Then
                        Try
                            Response = Response.Replace("?", "ĉ")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "ĉ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#234;") = True Then
                        Try
                            Response = Response.Replace("?", "ê")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "ê")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#285;") = True Then
                        Try
                            Response = Response.Replace("?", "ĝ")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "ĝ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#293;") = True Then
                        Try
                            Response = Response.Replace("?", "ĥ")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "ĥ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#238;") = True Then
                        Try
                            Response = Response.Replace("?", "î")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "î")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#309;") = True Then
                        Try
                            Response = Response.Replace("?", "ĵ")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "ĵ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#244;") = True Then
                        Try
                            Response = Response.Replace("?", "ô")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "ô")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#349;") = True Then
                        Try
                            Response = Response.Replace("?", "ŝ")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "ŝ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#251;") = True Then
                        Try
                            Response = Response.Replace("?", "û")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "û")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#373;") = True Then
                        Try
                            Response = Response.Replace("?", "ŵ")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "ŵ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#375;") = True Then
                        Try
                            Response = Response.Replace("?", "ŷ")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "ŷ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#7825;") = True Then
                        Try
                            Response = Response.Replace("?", "ẑ")
                        Catch ex As Exception

                        End Try
                        Try
                            Response = Response.Replace("�", "ẑ")
                        Catch ex As Exception

                        End Try
                    Else
                        ' When the name holds none of the listed references, every '?' in the
                        ' reply is deleted instead. U+FFFD characters are left in place in this
                        ' case.
                        Response = Response.Replace("?", "")
                    End If
                    'XML Invalid Characters---END

                    If Response.Contains("<ENVELOPE></ENVELOPE>") = True Then
                        Validation = "Yes"
                        Continue For
                    End If
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                    ' The message is shown, and execution then continues with the steps below for
                    ' the same ledger, using whatever Response holds at that point.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    GlobalVariable1.EndProgressBar()
                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try

                Dim RTxt_XML1Text As String = Nothing
                RTxt_XML1Text = RTxt_XML1.Text
                RTxt_XML1Text = Response
                Try
                    Clipboard.SetText(RTxt_XML1Text)
                Catch ex As Exception
                End Try
                ' Worksheets.Add with After makes the new sheet the active one. The
                ' ActiveSheet.Delete further down removes this same sheet, which holds only as
                ' long as no other sheet is activated in between.
                Dim WsXML As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Try
                    Try
                        ' Each CR and each LF becomes one space, so the reply becomes a single
                        ' line. The six-space pattern matched below depends on this: for example,
                        ' a CRLF followed by four spaces of indentation becomes six spaces.
                        RTxt_XML1Text = RTxt_XML1Text.Replace(vbCr, " ")
                    Catch ex As Exception

                    End Try

                    Try
                        RTxt_XML1Text = RTxt_XML1Text.Replace(vbLf, " ")
                    Catch ex As Exception

                    End Try

                    ' Empty date elements are removed because the row loop makes one grid row per
                    ' DSPVCHDATE node. An empty node would otherwise produce a row with no voucher
                    ' behind it.
                    If RTxt_XML1Text.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                        RTxt_XML1Text = RTxt_XML1Text.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                    End If

                    If RTxt_XML1Text.Contains("</DSPVCHCRAMT>") Then
                        ' An empty narration element is placed after every credit amount. This
                        ' gives each voucher a VCHLEDNARREXPLOSION node, so the narration list
                        ' stays in step with the date list.
                        RTxt_XML1Text = RTxt_XML1Text.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT>" + "<VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                    End If
                    ' Where a real narration element already followed the credit amount, the
                    ' inserted empty one is removed again. The match needs exactly six spaces
                    ' between the two tags; with any other spacing, both elements stay in the
                    ' text.
                    If RTxt_XML1Text.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                        RTxt_XML1Text = RTxt_XML1Text.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>" + "      <VCHLEDNARREXPLOSION>")
                    End If

                Catch ex As Exception

                End Try

                Response = RTxt_XML1Text

                Try
                    ' All double quotes are removed and the ends are trimmed before the text is
                    ' parsed.
                    Response = Response.Replace("""", "").Trim
                Catch ex As Exception

                End Try

                Try
                    Clipboard.Clear()
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' DisplayAlerts is set to False again right before the delete, so Excel does
                    ' not ask for confirmation.
                    Globals.ThisAddIn.Application.ActiveSheet.Delete()
                Catch ex As Exception

                End Try

                GlobalVariable1.EndProgressBar()

                ' The progress message names the ledger in its edited form, with & still written
                ' as &amp; and accented letters still written as references.
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' In Visual Basic, a String compared to Nothing with = is also equal when the
                ' string is empty. An empty reply therefore takes this branch, where only the
                ' progress bar is ended.
                If Response = Nothing Then
                    GlobalVariable1.EndProgressBar()
                Else
                    Try
                        Dim iString As String = Response
                        ' Strips encoded carriage returns, line feeds and &quot; before the text
                        ' is parsed.
                        Dim regex As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                        Dim oString As String = regex.Replace(iString, "")

                        Response = oString

                    Catch ex As Exception

                    End Try

                End If

                Try
                    Dim xmlDoc As New System.Xml.XmlDocument
                    Try
                        ' When the text does not parse as XML, GetNewXMLFile is given the text,
                        ' and the document is loaded from test_Db.XML under pfFolderPath instead.
                        ' That file is deleted after the detail sheet has been formatted. If this
                        ' second load also fails, the outer catch adds the ledger to NoRecord_All.
                        xmlDoc.Load(New StringReader(Response))
                    Catch ex As Exception
                        GetNewXMLFile(Response)
                        xmlDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    Try
                        Response = Response.Replace("&amp:", "&")
                    Catch ex As Exception

                    End Try

                    Dim reader As System.Xml.XmlNodeList
                    ' SelectNodes with /ENVELOPE returns the root element. Each voucher field is
                    ' then read as the list of same-named children of that root, so rows are
                    ' formed by position: the nth date, the nth account, the nth type and so on
                    ' belong together.
                    reader = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                    Dim vchDateStr As String = Nothing
                    ' These lists are created anew for each ledger, so their indexes start at zero
                    ' for every ledger's rows.
                    Dim col_vchDatestr As ArrayList = New ArrayList()

                    Dim vchLedAcNamestr As String = Nothing
                    Dim col_vchLedAcNamestr As ArrayList = New ArrayList()

                    Dim vchTypestr As String = Nothing
                    Dim col_vchTypestr As ArrayList = New ArrayList()

                    Dim vchNumstr As String = Nothing
                    Dim col_vchNumstr As ArrayList = New ArrayList()

                    Dim reader_vchDrAmtstr As String = Nothing
                    Dim col_vchDrAmtstr As ArrayList = New ArrayList()

                    Dim reader_vchCrAmtstr As String = Nothing
                    Dim col_vchCrAmtstr As ArrayList = New ArrayList()

                    Dim reader_narrationNode_str As String = Nothing
                    Dim col_narrationNode_str As ArrayList = New ArrayList()

                    Dim vchDateNode As System.Xml.XmlNode
                    For Each vchDateNode In reader
                        Dim cnt_qry_readers_val As System.Xml.XmlNodeList
                        Dim cnt_vchDateNode As Integer = 0
                        cnt_qry_readers_val = vchDateNode.SelectNodes("DSPVCHDATE")
                        Dim tmp_val_vchDate As System.Xml.XmlNode
                        For Each tmp_val_vchDate In cnt_qry_readers_val
                            Try
                                vchDateStr = tmp_val_vchDate.InnerText
                                ' The date text is wrapped as CDate('...') before it is stored.
                                ' The wrapper is later stripped from column A with Replace, which
                                ' leaves only the reply's date text in the cell for Excel to read.
                                vchDateStr = "CDate('" + vchDateStr + "')"
                                col_vchDatestr.Add(vchDateStr)

                            Catch ex As Exception
                            End Try
                        Next tmp_val_vchDate

                        Dim tmp_valledac As System.Xml.XmlNodeList
                        ' An account entry is added for every DSPVCHLEDACCOUNT node, including
                        ' empty ones, so this list stays one entry per node.
                        tmp_valledac = vchDateNode.SelectNodes("DSPVCHLEDACCOUNT")
                        Dim Str_tmp_valledac As System.Xml.XmlNode
                        For Each Str_tmp_valledac In tmp_valledac
                            Try
                                vchLedAcNamestr = Str_tmp_valledac.InnerText
                                col_vchLedAcNamestr.Add(vchLedAcNamestr)

                            Catch ex As Exception
                            End Try
                        Next Str_tmp_valledac


                        Dim tmp_valtype As System.Xml.XmlNodeList
                        tmp_valtype = vchDateNode.SelectNodes("DSPVCHTYPE")
                        Dim type_tmp_valtype As System.Xml.XmlNode
                        For Each type_tmp_valtype In tmp_valtype
                            Try

                                ' An empty voucher type is stored as '-', so an entry is still
                                ' added and the list keeps one item per node.
                                If type_tmp_valtype.InnerText <> "" Then
                                    vchTypestr = type_tmp_valtype.InnerText
                                Else
                                    vchTypestr = "-"
                                End If
                                col_vchTypestr.Add(vchTypestr)

                            Catch ex As Exception
                            End Try

                        Next type_tmp_valtype

                        Dim tmp_valVchNum As System.Xml.XmlNodeList
                        tmp_valVchNum = vchDateNode.SelectNodes("DSPEXPLVCHNUMBER")
                        Dim tmp_valVchNumstr As System.Xml.XmlNode
                        For Each tmp_valVchNumstr In tmp_valVchNum
                            Try
                                If tmp_valVchNumstr.InnerText <> "" Then
                                    vchNumstr = tmp_valVchNumstr.InnerText
                                    ' The first six characters are cut off, and after trimming,
                                    ' the last character is cut off as well. For the inner text
                                    ' ABCDEF123X this leaves 123. Text that trims to fewer than
                                    ' seven characters makes Remove throw; the catch then adds
                                    ' nothing for that node.
                                    vchNumstr = vchNumstr.Remove(0, 6)
                                    vchNumstr = vchNumstr.Trim.Remove(vchNumstr.Trim.Length - 1)
                                Else
                                    vchNumstr = "-"
                                End If
                                col_vchNumstr.Add(vchNumstr)

                            Catch ex As Exception
                            End Try
                        Next tmp_valVchNumstr

                        Dim tmp_valVchDrAmt As System.Xml.XmlNodeList
                        tmp_valVchDrAmt = vchDateNode.SelectNodes("DSPVCHDRAMT")
                        Dim str_tmp_valVchDrAmt As System.Xml.XmlNode
                        For Each str_tmp_valVchDrAmt In tmp_valVchDrAmt
                            Try
                                reader_vchDrAmtstr = str_tmp_valVchDrAmt.InnerText
                                ' Minus signs are removed from debit amounts, so -250.00 becomes
                                ' 250.00. Credit amounts are stored exactly as the reply gives
                                ' them.
                                reader_vchDrAmtstr = reader_vchDrAmtstr.Replace("-", "")
                                col_vchDrAmtstr.Add(reader_vchDrAmtstr)

                            Catch ex As Exception
                            End Try
                        Next str_tmp_valVchDrAmt

                        Dim tmp_valVchCrAmt As System.Xml.XmlNodeList
                        tmp_valVchCrAmt = vchDateNode.SelectNodes("DSPVCHCRAMT")
                        Dim tmp_valVchCrAmtstr As System.Xml.XmlNode
                        For Each tmp_valVchCrAmtstr In tmp_valVchCrAmt
                            Try
                                reader_vchCrAmtstr = tmp_valVchCrAmtstr.InnerText
                                col_vchCrAmtstr.Add(reader_vchCrAmtstr)

                            Catch ex As Exception
                            End Try
                        Next tmp_valVchCrAmtstr

                        'vch ledger narration
                        Try
                            Dim tmp_valvchledNarrlstr As System.Xml.XmlNodeList
                            tmp_valvchledNarrlstr = vchDateNode.SelectNodes("VCHLEDNARREXPLOSION")
                            Dim tmp_valvchledNarrlnode As System.Xml.XmlNode
                            For Each tmp_valvchledNarrlnode In tmp_valvchledNarrlstr
                                Try
                                    If tmp_valvchledNarrlnode.InnerText <> "" Then
                                        reader_narrationNode_str = tmp_valvchledNarrlnode.InnerText
                                    Else
                                        ' An empty narration is stored as '-', which keeps one
                                        ' entry per narration node, including the empty ones
                                        ' inserted during the text repair.
                                        reader_narrationNode_str = "-"
                                    End If
                                    col_narrationNode_str.Add(reader_narrationNode_str)

                                Catch ex As Exception
                                End Try
                            Next tmp_valvchledNarrlnode
                        Catch ex As Exception

                        End Try

                        Dim cnt_lnode As Integer
                        ' One grid row is added for each date node of the root. Every cell is
                        ' filled inside its own Try, so when another list is shorter than the date
                        ' list, the ArrayList index throws, the catch swallows it, and only that
                        ' cell stays empty.
                        For cnt_lnode = 0 To cnt_qry_readers_val.Count - 1
                            DGV_LedVch_Summary.Rows.add()
                            Try
                                ' Cells 0 to 7 hold date, ledger, account, type, number, debit,
                                ' credit and narration. Later steps address these as sheet columns
                                ' A to H, for example H as the narration and F:G as the amounts.
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = col_vchDatestr(cnt_lnode)
                            Catch ex As Exception
                            End Try
                            Try
                                ' &amp; is turned back to & for the Ledger column of the grid.
                                Ledger = Ledger.Replace("&amp;", "&")
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = col_vchLedAcNamestr(cnt_lnode)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = col_vchTypestr(cnt_lnode)

                            Catch ex As Exception
                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = col_vchNumstr(cnt_lnode)

                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = col_vchDrAmtstr(cnt_lnode)
                            Catch ex As Exception
                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = col_vchCrAmtstr(cnt_lnode)
                            Catch ex As Exception
                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(7).Value = col_narrationNode_str(cnt_lnode)
                            Catch ex As Exception
                            End Try

                        Next cnt_lnode
                    Next vchDateNode

                Catch ex As Exception
                    ' Any error while parsing or filling the grid adds the ledger to NoRecord_All
                    ' and skips to the next ledger. Rows already added for this ledger stay in the
                    ' grid.
                    NoRecord_All.Add(Ledger)
                    GlobalVariable1.EndProgressBar()
                    Continue For

                End Try

            Next Item

            ' GFName is shared state that ListOfSheetNames is given to produce the detail sheet's
            ' name. It is set to other values later for the grouping and duplicate steps.
            GlobalVariable1.GFName = "Ledger_Voucher"

            ' This branch is taken only when the grid is still empty after all ledgers. Ledger
            ' then holds the last checked ledger's edited name, and that is the name added to
            ' NoRecord_All.
            If DGV_LedVch_Summary.RowCount = 0 Then
                NoRecord_All.Add(Ledger)
                Globals.ThisAddIn.Application.ScreenUpdating = True
            Else

                Dim Ws As Object
                ' The detail sheet is added after the active sheet and becomes active, so every
                ' ActiveSheet call from here until the balance pass refers to it.
                Ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))


                Dim SheetName As String
                SheetName = GlobalVariable1.GFName

                Try
                    ' SheetFileName is a field, and the balance pass selects this sheet by that
                    ' name to paste balance rows under the vouchers. If naming fails, the sheet
                    ' keeps Excel's default name and SheetFileName keeps whatever value it held
                    ' before.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(SheetName)

                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception

                End Try

                Sht2Delete = Globals.ThisAddIn.Application.ActiveSheet.Name


                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try


                Dim m As Integer = 0
                For m = 0 To DGV_LedVch_Summary.Columns.Count - 1
                    ' Row 1 receives the grid's header texts, one per column, starting at column
                    ' A.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, (m + 1)) = DGV_LedVch_Summary.Columns(m).HeaderText.ToString()
                Next

                Dim LedWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With LedWorkSheet
                    'Making the First Row Bold
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    'Copy to Excel
                    DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                    ' The grid is copied as Unicode text without headers and pasted from A2, below
                    ' the headers written above. The target ends at row RowCount + 1, so 50 grid
                    ' rows fill rows 2 to 51. Its last column letter comes from ConvertToLetter of
                    ' the column count.
                    DGV_LedVch_Summary.SelectAll()
                    Dim DataInClipboard As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(System.Windows.Forms.DataFormats.UnicodeText), String)

                    Clipboard.SetText(DataInClipboard, System.Windows.Forms.TextDataFormat.UnicodeText)

                    .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & CStr(DGV_LedVch_Summary.RowCount + 1), misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(LedWorkSheet)


                ' The formatting below is the same block used for the scratch and duplicate
                ' sheets: tab colour, autofit, top-left alignment, frozen header row, and a
                ' centred bold header.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                ' Limit the column width to 80
                Dim i As Object
                ' Each used column wider than 80 is capped at 80 and set to wrap, so longer text
                ' breaks onto further lines inside the cell.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next i
            End If
            'DGV_LedVch_Summary added after the NoRecord_All message-----end

            If DGV_LedVch_Summary.RowCount = 0 Then

                ' With an empty grid, the CDate(' and ') removal is still tried on column A of
                ' whichever sheet is active, inside a Try. With rows, it runs on the new detail
                ' sheet without a Try.
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                    SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                       ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                   SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                      ReplaceFormat:=False)

                Catch ex As Exception

                End Try
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' Removing the prefix and then the ') suffix leaves only the date text in column
                ' A, so CDate('x') becomes x. The replacement covers column A only, so the same
                ' characters in other columns are left alone.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
        SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
           ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
               SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                  ReplaceFormat:=False)

                Try
                    GlobalVariable1.HormoniseColName()
                Catch ex As Exception

                End Try

                'AutoFilter and select the first_Cell in the Sheet

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    ' Column A (the dates) and columns D to F are right aligned, while columns B,
                    ' C and G are left aligned.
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
                'Deleting the "Narration" column
                Try
                    ' Column H holds the eighth grid column, the narration, which is deleted from
                    ' the detail sheet here.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete()
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                    ' F and G hold the debit and credit amounts that came from grid columns 5 and
                    ' 6.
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
                    ' Rows with a blank voucher type in column D are deleted. Empty types were
                    ' written as '-', so a blank here comes only from a cell the row loop left
                    ' empty. SpecialCells throws when no blank cell exists, and the catch absorbs
                    ' that.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Catch ex As Exception

                End Try

                Try
                    ' The fallback XML file written for replies that failed to parse is deleted
                    ' once the detail sheet no longer needs it.
                    If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                        System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception

                End Try

            End If

            ' This is the first free row of the details sheet, where the balance rows are pasted.
            ' It is computed again before each paste. UsedRange.Rows.Count gives the last
            ' row only when the used range starts at row 1.
            Dim DetailsRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

            Dim startInput As String = Nothing
            Dim endInput As String = Nothing
            startInput = Trim(Txt_StartingPeriod.Text)
            endInput = Trim(Txt_EndingPeriod.Text)

            ' This second pass over the same checked ledgers gives each one an opening and a
            ' closing balance row. The rows are pasted under the voucher rows on the SheetFileName
            ' sheet.
            For Each Item In Chlb_Columnar.CheckedItems
                Ledger = Item.ToString()

                Dim sOB As String = Nothing
                Dim sCB As String = Nothing


                ' Both selects return seven columns: date text from the period boxes, the ledger
                ' name, the type OB or CB, a blank number, the balance, and blank Debit and
                ' Credit. The balance sits in column 5, which the split further down reads and
                ' then deletes.
                sOB = "'" & Txt_StartingPeriod.Text & "' as [Date] ,$Name as [Ledger Name],'OB' as [VrcType],' ' as [VrcNo], $OpeningBalance,' ' as Debit,' ' as Credit"
                sCB = "'" & Txt_EndingPeriod.Text & "' as [Date] ,$Name as [Ledger Name],'CB' as [VrcType],' ' as [VrcNo], $_ClosingBalance,' ' as Debit, ' ' as Credit"
                Try
                    GlobalVariable1.STartProgressBar()

                    Dim qtObjTlyData As Excel.QueryTable
                    Dim conn As Object = Nothing
                    Dim rs As Object = Nothing

                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and that
                        ' picks the matching ODBC DSN. A failed open returns from the whole method
                        ' after the message, so no later ledger gets balance rows.
                        If IntPtr.Size = 4 Then
                            conn = CreateObject("ADODB.Connection")
                            conn.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            conn = CreateObject("ADODB.Connection")
                            conn.Open("DSN=TallyODBC64_9000;")
                        End If

                    Catch ex As Exception
                        GlobalVariable1.EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub

                    End Try

                    Dim oCount As Integer = 1

                    Try
                        ' Dots and commas become spaces in Ledger; the balance lookups below use
                        ' the name as listed.
                        Ledger = Ledger.Replace(".", " ")
                        Ledger = Ledger.Replace(",", " ")
                    Catch ex As Exception

                    End Try

                    Try

                        rs = CreateObject("ADODB.Recordset")
                        rs.CursorLocation = 3
                        ' The lookup uses the item text rather than the edited Ledger, with single
                        ' quotes doubled for the SQL literal, so Cash's becomes Cash''s.
                        ' CursorLocation 3 is the ADO client-side cursor, and the 1 and 3 passed
                        ' to Open are a keyset cursor and optimistic locking.
                        rs.Open("Select " & sOB & " from  Ledger Where $Name = '" & Item.ToString().Replace("'", "''") & "'", conn, 1, 3)

                        Try
                            GlobalVariable1.HttpReplace()
                        Catch ex As Exception
                        End Try

                    Catch ex As Exception
                        GlobalVariable1.EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        If conn IsNot Nothing Then conn.Close()
                        Exit Sub

                    End Try

                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try

                    ' Sheets.Add places a scratch sheet before the active one and activates it.
                    ' Both recordsets are written here first and reshaped before the rows are
                    ' copied.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "TrailBalance"
                        TblName = "TrailBalance"
                    Catch ex As Exception
                        ' If a sheet named TrailBalance already exists, the seconds of the current
                        ' time are appended, so second 7 gives TrailBalance_7. TblName keeps the
                        ' actual name so that the sheet can be deleted at the end of the pass.
                        TblName = "TrailBalance" & "_" & Now.Second
                        Globals.ThisAddIn.Application.ActiveSheet.Name = TblName
                    End Try

                    Try
                        GlobalVariable1.Delimiters()
                    Catch ex As Exception
                    End Try

                    qtObjTlyData = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet().index).Range("A1"))
                    ' Refresh writes the recordset's header into row 1 and the opening balance row
                    ' below it.
                    qtObjTlyData.Refresh()
                    rs.Close()

                    Try
                        rs = CreateObject("ADODB.Recordset")
                        rs.CursorLocation = 3
                        rs.Open("Select " & sCB & " from  Ledger Where $Name ='" & Item.ToString().Replace("'", "''") & "'", conn, 1, 3)

                        Try
                            GlobalVariable1.HttpReplace()
                        Catch ex As Exception
                        End Try

                    Catch ex As Exception
                        GlobalVariable1.EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        If conn IsNot Nothing Then conn.Close()
                        Exit Sub
                    End Try

                    ' lastrow is the first free row after the opening rows; with a header and one
                    ' opening row it is 3. The second query table writes its own header at that
                    ' row and the closing row below it.
                    Dim lastrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                    qtObjTlyData = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A" & CStr(lastrow)))
                    ' cDs is replaced with an empty DataSet here. The grouping step later reads
                    ' cDs.Tables(0) after calling FrmResultsEarlyBinding.
                    GlobalVariable1.cDs = New DataSet()
                    qtObjTlyData.Refresh()

                    rs.Close()
                    ' The connection is closed and released for each ledger; the next ledger opens
                    ' a fresh one.
                    conn.Close()
                    conn = Nothing

                    Try

                        Dim startDateValue As Date
                        startDateValue = CDate(StartDate1)

                        Dim endDateValue As Date
                        endDateValue = CDate(EndDate1)
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.Cells(1, 1).select()

                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                        ' Every $ is removed from the header cells, from A1 to the last filled
                        ' cell of row 1.
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                                    SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                       ReplaceFormat:=False)

                        Globals.ThisAddIn.Application.Rows(CStr(lastrow) & ":" & CStr(lastrow)).select()

                        ' The second header sits at lastrow and is deleted with the rows below
                        ' shifted up. In the example, the closing row moves from row 4 to row 3.
                        Globals.ThisAddIn.Application.Selection.entirerow.delete(Shift:=Excel.XlDirection.xlUp)

                        Dim DataRangeAddr As String
                        ' Rows above lastrow are opening rows and get the start date; the rest are
                        ' closing rows and get the end date. In the example, row 2 gets StartDate1
                        ' and row 3 gets EndDate1, both converted with CDate.
                        For rowCount As Integer = 2 To Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count

                            If rowCount < lastrow Then
                                Globals.ThisAddIn.Application.Cells(rowCount, 1).value = startDateValue
                            Else
                                Globals.ThisAddIn.Application.Cells(rowCount, 1).value = endDateValue
                            End If

                            Try
                                ' A positive balance goes to column 7, Credit, with 0 in column 6.
                                ' A zero or negative balance goes to column 6, Debit, as its
                                ' absolute value, with 0 in column 7. So 1500 gives 0 and 1500,
                                ' and -200 gives 200 and 0. A cell that cannot be compared throws
                                ' and is left unsplit.
                                If Globals.ThisAddIn.Application.Cells(rowCount, 5).value > 0 Then
                                    Globals.ThisAddIn.Application.Cells(rowCount, 7).value = Globals.ThisAddIn.Application.Cells(rowCount, 5).value
                                    Globals.ThisAddIn.Application.Cells(rowCount, 6).value = 0
                                Else
                                    Globals.ThisAddIn.Application.Cells(rowCount, 7).value = 0
                                    Globals.ThisAddIn.Application.Cells(rowCount, 6).value = Math.Abs(Globals.ThisAddIn.Application.Cells(rowCount, 5).value)
                                End If
                            Catch ex As Exception
                            End Try

                        Next
                        ' Column 5 is removed only after the split, since the loop above reads it, and an
                        ' empty column is inserted at C for the account, so Debit and Credit sit in F and G.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(5).EntireColumn.Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(3).EntireColumn.Insert()

                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        DataRangeAddr = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                        ' Swapping $A$1 for $A$2 drops the header row from the address, so
                        ' $A$1:$G$3 becomes $A$2:$G$3. The sort below keys on the second column of
                        ' that range, the ledger name.
                        DataRangeAddr = DataRangeAddr.Replace("$A$1", "$A$2")
                        Globals.ThisAddIn.Application.ActiveSheet.range(DataRangeAddr).select()

                        Try
                            With Globals.ThisAddIn.Application.ActiveSheet.Sort
                                .SortFields.Clear()
                                .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                                .SetRange(Globals.ThisAddIn.Application.Selection)
                                .Apply()
                            End With
                        Catch ex As Exception
                        End Try


                        'Copy and paste the other rows

                        Globals.ThisAddIn.Application.Cells(1, 1).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.range(DataRangeAddr).select()
                        ' The reshaped rows are copied and pasted at DetailsRow on the
                        ' SheetFileName sheet. If selecting that sheet fails, the paste lands on
                        ' whichever sheet is active.
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Try
                            Globals.ThisAddIn.Application.Sheets(SheetFileName).Select()
                        Catch ex As Exception
                        End Try
                        ' With a header and 120 voucher rows, the used range has 121 rows, so the
                        ' balance rows land from row 122. Recomputing this for each ledger puts
                        ' each pair below the rows pasted before it.
                        DetailsRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A" & CStr(DetailsRow)).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Paste()
                        DataRangeAddr = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                        DataRangeAddr = DataRangeAddr.Replace("$A$1", "$A$2")
                        Globals.ThisAddIn.Application.ActiveSheet.range(DataRangeAddr).select()

                        Try
                            With Globals.ThisAddIn.Application.ActiveSheet.Sort
                                .SortFields.Clear()
                                .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                                .SetRange(Globals.ThisAddIn.Application.Selection)
                                .Apply()
                            End With
                        Catch ex As Exception

                        End Try

                        Dim DataRangeAddr_Spl As String = Nothing
                        DataRangeAddr_Spl = Globals.ThisAddIn.Application.ActiveSheet.usedRange.address
                        DataRangeAddr_Spl = DataRangeAddr_Spl.Replace("$", "")
                        Dim array_RangeAddr_Spl As String() = DataRangeAddr_Spl.Split(New Char() {":"c})

                        'Applying the Sorting logic
                        Try
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Clear()
                            ' The whole detail sheet, excluding the header, is sorted by date in
                            ' column A and then by the type text in column D, such as OB and CB.
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort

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
                            'Select a2 and go on with Next operation ie select full blank, goto special type=blank, then go to row--> Right click--> delete
                            Globals.ThisAddIn.Application.Range("A2").Select()

                            ' The format of A2 is pasted onto all of column A, so the pasted
                            ' balance dates and the voucher dates share one cell format.
                            Globals.ThisAddIn.Application.Selection.Copy()

                            Globals.ThisAddIn.Application.Range("A1:A1048576").Select()
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = False

                            Globals.ThisAddIn.Application.Range("A2").Select()
                        Catch ex As Exception
                        End Try

                        ' The scratch sheet is deleted by the name kept in TblName, and then the
                        ' detail sheet is selected again for the alignment steps.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TblName).delete()
                        Globals.ThisAddIn.Application.Sheets(SheetFileName).Select()
                        Globals.ThisAddIn.Application.Cells(1, 1).select()

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                            ' Columns D, E and F are right aligned on the detail sheet after each
                            ' ledger's balance rows are added.
                            Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.Cells(1, 1).select()
                        Catch ex As Exception

                        End Try

                        'Making the header row bold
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
                        GlobalVariable1.EndProgressBar()
                    End Try
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
            Next Item
            Try
                GlobalVariable1.EndProgressBar()
                Del_EmpCol()
            Catch ex As Exception

            End Try

            Try
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception

            End Try

            Try
                'Autofilter and Select FirstCell in the Excel Sheet
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()

            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            ' Any error that escapes the steps above ends the method here with the error text
            ' shown, before the grouping and duplicate check run.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        ' Runs once the steps above have completed.
        Del_EmpCol()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

        'Voucher number column as General format
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
            ' The VchNumber header is looked up in row 1, and its column is set to General format.
            ' If the header is missing, Find returns Nothing, the Select call throws, and the
            ' catch only returns to A1.
            Globals.ThisAddIn.Application.Selection.Find(What:="VchNumber", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            Dim VchNumCol As String = Globals.ThisAddIn.Application.Selection.Address
            VchNumCol = GlobalVariable1.REMOVEALPHA(VchNumCol)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(VchNumCol & ":" & VchNumCol).Select()
            Globals.ThisAddIn.Application.Selection.NumberFormat = "General"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        End Try

        'Grouping the rows of the sheet
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            GlobalVariable1.STartProgressBar()
            ' SummarySheet is the name of the active sheet. The grouped query reads that sheet
            ' through the ACE Excel provider as the table [name$].
            Dim SummarySheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim FirstColStr As String = ""
            Dim GroupColStr As String = ""
            Dim QryStr As String
            Dim ResultSheet As String
            Dim FrmNav As FrmNavigate
            Dim ColCountObj As Object
            Dim ColNo As Object
            Dim ColHeader As String
            Try
                ColCountObj = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                For ColNo = 1 To ColCountObj
                    ColHeader = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColNo).Value
                    Try
                        ' A dot in a header is written as # in the query. The header row of the
                        ' exported result is turned back from # to . further down.
                        ColHeader = ColHeader.Replace(".", "#")
                    Catch ex As Exception

                    End Try
                    ' Every column is both wrapped in First() and listed in GROUP BY, so the query
                    ' returns one row per distinct combination of all values, which drops exact
                    ' duplicate rows. For a sheet S with headers Date and Type, the query is
                    ' SELECT First([S$].[Date]) as [Date],First([S$].[Type]) as [Type] FROM [S$]
                    ' Group By [S$].[Date],[S$].[Type].
                    FirstColStr = FirstColStr & "First([" & SummarySheet & "$].[" & ColHeader & "]) as [" & ColHeader & "],"
                    GroupColStr = GroupColStr & "[" & SummarySheet & "$].[" & ColHeader & "],"
                Next
                FirstColStr = FirstColStr.TrimEnd(","c)
                GroupColStr = GroupColStr.TrimEnd(","c)
            Catch ex As Exception

            End Try

            GlobalVariable1.GFName = "LedVch_Extract"
            QryStr = "SELECT " & FirstColStr & " FROM [" & SummarySheet & "$] Group By " & GroupColStr
            ' The query and the workbook path are handed over through gREQryStr and s in
            ' GlobalVariable1 before FrmResultsEarlyBinding is called.
            GlobalVariable1.gREQryStr = QryStr
            ResultSheet = ""
            GlobalVariable1.s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            FrmNav = New FrmNavigate()
            With FrmNav
                If GlobalVariable1.FrmResultsEarlyBinding() Then
                    ' An empty result in cDs ends the method with a message, and the sheets built
                    ' so far stay in the workbook.
                    If GlobalVariable1.cDs.Tables(0).Rows.Count = 0 Then
                        GlobalVariable1.EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ' LoadClassify and then ExportToExcel run on the navigation form, and the
                    ' sheet active afterwards is taken as the result sheet.
                    .LoadClassify()
                    .ExportToExcel()
                    ResultSheet = Globals.ThisAddIn.Application.ActiveSheet.Name
                End If
            End With

            Try
                ' The original sheet is deleted and the exported result takes its name, so later
                ' code that looks the sheet up by SummarySheet finds the grouped data.
                Globals.ThisAddIn.Application.Sheets(SummarySheet).Delete()
                Globals.ThisAddIn.Application.Sheets(ResultSheet).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Name = SummarySheet
                Globals.ThisAddIn.Application.Columns("E:F").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Rows("1:1").Select()
                Try
                    ' Each # in the header row is turned back into a dot, which undoes the
                    ' substitution made for the query.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#", Replacement:=".", LookAt:=Excel.XlLookAt.xlPart, _
                    SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                       ReplaceFormat:=False)
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:="VchNumber", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                Dim VchNumCol As String = Globals.ThisAddIn.Application.Selection.Address
                VchNumCol = GlobalVariable1.REMOVEALPHA(VchNumCol)
                Globals.ThisAddIn.Application.ActiveSheet.Columns(VchNumCol & ":" & VchNumCol).Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "General"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            End Try
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception

        End Try

        'Column list for the duplicate voucher check
        Dim SelectCols As String = Nothing
        Dim HeaderList As New ArrayList()
        Dim HeaderNo As Object
        ' Header names are kept in HeaderList so they can be written back onto the duplicate
        ' sheet, which is pasted without headers.
        For HeaderNo = 1 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            Dim HeaderName As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, HeaderNo).Value
            HeaderList.Add(HeaderName)
            If HeaderName = "Date" Then
                ' The Date column is returned as text through Format with dd-MMM-yyyy, and other
                ' columns are selected as they are. For headers Date and VchNumber, SelectCols
                ' becomes Format([Date],'dd-MMM-yyyy') As [Date],[VchNumber].
                SelectCols = SelectCols & "Format([" & HeaderName & "],'dd-MMM-yyyy') As [" & HeaderName & "],"
            Else
                SelectCols = SelectCols & "[" & HeaderName & "],"
            End If
        Next
        SelectCols = SelectCols.TrimEnd(","c)

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            processThread.Show("Validating Data...Please Wait")
            Dim LedSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim DupSheetName As String = Nothing
            GlobalVariable1.s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            GlobalVariable1.GFName = "LedVch_Extract"
            ' SELECT INTO writes Temp_Table1 into the Access file at the given path, with one row
            ' per voucher type and number and the count of sheet rows in that group. IsNull
            ' returns True or False and never Null, so Count counts every row of the group.
            Dim TempTableQry As String = "SELECT * Into [;database=C:\ProgramData\WINCER\T_CAAT\Wincer.mdb].[Temp_Table1] From (SELECT [VchType] As ClassifyOn_VchType, [VchNumber],(Count(isnull([VchNumber]))) As [Cnt_VchNumber] FROM [" & LedSheetName & "$] Group By [VchNumber],[VchType] Order By [VchType] Asc)  As Tab1"
            ' SELECT INTO fails when the target table already exists, so any earlier Temp_Table1
            ' is dropped first.
            GlobalVariable1.DropIfExists("Temp_Table1")
            Dim ExcelConn As New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & GlobalVariable1.s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
            Dim ExcelCmd As OleDbCommand = Nothing
            ExcelConn.Open()
            Try
                ExcelCmd = New OleDbCommand(TempTableQry, ExcelConn)
                ExcelCmd.ExecuteNonQuery()
                ExcelCmd.Cancel()
            Finally
                ExcelConn.Close()
            End Try
            Dim DupCountDs As New DataSet()
            Try
                Dim MdbConn As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\WINCER\T_CAAT\Wincer.mdb;Jet OLEDB:Database Password=;")
                Dim MdbCmd As OleDbCommand = Nothing
                Dim MdbAdapter As OleDbDataAdapter = Nothing
                Dim MdbQry As String = "Select * From [Temp_Table1]"
                MdbConn.Open()
                MdbCmd = New OleDbCommand(MdbQry, MdbConn)
                MdbAdapter = New OleDbDataAdapter(MdbCmd)
                ' If reading the temp table fails, DupCountDs has no tables, and the Tables(0)
                ' access below throws into the empty catch, so no duplicate sheet is made.
                MdbAdapter.Fill(DupCountDs)
                MdbCmd.Cancel()
                MdbConn.Close()
            Catch ex As Exception

            End Try

            Try
                Dim DupConn As New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & GlobalVariable1.s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
                DupConn.Open()
                GlobalVariable1.DrillDataSet = New DataSet()
                Dim DupRowCount As Integer = 0
                ' One query is run per type and number group from the temp table, all on a single
                ' open connection to the workbook.
                For RowNo As Integer = 0 To DupCountDs.Tables(0).Rows.Count - 1
                    Dim VchTypeVal As String = Nothing
                    Dim VchNumVal As String = Nothing
                    Dim VchCntVal As String = Nothing
                    Dim DupQry As String = Nothing
                    VchTypeVal = DupCountDs.Tables(0).Rows(RowNo)(0).ToString()
                    VchNumVal = DupCountDs.Tables(0).Rows(RowNo)(1).ToString()
                    VchCntVal = DupCountDs.Tables(0).Rows(RowNo)(2).ToString()
                    Dim VchDs As New DataSet()
                    Dim DupCmd As OleDbCommand = Nothing
                    Dim DupAdapter As OleDbDataAdapter = Nothing
                    ' A group counted exactly 2 returns only its first row; any other count,
                    ' including 1, returns every row of the group. The rows of all groups are then
                    ' merged into one table.
                    If CDbl(VchCntVal) = 2 Then
                        DupQry = "Select Top 1 " & SelectCols & " From [" & LedSheetName & "$] WHERE [VchType]=? And [VchNumber] = ?"
                    Else
                        DupQry = "Select " & SelectCols & " From [" & LedSheetName & "$] WHERE [VchType]=? And [VchNumber] = ?"
                    End If
                    DupCmd = New OleDbCommand(DupQry, DupConn)
                    ' OLE DB parameters are bound by position to the ? marks, so VchType must be
                    ' added before VchNumber, and the names themselves are not used for matching.
                    ' The number is passed as the raw value from the temp table.
                    DupCmd.Parameters.AddWithValue("@VchType", VchTypeVal)
                    DupCmd.Parameters.AddWithValue("@VchNumber", DupCountDs.Tables(0).Rows(RowNo)(1))
                    DupAdapter = New OleDbDataAdapter(DupCmd)
                    DupAdapter.Fill(VchDs)
                    DupCmd.Cancel()
                    If IsNothing(GlobalVariable1.DrillDataSet) Then
                        GlobalVariable1.DrillDataSet = VchDs
                    Else
                        ' Merge adds each query's rows to the table with the same name already in
                        ' DrillDataSet, so all results end up in Tables(0).
                        GlobalVariable1.DrillDataSet.Merge(VchDs)
                    End If
                Next
                DupConn.Close()
                ' DupRowCount is the total number of merged rows. Zero skips building the
                ' duplicate sheet and the swap below.
                DupRowCount = GlobalVariable1.DrillDataSet.Tables(0).Rows.Count
                If DupRowCount >= 1 Then
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Try
                        DataGridView1.DataSource = GlobalVariable1.DrillDataSet.Tables(0).DefaultView
                        Dim DupWs As Object
                        Dim DupName As String
                        Dim NumericCols As ArrayList
                        Dim DupWorkSheet As Object
                        Dim MissingVal As Object
                        Dim GridCol As Object
                        Try
                            For Each GridCol In DataGridView1.Columns
                                ' Each column is tagged S, c or D from its value type, and the c
                                ' and D columns are right aligned later. The CType to
                                ' DataGridViewTextBoxColumn throws for any other column kind, and
                                ' the catch then stops tagging the remaining columns.
                                Select Case CType(GridCol, DataGridViewTextBoxColumn).ValueType.FullName
                                    Case "S", "System.String", "System.Boolean", "System.Byte", "System.Char"
                                        GridCol.tag = "S"
                                    Case "N", "c", "System.Decimal", "System.Double", "System.Int16", "System.Int32", "System.Int64", "System.SByte", "System.Single", "System.UInt16", "System.UInt32", "System.UInt64"
                                        GridCol.tag = "c"
                                    Case "D", "System.DateTime", "System.TimeSpan"
                                        GridCol.tag = "D"
                                End Select
                            Next
                            Try
                                DateSettings("dd' 'MMM' 'yyyy")
                            Catch ex As Exception

                            End Try
                        Catch ex As Exception

                        End Try

                        DupWs = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet)
                        DupName = LedSheetName & "_Dup"
                        Dim NewSheetName As String
                        Try
                            NewSheetName = DupName
                            ' If the _Dup name cannot be set, DupSheetName stays Nothing, and the
                            ' swap below is skipped, leaving both sheets in the workbook.
                            Globals.ThisAddIn.Application.ActiveSheet.Name = NewSheetName
                            DupSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch
                        End Try

                        NumericCols = New ArrayList()
                        Dim GridColumn As DataGridViewColumn
                        Try
                            For Each GridColumn In DataGridView1.Columns
                                If GridColumn.Tag = "N" Or GridColumn.Tag = "c" Or GridColumn.Tag = "D" Then
                                    NumericCols.Add(GridColumn.Index)
                                End If
                            Next
                        Catch ex As Exception

                        End Try

                        DupWorkSheet = Globals.ThisAddIn.Application.ActiveSheet
                        MissingVal = System.Reflection.Missing.Value
                        With DupWorkSheet
                            .Range("A1", MissingVal).EntireRow.Font.Bold = True
                            DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                            DataGridView1.SelectAll()
                            Dim GridClipText As String = TryCast(DataGridView1.GetClipboardContent().GetData(System.Windows.Forms.DataFormats.UnicodeText), String)
                            Clipboard.SetText(GridClipText, System.Windows.Forms.TextDataFormat.UnicodeText)
                            ' As on the detail sheet, rows go from A2 to RowCount + 1, and row 1
                            ' is left empty here.
                            .Range("A2:" & GlobalVariable1.ConvertToLetter(DataGridView1.ColumnCount) & CStr(DataGridView1.RowCount + 1), MissingVal).Select()
                            .Paste()
                            Clipboard.Clear()
                        End With
                        releaseObject1(DupWorkSheet)

                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        Try
                            For ColIdx As Integer = 0 To NumericCols.Count - 1
                                Globals.ThisAddIn.Application.ActiveSheet.columns(NumericCols(ColIdx) + 1).select()
                                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            Next
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Catch ex As Exception

                        End Try
                        Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try
                    Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
                End If

                If DupRowCount <> 0 AndAlso DupSheetName IsNot Nothing Then
                    ' The grouped sheet is replaced by the duplicate sheet, which takes its name.
                    ' The saved headers are written into the empty first row, so later lookups by
                    ' header name still work.
                    Globals.ThisAddIn.Application.Sheets(LedSheetName).Delete()
                    Globals.ThisAddIn.Application.Sheets(DupSheetName).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Name = LedSheetName
                    For HeaderIdx As Integer = 0 To HeaderList.Count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, HeaderIdx + 1).Value = HeaderList(HeaderIdx).ToString()
                    Next
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

        ' ResultSheetName is taken from the sheet active after the duplicate step. The narration
        ' clean-up further down returns to it by that name.
        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Dim ResultSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name

        'Sorting the final sheet
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ResultSheetName).Sort.SortFields.Clear()
            ' The sheet is sorted by columns A, D, E and then B, with the header row excluded by
            ' the Header setting.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ResultSheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ResultSheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ResultSheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ResultSheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("B2:B1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ResultSheetName).Sort
                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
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
            ' The active sheet is read again here because Load_CorrespondingLedgerName runs in
            ' between. That sheet is then sorted by columns A, C and D.
            Dim SortSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SortSheetName).Sort.SortFields.Clear()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SortSheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SortSheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("C2:C1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SortSheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SortSheetName).Sort
                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
        Catch ex As Exception

        End Try

        'Deleting the "Narration" columns
        Try
            Dim CurrentSheet As String = Nothing
            CurrentSheet = Globals.ThisAddIn.Application.ActiveSheet.Name
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
            ' The Narration column is found by its header and deleted on the active sheet, then on
            ' ResultSheetName, before the sheet that was active is selected again. A missing
            ' header on the first sheet throws before the second sheet is touched.
            Globals.ThisAddIn.Application.Selection.Find(What:="Narration", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            Dim NarrationCol As String = Globals.ThisAddIn.Application.Selection.Address
            NarrationCol = GlobalVariable1.REMOVEALPHA(NarrationCol)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(NarrationCol & ":" & NarrationCol).EntireColumn.Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Sheets(ResultSheetName).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
            Globals.ThisAddIn.Application.Selection.Find(What:="Narration", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            Dim NarrationCol2 As String = Globals.ThisAddIn.Application.Selection.Address
            NarrationCol2 = GlobalVariable1.REMOVEALPHA(NarrationCol2)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(NarrationCol2 & ":" & NarrationCol2).EntireColumn.Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Sheets(CurrentSheet).Select()
        Catch ex As Exception

        End Try

        Del_EmpCol()
        ' The final clean-up runs on whichever sheet is active after the narration step, followed
        ' by an autofit of all columns.
        CalculatingSumOfvalue()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Globals.ThisAddIn.Application.Columns.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        GlobalVariable1.EndProgressBar()

    End Sub

End Class
