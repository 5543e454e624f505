' For each name in Ary_SundryCreditorsLedgers, the code escapes the name for XML, builds a Ledger
' Vouchers export request in GlobalVariable1.RequestXML, and reads the reply returned by
' GlobalVariable1.Response_TallyRequest. It then patches the reply text: accented letters are
' restored, line breaks, quotes and control characters are removed, and narration elements are
' inserted. XmlDocument parses the patched text into six parallel lists, one per field, which are
' joined by position. Only rows whose voucher type is "Jrnl" go into DGV_LedVch_Summary, which is
' cleared for every ledger and used as the staging area. Each ledger that has rows then gets its
' own new worksheet, filled by copying the grid through the clipboard, then formatted, filtered
' and sorted.
Imports System.IO
Imports System.Math
Imports System.Text
Imports System.Xml
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs one request, parse and sheet-writing pass per ledger. A ledger is skipped without a
    ''' sheet, and the loop goes on to the next name, when its reply is an empty envelope, when no
    ''' reply is received, or when it yields no journal rows.
    ''' </summary>
    Private Sub SundryCreditorsWithJournal4LedgerOption_SepWSLogic()
        ' Screen updating and alerts are switched off once, before the loop. The only place that
        ' turns screen updating back on is the no-response Catch below, so after one failure the
        ' rest of the run updates the screen.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        'This is your datagrid view name which is used throughout your report
        DGV_LedVch_Summary.DataSource = Nothing
        ' The grid is unbound first because a DataGridView with a DataSource does not allow rows
        ' to be cleared or added in code, and this method fills it with Rows.Add.
        DGV_LedVch_Summary.Rows.Clear()


        GlobalVariable1.STartProgressBar()
        Dim Response As String = Nothing
        ' RequestXML is shared state: it is reset here, then rewritten for each ledger just before
        ' Response_TallyRequest is called.
        GlobalVariable1.RequestXML = Nothing

        ' Ledger holds the working copy of the name and is escaped below for the request, while
        ' SCName keeps the name as listed.
        For Each SCName In Ary_SundryCreditorsLedgers
            Ledger = SCName.ToString

            ' Each check below runs in turn, so every listed character found is handled.
            If Ledger.Contains("&") Then
                Try
                    ' The name is inserted raw into the LEDGERNAME element of the request XML, so
                    ' "&" must become the entity "&amp;".
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try

            End If
            If Ledger.Contains(Chr(34)) Then
                Try
                    ' Double quotes are sent as the entity "&quot;", so the name stays whole.
                    Ledger = Ledger.Replace(Chr(34), "&quot;")
                Catch ex As Exception

                End Try
            End If
            ' Each accented letter handled from here on becomes a decimal character reference.
            ' These steps come after the "&" step so that the "&" of a reference such as "&#194;"
            ' is not turned into "&amp;". Example: "Âbc & Co" becomes "Âbc &amp; Co", then
            ' "&#194;bc &amp; Co".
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
            ' The small letters follow the same pattern as the capitals above, each with its own
            ' code. A name holding several of these letters has every one of them replaced, since
            ' each check runs whatever the earlier ones found.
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
            ' Angle brackets are escaped last, after every "&" step, so the "&" they introduce is
            ' left alone. "A<B>" is sent as "A&lt;B&gt;".
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")

            Try

                ' The escaped name goes into LEDGERNAME. The two pickers supply the period as
                ' day/month/year without zero padding, so a value with day 5 and month 4 is
                ' written as 5/4/ followed by the year. The REPORT block sets ExplodeVNum to Yes
                ' and the other listed flags to No.
                GlobalVariable1.RequestXML = "<ENVELOPE>" &
                                        "<HEADER>" &
                                        "<VERSION>1</VERSION>" &
                                        "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                        "<TYPE>Data</TYPE>" &
                                        "<ID>Ledger Vouchers</ID>" &
                                        "</HEADER>" &
                                        "<BODY>" &
                                        "<DESC>" &
                                        "<STATICVARIABLES>" &
                                        "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                        "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" &
                                        "</STATICVARIABLES>" &
                                            "<TDL>" &
                                        "<TDLMESSAGE>" &
                                          "<REPORT NAME=" & Chr(34) & "Ledger Vouchers" & Chr(34) & " " & "ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" &
                                        "<ADD> SET:ExplodeVNum :" & Chr(34) & "Yes" & Chr(34) & "</ADD>" &
                                        "<ADD> SET: ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
                                                "<ADD> SET: SVFROMDATE :" & Chr(34) & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & Chr(34) & "</ADD>" &
                                        "<ADD> SET: SVTODATE :" & Chr(34) & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & Chr(34) & "</ADD>" &
                                        "<ADD> SET: ExplodeNarrFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
                                        "<ADD> SET: DBBillExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
                                        "</REPORT>" &
                                        "</TDLMESSAGE>" &
                                        "</TDL>" &
                                        "</DESC>" &
                                        "</BODY>" &
                                        "</ENVELOPE>"
                Response = Nothing
                ' The reply string returned here is the only input to all of the parsing below.
                Response = GlobalVariable1.Response_TallyRequest()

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

                    ' When the name has none of the listed letters, every "?" is dropped from the
                    ' whole reply. If Response_TallyRequest returned Nothing, this Replace, or the
                    ' Contains below, throws and control goes to the no-response Catch.
                    Response = Response.Replace("?", "")
                End If

                ' An envelope with nothing inside means no vouchers came back for this ledger and
                ' period. Validation is set, and Continue For skips HttpReplace and every later
                ' step, so no sheet is created.
                If Response.Contains("<ENVELOPE></ENVELOPE>") Then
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
                ' After the message, the loop moves on to the next ledger.
                GlobalVariable1.EndProgressBar()
                ' This Catch runs once per failing ledger, so several failures show several
                ' message boxes, and screen updating stays on from the first one onward.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Continue For
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try


            Dim xmlResponse As String = Nothing
            xmlResponse = RTxt_XML.Text
            ' The rich text box value is overwritten at once, so xmlResponse always ends up as the
            ' reply text.
            xmlResponse = Response

            ' The reply goes on the clipboard only when it has text, because Clipboard.SetText
            ' throws on an empty or null string. The clipboard is cleared again a few steps later.
            If Not String.IsNullOrEmpty(xmlResponse) Then Clipboard.SetText(xmlResponse)

            ' The sheet added below goes after the active sheet and becomes the active one. It is
            ' the same sheet removed by ActiveSheet.Delete further down, so the workbook has the
            ' same sheets when this stage ends.
            Dim nType69 As Object
            'CREATE BLANK EXCEL SHEET

            nType69 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            Try
                Try
                    ' Carriage returns and line feeds become spaces, so the whole reply sits on
                    ' one line and the tag patterns below can be matched as plain text.
                    xmlResponse = xmlResponse.Replace(vbCr, " ")
                Catch ex As Exception

                End Try
                Try

                    xmlResponse = xmlResponse.Replace(vbLf, " ")

                Catch ex As Exception

                End Try

                If xmlResponse.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    ' Empty date elements are removed, so only dates that have text remain among
                    ' the DSPVCHDATE nodes read later.
                    xmlResponse = xmlResponse.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If

                If xmlResponse.Contains("</DSPVCHCRAMT>") Then
                    ' Every credit amount closing tag gets an empty VCHLEDNARREXPLOSION element
                    ' directly after it.
                    xmlResponse = xmlResponse.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If

                ' Where the reply already had a VCHLEDNARREXPLOSION element exactly six spaces
                ' after the credit amount, the empty one just added is taken out again. Only the
                ' original element is left there.
                If xmlResponse.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    xmlResponse = xmlResponse.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try

            Response = xmlResponse

            Try
                ' All double quotes are removed and the ends trimmed. The Catch absorbs the
                ' exception Replace raises when Response is Nothing.
                Response = Response.Replace(Chr(34), "").Trim
            Catch ex As Exception

            End Try


            Try
                Clipboard.Clear()

            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Alerts are switched off again right before the delete, so Excel removes the
                ' temporary sheet without asking for confirmation.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception

            End Try


            GlobalVariable1.EndProgressBar()
            ' Ledger is still in its escaped form here, so a name such as "A & B" appears in the
            ' message as "A &amp; B".
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")


            ' In Visual Basic, a String compared with = to Nothing also counts as equal when it is
            ' empty, so an empty reply skips the regex as well.
            If Response = Nothing Then
                GlobalVariable1.EndProgressBar()
            Else
                Try
                    Dim Resp As String = Response
                    ' Encoded line breaks and &quot; entities are stripped before parsing. Quotes
                    ' written as entities therefore disappear from the values too.
                    Dim myReg1 As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                    Dim input As String = Resp
                    Dim output1 As String = myReg1.Replace(input, "")
                    Response = output1


                Catch ex As Exception

                End Try

            End If

            'CHECK LEDGER VOUCHERS WITH BILL BY BILL BREAKUP
            'THIS WILL EXUDE A SHEET WITH LEDGER DETAILS + TRANSACTION DETAILS WITHIN THE SHEET ITSELF


            Try
                ' Control character 5 is not allowed in XML 1.0, so it is replaced with a space
                ' before XmlDocument reads the text.
                Response = Response.Replace(Chr(5), " ")

            Catch ex As Exception

            End Try


            ' The grid is emptied again so that it holds only this ledger's rows when it is copied
            ' to the sheet.
            DGV_LedVch_Summary.Rows.Clear()
            Try
                Dim XmlDoc_1 As New XmlDocument

                Try
                    ' If the text does not load as XML, the reply is passed to GetNewXMLFile, and
                    ' the document is read from test_Db.XML in the WINCER\T_CAAT folder under
                    ' pfFolderPath. If that load also fails, the outer Catch ends parsing for this
                    ' ledger.
                    XmlDoc_1.Load(New StringReader(Response))
                Catch ex As Exception
                    GetNewXMLFile(Response)
                    XmlDoc_1.Load(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\" + "test_Db.XML")
                End Try

                Try
                    Response = Response.Replace("&amp:", "&")
                Catch ex As Exception

                End Try


                Dim nodeParse_LV As XmlNodeList
                Dim Date_LV As String = Nothing
                ' Each ArrayList feeds one output column. They are filled independently from the
                ' same root and joined only by index in the row loop.
                Dim ary_Date_LV As New ArrayList
                Dim LV_Particulars_LV As String = Nothing
                Dim ary_LV_Particulars_LV As New ArrayList
                Dim VoucherTypeName_LV As String = Nothing
                Dim ary_VoucherTypeName_LV As New ArrayList
                Dim VchNumber_LV As String = Nothing
                Dim ary_VchNumber_LV As New ArrayList
                Dim DrAmt_LV As String = Nothing
                Dim ary_DrAmt_LV As New ArrayList
                Dim CrAmt_LV As String = Nothing
                Dim ary_CrAmt_LV As New ArrayList
                ' The path is absolute, so the list holds the root only when it is named ENVELOPE.
                ' The field queries below look only at that root's direct children.
                nodeParse_LV = XmlDoc_1.DocumentElement.SelectNodes("/ENVELOPE")


                For Each Nodes_lv As XmlNode In nodeParse_LV
                    Dim RecordNumber As Integer = 0

                    Dim nodeDate_lv As XmlNodeList = Nodes_lv.SelectNodes("DSPVCHDATE")

                    ' The number of date nodes decides how many times the row loop runs, and every
                    ' list is read at the same position as the date.
                    For Each nd_Date As XmlNode In nodeDate_lv
                        Try
                            If nd_Date.InnerText <> "" Then
                                Date_LV = nd_Date.InnerText
                                ' A date is stored as the text CDate('…') wrapped around the raw
                                ' value, and the Replace calls on column A later strip that
                                ' wrapper. Example: "X" becomes "CDate('X')" here and "X" again on
                                ' the sheet.
                                Date_LV = "CDate('" & Date_LV & "')"
                                ary_Date_LV.Add(Date_LV)
                            Else
                                ' An empty date is not added to the list, so from that point the
                                ' date list has one entry fewer than the node count the row loop
                                ' uses.
                                Date_LV = "-"
                            End If

                        Catch ex As Exception

                        End Try
                    Next


                    Dim nodeParticular_lv As XmlNodeList = Nodes_lv.SelectNodes("DSPVCHLEDACCOUNT")

                    For Each nd_Particular As XmlNode In nodeParticular_lv

                        Try
                            ' Each DSPVCHLEDACCOUNT text is taken as it is, empty or not, and ends
                            ' up in column C.
                            LV_Particulars_LV = nd_Particular.InnerText

                            ary_LV_Particulars_LV.Add(LV_Particulars_LV)
                        Catch ex As Exception

                        End Try

                    Next


                    Dim nodeType_lv As XmlNodeList = Nodes_lv.SelectNodes("DSPVCHTYPE")

                    For Each nd_Type As XmlNode In nodeType_lv

                        Try
                            ' An empty voucher type is stored as "-" so this list keeps one entry
                            ' per node. Column D and the "Jrnl" filter both read this list.
                            If nd_Type.InnerText <> "" Then
                                VoucherTypeName_LV = nd_Type.InnerText
                            Else
                                VoucherTypeName_LV = "-"
                            End If
                            ary_VoucherTypeName_LV.Add(VoucherTypeName_LV)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim nodeVno_lv As XmlNodeList = Nodes_lv.SelectNodes("DSPEXPLVCHNUMBER")

                    For Each nd_Vno As XmlNode In nodeVno_lv

                        Try
                            If nd_Vno.InnerText <> "" Then
                                ' <DSPEXPLVCHNUMBER>    ,    , SI/65",    , 72506",   </DSPEXPLVCHNUMBER>
                                VchNumber_LV = nd_Vno.InnerText
                                ' The number is cut by position: the first six characters are
                                ' dropped, the rest is trimmed, and its last character is removed.
                                ' Example: "abcdef 12/7, " becomes " 12/7, ", then "12/7,", then
                                ' "12/7". Text shorter than six characters, or nothing left after
                                ' trimming, makes this throw. The Catch then skips the Add, so
                                ' later numbers in this list shift one place against the dates.
                                VchNumber_LV = VchNumber_LV.Remove(0, 6)
                                VchNumber_LV = VchNumber_LV.Trim().Remove(VchNumber_LV.Trim().Length - 1)
                            Else
                                VchNumber_LV = "-"

                            End If
                            ary_VchNumber_LV.Add(VchNumber_LV)

                        Catch ex As Exception

                        End Try

                    Next
                    '_________________________________________________________________________________________

                    Dim nodeDrAmt_lv As XmlNodeList = Nodes_lv.SelectNodes("DSPVCHDRAMT")

                    For Each nd_Dr As XmlNode In nodeDrAmt_lv
                        Try
                            DrAmt_LV = nd_Dr.InnerText
                            ' Every minus sign is removed, so a debit returned as "-1,250.00" is
                            ' stored as "1,250.00" for column F.
                            DrAmt_LV = DrAmt_LV.Replace("-", "")
                            ary_DrAmt_LV.Add(DrAmt_LV)

                        Catch ex As Exception

                        End Try

                    Next

                    Dim nodeCrAmt_lv As XmlNodeList = Nodes_lv.SelectNodes("DSPVCHCRAMT")

                    For Each nd_Cr As XmlNode In nodeCrAmt_lv
                        Try
                            CrAmt_LV = nd_Cr.InnerText
                            ' Credit amounts are kept exactly as returned, including any sign, and
                            ' go to column G.
                            ary_CrAmt_LV.Add(CrAmt_LV)

                        Catch ex As Exception

                        End Try

                    Next


                    ''LEV LedVch
                    For iPrt2 = 0 To nodeDate_lv.Count - 1
                        ' Every list is read at the index of the date node, so a row's fields line
                        ' up only while each list has one entry per date. Rows whose voucher type
                        ' is not "Jrnl" are skipped. This read has no Try of its own, so an index
                        ' past the end of the type list throws into the outer Catch and ends
                        ' parsing for this ledger.
                        If ary_VoucherTypeName_LV(iPrt2).ToString <> "Jrnl" Then Continue For
                        ' The new row is always the last one, so RowCount - 1 addresses it in each
                        ' of the cell writes below.
                        DGV_LedVch_Summary.Rows.Add()
                        Try
                            ' Each cell write has its own Try, so a list that is too short leaves
                            ' only that cell empty and the row is still kept.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = ary_Date_LV(iPrt2)
                        Catch ex As Exception

                        End Try
                        Try
                            ' Column B shows the ledger name as listed, before any escaping.
                            Ledger = SCName.ToString
                            ' Because Ledger itself is overwritten here, the sheet name built
                            ' below starts from the unescaped name whenever at least one row was
                            ' written.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = ary_LV_Particulars_LV(iPrt2)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = ary_VoucherTypeName_LV(iPrt2)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = ary_VchNumber_LV(iPrt2)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = ary_DrAmt_LV(iPrt2)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = ary_CrAmt_LV(iPrt2)
                        Catch ex As Exception

                        End Try

                    Next

                Next
            Catch ex As Exception
                ' Any failure while loading or parsing lands here. Rows already added stay in the
                ' grid and are still written to a sheet.
                GlobalVariable1.EndProgressBar()
            End Try

            ' A ledger with no journal rows gets no sheet, and the loop moves on to the next name.
            If DGV_LedVch_Summary.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                Continue For
            End If


            ' Validation is reset to "No" before the branch further down that tests it.
            Validation = "No"
            Globals.ThisAddIn.Application.ActiveWorkbook.Activate()
            Dim nType70 As Object
            Dim table_locSVD As String
            ' The result sheet is added after the active sheet and becomes the active one. Every
            ' ActiveSheet call from here to the end of the pass works on this sheet.
            nType70 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Reflection.Missing.Value, System.Reflection.Missing.Value)

            table_locSVD = GlobalVariable1.GFName
            Try
                ' If ListOfSheetNames throws, the whole renaming block is skipped and the sheet
                ' keeps the name Excel gave it.
                SheetFileName = GlobalVariable1.ListOfSheetNames(table_locSVD)

                Try
                    LedgerName1 = Ledger.Replace("&amp;", "&")
                    ' The sheet name is built from the name with "&amp;" turned back into "&",
                    ' passed through REMOVEALPHANUMERIC, and with spaces replaced by underscores.
                    LedgerName1 = GlobalVariable1.REMOVEALPHANUMERIC(LedgerName1)
                    LedgerName1 = LedgerName1.Replace(" ", "_")
                    Try
                        ' Substring(0, 31) keeps to Excel's 31-character limit on sheet names. It
                        ' throws when the name is shorter, and the Catch then keeps the whole
                        ' name.
                        LedgerName1 = LedgerName1.Substring(0, 31)
                    Catch ex As Exception
                        LedgerName1 = LedgerName1
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name() = LedgerName1
                Catch ex As Exception
                    ' When setting the name fails, for example because another sheet already uses
                    ' it, a shorter name is tried. It takes up to 20 characters, then "_" and the
                    ' current millisecond (0 to 999), so "ABC_Traders" may become
                    ' "ABC_Traders_457", at most 24 characters.
                    LedgerName1 = Ledger.Replace("&amp;", "&")
                    LedgerName1 = GlobalVariable1.REMOVEALPHANUMERIC(LedgerName1)
                    LedgerName1 = LedgerName1.Replace(" ", "_")
                    Try
                        LedgerName1 = LedgerName1.Substring(0, 20)

                    Catch ex1 As Exception
                        LedgerName1 = LedgerName1
                    End Try

                    LedgerName1 = LedgerName1 & "_" & Now.Millisecond
                    ' This second rename has no Try of its own. If it fails as well, the outer
                    ' Catch ignores it and the sheet keeps Excel's name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name() = LedgerName1

                End Try

            Catch ex As Exception

            End Try

            Try
                GlobalVariable1.Delimiters()

            Catch ex As Exception

            End Try

            Dim colNumber As Integer = 0
            For colNumber = 0 To DGV_LedVch_Summary.Columns.Count - 1

                ' Row 1 takes the grid's column header texts, one per column, starting at column
                ' A.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colNumber + 1) = DGV_LedVch_Summary.Columns(colNumber).HeaderText.ToString
            Next

            Dim xlSheet15 As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim objSht15 As Object = xlSheet15
            objSht15.Range("A1", misValue).EntireRow.Font.Bold = True
            ' The grid is copied without headers because row 1 already holds them.
            ' GetClipboardContent of the full selection gives tab-separated Unicode text, one line
            ' per grid row.
            DGV_LedVch_Summary.ClipboardCopyMode = Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_LedVch_Summary.SelectAll()
            Dim dataStr1 As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

            Clipboard.SetText(dataStr1, TextDataFormat.UnicodeText)
            ' Row 1 holds the headers, so the paste target ends at row RowCount + 1: ten grid rows
            ' fill rows 2 to 11. The last column letter comes from ConvertToLetter called with the
            ' grid's column count.
            objSht15.Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, misValue).Select

            objSht15.Paste()

            ' The clipboard is cleared once the paste is done.
            Clipboard.Clear()
            objSht15 = Nothing
            releaseObject1(xlSheet15)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, FreezePanes keeps row 1 in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Each used column is selected in turn. A column wider than 80 after autofit is capped
            ' at 80 and set to wrap, so long text grows downward instead of sideways.
            For C = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, C + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, C + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, C + 1).select()
            Next

            GlobalVariable1.FreezeHeaderRow()

            ' Both branches strip the CDate wrapper from column A. Only the second also adds the
            ' filter, alignment, number style, blank-row removal, sort and temporary file
            ' deletion.
            If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                    ' The two Replace calls work on part of the cell text, removing "CDate('" and
                    ' "')" separately. Together they turn "CDate('X')" into "X".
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
                    GlobalVariable1.HormoniseColName()
                Catch ex As Exception

                End Try

                Try

                    Globals.ThisAddIn.Application.Range("A1").Select
                    ' AutoFilter with no arguments switches the filter on here, so the
                    ' AutoFilterMode check at the end of the pass finds it set and leaves it
                    ' alone.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Try


                    ' Alignment follows the grid layout: A (date) right, B and C (ledger and
                    ' particulars) left, D to F (type, number, debit) right, and G (credit) left.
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
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select
                    ' Columns F and G hold the debit and credit amounts, and they get Excel's
                    ' Comma number style.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                    ' The header row is left aligned, replacing the centring set earlier.
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try

                Try
                    ' Rows with an empty voucher type in column D are removed. SpecialCells throws
                    ' when there are no blanks, and the Catch ignores that.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' The sort looks the sheet up by LedgerName1, so it applies only when the
                    ' sheet was given that name. Otherwise Worksheets.Item throws and the sheet
                    ' stays unsorted.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Item(LedgerName1).Sort.SortFields.Clear
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Item(LedgerName1).Sort.SortFields
                        ' Sort keys apply in the order they are added: date first, then voucher
                        ' type, then voucher number, each ascending.
                        .Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:= _
                        XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    End With

                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Item(LedgerName1).Sort.SortFields
                        .Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:= _
                        XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    End With
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Item(LedgerName1).Sort.SortFields
                        .Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:= _
                        XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    End With

                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Item(LedgerName1).Sort
                        ' The range covers the whole sheet and Header is xlYes, so row 1 stays on
                        ' top and is not sorted with the data.
                        .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                        .Header = XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                        .SortMethod = XlSortMethod.xlPinYin
                        .Apply()
                    End With
                Catch ex As Exception

                End Try

                Try
                    ' The XML file that the load fallback reads from is deleted if it exists.
                    If File.Exists(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\" + "test_Db.XML") Then
                        System.IO.File.Delete(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\" + "test_Db.XML")
                    End If
                Catch ex As Exception

                End Try
            End If

            ' Calling AutoFilter without arguments toggles the filter arrows, so it is called
            ' here only when the sheet has no filter yet.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            If Not Globals.ThisAddIn.Application.ActiveSheet.AutoFilterMode Then
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            End If

        Next

    End Sub

End Class
