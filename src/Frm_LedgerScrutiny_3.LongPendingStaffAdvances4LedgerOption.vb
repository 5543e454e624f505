' Fetches a voucher listing for each ledger name in Ary_LongPendingStaffAdvancesLedgers and writes
' all of them to one new Excel worksheet. For each name, the code escapes characters for XML and
' sets the shared RequestXML to an export request covering the period in the two date pickers. It
' then calls Response_TallyRequest, patches the reply text and loads it into an XmlDocument. It
' adds one DGV_LedVch_Summary row per voucher date found. After the loop the grid is pasted
' through the clipboard into a sheet named by ListOfSheetNames, or a "No Records Found" sheet is
' made when no row was added. The sheet is then cleaned, aligned, filtered and sorted.
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop.Excel
Imports WINCER_PF
Imports T_CAAT.GlobalVariable1

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs an open workbook with an active sheet, because every new sheet is added after the
    ''' active one. Ledger, RequestXML, Validation, SheetFileName and LedgerName1 are shared
    ''' variables not declared here. Rows from every ledger build up in the same grid, so the grid
    ''' is emptied only once, before the loop.
    ''' </summary>
    Private Sub LongPendingStaffAdvances4LedgerOption()
        'for TallyConnector
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' With alerts off, the scratch-sheet delete inside the loop runs without a confirmation
        ' prompt that would stop each iteration.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The binding is removed first because Rows.Clear throws on a data-bound DataGridView.
        DGV_LedVch_Summary.DataSource = Nothing
        DGV_LedVch_Summary.Rows.Clear()

        GlobalVariable1.STartProgressBar()
        Dim vXMLResponse_Ledger_OP_1 As String = Nothing
        ' RequestXML is rebuilt for every ledger. It is cleared here so nothing from an earlier
        ' run is left in it.
        RequestXML = Nothing

        ' Each element is turned into text and stored in the shared Ledger, which is rewritten in
        ' place by the escaping steps below.
        For Each el In Ary_LongPendingStaffAdvancesLedgers
            Ledger = el.ToString

            ' Each check below runs in turn, so every listed character found is rewritten; the
            ' response branch below restores only one of them.
            If Ledger.Contains("&") Or Ledger.Contains("<") Then
                Try
                    ' A bare ampersand or less-than sign would make the LEDGERNAME element in
                    ' the request invalid XML. They are escaped here and turned back before the
                    ' name is shown in the grid.
                    Ledger = Ledger.Replace("&", "&amp;").Replace("<", "&lt;")
                Catch ex As Exception

                End Try
            End If
            ' Double quotes are deleted, not escaped. HtmlDecode later cannot bring them back, so
            ' the grid shows the name without its quotes.
            If Ledger.Contains(Chr(34)) Then
                Try
                    Ledger = Ledger.Replace(Chr(34), "")
                Catch ex As Exception

                End Try
            End If
            ' From here on, each accented capital is written as a decimal character reference, for
            ' example "Â" as "&#194;". The reply branch further down tests for the same references
            ' in this same order.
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
            ' Lower-case forms follow the capitals. A name holding both "Â" and "â" gets both
            ' rewritten, but the reply branch stops at the first reference it finds, which is
            ' "&#194;".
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
            ' The Else at the end pairs only with this last check, and it just assigns Ledger to
            ' itself. Ledger therefore keeps every rewrite made above either way.
            If Ledger.Contains("ẑ") Then
                Try
                    Ledger = Ledger.Replace("ẑ", "&#7825;")
                Catch ex As Exception

                End Try

            Else
                Ledger = Ledger
            End If

            ' Any exception from building the request through the empty-reply check lands in the
            ' catch below. That catch shows a message and leaves the loop, so later ledgers are
            ' not requested.
            Try
                ' Asks for the "Ledger Vouchers" report of one ledger as XML, with voucher numbers
                ' shown and narration off. Dates go out as day/month/year with no zero padding, so
                ' day 5 of month 4 becomes "5/4/" plus the year.
                RequestXML = "<ENVELOPE>" &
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
                            "<REPORT NAME=" & Chr(34) & "Ledger Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" &
                                "<ADD> SET:ExplodeVNum :" & Chr(34) & "Yes" & Chr(34) & "</ADD>" &
                                "<ADD> SET: ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
                                "<ADD> SET: SVFROMDATE :" & Chr(34) & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & Chr(34) & "</ADD>" &
                                "<ADD> SET: SVTODATE :" & Chr(34) & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & Chr(34) & "</ADD>" &
                                "<ADD> SET:ExplodeNarrFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
                            "</REPORT>" &
                        "</TDLMESSAGE>" &
                    "</TDL>" &
                    "</DESC>" &
                    "</BODY></ENVELOPE>"

                vXMLResponse_Ledger_OP_1 = Nothing
                ' Response_TallyRequest takes no argument; RequestXML is set just before the call.
                ' A Nothing reply throws at the first unguarded Replace or Contains below, which
                ' sends control to the "No response received" path.
                vXMLResponse_Ledger_OP_1 = GlobalVariable1.Response_TallyRequest()
                ' The first reference found picks one character. Every "?" and every U+FFFD
                ' replacement character in the whole reply becomes that character, not only those
                ' inside the ledger name. For example, a name sent as "&#244;x" turns each "?" in
                ' the reply into "ô".
                If Ledger.Contains("&#194;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "Â")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "Â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "Î")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "Î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "Ô")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "Û")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "Û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "â")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "ê")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "î")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "ô")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "û")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try

                Else
                    ' When the name had no listed accent, every "?" in the reply is removed,
                    ' including any that appear in narration or voucher text.
                    vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("?", "")
                End If

                ' A reply that is only an empty ENVELOPE means the ledger returned nothing.
                ' Validation becomes "Yes" and Continue For moves to the next ledger before any
                ' scratch sheet is made or any row is added.
                If vXMLResponse_Ledger_OP_1.Contains("<ENVELOPE></ENVELOPE>") Then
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
                ' Screen updating is turned back on here because the loop ends at once and the
                ' later steps that use Excel may still run.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                GlobalVariable1.EndProgressBar()
                ' Exit For skips every remaining ledger. Rows already in the grid from earlier
                ' ledgers are still written out after the loop.
                Exit For
            End Try

            Try
                ' Errors from HttpReplace are ignored, so processing continues with the reply as
                ' it is.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            Dim vstring As String = Nothing
            vstring = RTxt_XML.Text
            ' vstring ends up holding the reply; the text-box value read on the line before is
            ' replaced.
            vstring = vXMLResponse_Ledger_OP_1
            ' The reply is put on the clipboard only when it has text, because Clipboard.SetText
            ' throws on an empty string.
            If Not String.IsNullOrEmpty(vstring) Then Clipboard.SetText(vstring)
            ' Worksheets.Add makes the new sheet active. That is the sheet deleted a few steps
            ' later through ActiveSheet.Delete.
            Dim NewSht = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name)) 'add new  worksheet
            Try

                ' Each CR and LF becomes a space, so a CR LF pair followed by a four-space indent
                ' turns into six spaces. That is the exact gap the narration pattern below looks
                ' for.
                Try
                    vstring = vstring.Replace(vbCr, " ")
                Catch ex As Exception

                End Try
                Try
                    vstring = vstring.Replace(vbLf, " ")
                Catch ex As Exception

                End Try
                ' Empty date elements are removed so that only vouchers that carry a date are
                ' counted when the grid rows are made.
                If vstring.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    vstring = vstring.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                ' An empty narration element is added after every credit amount, so entries that
                ' lack one still get a VCHLEDNARREXPLOSION.
                If vstring.Contains("</DSPVCHCRAMT>") Then
                    vstring = vstring.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If

                ' Where a real narration already followed the credit amount after six spaces, the
                ' empty one added just above is taken out again, leaving one narration element.
                If vstring.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    vstring = vstring.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If

            Catch ex As Exception

            End Try

            vXMLResponse_Ledger_OP_1 = vstring
            Try
                ' Every double quote is removed from the whole reply. Any attribute values would
                ' lose their quotes, which XmlDocument rejects, so such a reply would go through
                ' the file fallback below.
                vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace(Chr(34), "").Trim
            Catch ex As Exception

            End Try

            Try
                ' Clears the copy of the reply placed on the clipboard earlier in this iteration.
                Clipboard.Clear()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The active sheet is still the scratch sheet added earlier in this iteration, so
                ' that sheet is the one removed.
                Globals.ThisAddIn.Application.ActiveSheet.Delete
            Catch ex As Exception

            End Try
            GlobalVariable1.EndProgressBar()
            ' Ledger still holds its escaped form at this point, so a name with "&" is shown here
            ' as "&amp;".
            processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            ' In Visual Basic, comparing a String with Nothing using = is also True for an empty
            ' string. Both cases skip the regex step.
            If vXMLResponse_Ledger_OP_1 = Nothing Then
                GlobalVariable1.EndProgressBar()
            Else
                Try
                    Dim inputStr As String = vXMLResponse_Ledger_OP_1
                    ' Encoded line breaks and encoded quotes are removed from the text.
                    ' "&#13;&#10;" is listed first so a pair goes as one match.
                    Dim normalizer As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                    ' Removes the encoded line breaks and quotes left inside element text. For
                    ' example, "a&#13;&#10;b" becomes "ab".
                    Dim outputStr As String = normalizer.Replace(inputStr, "")
                    vXMLResponse_Ledger_OP_1 = outputStr
                Catch ex As Exception

                End Try
            End If
            Try
                ' Character 5 is a control character that XML 1.0 does not allow. Left in place,
                ' it would make the load below throw.
                vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim doc As XmlDocument = New XmlDocument
                Try
                    ' The reply is first parsed straight from the string.
                    doc.Load(New StringReader(vXMLResponse_Ledger_OP_1))
                Catch ex As Exception
                    ' If the string will not parse, GetNewXMLFile is given the reply, and the
                    ' document is loaded from test_Db.XML under pfFolderPath. If that load also
                    ' fails, the outer catch ends this ledger with no rows added. The file is
                    ' deleted at the end of the method.
                    GetNewXMLFile(vXMLResponse_Ledger_OP_1)
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Try
                    vXMLResponse_Ledger_OP_1 = vXMLResponse_Ledger_OP_1.Replace("&amp:", "&")
                Catch ex As Exception

                End Try
                ' The absolute path "/ENVELOPE" matches the root only when it is named ENVELOPE,
                ' so the loop below runs once or not at all.
                Dim nodes = doc.DocumentElement.SelectNodes("/ENVELOPE")

                ' These are six lists that run in parallel, one per grid column. Entry i of each
                ' list is meant for grid row i.
                Dim LedVchAry_VchDate As String = Nothing
                Dim LedVchDateAry As New ArrayList()
                Dim LedVchAry_LedgerName As String = Nothing
                Dim LedVchLedgerAry As New ArrayList()
                Dim LedVchAry_VchType As String = Nothing
                Dim LedVchVchTypeAry As New ArrayList()
                Dim LedVchAry_VchNo As String = Nothing
                Dim LedVchVchNoAry As New ArrayList()
                Dim LedVchAry_LedAmt As String = Nothing
                Dim LedVchLedAmtAry As New ArrayList()
                Dim LedVchAry_LedCrAmt As String = Nothing
                Dim LedVchLedCrAmtAry As New ArrayList()
                For Each node As XmlNode In nodes

                    Dim vdelNodeCount = 0
                    ' SelectNodes with a plain name returns only direct children of ENVELOPE. The
                    ' number of dates found here sets how many rows are added.
                    Dim nodelist = node.SelectNodes("DSPVCHDATE")
                    For Each n As XmlNode In nodelist
                        Try
                            Dim vValue_DspName = n.InnerText
                            LedVchAry_VchDate = vValue_DspName
                            ' The date is stored as the text "CDate('v')". After pasting, the
                            ' wrapper is stripped from column A by two find-and-replace calls,
                            ' leaving just v.
                            LedVchAry_VchDate = "CDate('" & LedVchAry_VchDate & "')"
                            LedVchDateAry.Add(LedVchAry_VchDate)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim nodeListLedName = node.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each n As XmlNode In nodeListLedName
                        Try
                            Dim vValue_DspName = n.InnerText
                            LedVchAry_LedgerName = vValue_DspName
                            LedVchLedgerAry.Add(LedVchAry_LedgerName)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim nodeListVchType = node.SelectNodes("DSPVCHTYPE")
                    For Each n As XmlNode In nodeListVchType
                        Try
                            If n.InnerText <> "" Then
                                LedVchAry_VchType = n.InnerText
                            Else
                                ' An empty voucher type is stored as "-". A blank column D later
                                ' is therefore left only by rows with no type entry at that index.
                                LedVchAry_VchType = "-"
                            End If

                            LedVchVchTypeAry.Add(LedVchAry_VchType)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim nodeListVchNo = node.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each n As XmlNode In nodeListVchNo
                        Try
                            If n.InnerText <> "" Then
                                LedVchAry_VchNo = n.InnerText
                                ' The first 6 characters and the last character are dropped.
                                ' For a 10-character value, characters 7 to 9 remain, with
                                ' spaces trimmed before the last character is dropped. A value
                                ' under 7 characters throws, and the catch adds "-" instead.
                                LedVchAry_VchNo = LedVchAry_VchNo.Remove(0, 6).Trim()
                                LedVchAry_VchNo = LedVchAry_VchNo.Remove(LedVchAry_VchNo.Length - 1)
                            Else
                                LedVchAry_VchNo = "-"
                            End If

                            LedVchVchNoAry.Add(LedVchAry_VchNo)
                        Catch ex As Exception
                            LedVchVchNoAry.Add("-")
                        End Try
                    Next
                    Dim nodeListLedAmt = node.SelectNodes("DSPVCHDRAMT")
                    For Each n As XmlNode In nodeListLedAmt
                        Try
                            LedVchAry_LedAmt = n.InnerText
                            ' Every minus sign is removed from the debit amount, so "-1500.00" is
                            ' stored as "1500.00".
                            LedVchAry_LedAmt = LedVchAry_LedAmt.Replace("-", "")
                            LedVchLedAmtAry.Add(LedVchAry_LedAmt)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim nodeListCrAmt = node.SelectNodes("DSPVCHCRAMT")
                    For Each n As XmlNode In nodeListCrAmt
                        Try
                            LedVchAry_LedCrAmt = n.InnerText
                            ' Credit amounts are stored as they came, signs included.
                            LedVchLedCrAmtAry.Add(LedVchAry_LedCrAmt)
                        Catch ex As Exception

                        End Try
                    Next

                    ' When another list is shorter than the date list, indexing it throws
                    ' ArgumentOutOfRangeException. The catch around that cell leaves it empty, and
                    ' the rest of the row is still filled.
                    For i = 0 To nodelist.Count - 1
                        DGV_LedVch_Summary.Rows.Add()
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = LedVchDateAry(i)
                        Catch ex As Exception

                        End Try
                        Try
                            ' Character references such as "&amp;" and "&#194;" are turned back for display.
                            Ledger = System.Net.WebUtility.HtmlDecode(Ledger)
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = LedVchLedgerAry(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = LedVchVchTypeAry(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = LedVchVchNoAry(i)
                        Catch ex As Exception

                        End Try


                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = LedVchLedAmtAry(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = LedVchLedCrAmtAry(i)
                        Catch ex As Exception

                        End Try

                    Next


                Next
            Catch ex As Exception
                ' A parse or load failure ends only this ledger. Rows already added for it stay in
                ' the grid, and the loop moves on.
                GlobalVariable1.EndProgressBar()
            End Try
        Next

        GFName = "LP_StaffAdvances"
        Dim vCount_Cell As Integer
        ' No rows at all means either every reply was empty or every ledger failed. A sheet saying
        ' "No Records Found" is made instead of a table.
        If DGV_LedVch_Summary.RowCount = 0 Then
            Try
                Dim NewSht = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name)) 'add new  worksheet
                Dim vSheetName As String = "LP_StaffAdvances"
                Try
                    ' ListOfSheetNames gives the sheet name to use. If naming fails, the sheet
                    ' keeps the default name Excel gave it.
                    SheetFileName = ListOfSheetNames(vSheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                ' The whole sheet is selected when cleared, so the Bold setting a few steps later
                ' applies to every cell, not only A1.
                Globals.ThisAddIn.Application.Selection.ClearContents
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Exit Sub
            Catch ex As Exception

            End Try
        Else
            ' Setting Validation to "No" whenever rows exist means the early-exit test after
            ' FreezeHeaderRow can only be true when the grid is empty.
            Validation = "No"
            Dim NewSht = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name)) 'add new  worksheet
            Dim vSheetName = "LP_StaffAdvances"
            Try
                SheetFileName = ListOfSheetNames(vSheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            vCount_Cell = 0
            ' Row 1 gets the grid's header texts, one per column, starting at column A.
            For vCount_Cell = 0 To DGV_LedVch_Summary.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, vCount_Cell + 1) = DGV_LedVch_Summary.Columns.Item(vCount_Cell).HeaderText.ToString 'assign headers in dgv to new created excel each column
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' Copying without header text means the pasted block holds data only, so it starts
                ' in row 2, below the headers just written.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()
                ' GetClipboardContent on the fully selected grid gives tab-separated text, one
                ' line per row, which Excel splits into cells when pasting.
                Dim Sampledatastr As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(Sampledatastr, TextDataFormat.UnicodeText)
                ' The target range runs from row 2 to row RowCount + 1, so 40 grid rows fill rows
                ' 2 to 41 across the grid's column count.
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' Selecting row 2 before FreezePanes freezes everything above it, which keeps the
            ' header row in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Dim index As Object
            ' Any column wider than 80 after autofit is capped at 80 and set to wrap text, so long
            ' values stay readable.
            For index = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, index + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, index + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, index + 1).select()
            Next
        End If
        FreezeHeaderRow()
        ' Reached with true only when the grid is empty and the no-records steps threw before
        ' their Exit Sub. In that case only the date wrappers are stripped before leaving.
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select

                ' With xlPart, "CDate('" is removed wherever it appears in column A, and the next
                ' call removes "')". Together they turn "CDate('v')" back into v.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart,
                    SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                    ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart,
                    SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                    ReplaceFormat:=False)
            Catch ex As Exception

            End Try
            Exit Sub
        End If
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
        ' The same two replacements as in the empty-grid branch, now run on the filled table in
        ' column A.
        Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart,
            SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
            ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart,
            SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
            ReplaceFormat:=False)
        Try
            GlobalVariable1.HormoniseColName()
        Catch ex As Exception

        End Try
        Try
            ' AutoFilter is applied from A1, so the header row gets filter buttons over the pasted
            ' data.
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Try
            ' Column A (dates) is aligned right, B–C (ledger names) left, D–F right and G left.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception

        End Try

        Try
            ' Columns F and G hold grid columns 5 and 6, the debit and credit amounts, so they get
            ' the Comma number style.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception

        End Try

        Try
            ' Row 1 is aligned left after the column alignments above, so the headers are not
            ' right-aligned with their data.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.EntireRow.Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception

        End Try

        Try
            ' Every row whose column D is blank is deleted. SpecialCells throws when there are no
            ' blank cells, and the catch just skips the delete.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete 'delete entire blank rows
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' The sort targets the worksheet named by LedgerName1, which is not assigned in this
            ' method. If no sheet has that name, the lookup throws and the sort is skipped.
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                .SortFields.Clear()
                ' The sort keys are date (A), then voucher type (D), then voucher number (E), all
                ' ascending, with row 1 treated as the header.
                .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                .Header = XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = XlSortOrientation.xlSortColumns
                .SortMethod = XlSortMethod.xlPinYin
                .Apply()
            End With

        Catch ex As Exception

        End Try
        'Delete the file "test_Db.XML"
        Try
            ' Removes the file used by the fallback load so that a later run does not read a stale
            ' copy.
            If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
