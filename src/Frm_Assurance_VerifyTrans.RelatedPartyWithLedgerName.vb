' Turns each ledger ticked in Chk_SelectLedger into its own worksheet. The path runs through an
' XML export request, a cleaned response, the DGV_DisplayExt grid and the clipboard. The request
' reaches the server only through GlobalVariable1.RequestXML, so that field must be set before
' Response_TallyRequest runs. The response then goes through character repair, entity stripping
' and XmlDocument parsing before any row is added. The grid is shared by all ledgers and cleared
' before each parse, and test_Db.XML under pfFolderPath is a parse fallback. All sheet work goes
' through ActiveSheet, so each newly added worksheet must stay active until its name lands in
' ShtArrangement.
Imports System.Data.Odbc
Imports System.IO
Imports System.Text
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Mixpanel
Imports System.Text.RegularExpressions

Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each checked ledger, in CheckedItems order, this escapes the name, asks the accounting
    ''' system for that ledger's vouchers and fills DGV_DisplayExt with one row per ledger entry. It
    ''' optionally adds parent and primary group, then writes the grid to a new worksheet and adds
    ''' the sheet name to ShtArrangement.
    ''' </summary>
    Private Sub RelatedPartyWithLedgerName()
        ' These two settings stay off for the whole run, and the outer Catch turns both back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' The bar is started once for the whole run but ended inside each iteration, before
            ' extraction, and again on each exit path. Nothing in this method starts it again for
            ' later ledgers.
            GlobalVariable1.StartProgressBar1()

            Dim TallyResponse As String = Nothing
            ' Cleared once, before the loop, so a request left in this shared field by earlier
            ' code is not reused for the first ledger.
            GlobalVariable1.RequestXML = Nothing

            Dim LedgerName As String = ""
            ' CheckedItems is walked in its own order, and each item's ToString is the ledger
            ' name. With nothing checked, the loop body never runs, and only the trailing
            ' HormoniseColName, EmpRow and autofit calls take effect.
            For Each Item In Chk_SelectLedger.CheckedItems
                ' LedgerName is rewritten in place by the escaping below. That escaped form is
                ' what later feeds the request, the character-repair test, the progress text and
                ' the sheet name.
                LedgerName = Item.ToString

                ' Ampersands, angle brackets, double quotes and each listed accented letter are
                ' handled. Example: "A & Â" becomes "A &amp; &#194;". "&" is
                ' escaped because the name is placed in XML text. Double quotes are dropped because
                ' CHILDOF wraps the name in them. Each accented letter becomes its
                ' decimal character reference, e.g. Â, code point 194, becomes "&#194;".
                If LedgerName.Contains("&") = True Then
                    ' "&" is escaped first, before any step that inserts an entity. If it ran
                    ' after them, the "&" that starts "&lt;" or "&#194;" would itself become
                    ' "&amp;", and the request would carry "&amp;#194;" instead of the character.
                    Try
                        LedgerName = LedgerName.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' Unlike the other steps, this runs without a Contains test, because Replace
                ' returns the text unchanged when the character is absent. Example: "A<B" becomes
                ' "A&lt;B". That escaped form later reaches the sheet-name step, which undoes only
                ' "&amp;".
                LedgerName = LedgerName.Replace("<", "&lt;").Replace(">", "&gt;")
                ' Quotes are removed, not escaped, so the request names the ledger without them.
                ' Example: Ab"c is sent as Abc.
                If LedgerName.Contains(ChrW(34)) = True Then
                    Try
                        LedgerName = LedgerName.Replace(ChrW(34), "")
                    Catch ex As Exception

                    End Try
                End If
                ' Each accented letter from here on is tested and replaced on its own. Every
                ' replacement puts in only ASCII text, so no step can create a character that a
                ' later step looks for, and the order of these steps does not change the result.
                If LedgerName.Contains("Â") = True Then
                    Try
                        LedgerName = LedgerName.Replace("Â", "&#194;")
                    Catch ex As Exception
                    End Try
                End If
                If LedgerName.Contains("Ĉ") = True Then
                    Try
                        LedgerName = LedgerName.Replace("Ĉ", "&#264;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("Ê") = True Then
                    Try
                        LedgerName = LedgerName.Replace("Ê", "&#202;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("Ĝ") = True Then
                    Try
                        LedgerName = LedgerName.Replace("Ĝ", "&#284;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("Ĥ") = True Then
                    Try
                        LedgerName = LedgerName.Replace("Ĥ", "&#292;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("Î") = True Then
                    Try
                        LedgerName = LedgerName.Replace("Î", "&#206;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("Ĵ") = True Then
                    Try
                        LedgerName = LedgerName.Replace("Ĵ", "&#308;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("Ô") = True Then
                    Try
                        LedgerName = LedgerName.Replace("Ô", "&#212;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("Ŝ") = True Then
                    Try
                        LedgerName = LedgerName.Replace("Ŝ", "&#348;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("Û") = True Then
                    Try
                        LedgerName = LedgerName.Replace("Û", "&#219;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("Ŵ") = True Then
                    Try
                        LedgerName = LedgerName.Replace("Ŵ", "&#372;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("Ŷ") = True Then
                    Try
                        LedgerName = LedgerName.Replace("Ŷ", "&#374;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("Ẑ") = True Then
                    Try
                        LedgerName = LedgerName.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception

                    End Try
                End If
                ' Contains and Replace compare ordinally, so case matters. "â" is untouched by the
                ' "Â" step above and needs its own step, giving "&#226;" where "Â" gave "&#194;".
                If LedgerName.Contains("â") = True Then
                    Try
                        LedgerName = LedgerName.Replace("â", "&#226;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("ĉ") = True Then
                    Try
                        LedgerName = LedgerName.Replace("ĉ", "&#265;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("ê") = True Then
                    Try
                        LedgerName = LedgerName.Replace("ê", "&#234;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("ĝ") = True Then
                    Try
                        LedgerName = LedgerName.Replace("ĝ", "&#285;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("ĥ") = True Then
                    Try
                        LedgerName = LedgerName.Replace("ĥ", "&#293;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("î") = True Then
                    Try
                        LedgerName = LedgerName.Replace("î", "&#238;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("ĵ") = True Then
                    Try
                        LedgerName = LedgerName.Replace("ĵ", "&#309;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("ô") = True Then
                    Try
                        LedgerName = LedgerName.Replace("ô", "&#244;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("ŝ") = True Then
                    Try
                        LedgerName = LedgerName.Replace("ŝ", "&#349;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("û") = True Then
                    Try
                        LedgerName = LedgerName.Replace("û", "&#251;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("ŵ") = True Then
                    Try
                        LedgerName = LedgerName.Replace("ŵ", "&#373;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("ŷ") = True Then
                    Try
                        LedgerName = LedgerName.Replace("ŷ", "&#375;")
                    Catch ex As Exception

                    End Try
                End If
                If LedgerName.Contains("ẑ") = True Then
                    Try
                        LedgerName = LedgerName.Replace("ẑ", "&#7825;")
                    Catch ex As Exception

                    End Try
                Else
                    LedgerName = LedgerName
                End If

                ' Any exception while building the request or calling the server goes to the Catch
                ' at the end of this Try. In the custom variant, Txt_YearBegin.Text goes into
                ' SVFROMDATE as typed, while CDbl converts it for SVTODATE. Example: "2023" gives
                ' "01/04/2023" and "31/03/2024". A non-numeric entry makes CDbl throw, which is
                ' reported as a connection error.
                Try
                    ' If neither option is checked, RequestXML keeps its previous value. That is
                    ' Nothing for the first ledger and the last request for later ones.
                    If Rb_TallyGateway.Checked = True Then
                        ' LedgerName, already escaped, is the only part of this text that changes
                        ' between ledgers. The parse below also reads fields outside the FETCH
                        ' list, such as VOUCHERTYPENAME, VOUCHERNUMBER and ISOPTIONAL, and treats
                        ' each of them as optional.
                        GlobalVariable1.RequestXML = "<ENVELOPE>" &
                                    "<HEADER>" &
                                    "<VERSION>1</VERSION>" &
                                    "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                    "<TYPE>Collection</TYPE>" &
                                    "<ID>Vouchers of Party</ID>" &
                                    "</HEADER>" &
                                    "<BODY>" &
                                    "<DESC>" &
                                    "<STATICVARIABLES>" &
                                    "<EXPLODEFLAG>Yes</EXPLODEFLAG>" &
                                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                    "</STATICVARIABLES>" &
                                    "<TDL>" &
                                    "<TDLMESSAGE>" &
                                    "<COLLECTION NAME=" & ChrW(34) & "Vouchers of Party" & ChrW(34) & " ISMODIFY=" & ChrW(34) & "No" & ChrW(34) & ">" &
                                    "<TYPE>VOUCHERS:LEDGER</TYPE>" &
                                    "<CHILDOF>" & ChrW(34) & LedgerName & ChrW(34) & "</CHILDOF>" &
                                    "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" &
                                    "</COLLECTION>" &
                                    "</TDLMESSAGE>" &
                                    "</TDL>" &
                                    "</DESC>" &
                                    "</BODY>" &
                                    "</ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        ' This variant pins the range to 1 April of the year typed in
                        ' Txt_YearBegin through 31 March of the next year, e.g. year Y gives
                        ' "01/04/Y" to "31/03/Y+1". The other variant sends no range.
                        GlobalVariable1.RequestXML = "<ENVELOPE>" &
                                    "<HEADER>" &
                                    "<VERSION>1</VERSION>" &
                                    "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                    "<TYPE>Collection</TYPE>" &
                                    "<ID>Vouchers of Party</ID>" &
                                    "</HEADER>" &
                                    "<BODY>" &
                                    "<DESC>" &
                                    "<STATICVARIABLES>" &
                                    "<EXPLODEFLAG>Yes</EXPLODEFLAG>" &
                                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                    "<SVFROMDATE TYPE=" & ChrW(34) & "Date" & ChrW(34) & ">" & ChrW(34) & "01/04/" & Txt_YearBegin.Text & ChrW(34) & "</SVFROMDATE>" &
                                    "<SVTODATE TYPE=" & ChrW(34) & "Date" & ChrW(34) & ">" & ChrW(34) & "31/03/" & CDbl(Txt_YearBegin.Text) + 1 & ChrW(34) & "</SVTODATE>" &
                                    "</STATICVARIABLES>" &
                                    "<TDL>" &
                                    "<TDLMESSAGE>" &
                                    "<COLLECTION NAME=" & ChrW(34) & "Vouchers of Party" & ChrW(34) & " ISMODIFY=" & ChrW(34) & "No" & ChrW(34) & ">" &
                                    "<TYPE>VOUCHERS:LEDGER</TYPE>" &
                                    "<CHILDOF>" & ChrW(34) & LedgerName & ChrW(34) & "</CHILDOF>" &
                                    "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" &
                                    "</COLLECTION>" &
                                    "</TDLMESSAGE>" &
                                    "</TDL>" &
                                    "</DESC>" &
                                    "</BODY>" &
                                    "</ENVELOPE>"
                    End If
                    TallyResponse = Nothing
                    ' The request is passed only through GlobalVariable1.RequestXML. Nothing is
                    ' handed to this call directly.
                    TallyResponse = GlobalVariable1.Response_TallyRequest()
                    Try
                        ' The first entity found in the escaped name picks one letter, and it is
                        ' applied to the whole response. Every "?" and every U+FFFD replacement
                        ' character anywhere in the text becomes that letter, not just those
                        ' inside the ledger name. The test looks for the escaped form because
                        ' LedgerName was rewritten before the request was built.
                        If LedgerName.Contains("&#194;") = True Then
                            ' Example: the name "Âbc" was sent as "&#194;bc". If the reply shows
                            ' it as "?bc", or with U+FFFD in place of Â, both forms become "Âbc"
                            ' here. Only the first matching entity in this chain counts, so a name
                            ' holding both Â and ê has every replaced character restored as Â.
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf LedgerName.Contains("&#264;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#202;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#284;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#292;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#206;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#308;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#212;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#348;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#219;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#372;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#374;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#7824;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#226;") = True Then
                            ' The lowercase tests come after all the uppercase ones, so a name
                            ' holding both "Ĉ" and "ĉ" takes the uppercase branch.
                            Try
                                TallyResponse = TallyResponse.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#265;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#234;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#285;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#293;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#238;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#309;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#244;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#349;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#251;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#373;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#375;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf LedgerName.Contains("&#7825;") = True Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ' When the name held none of the listed entities, every "?" in the
                            ' response is removed, including any in narrations or other fields. If
                            ' TallyResponse is Nothing here, Replace throws and the surrounding
                            ' Catch swallows it, leaving the empty-response check below to stop
                            ' the run.
                            TallyResponse = TallyResponse.Replace("?", "")
                        End If
                    Catch ex As Exception

                    End Try

                    ' HttpReplace takes no arguments and its result is not used. It runs here,
                    ' inside the request Try, and again right after it, and any exception from it
                    ' is ignored both times.
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' Exit Sub leaves the whole method. Later ledgers, the ShtArrangement entry
                    ' for this ledger and both EmpRow calls are skipped, while sheets made for
                    ' earlier ledgers stay in the workbook.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                ' The progress bar is closed here, before the response is parsed and the sheet is
                ' built.
                GlobalVariable1.EndProgressBar()
                ' LedgerName still holds the escaped form here, so "&" shows as "&amp;".
                WINCER_PF.processThread.Show("Extracting " & LedgerName & " Transactions...Please wait...")

                ' In VB, comparing a string to Nothing with = is also true for "". So an empty
                ' response ends the whole method, not just this ledger. Remaining ledgers, EmpRow
                ' and the final autofit are skipped.
                If TallyResponse = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Exit Sub
                End If

                Try
                    Dim Input As String = TallyResponse
                    ' Encoded CR, LF and &quot; are dropped outright, not turned into line breaks
                    ' or quote marks, so multi-line fields fit a single grid cell. Example:
                    ' "A&#13;&#10;B" becomes "AB".
                    Dim reg As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim Output As String = reg.Replace(Input, "")
                    TallyResponse = Output
                Catch ex As Exception

                End Try

                Try
                    ' ChrW(5) is a control character that XML 1.0 does not allow, so
                    ' XmlDocument.Load would reject the document. It is turned into a space first.
                    TallyResponse = TallyResponse.Replace(ChrW(5), " ")
                Catch ex As Exception
                End Try

                ' The grid is cleared per ledger, so each sheet receives only its own ledger's
                ' rows.
                DGV_DisplayExt.Rows.Clear()
                ' Everything from loading to the last voucher sits in this Try. An exception
                ' anywhere in it, such as the fallback file also failing to load, stops this
                ' ledger's parse with the rows added so far. The sheet is still written, and it
                ' shows "No Records Found" when no rows were added.
                Try
                    ' A fresh XmlDocument is made for each ledger, so nodes from an earlier
                    ' response are never mixed in.
                    Dim xDoc As New XmlDocument
                    ' With no resolver, the loader does not fetch anything named by a DOCTYPE or
                    ' external entity in the response.
                    xDoc.XmlResolver = Nothing

                    Try
                        ' If the cleaned text still does not parse, GetNewXMLFile is given the
                        ' text and the file test_Db.XML in the T_CAAT folder is loaded instead.
                        ' That file is deleted only on the path that writes a data sheet.
                        xDoc.Load(New StringReader(TallyResponse))
                    Catch ex As Exception
                        GetNewXMLFile(TallyResponse)

                        xDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' Only VOUCHER nodes at this exact path are read. Vouchers nested anywhere
                    ' else in the response are ignored.
                    Dim xNodeSet As XmlNodeList = xDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    ' Each VOUCHER adds at least one grid row unless its type is Attendance. The
                    ' fields below start from fresh defaults for every voucher, so a missing node
                    ' never carries a value over from the voucher before.
                    For Each xTradingAccounts As XmlNode In xNodeSet
                        Dim Customer_DateF As String = ""
                        Dim VouType As String = ""
                        Dim VouNo As String = ""
                        ' VouDate stays Nothing when DATE is missing or empty, which leaves the
                        ' date cell blank.
                        Dim VouDate As String = Nothing
                        ' VouOpt starts as "NO", so a voucher with no ISOPTIONAL node, or one that
                        ' fails before reaching it, is treated as not optional.
                        Dim VouOpt As String = "NO"
                        ' If DATE, VOUCHERTYPENAME, VOUCHERNUMBER or ISOPTIONAL is missing, the
                        ' read throws and the later fields keep their defaults. The voucher is
                        ' still listed.
                        Try
                            Customer_DateF = xTradingAccounts.SelectSingleNode("DATE").InnerText
                            VouType = xTradingAccounts.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Attendance vouchers are left out of the grid entirely. A voucher
                                ' without VOUCHERTYPENAME fails before this test and is kept.
                                If VouType = "Attendance" Then Continue For
                            Catch ex As Exception
                            End Try
                            VouNo = xTradingAccounts.SelectSingleNode("VOUCHERNUMBER").InnerText
                            VouOpt = xTradingAccounts.SelectSingleNode("ISOPTIONAL").InnerText
                            ' Optional vouchers stay in the list but are marked by a "(Optional) "
                            ' prefix on the number.
                            If LCase(VouOpt) = LCase("Yes") Then
                                ' Example: number "12" on an optional voucher is shown as
                                ' "(Optional) 12". The test ignores case, so "yes" and "YES" both
                                ' count.
                                VouNo = "(Optional) " & VouNo
                            End If

                        Catch ex As Exception
                        End Try

                        Try
                            ' DATE is yyyymmdd: Substring(6, 2) is the day, (4, 2) the month and
                            ' (0, 4) the year. The cell shows day, month name from getMonthName,
                            ' and year, separated by spaces.
                            If Customer_DateF IsNot Nothing AndAlso Customer_DateF <> "" Then
                                ' CDate here only checks that the day, month and year form a date
                                ' under the current culture, and the next line overwrites its
                                ' result. Whether it succeeds or throws, the cell gets the same
                                ' text. Example: DATE "20230415" gives "15 " & getMonthName("04")
                                ' & " 2023".
                                VouDate = CDate(Customer_DateF.Substring(6, 2) & "/" & Customer_DateF.Substring(4, 2) & "/" & Customer_DateF.Substring(0, 4))
                                VouDate = Customer_DateF.Substring(6, 2) & " " & getMonthName(Customer_DateF.Substring(4, 2)) & " " & Customer_DateF.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' If DATE has fewer than eight characters, this Substring throws as
                            ' well. Nothing in this voucher loop catches it, so the outer Catch
                            ' ends the parse and later vouchers of this ledger are not listed.
                            VouDate = Customer_DateF.Substring(6, 2) & " " & getMonthName(Customer_DateF.Substring(4, 2)) & " " & Customer_DateF.Substring(0, 4)
                        End Try

                        Try
                            DGV_DisplayExt.Refresh()
                            ' Setting ColumnCount to 6 adds plain columns up to six, or removes
                            ' any beyond the sixth. Group columns added for an earlier ledger are
                            ' therefore dropped here and added again at the group step when it
                            ' runs.
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception
                        End Try

                        ' Each row uses fixed indices: 0 date, 1 the entry's ledger name, 2
                        ' voucher type, 3 voucher number, 4 and 5 the two amount sides, and 6 and
                        ' 7 parent and primary group when requested. On the sheet these become
                        ' columns A to H. This row is added before any entry is read, and the
                        ' voucher's first entry fills it.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VouDate
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VouType

                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VouNo

                        ' count is shared by the three entry lists below and is never reset
                        ' between them. So only the very first entry of a voucher fills the row
                        ' already added for it. Every later entry, from any of the three lists,
                        ' adds a new row repeating date, type and number. Example: a voucher with
                        ' two ALLLEDGERENTRIES and one accounting allocation gives three rows. A
                        ' voucher with no entries keeps one row with an empty ledger and amounts.
                        Dim xLedEntry As XmlNodeList = xTradingAccounts.SelectNodes("LEDGERENTRIES.LIST")
                        Dim count As Integer = 0
                        For Each xLedgerEntries As XmlNode In xLedEntry
                            If count = 0 Then
                                Dim xLedgerName As String = ""
                                Dim xAmount As String = ""
                                Try
                                    ' If LEDGERNAME is missing, AMOUNT is not read either, and
                                    ' both stay empty. If only AMOUNT is missing, the name is kept
                                    ' and the amount stays empty, which the else branch below
                                    ' places in column 5.
                                    xLedgerName = xLedgerEntries.SelectSingleNode("LEDGERNAME").InnerText
                                    xAmount = xLedgerEntries.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception
                                End Try
                                ' Column 1 holds each entry's own LEDGERNAME, not the selected
                                ' ledger, so one voucher's rows can name several ledgers. The
                                ' group lookup further down matches on this column.
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = xLedgerName
                                ' A negative AMOUNT goes to column 4 and anything else, including
                                ' an empty or missing one, goes to column 5. When the text has an
                                ' "=", only the part after the first "=" is kept. Example: "x = -₹
                                ' 500.00" splits to " -₹ 500.00" and becomes " 500.00". The
                                ' leading space and other non-digits are stripped later, before
                                ' the sheet is written.
                                If xAmount.Contains("-") = True Then
                                    ' The "-" test looks at the whole text, so a minus before the
                                    ' "=" also sends the value to column 4. AmtParts(1) keeps only
                                    ' the text between the first "=" and a second one, if there is
                                    ' a second.
                                    If xAmount.Contains("=") = True Then
                                        Dim AmtParts = xAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtParts(1).Replace("-₹ ", "")
                                    Else
                                        ' Example: "-1500.00" becomes "1500.00" in column 4.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xAmount.Replace("-", "")
                                    End If
                                Else
                                    If xAmount.Contains("=") = True Then
                                        Dim AmtParts = xAmount.Split("=")
                                        ' Example: "x = ₹ 500.00" splits to " ₹ 500.00", and
                                        ' removing " ₹ " leaves "500.00" in column 5.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtParts(1).Replace(" ₹ ", "")
                                    Else
                                        ' Text with neither "-" nor "=" is stored as it is, e.g.
                                        ' "2500.00". The cleanup further down removes anything but
                                        ' digits and dots.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xAmount
                                    End If

                                End If
                            Else
                                ' This path repeats the first-entry logic on a new row that copies
                                ' the voucher's date, type and number. Every row of a multi-entry
                                ' voucher can therefore be read on its own after sorting or
                                ' filtering.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception
                                End Try

                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VouDate
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VouType

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VouNo
                                Dim Customer_ParentName As String = ""
                                Dim Customer_Amount As String = ""
                                Try
                                    Customer_ParentName = xLedgerEntries.SelectSingleNode("LEDGERNAME").InnerText
                                    Customer_Amount = xLedgerEntries.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Customer_ParentName

                                If Customer_Amount.Contains("-") = True Then
                                    If Customer_Amount.Contains("=") = True Then
                                        Dim AmtParts = Customer_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtParts(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Customer_Amount.Replace("-", "")
                                    End If

                                Else
                                    If Customer_Amount.Contains("=") = True Then
                                        Dim AmtParts = Customer_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtParts(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Customer_Amount
                                    End If

                                End If

                            End If
                            count = count + 1
                        Next

                        ' A failure while reading ALLLEDGERENTRIES.LIST stops only this list for
                        ' the current voucher. Rows already added stay, and the accounting
                        ' allocations below are still read.
                        Try
                            ' These entries follow the same rules as LEDGERENTRIES.LIST above. A
                            ' voucher carrying entries in both lists gets a row for each of them.
                            Dim xLedEntry_All As XmlNodeList = xTradingAccounts.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each xLedgerEntries_All As XmlNode In xLedEntry_All
                                If count = 0 Then
                                    Dim xLedgerName As String = ""
                                    Dim xAmount As String = ""
                                    Try
                                        xLedgerName = xLedgerEntries_All.SelectSingleNode("LEDGERNAME").InnerText
                                        xAmount = xLedgerEntries_All.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = xLedgerName

                                    If xAmount.Contains("-") = True Then
                                        If xAmount.Contains("=") = True Then
                                            Dim AmtParts = xAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtParts(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xAmount.Replace("-", "")
                                        End If

                                    Else
                                        If xAmount.Contains("=") = True Then
                                            Dim AmtParts = xAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtParts(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xAmount
                                        End If

                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VouDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VouType

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VouNo
                                    Dim Customer_ParentName As String = ""
                                    Dim Customer_Amount As String = ""
                                    Try
                                        Customer_ParentName = xLedgerEntries_All.SelectSingleNode("LEDGERNAME").InnerText
                                        Customer_Amount = xLedgerEntries_All.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Customer_ParentName

                                    If Customer_Amount.Contains("-") = True Then
                                        If Customer_Amount.Contains("=") = True Then
                                            Dim AmtParts = Customer_Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtParts(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Customer_Amount.Replace("-", "")
                                        End If

                                    Else
                                        If Customer_Amount.Contains("=") = True Then
                                            Dim AmtParts = Customer_Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtParts(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Customer_Amount
                                        End If

                                    End If
                                End If
                                count = count + 1
                            Next
                        Catch ex As Exception
                        End Try

                        Try
                            ' The path selects every ACCOUNTINGALLOCATIONS.LIST under every
                            ' ALLINVENTORYENTRIES.LIST child of this voucher, in document order.
                            ' Allocations from several inventory lines therefore all become rows.
                            Dim xLedEntry_All2 As XmlNodeList = xTradingAccounts.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each xLedgerEntries_All As XmlNode In xLedEntry_All2
                                If count = 0 Then
                                    Dim xLedgerName As String = ""
                                    Dim xAmount As String = ""
                                    Try
                                        xLedgerName = xLedgerEntries_All.SelectSingleNode("LEDGERNAME").InnerText
                                        xAmount = xLedgerEntries_All.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = xLedgerName

                                    If xAmount.Contains("-") = True Then
                                        If xAmount.Contains("=") = True Then
                                            Dim AmtParts = xAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtParts(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = xAmount.Replace("-", "")
                                        End If

                                    Else
                                        If xAmount.Contains("=") = True Then
                                            Dim AmtParts = xAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtParts(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = xAmount
                                        End If

                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VouDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VouType

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VouNo
                                    Dim Customer_ParentName As String = ""
                                    Dim Customer_Amount As String = ""
                                    Try
                                        Customer_ParentName = xLedgerEntries_All.SelectSingleNode("LEDGERNAME").InnerText
                                        Customer_Amount = xLedgerEntries_All.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Customer_ParentName

                                    If Customer_Amount.Contains("-") = True Then
                                        If Customer_Amount.Contains("=") = True Then
                                            Dim AmtParts = Customer_Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtParts(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Customer_Amount.Replace("-", "")
                                        End If

                                    Else
                                        If Customer_Amount.Contains("=") = True Then
                                            Dim AmtParts = Customer_Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtParts(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Customer_Amount
                                        End If

                                    End If
                                End If
                                count = count + 1
                            Next
                        Catch ex As Exception
                        End Try

                    Next

                Catch ex As Exception
                End Try

                ''Code for Fetching Parent Group
                If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                    ' Either box turns on the lookup, and when it runs, both column 6 and column 7
                    ' are filled for every matched row.
                    Try
                        ' MyCon4 starts with no connection string. It is replaced below by the
                        ' connection string for the process bitness.
                        Dim MyCon4 As New OdbcConnection()
                        Dim MyDataTab4 As New System.Data.DataTable()
                        Try
                            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The DSN
                            ' chosen has to match the bitness of the running spreadsheet program.
                            ' The connection is opened again for every ledger.
                            If IntPtr.Size = 4 Then
                                MyCon4 = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                            ElseIf IntPtr.Size = 8 Then
                                MyCon4 = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                            End If
                        Catch ex As Exception
                        End Try

                        Dim SqlQuery4 As String = ""
                        SqlQuery4 = ""

                        ' The query returns every ledger with its parent and primary group as
                        ' columns 0, 1 and 2, which the matching loop reads by index. The same
                        ' full list is fetched again for each selected ledger.
                        SqlQuery4 = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                        MyCon4.Open()
                        Try
                            Dim MyAdapter18 = New OdbcDataAdapter(SqlQuery4, MyCon4)
                            MyAdapter18.Fill(MyDataTab4)
                        Finally
                            ' The Finally closes and disposes the connection even when Fill
                            ' throws, before the exception reaches the Catch below.
                            MyCon4.Close()
                            MyCon4.Dispose()
                        End Try

                        ' Matching is by exact ledger name ignoring case, comparing $Name with
                        ' grid column 1. It walks every grid row for each returned ledger. Any
                        ' failure, such as an unreachable ODBC source, is swallowed, and columns 6
                        ' and 7 stay empty.
                        If DGV_DisplayExt.ColumnCount < 8 Then DGV_DisplayExt.Columns.AddRange(DataGridViewParent, PrimaryGroup)
                        For Each row As DataRow In MyDataTab4.Rows
                            For i = 0 To (DGV_DisplayExt.RowCount - 1) Step +1
                                ' Example: a returned $Name "cash" matches every grid row whose
                                ' column 1 holds "Cash".
                                If LCase(row(0)) = LCase(DGV_DisplayExt.Rows(i).Cells(1).Value) Then
                                    ' A grid row with no matching ledger keeps columns 6 and 7
                                    ' empty. If two returned ledgers match the same row, the later
                                    ' one overwrites the earlier.
                                    DGV_DisplayExt.Rows(i).Cells(6).Value = row(1)
                                    DGV_DisplayExt.Rows(i).Cells(7).Value = row(2)
                                End If
                            Next
                        Next
                    Catch ex As Exception
                    End Try
                End If
                ' Both amount columns are cut down to digits and "." so Excel can read the pasted
                ' text as numbers and apply the Comma style. Example: " 1,234.50" becomes
                ' "1234.50". The For Each walks the original string, so reassigning cellvalue
                ' inside the loop does not disturb it.
                Try
                    ' Example: column 4 holding "-1,234.50" loses the minus and then the comma,
                    ' leaving "1234.50". Column 5 holding "₹ 500.00" becomes "500.00".
                    For i = 0 To (DGV_DisplayExt.Rows.Count - 1) Step +1
                        If DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing Then
                            DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString.Replace("-", "")

                            Dim cellvalue As String = DGV_DisplayExt.Rows(i).Cells(4).Value

                            ' cellvalue <> Nothing is false for an empty string, so empty cells
                            ' skip the filter and are written back unchanged.
                            If cellvalue <> Nothing Then
                                For Each character As Char In cellvalue
                                    Select Case character
                                        Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                            'do nothing
                                        Case Else
                                            ' Replace removes every occurrence of the character at
                                            ' once, so later repeats of it in the loop find
                                            ' nothing more to remove.
                                            cellvalue = cellvalue.Replace(character, String.Empty)
                                    End Select
                                Next
                            End If
                            DGV_DisplayExt.Rows(i).Cells(4).Value = cellvalue
                        End If
                        If DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing Then
                            Dim cellvalue As String = DGV_DisplayExt.Rows(i).Cells(5).Value
                            If cellvalue <> Nothing Then
                                For Each character As Char In cellvalue
                                    Select Case character
                                        Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                            'do nothing
                                        Case Else
                                            cellvalue = cellvalue.Replace(character, String.Empty)
                                    End Select
                                Next
                            End If
                            DGV_DisplayExt.Rows(i).Cells(5).Value = cellvalue
                        End If
                    Next
                Catch ex As Exception

                End Try

                ' These alignments apply only to the grid on the form. The sheet's alignment is
                ' set separately after the paste.
                DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                ' With no rows, the new sheet gets just a bold "No Records Found" in A1. The GoTo
                ' then skips all column formatting, the comma style, the deletion of test_Db.XML
                ' and HormoniseColName. The GoTo sits inside the Try, so it is reached only when
                ' nothing before it throws.
                If DGV_DisplayExt.RowCount = 0 Then
                    ' The second argument of Worksheets.Add is After, so the new sheet goes right
                    ' after the current active sheet and becomes active. Every later ActiveSheet
                    ' reference in this iteration targets it.
                    Dim SheetFileName As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), ,)
                    ' GFName is passed to ListOfSheetNames, and its result is not used here. If
                    ' that lookup throws, the outer Catch skips the renaming, the "No Records
                    ' Found" text and the GoTo. The sheet then keeps the name Excel gave it and
                    ' falls through to the comma-style step.
                    Dim SheetName2 As String = GlobalVariable1.GFName
                    Try
                        Dim DeleteExistingSheet As String = GlobalVariable1.ListOfSheetNames(SheetName2)
                        Try
                            ' LedgerName1 and LedgerName2 are not declared in this method, so they
                            ' still hold the last names tried after it returns. Only "&amp;" is
                            ' turned back into "&". Other entities written earlier, such as "&lt;"
                            ' or "&#194;", stay in the text handed to REMOVEALPHANUMERIC.
                            LedgerName1 = LedgerName.Replace("&amp;", "&")
                            LedgerName1 = GlobalVariable1.REMOVEALPHANUMERIC(LedgerName1)
                            LedgerName1 = LedgerName1.Replace(" ", "_")

                            Try
                                ' Excel sheet names are limited to 31 characters. Substring(0, 31)
                                ' throws when the name is shorter, and the Catch keeps the full
                                ' name.
                                LedgerName1 = LedgerName1.Substring(0, 31)
                            Catch ex As Exception
                                LedgerName1 = LedgerName1
                            End Try
                            ' Renaming throws if the name is already taken or has characters Excel
                            ' forbids. The Catch then uses a 20-character stem plus "_" plus the
                            ' current millisecond (0 to 999). Example: "Sales_Account" becomes
                            ' "Sales_Account_457", at most 24 characters.
                            Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                        Catch ex As Exception
                            LedgerName2 = LedgerName.Replace("&amp;", "&")
                            LedgerName2 = GlobalVariable1.REMOVEALPHANUMERIC(LedgerName2)
                            LedgerName2 = LedgerName2.Replace(" ", "_")
                            Try
                                LedgerName2 = LedgerName2.Substring(0, 20)
                            Catch ex2 As Exception
                                LedgerName2 = LedgerName2
                            End Try

                            LedgerName2 = LedgerName2 & "_" & Now.Millisecond
                            ' If this second rename also throws, for instance because the same
                            ' millisecond suffix already exists, control goes to the Catch around
                            ' both renames, and the sheet keeps the name Excel gave it.
                            Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName2
                        End Try

                        ' A1 is selected first because the text goes in through ActiveCell. The
                        ' column is then autofitted so the message shows in full.
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                        Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.Font.Bold = True
                        ' GoTo leaves the Try for NextLedger, so the filter and the ShtArrangement
                        ' entry still happen for this empty sheet.
                        GoTo NextLedger
                    Catch ex As Exception

                    End Try

                Else
                    ' The previous ledger's sheet is still active, so each new sheet is inserted
                    ' right after it. Sheets therefore line up left to right in CheckedItems
                    ' order.
                    Dim AddedSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), ,)
                    Dim SheetName2 As String = GlobalVariable1.GFName
                    Try
                        ' As in the no-records branch, this result is unused. If the lookup or
                        ' both renames throw, the data is still pasted into the sheet under its
                        ' default name.
                        Dim SheetFileName As String = GlobalVariable1.ListOfSheetNames(SheetName2)
                        Try
                            LedgerName1 = LedgerName.Replace("&amp;", "&")
                            LedgerName1 = GlobalVariable1.REMOVEALPHANUMERIC(LedgerName1)
                            LedgerName1 = LedgerName1.Replace(" ", "_")
                            Try
                                LedgerName1 = LedgerName1.Substring(0, 31)
                            Catch ex As Exception
                                LedgerName1 = LedgerName1
                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                        Catch ex As Exception
                            LedgerName2 = LedgerName.Replace("&amp;", "&")
                            LedgerName2 = GlobalVariable1.REMOVEALPHANUMERIC(LedgerName2)
                            LedgerName2 = LedgerName2.Replace(" ", "_")
                            Try
                                LedgerName2 = LedgerName2.Substring(0, 20)
                            Catch ex2 As Exception
                                LedgerName2 = LedgerName2
                            End Try
                            LedgerName2 = LedgerName2 & "_" & Now.Millisecond
                            Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName2
                        End Try
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.Delimiters()
                    Catch ex As Exception
                    End Try
                    Dim k As Integer
                    ' Row 1 takes every grid column header, so the group columns appear even when
                    ' neither group box is checked.
                    For k = 0 To DGV_DisplayExt.Columns.Count - 1
                        'Header Information of Worksheet
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1) = DGV_DisplayExt.Columns(k).HeaderText.ToString
                    Next
                    ' SheetObj and SheetF refer to the same sheet. SheetF is cleared and SheetObj
                    ' handed to releaseObject1 once the paste is done, and everything after that
                    ' reaches the sheet again through ActiveSheet.
                    Dim SheetObj = Globals.ThisAddIn.Application.ActiveSheet
                    Dim missing123 As Object = System.Reflection.Missing.Value
                    Dim SheetF = SheetObj
                    ' Missing stands in for the optional second corner, so this is A1 alone, and
                    ' EntireRow then bolds all of row 1 before the data arrives.
                    SheetF.Range("A1", missing123).EntireRow.Font.Bold = True
                    ' The grid reaches the sheet through the clipboard. Headers are left out
                    ' because row 1 already holds them. SelectAll is needed because
                    ' GetClipboardContent copies only selected cells. The pasted tab-separated
                    ' text lands from A2 in the same column order as the grid, and it replaces
                    ' whatever the user had on the clipboard.
                    DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_DisplayExt.SelectAll()
                    Dim dataObj As DataObject = DGV_DisplayExt.GetClipboardContent()
                    ' If the grid content has no Unicode text, TryCast gives Nothing and
                    ' Clipboard.SetText throws. Nothing inside this branch catches that, so the
                    ' outer Catch ends the whole run.
                    Dim ss = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(ss, TextDataFormat.UnicodeText)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    ' Paste places the text at the selection, so the A2 selection just above
                    ' decides where the data rows start.
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                    SheetF = Nothing
                    releaseObject1(SheetObj)
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    'this code is for Formating cell or setting cell type and apply other related setting'
                    'starts here
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    ' The whole used range is set to top and left here. The header row and several
                    ' columns get their own alignment further down, and those later settings
                    ' replace these.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    ' Selecting row 2 before setting FreezePanes freezes everything above it, so
                    ' the header row stays in view while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    'code for Wrapping text starts here
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    ' This second autofit measures the header row after it was centered and
                    ' bolded. Its widths are the ones the cap below checks.
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    ' Columns wider than 80 after autofit are capped at 80 and wrapped, so long
                    ' text grows in height instead of width.
                    For z = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        'this code is as it is in module to set height and width of sheetupto content here
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, z + 1).entirecolumn.select()
                        ' Example: a narration column that autofits to 120 becomes 80 wide with
                        ' wrapped text, while a column at 45 is left as it is.
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, z + 1).entirecolumn.WrapText = True
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, z + 1).select()
                    Next
                    'ends here
                    Try
                        ' Column A (date), D (voucher number), E and F (amounts) end up
                        ' right-aligned. This overrides the left alignment set on column A just
                        ' before.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Catch ex As Exception

                    End Try
                End If

                'Code to Apply Thousand Seperator to Amount
                Try
                    ' Only data sheets reach this, plus a no-records sheet whose naming threw. E
                    ' and F hold grid columns 4 and 5.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try

                'Code for Bold
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Try
                    ' HormoniseColName runs twice for each data ledger, before and after the
                    ' fallback file is removed, and once more after the loop. Its exceptions are
                    ' ignored each time.
                    GlobalVariable1.HormoniseColName()
                Catch ex As Exception
                End Try

                ' This is the last progress-bar close for a data ledger. The no-records path jumps
                ' past it.
                GlobalVariable1.EndProgressBar()

                Try
                    ' Removes the fallback file written when the response did not parse, so a
                    ' later ledger never finds a stale copy.
                    If File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                        File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.HormoniseColName()
                Catch ex As Exception

                End Try

NextLedger:
                ' On a no-records sheet, the region around A1 is that cell alone.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The new sheet has no filter yet, so this call turns one on over the region
                ' around A1.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                ' Both the data path and the no-records path reach this label, so every sheet made
                ' for a ledger is recorded in processing order.
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            Next

            Try
                ' After the loop, the active sheet is the last ledger's sheet, so this call and
                ' the autofit below act on it.
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception
            End Try

            Try
                ' On a normal finish, EmpRow is called here and again after the outer Try. If an
                ' exception escapes the loop, only the later call runs.
                EmpRow()
            Catch ex As Exception
            End Try

            ' Only the active sheet, the last one added, gets this final autofit. Earlier sheets
            ' keep the widths set in their own iteration, including the cap of 80.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

        ' This runs whether or not the outer Try failed.
        Try
            EmpRow()
        Catch ex As Exception
        End Try
    End Sub
End Class
