' Exports voucher data for each ledger checked in Chk_ListOfLedgers and writes each ledger's rows
' to its own Excel worksheet. For each ledger, the loop escapes the name with
' EscapeLedgerForRequest, builds a Ledger Vouchers export request in RequestXML and reads the
' reply from Response_TallyRequest. The reply is cleaned as text, parsed with XmlDocument and
' split into parallel lists, one per field. The lists are laid into DGV_FixedAssets, and those
' rows are pasted through the clipboard into a new sheet that is then renamed, sorted, filtered
' and formatted. Ledgers that yield no rows go to NoRecord_All and get no sheet; the names of the
' sheets made go to Ary_AppendedShtName. Steps hand state to each other through form fields such
' as Ledger, RequestXML, Validation and LedgerName1, and through the clipboard and the active
' sheet, so their order matters.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools
Imports System.IO
Imports System.Reflection
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports System.Xml
Imports System.Math
Imports Newtonsoft.Json
Imports Mixpanel


Partial Public Class Frm_Assurance_VerifyTrans
    Inherits Form

    ''' <summary>
    ''' Runs the whole export in one pass and closes the form at the end. An exception not caught
    ''' inside the loop reaches the outer handler, which shows its message and closes the form, so
    ''' the ledgers after the failing one are not processed. Most single Excel or string steps have
    ''' their own empty Try, so a failure there skips only that step and the ledger carries on.
    ''' </summary>
    Private Sub ListOfLedgersDetails4Ledgers()
        ' Screen updating and alerts stay off for the whole loop. Updating is switched back on
        ' only where an error or an empty ledger is reported, and alerts are never switched back
        ' on here.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception

        End Try


        Try
            StartProgressBar1()
            Dim RsmgrTally2 As String = Nothing
            RequestXML = Nothing


            ' Each checked item is one ledger name. Everything down to the donothing label runs
            ' once per ledger, and the grid, the reply text and several form fields are reused
            ' from one ledger to the next.
            For Each item As Object In Chk_ListOfLedgers.CheckedItems
                ' Ledger is a form field. After the escaping below it holds the escaped name, and
                ' the progress text, the response fix-up and the sheet naming all work from that
                ' escaped form.
                Ledger = item.ToString()

                ' Keeps the name as it appears in the list, before any escaping. It is the value
                ' written into the LedgerName column near the end.
                LedName4FixedAssets = Ledger

                ' The first branch rewrites every special character of the name at once. For
                ' example, "A & B" becomes "A &amp; B",
                ' and "Ĉ" becomes "&#264;". Double quotes are dropped rather than escaped. Ledger
                ' is placed into LEDGERNAME unescaped, so this is the only escaping it gets.
                If Ledger <> EscapeLedgerForRequest(Ledger) Then
                    Try
                        Ledger = EscapeLedgerForRequest(Ledger)
                    Catch esemp1 As Exception

                    End Try
                ElseIf Ledger.Contains("'") Then
                    Try

                    Catch esemp2 As Exception

                    End Try
                ElseIf Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch esemp4 As Exception

                    End Try
                ElseIf Ledger.Contains("Â") Then
                    Try
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch esemp5 As Exception

                    End Try
                ElseIf Ledger.Contains("Ĉ") Then
                    Try
                        Ledger = Ledger.Replace("Ĉ", "&#264;")
                    Catch esemp6 As Exception

                    End Try
                ElseIf Ledger.Contains("Ê") Then
                    Try
                        Ledger = Ledger.Replace("Ê", "&#202;")
                    Catch esemp7 As Exception

                    End Try
                ElseIf Ledger.Contains("Ĝ") Then
                    Try
                        Ledger = Ledger.Replace("Ĝ", "&#284;")
                    Catch esemp8 As Exception

                    End Try
                ElseIf Ledger.Contains("Ĥ") Then
                    Try
                        Ledger = Ledger.Replace("Ĥ", "&#292;")
                    Catch esemp9 As Exception

                    End Try
                ElseIf Ledger.Contains("Î") Then
                    Try
                        Ledger = Ledger.Replace("Î", "&#206;")
                    Catch esemp10 As Exception

                    End Try
                ElseIf Ledger.Contains("Ĵ") Then
                    Try
                        Ledger = Ledger.Replace("Ĵ", "&#308;")
                    Catch esemp11 As Exception

                    End Try
                ElseIf Ledger.Contains("Ô") Then
                    Try
                        Ledger = Ledger.Replace("Ô", "&#212;")
                    Catch esemp12 As Exception

                    End Try
                ElseIf Ledger.Contains("Ŝ") Then
                    Try
                        Ledger = Ledger.Replace("Ŝ", "&#348;")
                    Catch esemp13 As Exception

                    End Try
                ElseIf Ledger.Contains("Û") Then
                    Try
                        Ledger = Ledger.Replace("Û", "&#219;")
                    Catch esemp14 As Exception

                    End Try
                ElseIf Ledger.Contains("Ŵ") Then
                    Try
                        Ledger = Ledger.Replace("Ŵ", "&#372;")
                    Catch esemp15 As Exception

                    End Try
                ElseIf Ledger.Contains("Ŷ") Then
                    Try
                        Ledger = Ledger.Replace("Ŷ", "&#374;")
                    Catch esemp16 As Exception

                    End Try
                ElseIf Ledger.Contains("Ẑ") Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch esemp17 As Exception

                    End Try
                ElseIf Ledger.Contains("â") Then
                    Try
                        Ledger = Ledger.Replace("â", "&#226;")
                    Catch esemp18 As Exception

                    End Try
                ElseIf Ledger.Contains("ĉ") Then
                    Try
                        Ledger = Ledger.Replace("ĉ", "&#265;")
                    Catch esemp19 As Exception

                    End Try
                ElseIf Ledger.Contains("ê") Then
                    Try
                        Ledger = Ledger.Replace("ê", "&#234;")
                    Catch esemp20 As Exception

                    End Try
                ElseIf Ledger.Contains("ĝ") Then
                    Try
                        Ledger = Ledger.Replace("ĝ", "&#285;")
                    Catch esemp21 As Exception

                    End Try
                ElseIf Ledger.Contains("ĥ") Then
                    Try
                        Ledger = Ledger.Replace("ĥ", "&#293;")
                    Catch esemp22 As Exception

                    End Try
                ElseIf Ledger.Contains("î") Then
                    Try
                        Ledger = Ledger.Replace("î", "&#238;")
                    Catch esemp23 As Exception

                    End Try
                ElseIf Ledger.Contains("ĵ") Then
                    Try
                        Ledger = Ledger.Replace("ĵ", "&#309;")
                    Catch esemp24 As Exception

                    End Try
                ElseIf Ledger.Contains("ô") Then
                    Try
                        Ledger = Ledger.Replace("ô", "&#244;")
                    Catch esemp25 As Exception

                    End Try
                ElseIf Ledger.Contains("ŝ") Then
                    Try
                        Ledger = Ledger.Replace("ŝ", "&#349;")
                    Catch esemp26 As Exception

                    End Try
                ElseIf Ledger.Contains("û") Then
                    Try
                        Ledger = Ledger.Replace("û", "&#251;")
                    Catch esemp27 As Exception

                    End Try
                ElseIf Ledger.Contains("ŵ") Then
                    Try
                        Ledger = Ledger.Replace("ŵ", "&#373;")
                    Catch esemp28 As Exception

                    End Try
                ElseIf Ledger.Contains("ŷ") Then
                    Try
                        Ledger = Ledger.Replace("ŷ", "&#375;")
                    Catch esemp29 As Exception

                    End Try
                ElseIf Ledger.Contains("ẑ") Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch esemp29 As Exception

                    End Try
                Else
                    Ledger = Ledger
                End If


                Try
                    ' Asks for the Ledger Vouchers report of this one ledger, with voucher numbers
                    ' shown and narrations off. The period runs from 01/04/ followed by Mon_Year
                    ' to 31/03/ followed by Mon_YearEnd. If neither option button is checked,
                    ' RequestXML keeps the previous ledger's request, or Nothing on the first
                    ' pass.
                    If Rb_TallyGateway.Checked Then
                        RequestXML = "<ENVELOPE>" & _
                                   "<HEADER>" & _
                                   "<VERSION>1</VERSION>" & _
                                   "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                   "<TYPE>Data</TYPE>" & _
                                   "<ID>Ledger Vouchers</ID>" & _
                                   "</HEADER>" & _
                                   "<BODY>" & _
                                   "<DESC>" & _
                                   "<STATICVARIABLES>" & _
                                   "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                   "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" & _
                                   "</STATICVARIABLES>" & _
                                   "<TDL>" & _
                                   "<TDLMESSAGE>" & _
                                   "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" & _
                                   "<ADD> SET:ExplodeVNum :""Yes""</ADD>" & _
                                   "<ADD> SET: ExplodeFlag :""No""</ADD>" & _
                                   "<ADD> SET: SVFROMDATE :""01/04/" & Mon_Year & """</ADD>" & _
                                   "<ADD> SET: SVTODATE :""31/03/" & Mon_YearEnd & """</ADD>" & _
                                   "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" & _
                       "</REPORT>" & _
                                   "</TDLMESSAGE>" & _
                                   "</TDL>" & _
                                   "</DESC>" & _
                                   "</BODY>" & _
                                   "</ENVELOPE>"
                    ElseIf Rb_Custom.Checked Then
                        ' Same request as above, except that the two years of the period come from
                        ' gReMinVal and gReMaxVal instead of Mon_Year and Mon_YearEnd.
                        RequestXML = "<ENVELOPE>" & _
                                   "<HEADER>" & _
                                   "<VERSION>1</VERSION>" & _
                                   "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                   "<TYPE>Data</TYPE>" & _
                                   "<ID>Ledger Vouchers</ID>" & _
                                   "</HEADER>" & _
                                   "<BODY>" & _
                                   "<DESC>" & _
                                   "<STATICVARIABLES>" & _
                                   "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                   "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" & _
                                   "</STATICVARIABLES>" & _
                                   "<TDL>" & _
                                   "<TDLMESSAGE>" & _
                                   "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" & _
                                   "<ADD> SET:ExplodeVNum :""Yes""</ADD>" & _
                                   "<ADD> SET: ExplodeFlag :""No""</ADD>" & _
                                   "<ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD>" & _
                                   "<ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD>" & _
                                   "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" & _
                                   "</REPORT>" & _
                                   "</TDLMESSAGE>" & _
                                   "</TDL>" & _
                                   "</DESC>" & _
                                   "</BODY>" & _
                                   "</ENVELOPE>"
                    End If

                    ' Cleared before the call, so that if Response_TallyRequest throws, the catch
                    ' and the steps after it see Nothing rather than the previous ledger's reply.
                    RsmgrTally2 = Nothing
                    ' Response_TallyRequest takes no arguments; the request for this ledger has
                    ' just been left in RequestXML.
                    RsmgrTally2 = Response_TallyRequest()

                    ' Ledger holds the escaped name here, so each reference tested in this chain
                    ' is present exactly when the original name had the matching letter. Only the
                    ' first match acts, and it turns every "?" and every Unicode replacement
                    ' character in the whole reply into that one letter. For example, for a name
                    ' containing "Ô" the escaped form holds "&#212;", so "?m" in the reply becomes
                    ' "Ôm", and any other "?" in the reply changes the same way.
                    If Ledger.Contains("&#194;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "Â")
                        Catch esemp1 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "Â")
                        Catch esemp1 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#264;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "Ĉ")
                        Catch esemp6 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "Ĉ")
                        Catch esemp3 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#202;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "Ê")
                        Catch esemp7 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "Ê")
                        Catch esemp4 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#284;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "Ĝ")
                        Catch esemp8 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "Ĝ")
                        Catch esemp5 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#292;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "Ĥ")
                        Catch esemp9 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "Ĥ")
                        Catch esemp6 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#206;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "Î")
                        Catch esemp10 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "Î")
                        Catch esemp7 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#308;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "Ĵ")
                        Catch esemp11 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "Ĵ")
                        Catch esemp8 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#212;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "Ô")
                        Catch esemp12 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "Ô")
                        Catch esemp9 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#348;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "Ŝ")
                        Catch esemp13 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "Ŝ")
                        Catch esemp10 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#219;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "Û")
                        Catch esemp14 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "Û")
                        Catch esemp11 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#372;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "Ŵ")
                        Catch esemp15 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "Ŵ")
                        Catch esemp12 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#374;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "Ŷ")
                        Catch esemp16 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "Ŷ")
                        Catch esemp13 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#7824;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "Ẑ")
                        Catch esemp17 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "Ẑ")
                        Catch esemp14 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#226;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "â")
                        Catch esemp18 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "â")
                        Catch esemp15 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#265;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "ĉ")
                        Catch esemp19 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "ĉ")
                        Catch esemp16 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#234;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "ê")
                        Catch esemp20 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "ê")
                        Catch esemp17 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#285;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "ĝ")
                        Catch esemp21 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "ĝ")
                        Catch esemp18 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#293;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "ĥ")
                        Catch esemp22 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "ĥ")
                        Catch esemp19 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#238;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "î")
                        Catch esemp23 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "î")
                        Catch esemp20 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#309;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "ĵ")
                        Catch esemp23 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "ĵ")
                        Catch esemp21 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#244;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "ô")
                        Catch esemp24 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "ô")
                        Catch esemp22 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#349;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "ŝ")
                        Catch esemp25 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "ŝ")
                        Catch esemp23 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#251;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "û")
                        Catch esemp26 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "û")
                        Catch esemp24 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#373;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "ŵ")
                        Catch esemp27 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "ŵ")
                        Catch esemp25 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#375;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "ŷ")
                        Catch esemp28 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "ŷ")
                        Catch esemp26 As Exception

                        End Try
                    ElseIf Ledger.Contains("&#7825;") Then
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("?", "ẑ")
                        Catch esemp29 As Exception

                        End Try
                        Try
                            RsmgrTally2 = RsmgrTally2.Replace("�", "ẑ")
                        Catch esemp27 As Exception

                        End Try
                    Else
                        ' With none of the tracked letters in the name, every "?" is removed from
                        ' the reply.
                        RsmgrTally2 = RsmgrTally2.Replace("?", "")
                    End If

                    ' An envelope with nothing inside counts as no data. Validation becomes "Yes"
                    ' and the jump to donothing skips parsing, the temporary sheet and the ledger
                    ' sheet, without adding the ledger to NoRecord_All. On a Nothing reply this
                    ' call, or the Replace just above, throws and control goes to the catch that
                    ' reports no response.
                    If RsmgrTally2.Contains("<ENVELOPE></ENVELOPE>") Then
                        Validation = "Yes"
                        GoTo donothing
                    Else
                        Validation = "No"
                    End If

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' A failed request shows a message but does not stop the loop. The steps below
                    ' still run for this ledger with RsmgrTally2, which is Nothing in the cases
                    ' that reach here.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                ' Runs for every ledger that did not take the empty-envelope jump, whether or not
                ' the request succeeded. On success, HttpReplace has therefore been called twice.
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                Dim TxtRtourry34 As String = Nothing
                TxtRtourry34 = RTxt_XML.Text
                TxtRtourry34 = RsmgrTally2
                Clipboard.SetText(TxtRtourry34)
                ' Worksheets.Add makes the new sheet the active one, and the Delete below removes
                ' the active sheet. This sheet therefore exists only while the text cleanup in
                ' between runs.
                Dim objWorksheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Try
                    Try
                        ' Line breaks become spaces, so the reply is one line and the tag patterns
                        ' below can match text that used to span separate lines. A CR LF pair
                        ' turns into two spaces.
                        TxtRtourry34 = TxtRtourry34.Replace(vbCr, " ")
                    Catch ex As Exception

                    End Try
                    Try
                        TxtRtourry34 = TxtRtourry34.Replace(vbLf, " ")
                    Catch ex As Exception

                    End Try

                    ' Removes empty date elements written as an open and close tag pair. The
                    ' number of DSPVCHDATE elements later sets how many grid rows are made, so
                    ' removed pairs produce no rows.
                    If TxtRtourry34.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                        TxtRtourry34 = TxtRtourry34.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                    End If
                    If TxtRtourry34.Contains("</DSPVCHCRAMT>") Then
                        ' Puts an empty VCHLEDNARREXPLOSION element after every credit-amount
                        ' closing tag. The next step removes that added element again wherever a
                        ' real VCHLEDNARREXPLOSION already follows after six spaces, so such a
                        ' voucher keeps one element rather than two. For example,
                        ' "</DSPVCHCRAMT><DSPVCHDATE>" gains the empty pair between the two tags,
                        ' while "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>x" ends up as it was.
                        TxtRtourry34 = TxtRtourry34.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                    End If
                    If TxtRtourry34.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                        TxtRtourry34 = TxtRtourry34.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                    End If
                Catch ex As Exception

                End Try
                RsmgrTally2 = TxtRtourry34
                Try
                    ' Every double quote left in the reply is removed and the outer spaces are
                    ' trimmed before parsing.
                    RsmgrTally2 = RsmgrTally2.Replace("""", "").Trim
                Catch ex As Exception

                End Try
                Try
                    Clipboard.Clear()
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' With DisplayAlerts off, Excel deletes the temporary sheet without asking for
                    ' confirmation.
                    Globals.ThisAddIn.Application.ActiveSheet.Delete
                Catch ex As Exception

                End Try
                EndProgressBar()
                ' The progress text shows the escaped name, so "A & B" appears as "A &amp; B".
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' In Visual Basic, a string compared with = Nothing is also equal when it is
                ' empty, so an empty reply takes this branch too and skips the entity cleanup.
                If RsmgrTally2 = Nothing Then
                    EndProgressBar()
                Else

                    Try
                        Dim input = RsmgrTally2
                        ' Deletes character references for CR and LF, alone or as a pair, and
                        ' &quot; entities. Values and narrations in the reply lose their embedded
                        ' line breaks and quotes.
                        Dim pattern = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                        Dim replacement = ""
                        Dim result = pattern.Replace(input, replacement)
                        RsmgrTally2 = result
                    Catch ex As Exception

                    End Try
                End If
                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow, so it is turned
                    ' into a space before the text is parsed.
                    RsmgrTally2 = RsmgrTally2.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try
                ' The grid serves as scratch space. It is emptied for each ledger and refilled
                ' from the parsed reply before its rows are copied to the sheet.
                DGV_FixedAssets.Rows.Clear()
                Try
                    Dim objXML = New XmlDocument()
                    Try
                        ' If the text does not parse, GetNewXMLFile is called with it and the
                        ' document is read instead from test_Db.XML under pfFolderPath. If that
                        ' second load also fails, control goes to the catch at the end of this
                        ' block with the grid still empty. That file is deleted further down, but
                        ' only on the path that builds a sheet.
                        objXML.Load(New StringReader(RsmgrTally2))
                    Catch ex As Exception
                        GetNewXMLFile(RsmgrTally2)
                        objXML.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    Try
                        RsmgrTally2 = RsmgrTally2.Replace("&amp:", "&")
                    Catch ex As Exception

                    End Try

                    Dim Nodes As XmlNodeList
                    ' An absolute path to the root element, so this list has at most one node: the
                    ' document element itself, when it is named ENVELOPE. The field elements below
                    ' are read as its direct children by plain relative names.
                    Nodes = objXML.DocumentElement.SelectNodes("/ENVELOPE")

                    ' Keeps one ArrayList per output column. The lists are filled separately and
                    ' joined by index when rows are added, so the n-th row takes the n-th entry of
                    ' each list. A list that skips or gains an entry shifts every later row of
                    ' that column.
                    Dim CostCatg1 As String = Nothing
                    Dim ArryCostCatg1 As New ArrayList
                    Dim Parentz As String = Nothing
                    Dim ArryParent1 As New ArrayList
                    Dim NameOFFirmz As String = Nothing
                    Dim ArryNameOFFirm As New ArrayList
                    Dim Transzz As String = Nothing
                    Dim ArryTrans As New ArrayList
                    Dim Amtz As String = Nothing
                    Dim ArryAmt As New ArrayList
                    Dim Amtz1 As String = Nothing
                    Dim ArryAmt1 As New ArrayList

                    For Each Nodez As XmlNode In Nodes
                        Dim CCtrLmt As Integer = 0

                        Dim CostCatg(0) As String
                        Dim CostCtr1() As XmlNodeList = {Nodez.SelectNodes("DSPVCHDATE")}
                        For Each CostCatg1p As XmlNode In CostCtr1(0)
                            Try
                                ' An empty date adds nothing to its list, unlike the voucher type
                                ' below, which adds "-" for an empty value.
                                If CostCatg1p.InnerText <> "" Then
                                    CostCatg(0) = CostCatg1p.InnerText
                                    ' Stores the date text wrapped as CDate('...'); for example
                                    ' "X" becomes "CDate('X')". The wrapper is stripped from
                                    ' column A again after the rows are pasted, which leaves the
                                    ' bare text.
                                    CostCatg(0) = "CDate('" & CostCatg(0) & "')"
                                    ArryCostCatg1.Add(CostCatg(0))
                                Else
                                    CostCatg(0) = "-"
                                End If
                            Catch ex As Exception

                            End Try
                        Next

                        Dim Parent(0) As String
                        Dim Parent1() As XmlNodeList = {Nodez.SelectNodes("DSPVCHLEDACCOUNT")}
                        For Each Parentp As XmlNode In Parent1(0)
                            Try
                                ' Adds every ledger-account element, including empty ones, so this
                                ' list keeps one entry per element.
                                Parent(0) = Parentp.InnerText
                                ArryParent1.Add(Parent(0))
                            Catch ex As Exception

                            End Try
                        Next

                        Dim NameOfFirm(0) As String
                        Dim NameOfFirm1() As XmlNodeList = {Nodez.SelectNodes("DSPVCHTYPE")}
                        For Each NameOfFirmp As XmlNode In NameOfFirm1(0)
                            Try
                                ' An empty voucher type is stored as "-" and still added, so this
                                ' list also keeps one entry per element.
                                If NameOfFirmp.InnerText <> "" Then
                                    NameOfFirm(0) = NameOfFirmp.InnerText
                                Else
                                    NameOfFirm(0) = "-"
                                End If
                                ArryNameOFFirm.Add(NameOfFirm(0))
                            Catch ex As Exception

                            End Try
                        Next

                        '' Trans ****

                        Dim Trans(0) As String
                        Dim Trans1() As XmlNodeList = {Nodez.SelectNodes("DSPEXPLVCHNUMBER")}
                        For Each Transp As XmlNode In Trans1(0)
                            Try
                                If Transp.InnerText <> "" Then
                                    Trans(0) = Transp.InnerText
                                    ' The first six characters of the trimmed text are dropped, then the last
                                    ' character of the trimmed text. For example, "abcdefghijkl"
                                    ' becomes "ghijk". Text of six characters or fewer makes
                                    ' Remove throw, so nothing is added for that voucher, and the
                                    ' later rows of this list move up by one.
                                    Trans(0) = Trans(0).Trim.Remove(0, 6)
                                    Trans(0) = Trans(0).Trim.Remove(Trans(0).Trim.Length - 1)
                                Else
                                    ' An empty voucher number is stored as "-". Only the Remove
                                    ' calls above can make this list drop an entry.
                                    Trans(0) = "-"
                                End If
                                ArryTrans.Add(Trans(0))
                            Catch ex As Exception

                            End Try
                        Next

                        '' DEBIT AMT *****
                        Dim Amt(0) As String
                        Dim Amt1() As XmlNodeList = {Nodez.SelectNodes("DSPVCHDRAMT")}
                        For Each Amtp As XmlNode In Amt1(0)
                            Try
                                Amt(0) = Amtp.InnerText
                                ' Debit amounts lose every minus sign, so "-1,500.00" is stored as
                                ' "1,500.00". Credit amounts below keep their text as received.
                                Amt(0) = Amt(0).Replace("-", "")
                                ArryAmt.Add(Amt(0))
                            Catch ex As Exception

                            End Try
                        Next

                        '' CREDIT AMT *****
                        Dim Amt11(0) As String
                        Dim Amt11a() As XmlNodeList = {Nodez.SelectNodes("DSPVCHCRAMT")}
                        For Each Amtp11 As XmlNode In Amt11a(0)
                            Try
                                Amt11(0) = Amtp11.InnerText
                                ArryAmt1.Add(Amt11(0))
                            Catch ex As Exception

                            End Try
                        Next
                        ' The row count is the number of DSPVCHDATE elements, even when another
                        ' list is shorter or longer. A missing index throws and leaves its cell
                        ' empty, and entries past that count are never shown. For example, with 10
                        ' dates and 9 voucher numbers, the tenth row gets no voucher number.
                        For CCtrLmt = 0 To CostCtr1(0).Count - 1
                            DGV_FixedAssets.Rows.Add()
                            Try
                                ' Cells 0 to 5 take, in grid column order, the date, the ledger
                                ' account, the voucher type, the voucher number, the debit and the
                                ' credit.
                                DGV_FixedAssets.Rows(DGV_FixedAssets.RowCount - 1).Cells(0).Value = ArryCostCatg1(CCtrLmt)
                            Catch ex As Exception

                            End Try

                            Try
                                DGV_FixedAssets.Rows(DGV_FixedAssets.RowCount - 1).Cells(1).Value = ArryParent1(CCtrLmt)
                            Catch ex As Exception

                            End Try

                            Try
                                DGV_FixedAssets.Rows(DGV_FixedAssets.RowCount - 1).Cells(2).Value = ArryNameOFFirm(CCtrLmt)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_FixedAssets.Rows(DGV_FixedAssets.RowCount - 1).Cells(3).Value = ArryTrans(CCtrLmt)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_FixedAssets.Rows(DGV_FixedAssets.RowCount - 1).Cells(4).Value = ArryAmt(CCtrLmt)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_FixedAssets.Rows(DGV_FixedAssets.RowCount - 1).Cells(5).Value = ArryAmt1(CCtrLmt)
                            Catch ex As Exception

                            End Try

                        Next

                    Next

                Catch ex As Exception
                    ' If parsing fails after some rows were added, the ledger is listed here. If
                    ' it fails with no rows, the check just below lists it instead, so a failing
                    ' ledger is listed once.
                    If DGV_FixedAssets.RowCount > 0 Then NoRecord_All.Add(Ledger)
                    EndProgressBar()
                End Try
                ' A ledger with no rows gets no sheet of its own and is only recorded in
                ' NoRecord_All.
                If DGV_FixedAssets.RowCount = 0 Then
                    NoRecord_All.Add(Ledger)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                Else
                    ' Worksheets.Add makes the new sheet active, and every later step for this
                    ' ledger writes to the active sheet.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Activate()
                    Dim objWorksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                    Dim SF_String As String = GFName

                    Try
                        ' If ListOfSheetNames throws, the outer catch skips both naming attempts
                        ' and the sheet keeps the name Excel gave it. That name is still recorded
                        ' further down.
                        SheetFileName = ListOfSheetNames(SF_String)
                        Try
                            ' Builds the sheet name from the escaped Ledger: "&amp;" goes back to
                            ' "&", REMOVEALPHANUMERIC is applied, spaces become underscores, and
                            ' the result is cut to 31 characters, Excel's limit for sheet names.
                            ' Substring throws when the text is shorter, and its catch then keeps
                            ' the text whole.
                            LedgerName1 = Ledger.Replace("&amp;", "&")
                            LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)
                            LedgerName1 = LedgerName1.Replace(" ", "_")
                            Try
                                LedgerName1 = LedgerName1.Substring(0, 31)
                            Catch eSamp As Exception
                                LedgerName1 = LedgerName1
                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                        Catch ex As Exception
                            ' Runs when the first name is rejected, for example because a sheet
                            ' with that name already exists. The name is cut to 20 characters and
                            ' the current millisecond (0 to 999) is appended, so "Sundry_Debtors"
                            ' might become "Sundry_Debtors_457". The result is at most 24
                            ' characters long.
                            LedgerName1 = Ledger.Replace("&amp;", "&")
                            LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)
                            LedgerName1 = LedgerName1.Replace(" ", "_")
                            Try
                                LedgerName1 = LedgerName1.Substring(0, 20)
                            Catch eSamp As Exception
                                LedgerName1 = LedgerName1
                            End Try
                            LedgerName1 = LedgerName1 & "_" & Now.Millisecond
                            Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                        End Try
                    Catch ex As Exception

                    End Try
                    ' Records the name the sheet actually carries, whichever naming step
                    ' succeeded.
                    Ary_AppendedShtName.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)

                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try

                    Dim i As Integer = 0
                    For i = 0 To DGV_FixedAssets.Columns.Count - 1
                        ' Row 1 gets the grid's header texts, one per column, in grid order.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_FixedAssets.Columns(i).HeaderText.ToString()
                    Next
                    Dim objWorksheet2 As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim misValue As Object = System.Reflection.Missing.Value
                    With objWorksheet2
                        .Range("A1", misValue).EntireRow.Font.Bold = True
                        ' Copies the grid cells without headers as tab-separated Unicode text and
                        ' pastes them at A2. The target range spans the grid's columns and runs to
                        ' row RowCount + 1, because the data starts on row 2; with 10 rows it ends
                        ' on row 11.
                        DGV_FixedAssets.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        DGV_FixedAssets.SelectAll()
                        Dim clipBoardContent As String = TryCast(DGV_FixedAssets.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(clipBoardContent, TextDataFormat.UnicodeText)
                        .Range("A2" & ":" & ConvertToLetter(DGV_FixedAssets.ColumnCount) & CStr(DGV_FixedAssets.RowCount + 1), misValue).Select()
                        .Paste()
                        Clipboard.Clear()
                    End With
                    releaseObject1(objWorksheet2)

                    With Globals.ThisAddIn.Application.ActiveSheet.Tab
                        .ColorIndex = 33
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    ' Aligns all used cells top-left and makes the header row bold and centred.
                    ' Filled sheets get further per-column alignment below.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                        .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    End With

                    With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    End With
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                    ' Each used column still wider than 80 after autofit is capped at 80 and set
                    ' to wrap, so long text makes rows taller instead of making columns wider.
                    For i_Col_EachSheet As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i_Col_EachSheet + 1).entirecolumn.select
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i_Col_EachSheet + 1).entirecolumn.WrapText = True
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i_Col_EachSheet + 1).select
                    Next

                End If

                ' Zero rows means no new sheet was added for this ledger, so this acts on column A
                ' of whatever sheet is active at that point.
                If DGV_FixedAssets.RowCount = 0 Or Validation = "Yes" Then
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
                    ' Strips the CDate(' prefix and the ') suffix from column A, leaving the date
                    ' text. Unlike the branch above, these calls have no Try, so a failure here
                    ' goes to the outer handler and ends the run.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                        SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                        SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)
                    Try
                        HormoniseColName()
                    Catch eSamp As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' Switches on the AutoFilter for the data around A1. The pair of
                        ' AutoFilter calls further down relies on it being on.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                    Try
                        ' Aligns by column: A to the right, B and C to the left, D to F to the
                        ' right, and G and H to the left.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception

                    End Try
                    Try
                        ' Columns E and F get Excel's built-in Comma style.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                        Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception

                    End Try
                    Try

                    Catch ex As Exception

                    End Try


                    '' SORTING
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                        ' Finds the sheet by the name in LedgerName1, not as the active sheet;
                        ' when no sheet has that name, the lookup throws and the catch skips the
                        ' sort. Rows are ordered by column A and then by column E, with row 1 kept
                        ' as the header.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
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
                        ' Removes the fallback XML file, if one was written for this ledger, once
                        ' the sheet has been built.
                        If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                            System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                        End If
                    Catch ex As Exception

                    End Try


                End If

                ' Ledgers without rows stop here; the steps below expect a filled sheet.
                If DGV_FixedAssets.RowCount = 0 Then GoTo donothing
                Try

                    ' SpecialCells throws when column C has no blank cell, and the catch then
                    ' leaves every row in place. Otherwise, each row with a blank cell in C is
                    ' deleted.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                Try
                    HormoniseColName()
                Catch eSamp As Exception

                End Try

                FreezeHeaderRow()


                Try
                    Delete_EmptyColumns()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                    ' Calling AutoFilter with no arguments toggles it. The filter was switched on
                    ' above, so the first call removes it and the second applies a fresh one over
                    ' the data as it stands after the deletions.
                    Globals.ThisAddIn.Application.Selection.AutoFilter

                    Globals.ThisAddIn.Application.Selection.AutoFilter

                Catch ex As Exception

                End Try
                '' SORTING
                Try
                    Dim Namz As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Dim rowM4 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    ' An address such as "$A$1:$H$40" loses its dollar signs and is split at the
                    ' colon, so ArryRangeB4(1) is "H40", the bottom-right cell. A single-cell
                    ' address has no colon, so the index throws and the catch skips this sort.
                    Dim AddB4 As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                    AddB4 = AddB4.Replace("$", "")
                    Dim ArryRangeB4() = AddB4.Split(":")

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & ArryRangeB4(1).ToString & "").Select
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Namz).AutoFilter.Sort.SortFields.Clear()
                    ' This second sort goes through the sheet's AutoFilter and orders the rows by
                    ' column A and then column D, down to row rowM4, the used-row count.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Namz).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & rowM4.ToString() & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Namz).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & rowM4.ToString() & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Namz).AutoFilter.Sort
                        .Header = Excel.XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlTopToBottom
                        .SortMethod = Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With
                Catch ex As Exception

                End Try

                '' SORTING END

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' row1 is the used-row count including the header, so 40 means 39 data rows. It
                ' sets how far down the ledger name is filled below.
                Dim row1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count


                Try
                    If Chk_PrimaryGroup.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").Delete()
                    End If
                    If Chk_Parent.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete()
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
                    ' The current column B gets the header CorrLedgerName, and then a new empty
                    ' column inserted at B moves it to C. The new column B is headed LedgerName
                    ' and filled with this ledger's name.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CorrLedgerName"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "LedgerName"

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
                    ' LedName4FixedAssets is the name before escaping, so the sheet shows "&"
                    ' rather than "&amp;".
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = LedName4FixedAssets


                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
                    ' AutoFill copies B2 down to row1; with row1 = 40 it fills B2:B40. When row1
                    ' is 2 there is one data row and B2 is already filled, so the fill is skipped.
                    If row1 <> 2 Then
                        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & row1))
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & row1 & "").Select
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Excel.Constants.xlLeft
                        .VerticalAlignment = Excel.Constants.xlTop
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = Excel.Constants.xlContext
                        .MergeCells = False
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Catch ex As Exception

                End Try
' Reached for every ledger: by falling through after the sheet is finished, or by the jumps taken
' for an empty envelope or zero rows.
donothing:
                EndProgressBar()
            Next
            ' After the loop, these steps run once on whatever sheet is active: the last sheet
            ' made, or the sheet that was active before the run if no sheet was made.
            Try
                HormoniseColName()
            Catch eSamp As Exception

            End Try

            Try
                EmpRow()
            Catch eSamp As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            ' The form closes after all ledgers have been processed, including when some of them
            ' failed inside the loop.
            Me.Close()

        Catch ex As Exception
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try
        ' This runs also after the outer catch has handled an error.
        EndProgressBar()

    End Sub

    ''' <summary>
    ''' Escapes a name for use as element text in the request. "&amp;" is replaced first so that the
    ''' "&amp;" of entities added afterwards is not escaped again: "A &amp; B &lt;C&gt;" gives "A
    ''' &amp;amp; B &amp;lt;C&amp;gt;", whereas replacing "&lt;" first would end as "&amp;amp;lt;".
    ''' Apostrophes become "&amp;apos;" and double quotes are dropped.
    ''' </summary>
    Private Function EscapeLedgerForRequest(ByVal name As String) As String
        Dim result As String = name.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("'", "&apos;").Replace("""", "")
        ' Each listed accented letter becomes a decimal character reference built from AscW, its
        ' UTF-16 code; for example, "Ô" gives "&#212;". All of these letters lie in the Basic
        ' Multilingual Plane, so one code per letter is exact. This loop runs after the "&" step,
        ' so these references stay intact.
        For Each c As Char In "ÂĈÊĜĤÎĴÔŜÛŴŶẐâĉêĝĥîĵôŝûŵŷẑ"
            result = result.Replace(c.ToString(), "&#" & AscW(c) & ";")
        Next
        Return result
    End Function

End Class
