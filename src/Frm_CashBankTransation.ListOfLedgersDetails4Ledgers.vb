' Builds one worksheet per checked ledger from a ledger-vouchers XML export and from opening and
' closing balances read over ODBC. For each ledger the name is escaped for the request, and the
' response is cleaned, parsed into parallel lists and shown in DGV_LedVch_Summary, then pasted
' onto a new sheet named from the ledger. A staging sheet receives both balance query tables, is
' reshaped to the same A:F columns, appended under the vouchers and deleted. The sheet is then
' sorted, its OB and CB rows are moved to the ends, a CumTotal column is added and unchosen group
' columns are removed. Form-level fields such as Ledger, LedgerName1, TblName and RequestXML carry
' state between these steps, so their order matters.
Imports System.Data.OleDb
Imports System.IO
Imports System.Threading
Imports System.Xml
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports WINCER_PF

Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each checked ledger, this requests its vouchers as XML and fills the grid. It pastes the
    ''' grid into a new sheet, then adds opening and closing balance rows via ODBC. Finally it sorts
    ''' the sheet, adds a running total and drops the unchosen group columns.
    ''' </summary>
    Private Sub ListOfLedgersDetails4Ledgers()

        ' Screen updates stay off through the loop and are turned back on in the error and
        ' empty-result paths.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Alerts stay off for the whole run, so the sheet deletes, renames and find-and-replace
        ' calls below never stop to wait for the user.
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            ' The list is rebuilt from Ary_Extract_SelectedLedgerName each time; the loop below
            ' reads only the checked items.
            Chk_ListOfLedgers.Items.Clear()
            ' Ary_Extract_SelectedLedgerName is read through Count and an index. If it is Nothing
            ' or reading it throws, the empty Catch leaves Chk_ListOfLedgers empty, the loop below
            ' has no items and no ledger sheet is built.
            For i = 0 To Ary_Extract_SelectedLedgerName.Count - 1
                ' Each element goes in by its ToString text, and that text is exactly what the
                ' loop later takes as the ledger name to request.
                Chk_ListOfLedgers.Items.Add(Ary_Extract_SelectedLedgerName(i).ToString)
            Next
        Catch ex As Exception

        End Try
        Try
            ' SelectAll is given the check list. The loop then walks
            ' Chk_ListOfLedgers.CheckedItems, so any item left unchecked at that point is skipped,
            ' and a failure here is ignored.
            SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception

        End Try

        Try
            ' A progress bar is started before the loop. EndProgressBar is called at several
            ' points inside each iteration and once more after the outer Try, so it is ended even
            ' when the outer Catch swallows an error.
            StartProgressBar1()
            Dim XML1 As String
            XML1 = Nothing
            ' RequestXML is form-level state read by Response_TallyRequest. It is cleared once
            ' before the loop, and inside the loop it is overwritten only when one of the three
            ' mode buttons is checked.
            RequestXML = Nothing

            ' Ledger is a form-level field, not a loop local, so the escaped form built below is
            ' what the progress message, the sheet name, NoRecord_All and the balance queries all
            ' see for this iteration.
            For Each item As Object In Chk_ListOfLedgers.CheckedItems
                Ledger = item.ToString
                ' Each check below runs in turn, so every listed character found is replaced.
                If Ledger.Contains("&") Then
                    Try
                        ' The name is placed inside XML element text in the request, so a bare "&"
                        ' would make the request malformed.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' Apostrophes are left in the name at this stage. They are handled later, when the
                ' balance query conditions are built.
                If Ledger.Contains("'") Then
                    Try

                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("""") Then
                    Try
                        ' Double quotes are dropped rather than encoded, so the name sent differs
                        ' from the stored name.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Â") Then
                    Try
                        ' Letters are sent as decimal character references. The same reference is
                        ' looked for in Ledger after the response comes back, to put the letter
                        ' back.
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception

                    End Try
                End If
                ' "&" is encoded first, and every reference added after it begins with "&".
                ' Encoding "&" last instead would turn each inserted reference such as "&#264;"
                ' into "&amp;#264;".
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
                ' The lower-case letters get their own references, separate from the upper-case
                ' ones above, so the restore step after the response can tell the two cases apart.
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
                ' The Else belongs only to this last test, so for any name without this letter the
                ' assignment Ledger = Ledger runs and changes nothing.
                If Ledger.Contains("ẑ") Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception

                    End Try
                Else
                    Ledger = Ledger
                End If

                ' Building the request and reading the response share this Try. Any exception,
                ' including from Response_TallyRequest, shows the message in the Catch, and the
                ' iteration then carries on with whatever XML1 holds.
                Try
                    ' Each mode reads its own date pickers. The dates go out as d/m/yyyy with no
                    ' zero padding.
                    If Rb_CashBankTransactions.Checked = True Then
                        ' The parser below reads DSPVCHDATE, DSPVCHLEDACCOUNT, DSPVCHTYPE,
                        ' DSPEXPLVCHNUMBER, DSPVCHDRAMT and DSPVCHCRAMT from the response. Any
                        ' change to this request must keep those elements in the output, or the
                        ' grid stays empty and the ledger is counted as having no records.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC>" & "<STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "<LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES>" &
                          "<TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_CashTransactions.Checked = True Then
                        ' Cash mode takes both ends of the period from the _CT pickers, and the
                        ' ledger name is placed unquoted inside LEDGERNAME, which is why it was
                        ' escaped above.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC>" & "<STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "<LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES>" &
                          "<TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & Dtp_StartDate_CT.Value.Day & "/" & Dtp_StartDate_CT.Value.Month & "/" & Dtp_StartDate_CT.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate_CT.Value.Day & "/" & Dtp_EndDate_CT.Value.Month & "/" & Dtp_EndDate_CT.Value.Year & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_BankTransactions.Checked = True Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC>" & "<STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "<LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES>" &
                          "<TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & Dtp_StartDate_BT.Value.Day & "/" & Dtp_StartDate_BT.Value.Month & "/" & Dtp_StartDate_BT.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate_CT.Value.Day & "/" & Dtp_EndDate_CT.Value.Month & "/" & Dtp_EndDate_CT.Value.Year & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If

                    ' XML1 is cleared first, so when the request call throws it stays Nothing
                    ' rather than holding the previous ledger's response.
                    XML1 = Nothing

                    ' RequestXML must be set for this ledger before this call.
                    XML1 = Response_TallyRequest()
                    ' The letter to restore is chosen from whichever character reference the
                    ' request name carried. Every "?" and U+FFFD in the whole response then
                    ' becomes that one letter, not just those inside the ledger name.
                    If Ledger.Contains("&#194;") = True Then
                        ' The ElseIf chain stops at the first reference found in this order. A
                        ' name holding two different listed letters therefore has every "?" turned
                        ' into the first of them only.
                        Try
                            XML1 = XML1.Replace("?", "Â")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "Â")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#264;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "Ĉ")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "Ĉ")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#202;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "Ê")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "Ê")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#284;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "Ĝ")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "Ĝ")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#292;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "Ĥ")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "Ĥ")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#206;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "Î")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "Î")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#308;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "Ĵ")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "Ĵ")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#212;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "Ô")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "Ô")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#348;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "Ŝ")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "Ŝ")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#219;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "Û")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "Û")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#372;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "Ŵ")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "Ŵ")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#374;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "Ŷ")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "Ŷ")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#7824;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "Ẑ")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "Ẑ")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#226;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "â")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "â")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#265;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "ĉ")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "ĉ")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#234;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "ê")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "ê")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#285;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "ĝ")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "ĝ")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#293;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "ĥ")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "ĥ")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#238;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "î")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "î")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#309;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "ĵ")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "ĵ")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#244;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "ô")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "ô")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#349;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "ŝ")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "ŝ")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#251;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "û")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "û")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#373;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "ŵ")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "ŵ")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#375;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "ŷ")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "ŷ")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#7825;") = True Then
                        Try
                            XML1 = XML1.Replace("?", "ẑ")
                        Catch ex As Exception
                        End Try
                        Try
                            XML1 = XML1.Replace("�", "ẑ")
                        Catch ex As Exception
                        End Try
                    Else
                        ' A name with none of the listed references loses every "?" in the
                        ' response.
                        XML1 = XML1.Replace("?", "")
                    End If

                    ' An empty envelope means the report returned no vouchers. The jump skips the
                    ' sheet, the grid and both balance queries for this ledger.
                    If XML1.Contains("<ENVELOPE></ENVELOPE>") Then
                        ' Validation records whether this ledger's response was empty, and the
                        ' test after the sheet-building step reads it again.
                        Validation = "Yes"
                        GoTo Flg
                    Else
                        Validation = "No"
                    End If
                    Try
                        ' HttpReplace is called between many steps, each time in its own Try with
                        ' an empty Catch, so a failure inside it never interrupts the extraction.
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' After this message the same ledger still goes on to the parsing steps.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                Dim XML2 As String

                XML2 = Nothing

                XML2 = RTxt_XML.Text

                XML2 = XML1
                ' The raw response is placed on the clipboard here. Clipboard.Clear further down
                ' empties it again before the grid content is put there for pasting.
                Clipboard.SetText(XML2)
                Dim NewSheet As Object

                ' This sheet becomes active and is removed by the ActiveSheet.Delete further down;
                ' nothing is written to it.
                NewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                ' All the string fixes share this Try. If one of the Contains or Replace calls
                ' throws, XML2 keeps the changes made up to that point and the rest are skipped.
                Try
                    Try
                        ' Line breaks become spaces so the patterns below match text that spanned
                        ' lines.
                        XML2 = XML2.Replace(Chr(13), " ")
                    Catch ex As Exception
                    End Try

                    Try
                        XML2 = XML2.Replace(Chr(10), " ")
                    Catch ex As Exception
                    End Try

                    ' Empty date elements are removed first so they do not count as rows in the
                    ' DSPVCHDATE loop.
                    If XML2.Contains("<DSPVCHDATE></DSPVCHDATE>") = True Then
                        XML2 = XML2.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                    End If
                    If XML2.Contains("</DSPVCHCRAMT>") = True Then
                        ' Puts an empty narration element after every credit amount, so each
                        ' voucher carries one.
                        XML2 = XML2.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                    End If

                    ' Removes the added element again where a narration already follows after
                    ' exactly six spaces. Any other spacing keeps both.
                    If XML2.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") = True Then
                        XML2 = XML2.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                    End If
                Catch ex As Exception
                End Try

                ' The cleaned text goes back into XML1, which every later parsing step reads. XML2
                ' is not used again for this ledger.
                XML1 = XML2

                Try
                    ' Removes every double quote in the document, including any around attribute
                    ' values.
                    XML1 = XML1.Replace("""", "").Trim
                Catch ex As Exception
                End Try

                Try
                    'Clearing the Clipboard
                    Clipboard.Clear()

                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' DisplayAlerts is off so the delete does not wait for a confirmation prompt.
                    Globals.ThisAddIn.Application.ActiveSheet.Delete
                Catch ex As Exception

                End Try
                ' The progress bar started before the loop, or at the end of the previous ledger,
                ' is ended here just before the per-ledger message window opens.
                EndProgressBar()


                ' The message uses Ledger after escaping, so a name containing "&" is shown with
                ' "&amp;" and a listed letter is shown as its numeric reference.
                processThread.Show("Extracting " + Ledger + " Transactions...Please wait...")


                ' When XML1 is Nothing only the progress bar is ended and the entity clean-up is
                ' skipped. The Replace and parsing steps that follow then fail into their own
                ' Catch blocks.
                If XML1 = Nothing Then
                    EndProgressBar()
                Else
                    Try
                        Dim strXml As String = XML1
                        ' Removes encoded line breaks and &quot; entities that the earlier
                        ' replacements of raw characters did not reach.
                        Dim rxEntities As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                        ' "&#13;&#10;" comes first in the alternation, so a CR LF pair is removed
                        ' as one match before the single-code patterns are tried.
                        Dim strClean As String = rxEntities.Replace(strXml, "")
                        XML1 = strClean
                    Catch ex As Exception
                    End Try
                End If

                Try
                    ' Chr(5) is not a legal character in XML 1.0, and XmlDocument.Load rejects a
                    ' document that contains it.
                    XML1 = XML1.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try

                ' Cleared per ledger; its row count decides below whether a sheet is built.
                DGV_LedVch_Summary.Rows.Clear()

                ' Parsing and grid filling share one Try. An exception not caught per node adds
                ' the ledger to NoRecord_All and ends the progress bar, and the grid keeps
                ' whatever rows were added before the failure.
                Try


                    Dim xmld As Xml.XmlDocument
                    Dim nodeList As Xml.XmlNodeList
                    ' Each field has a Text holder for the current node and an ArrayList that
                    ' collects every value in document order. The lists are read in parallel by
                    ' index when the grid rows are added.
                    Dim Ledger_Text, Vch_Num_Text, Vch_Type_Text, Vch_ExpNum_Text, Vch_Debit_Text, Vch_Credit_Text As String
                    Dim Ledger_All As ArrayList

                    Dim Vch_Num_All As ArrayList

                    Dim Vch_Type_All As ArrayList

                    Dim Vch_ExpNum_All As ArrayList

                    Dim Vch_Debit_All As ArrayList

                    Dim Vch_Credit_All As ArrayList

                    xmld = New XmlDocument
                    Try
                        ' Parsing from a StringReader needs no file. The file-based fallback is
                        ' used only when this parse throws, for example when the text is still not
                        ' well-formed XML.
                        xmld.Load(New IO.StringReader(XML1))
                    Catch ex As Exception
                        ' The fallback loads the file GetNewXMLFile writes. That file is deleted
                        ' only on the branch that builds a sheet for the ledger.
                        GetNewXMLFile(XML1)
                        xmld.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    Try
                        XML1 = XML1.Replace("&amp:", "&")
                    Catch ex As Exception

                    End Try

                    ' Selects only the root, so the loop runs once. Voucher fields are read as
                    ' flat sibling lists, not per voucher.
                    nodeList = xmld.DocumentElement.SelectNodes("/ENVELOPE")

                    ' The lists are created inside this per-ledger Try, so values never carry over
                    ' from one ledger to the next.
                    Ledger_Text = Nothing
                    Ledger_All = New ArrayList
                    Vch_Num_Text = Nothing
                    Vch_Num_All = New ArrayList
                    Vch_Type_Text = Nothing
                    Vch_Type_All = New ArrayList
                    Vch_ExpNum_Text = Nothing
                    Vch_ExpNum_All = New ArrayList
                    Vch_Debit_Text = Nothing
                    Vch_Debit_All = New ArrayList
                    Vch_Credit_Text = Nothing
                    Vch_Credit_All = New ArrayList

                    For Each nod As XmlNode In nodeList
                        Dim VCH As Integer = 0
                        Dim XNODE As Xml.XmlNodeList
                        Dim XNODE_Led, XNODE_Type, XNODE_ExpNum, XNODE_Debit, XNODE_Credit As Xml.XmlNodeList

                        ' SelectNodes with a bare element name returns only direct children of
                        ' ENVELOPE. Voucher elements nested deeper are not read, and their counts
                        ' decide how many rows and values the grid gets.
                        XNODE = nod.SelectNodes("DSPVCHDATE")
                        For Each NODE_CUR As Xml.XmlNode In XNODE
                            Try
                                ' An empty date adds nothing to Ledger_All. The "-" set in the
                                ' Else is not stored, unlike in the type and number lists below.
                                If NODE_CUR.InnerText <> "" Then
                                    Ledger_Text = NODE_CUR.InnerText
                                    ' The date is wrapped as text so it stays text through the
                                    ' clipboard paste. A find-and-replace on column A later strips
                                    ' "CDate('" and "')" and leaves the bare date text in the
                                    ' cell.
                                    Ledger_Text = "CDate(" & "'" & Ledger_Text & "'" & ")"
                                    Ledger_All.Add(Ledger_Text)
                                Else
                                    Ledger_Text = "-"
                                End If
                            Catch ex As Exception
                            End Try
                        Next

                        XNODE_Led = nod.SelectNodes("DSPVCHLEDACCOUNT")
                        For Each NODE_CUR As Xml.XmlNode In XNODE_Led
                            Try
                                ' Filled from DSPVCHLEDACCOUNT, and it becomes column 2 of the
                                ' grid; it holds account names, not voucher numbers.
                                Vch_Num_Text = NODE_CUR.InnerText
                                Vch_Num_All.Add(Vch_Num_Text)
                            Catch ex As Exception
                            End Try
                        Next

                        XNODE_Type = nod.SelectNodes("DSPVCHTYPE")
                        For Each NODE_CUR As Xml.XmlNode In XNODE_Type
                            Try
                                ' Empty types are stored as "-", so the type list keeps exactly
                                ' one entry per DSPVCHTYPE node and stays aligned with the date
                                ' count.
                                If NODE_CUR.InnerText <> "" Then
                                    Vch_Type_Text = NODE_CUR.InnerText
                                Else
                                    Vch_Type_Text = "-"
                                End If
                                Vch_Type_All.Add(Vch_Type_Text)
                            Catch ex As Exception
                            End Try
                        Next
                        XNODE_ExpNum = nod.SelectNodes("DSPEXPLVCHNUMBER")
                        For Each NODE_CUR As Xml.XmlNode In XNODE_ExpNum
                            Try
                                If NODE_CUR.InnerText <> "" Then
                                    Vch_ExpNum_Text = NODE_CUR.InnerText
                                    ' Drops the first six characters and the last one. For
                                    ' example, a 10-character "xxxxxx123)" gives "123".
                                    Vch_ExpNum_Text = Vch_ExpNum_Text.Remove(0, 6)
                                    ' Trim is applied before the length is taken, so trailing
                                    ' spaces left after the first cut go before the last character
                                    ' is dropped. Text under seven characters makes one of the two
                                    ' Remove calls throw, and the Catch then skips the Add,
                                    ' leaving this list one entry short.
                                    Vch_ExpNum_Text = Vch_ExpNum_Text.Trim.Remove(Vch_ExpNum_Text.Trim.Length - 1)
                                Else
                                    Vch_ExpNum_Text = "-"
                                End If
                                Vch_ExpNum_All.Add(Vch_ExpNum_Text)
                            Catch ex As Exception
                            End Try
                        Next

                        XNODE_Debit = nod.SelectNodes("DSPVCHDRAMT")
                        For Each NODE_CUR As Xml.XmlNode In XNODE_Debit
                            Try
                                Vch_Debit_Text = NODE_CUR.InnerText
                                ' Debit amounts lose their minus sign; credit amounts are kept as
                                ' received.
                                Vch_Debit_Text = Vch_Debit_Text.Replace("-", "")
                                Vch_Debit_All.Add(Vch_Debit_Text)
                            Catch ex As Exception
                            End Try
                        Next

                        XNODE_Credit = nod.SelectNodes("DSPVCHCRAMT")
                        For Each NODE_CUR As Xml.XmlNode In XNODE_Credit
                            Try
                                ' Credit text is stored as received with no empty check, so every
                                ' DSPVCHCRAMT node adds one entry, including the empty ones.
                                Vch_Credit_Text = NODE_CUR.InnerText
                                Vch_Credit_All.Add(Vch_Credit_Text)
                            Catch ex As Exception
                            End Try
                        Next

                        ' Rows are counted from DSPVCHDATE and filled by index from each list. Row
                        ' k takes the k-th account, type, number, debit and credit.
                        For VCH = 0 To XNODE.Count - 1 Step 1
                            ' Rows.Add appends a blank row first, and each cell is then set
                            ' through RowCount - 1. When a list has no entry at VCH, only that
                            ' cell's Try fails and the cell stays empty.
                            DGV_LedVch_Summary.Rows.Add()
                            Try
                                ' Cells 0 to 5 follow the grid's column order, which is also the
                                ' header order written to row 1 of the sheet, so the pasted values
                                ' line up under the right headers.
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = Ledger_All(VCH)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Vch_Num_All(VCH)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = Vch_Type_All(VCH)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = Vch_ExpNum_All(VCH)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = Vch_Debit_All(VCH)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = Vch_Credit_All(VCH)
                            Catch ex As Exception
                            End Try
                        Next
                    Next
                Catch ex As Exception
                    ' A ledger can be added to NoRecord_All twice, here and again below when the
                    ' grid is empty.
                    NoRecord_All.Add(Ledger)
                    EndProgressBar()
                End Try
                ' An empty grid counts as no records: the ledger goes to NoRecord_All and no
                ' voucher sheet is added. The balance steps further down still run on whichever
                ' sheet is active.
                If DGV_LedVch_Summary.RowCount = 0 Then
                    NoRecord_All.Add(Ledger)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                Else
                    Globals.ThisAddIn.Application.ActiveWorkbook.Activate()
                    Dim Sheets As Object
                    ' The new sheet is added after the active sheet and becomes the active sheet.
                    ' The rename, header writes and paste below all rely on ActiveSheet pointing
                    ' at it.
                    Sheets = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim SheetGFName As String
                    SheetGFName = GlobalVariable1.GFName

                    Try
                        SheetFileName = ListOfSheetNames(SheetGFName)
                        Try
                            LedgerName1 = Ledger.Replace("&amp;", "&")
                            LedgerName1 = REMOVEALPHANUMERIC(Ledger)
                            LedgerName1 = Ledger.Replace(" ", "_")
                            LedgerName1 = Ledger.Replace("/", "")
                            Try
                                ' Excel sheet names are limited to 31 characters. Substring throws
                                ' for shorter names, and the name is then kept whole.
                                LedgerName1 = LedgerName1.Substring(0, 31)
                            Catch ex1 As Exception
                                LedgerName1 = LedgerName1
                            End Try
                            ' Renaming fails on a duplicate or invalid sheet name. The fallback is
                            ' at most 20 characters plus "_" plus a millisecond of 0 to 999, so at
                            ' most 24 characters.
                            Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                        Catch exx As Exception
                            LedgerName1 = Ledger.Replace("&amp;", "&")
                            LedgerName1 = REMOVEALPHANUMERIC(Ledger)
                            LedgerName1 = Ledger.Replace(" ", "_")
                            LedgerName1 = Ledger.Replace("/", "")
                            Try
                                LedgerName1 = LedgerName1.Substring(0, 20)
                            Catch exs As Exception
                                LedgerName1 = LedgerName1
                            End Try
                            LedgerName1 = LedgerName1 & "_" & Now.Millisecond
                            Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                        End Try


                    Catch ex As Exception

                    End Try

                    Try
                        ' Delimiters runs after the rename and before any headers or data reach
                        ' the sheet, and its errors are ignored.
                        Delimiters()
                    Catch exx As Exception

                    End Try
                    Dim columnHeader As Integer = 0
                    For columnHeader = 0 To DGV_LedVch_Summary.Columns.Count - 1
                        ' Headers come from the grid columns in grid order, which fixes the A:F
                        ' layout the later steps rely on.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, columnHeader + 1) = DGV_LedVch_Summary.Columns(columnHeader).HeaderText.ToString()
                    Next
                    Dim xlsheet1 As Object = Globals.ThisAddIn.Application.ActiveSheet
                    xlsheet1.Range("A1").EntireRow.Font.Bold = True

                    ' Copies the cells without header text; the headers were written to row 1
                    ' above.
                    DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_LedVch_Summary.SelectAll()
                    ' SelectAll marks every cell, so GetClipboardContent returns the whole grid as
                    ' tab-separated rows. Only its Unicode text form is put back on the clipboard
                    ' for Excel to paste.
                    Dim dataObj As DataObject = DGV_LedVch_Summary.GetClipboardContent()
                    Dim sTemptext As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(sTemptext, TextDataFormat.UnicodeText)

                    ' The paste starts at A2 under the headers, and its height is the grid row
                    ' count. For example, 40 grid rows end on row 41.
                    xlsheet1.Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1 & "").Select
                    ' Pasting tab-separated text into the pre-sized selection puts one grid row
                    ' per sheet row and one grid column per sheet column, starting at A2.
                    xlsheet1.Paste
                    Clipboard.Clear()

                    ' xlsheet1 is not used after this point. All later formatting goes through
                    ' ActiveSheet, which is still the same new sheet.
                    releaseObject1(xlsheet1)

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Dim c As Object
                    ' c is declared As Object, so the loop works late-bound. The upper bound is
                    ' read from UsedRange once, when the For starts.
                    For c = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1)
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).entirecolumn.select
                        ' Columns wider than 80 are capped and set to wrap, so long narration or
                        ' account names do not stretch the sheet.
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).entirecolumn.WrapText = True
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).select
                    Next
                End If

                ' With an empty grid only the CDate wrapper is stripped, inside a Try. The header,
                ' filter, alignment and sort steps in the Else branch run only for a sheet that
                ' was built from the grid.
                If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                    Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                        Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, _
                            SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                           ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, _
                            SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                           ReplaceFormat:=False)
                    Catch ex As Exception

                    End Try
                Else
                    ' These two replacements sit outside any inner Try. A failure here leaves the
                    ' loop through the outermost Catch, which skips the remaining ledgers and the
                    ' final Me.Close.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, _
                            SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                           ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, _
                        SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                       ReplaceFormat:=False)

                    Try
                        HormoniseColName()
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Call Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception

                    End Try


                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        ' The single-row selections expand to whole columns. A2 gives column A,
                        ' B2:C2 gives B:C, D2:F2 gives D:F and G2:H2 gives G:H, so each group of
                        ' the layout gets one alignment.
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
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
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception

                    End Try


                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                        ' The Comma style is applied to E:F, which hold grid cells 4 and 5, the
                        ' debit and credit amounts.
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try


                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                        Globals.ThisAddIn.Application.Selection.EntireRow.Select
                        ' The header row is left-aligned here. The end of the balance step centres
                        ' it again, so the final alignment of row 1 comes from there.
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception
                    End Try

                    'Sort the Ledger
                    Try

                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                        ' The sort looks up the sheet by LedgerName1. If the rename above failed
                        ' and the sheet kept another name, Worksheets(LedgerName1) throws and the
                        ' Catch skips the sort.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                        ' Sorts by date, then by column E (debit) within a date, with row 1 kept
                        ' as header.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                            .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                            .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                            .MatchCase = False
                            .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                            .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                            .Apply()
                        End With
                    Catch ex As Exception
                    End Try

                    Try
                        ' Removes the fallback file, whether or not this ledger used it.
                        If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                            System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                        End If
                    Catch ex As Exception

                    End Try
                End If

                Dim StartingPeriod As String
                Dim EndingPeriod As String
                ' rowcntr is the row on the voucher sheet where the balance rows will be pasted.
                ' rowcntr1 is the row on the staging sheet where the closing results begin.
                Dim rowcntr As Integer
                Dim rowcntr1 As Integer
                Dim OBquery As String
                Dim CBQuery As String
                Dim objRecordset As [Object]

                ' The whole balance step sits in this Try with an empty Catch. An unexpected
                ' failure skips ahead to the row clean-up below; only the three connection and
                ' recordset failures leave the method through Exit Sub.
                Try
                    ' Blocks the UI thread for two seconds before the balance queries.
                    Thread.Sleep(2000)
                    StartingPeriod = Nothing
                    EndingPeriod = Nothing
                    StartingPeriod = Trim(Txt_StartingPeriod.Text)
                    EndingPeriod = Trim(Txt_EndingPeriod.Text)
                    ' First empty row of the voucher sheet, taken before the balance sheet is
                    ' added. The opening and closing rows are pasted here later. For example, a
                    ' header plus 40 voucher rows gives 41 used rows, so rowcntr is 42.
                    rowcntr = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                    OBquery = Nothing
                    CBQuery = Nothing
                    ' Column order matches the voucher sheet. The balance sits in column 5 until
                    ' it is split into Debit and Credit below.
                    OBquery = "'" & Txt_StartingPeriod.Text & "' as [Date] ,$Name as [Ledger Name],'OB' as [VrcType],' ' as [VrcNo], $OpeningBalance,' ' as Debit,' ' as Credit"
                    ' The balance fields are not aliased, so their header cells take the field
                    ' names. That column is deleted after the split into Debit and Credit, so the
                    ' names never reach the voucher sheet.
                    CBQuery = "'" & Txt_EndingPeriod.Text & "' as [Date] ,$Name as [Ledger Name],'CB' as [VrcType],' ' as [VrcNo], $_ClosingBalance,' ' as Debit, ' ' as Credit"


                    Try
                        ' A second progress bar is started for the balance step. The
                        ' EndProgressBar at the end of this Try, or the one in its Catch, ends it.
                        STartProgressBar()

                        Dim objCmd As [Object]
                        Dim objCmd1 As [Object]
                        objCmd = Nothing
                        objCmd1 = Nothing
                        Try
                            ' ODBC data source names exist separately for 32-bit and 64-bit
                            ' processes, so the DSN is chosen by the add-in's own pointer size.
                            If ((IntPtr.Size) = (4)) Then
                                objCmd = CreateObject("ADODB.Connection")
                                objCmd.Open("DSN=TallyODBC_9000;")
                            ElseIf ((IntPtr.Size) = (8)) Then
                                objCmd = CreateObject("ADODB.Connection")
                                objCmd.Open("DSN=TallyODBC64_9000;")
                            End If
                        Catch ex As Exception
                            EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True

                            MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Exit Sub leaves the method mid-loop: the remaining checked ledgers
                            ' are skipped, the form stays open and the EndProgressBar after the
                            ' outer Try does not run.
                            Exit Sub
                        End Try
                        Dim l As Integer
                        l = 1
                        Try
                            objRecordset = CreateObject("ADODB.Recordset")
                            ' 3 is adUseClient. The Open calls below pass 1 (adOpenKeyset) and 3
                            ' (adLockOptimistic).
                            objRecordset.CursorLocation = 3
                            Try
                                ' Ledger is changed in place for the rest of this iteration: dots
                                ' are removed, commas become spaces and "&amp;" returns to "&".
                                Ledger = Ledger.Replace(".", "")
                                Ledger = Ledger.Replace(",", " ")
                                ' These edits run on the escaped name, so "&amp;" is turned back
                                ' into "&" for the ODBC query. Other references such as "&#194;"
                                ' stay as they were sent in the XML request.
                                Ledger = Ledger.Replace("&amp;", "&")

                            Catch ex As Exception

                            End Try

                            Try
                                Dim strLedName As String
                                strLedName = ""
                                ' An apostrophe would end the quoted literal, so this branch
                                ' matches on up to the first three space-separated words with
                                ' "Contains" instead of equality. It can therefore match more than
                                ' one ledger.
                                If Ledger.Contains("'") Then
                                    ' Splitting on a single space turns a double space into an
                                    ' empty word. An empty word still adds a "$Name Contains ''"
                                    ' term when it falls within the first three.
                                    Dim myStringArr As String() = Ledger.Split(" ")
                                    Dim a As [String]
                                    For l = 0 To myStringArr.Length - 1
                                        a = myStringArr(l).ToString()
                                        ' Only words 0, 1 and 2 become terms. For example, "A B's
                                        ' Cash Ledger" gives terms for "A", "B" and "Cash", and
                                        ' "Ledger" is ignored.
                                        If l < 3 Then
                                            ' A word that is a lone apostrophe makes Substring
                                            ' throw. The Catch around this block then leaves the
                                            ' recordset unopened for this ledger.
                                            If a.Contains("'") Then
                                                ' Cuts the last two characters of a word that holds
                                                ' an apostrophe, which fits a possessive ending. For
                                                ' example, "Staff's" (7 characters) becomes "Staff".
                                                a = a.Substring(0, a.Length - 2)
                                            End If
                                            ' An apostrophe that is not within the last two
                                            ' characters survives the cut and is removed here. For
                                            ' example, "ab'cd" becomes "ab'" and then "ab".
                                            a = a.Replace("'", "")
                                            strLedName = strLedName & "$Name Contains '" & a & "' And "
                                        End If
                                    Next
                                    ' These trims strip the trailing " And " one character set at
                                    ' a time. For example, "...$Name Contains 'Cash' And " becomes
                                    ' "...$Name Contains 'Cash'". The closing quote of the last
                                    ' term stops the trimming from eating into it.
                                    strLedName = strLedName.TrimEnd(" ")
                                    strLedName = strLedName.TrimEnd("d")
                                    strLedName = strLedName.TrimEnd("n")
                                    strLedName = strLedName.TrimEnd("A")
                                    strLedName = strLedName.TrimEnd(" ")
                                    ' If Open fails, the empty Catch leaves the recordset closed.
                                    ' Building the query table from it below then fails into the
                                    ' Catch that ends the balance step.
                                    objRecordset.Open("Select " & OBquery & " from  Ledger Where " & strLedName & "" & "", objCmd, 1, 3)
                                Else

                                    ' Names without an apostrophe are matched exactly inside
                                    ' single quotes.
                                    objRecordset.Open("Select " & OBquery & " from  Ledger Where $Name = '" & Ledger & "'", objCmd, 1, 3)
                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                HttpReplace()
                            Catch ex As Exception

                            End Try
                        Catch ex As Exception
                            ' Only a failure to create or set up the Recordset object reaches
                            ' here, since both Open calls have their own Catch. Exit Sub then
                            ' skips the remaining ledgers.
                            EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            MessageBox.Show("Tally is not Connected.", "eCAAT",
                                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End Try

                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try

                        ' Sheets.Add inserts before the active sheet and makes the new sheet
                        ' active. The balance results therefore land on a fresh staging sheet, and
                        ' the voucher sheet named LedgerName1 is left untouched.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                        Try
                            ' A leftover TrlBal sheet makes this rename fail. The fallback appends
                            ' hour, minute and second with no padding; for example, 9:30:07 gives
                            ' "TrlBal_9307".
                            TblName = "TrlBal"
                            Globals.ThisAddIn.Application.ActiveSheet.Name = TblName
                        Catch ex As Exception
                            TblName = "TrlBal_" & Now.Hour & Now.Minute & Now.Second
                            Globals.ThisAddIn.Application.ActiveSheet.Name = TblName
                        End Try

                        Try
                            Delimiters()
                        Catch ex As Exception

                        End Try

                        Dim WQTBal As Excel.QueryTable
                        ' The opening result lands at A1 with its field names as the header row.
                        WQTBal = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRecordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                        ' Refresh writes the opening-balance rows into the sheet. It has to finish
                        ' before the used range is measured for rowcntr1, or the closing results
                        ' would be placed over them.
                        WQTBal.Refresh()
                        Try
                            ' A new Recordset object is created for the closing query, because the
                            ' first one is already bound to WQTBal.
                            objRecordset = CreateObject("ADODB.Recordset")
                            objRecordset.CursorLocation = 3
                            Try
                                Ledger = Ledger.Replace(".", "")
                                Ledger = Ledger.Replace(",", " ")

                                Ledger = Ledger.Replace("&amp;", "&")

                            Catch ex As Exception

                            End Try

                            Try
                                Dim strLedName As String
                                strLedName = ""
                                If Ledger.Contains("'") Then
                                    Dim myStringArr As String() = Ledger.Split(" ")
                                    Dim a As [String]
                                    For l = 0 To myStringArr.Length - 1
                                        a = myStringArr(l).ToString()
                                        If l < 3 Then
                                            If a.Contains("'") Then
                                                ' Same word handling as the opening-balance query;
                                                ' both queries must build the same condition or the
                                                ' opening and closing rows will cover different
                                                ' ledgers.
                                                a = a.Substring(0, a.Length - 2)
                                            End If
                                            a = a.Replace("'", "")
                                            strLedName = strLedName & "$Name Contains '" & a & "' And "
                                        End If
                                    Next
                                    strLedName = strLedName.TrimEnd(" ")
                                    strLedName = strLedName.TrimEnd("d")
                                    strLedName = strLedName.TrimEnd("n")
                                    strLedName = strLedName.TrimEnd("A")
                                    strLedName = strLedName.TrimEnd(" ")

                                    objRecordset.Open("Select " & CBQuery & " from  Ledger Where " & strLedName & "" & "", objCmd, 1, 3)
                                Else
                                    objRecordset.Open("Select " & CBQuery & " from  Ledger Where $Name = '" & Ledger & "'", objCmd, 1, 3)
                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                HttpReplace()
                            Catch ex As Exception

                            End Try

                        Catch ex As Exception
                            EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True

                            MessageBox.Show("Tally is not Connected.", "eCAAT",
                                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End Try

                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try

                        ' First free row below the opening-balance result. The closing query
                        ' brings its own header row, which lands here and is deleted below. For
                        ' example, a header plus one opening row gives rowcntr1 = 3.
                        rowcntr1 = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                        Dim WQTBal1 As Excel.QueryTable
                        WQTBal1 = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRecordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A" & rowcntr1 & ""))
                        cDs = New System.Data.DataSet
                        WQTBal1.Refresh()
                        ' Both recordsets have already been written to the sheet, so the
                        ' connection can be closed here.
                        objCmd.Close()

                        objCmd = Nothing
                        ' StartDate1 and EndDate1 are not assigned in this method. If either fails
                        ' to parse, the Catch skips the whole reshaping, so the staging sheet is
                        ' neither copied nor deleted.
                        Try
                            ' CDate parses StartDate1 and EndDate1 with the current culture.
                            Dim StartDate19 As DateTime = CDate(StartDate1)
                            Dim EndDate19 As DateTime = CDate(EndDate1)
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.Cells(1, 1).select
                            ' The selection runs from A1 to the last filled cell to the right, so
                            ' the "$" strip below touches only the header row of field names.
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                            Try
                                ' The "$" strip in the header row runs only when msoffice holds
                                ' exactly this string.
                                If msoffice = "Excel.Application.14" Then
                                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, _
                                       SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                      ReplaceFormat:=False)
                                End If
                            Catch ex As Exception
                            End Try

                            Globals.ThisAddIn.Application.Rows(rowcntr1 & ":" & rowcntr1 & "").select
                            ' Deletes the second header row from the closing query, so the closing
                            ' data moves up to row rowcntr1. Rows above it are opening rows and
                            ' rows from it down are closing rows, which the date loop relies on.
                            Globals.ThisAddIn.Application.Selection.entirerow.delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
                            ' lrow is counted after the duplicate header row is removed, so the
                            ' loop covers exactly the opening and closing data rows.
                            Dim lrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
                            For I_row = 2 To lrow
                                ' Rows above rowcntr1 came from the opening query and take
                                ' StartDate1; all later rows take EndDate1. The literal dates in
                                ' the SELECT text are overwritten here.
                                If I_row < rowcntr1 Then
                                    Globals.ThisAddIn.Application.Cells(I_row, 1).value = StartDate19
                                Else
                                    Globals.ThisAddIn.Application.Cells(I_row, 1).value = EndDate19
                                End If

                                ' A cell holding text instead of a number makes the comparison
                                ' throw. The Catch then leaves that row's Debit and Credit as the
                                ' blank strings from the query.
                                Try
                                    ' A positive balance goes to column 7 (Credit) with Debit set
                                    ' to 0; zero or negative goes to column 6 (Debit) as its
                                    ' absolute value. For example, 5000 gives Credit 5000 and
                                    ' Debit 0, and -1200 gives Debit 1200 and Credit 0.
                                    If Globals.ThisAddIn.Application.Cells(I_row, 5).value > 0 Then
                                        Globals.ThisAddIn.Application.Cells(I_row, 7).value = Globals.ThisAddIn.Application.Cells(I_row, 5).value
                                        Globals.ThisAddIn.Application.Cells(I_row, 6).value = 0
                                    Else
                                        Globals.ThisAddIn.Application.Cells(I_row, 7).value = 0
                                        Globals.ThisAddIn.Application.Cells(I_row, 6).value = Math.Abs(Globals.ThisAddIn.Application.Cells(I_row, 5).value)
                                    End If

                                Catch ex As Exception

                                End Try
                            Next

                            ' Once the signed balance column is deleted, the columns run Date,
                            ' Ledger Name, VrcType, VrcNo, Debit, Credit. That is the A:F layout
                            ' of the voucher sheet, so the opening and closing rows paste into
                            ' matching columns.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(5).EntireColumn.Delete()
                            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                            Dim Address As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                            ' Drops the header row from the range. For example, "$A$1:$F$3"
                            ' becomes "$A$2:$F$3"; this works only when the used range starts at
                            ' A1.
                            Address = Address.Replace("$A$1", "$A$2")
                            Dim MyRange As String = Address
                            ' The range excludes the header row. Sorting it by column B, the
                            ' ledger name, keeps each ledger's OB row next to its CB row when the
                            ' Contains condition matched several ledgers.
                            Globals.ThisAddIn.Application.ActiveSheet.range(MyRange).select()

                            Try
                                With Globals.ThisAddIn.Application.ActiveSheet.Sort
                                    .SortFields.Clear()
                                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=XlSortOrder.xlAscending)
                                    .SetRange(Globals.ThisAddIn.Application.Selection)
                                    .Apply()
                                End With

                                Globals.ThisAddIn.Application.Cells(1, 1).select
                            Catch ex As Exception
                            End Try

                            Globals.ThisAddIn.Application.ActiveSheet.range(MyRange).select()
                            Globals.ThisAddIn.Application.Selection.Copy
                            Try
                                ' If the voucher sheet cannot be selected by LedgerName1, the
                                ' paste lands on the staging sheet itself at row rowcntr.
                                Globals.ThisAddIn.Application.Sheets(LedgerName1).Select
                            Catch ex As Exception
                            End Try

                            ' Appends the balance rows below the vouchers, at the row counted
                            ' before the balance sheet existed.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rowcntr & "").Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Paste()

                            Dim AddressP As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                            ' This is the same header-dropping replace as on the staging sheet.
                            ' The range now spans the vouchers and the balance rows together.
                            AddressP = AddressP.Replace("$A$1", "$A$2")
                            Dim MyRangeP As String = AddressP
                            Globals.ThisAddIn.Application.ActiveSheet.range(MyRangeP).select()

                            Try
                                With Globals.ThisAddIn.Application.ActiveSheet.Sort
                                    .SortFields.Clear()
                                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=XlSortOrder.xlAscending)
                                    .SetRange(Globals.ThisAddIn.Application.Selection)
                                    .Apply()
                                End With
                            Catch ex As Exception
                            End Try

                            Dim objRange_add_O As String = Globals.ThisAddIn.Application.ActiveSheet.usedRange.address
                            objRange_add_O = objRange_add_O.Replace("$", "")

                            Dim splittdOrderaddress_O() As String = objRange_add_O.Split(":")
                            Try
                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                                ' Sorts by date, then column D, now that the balance rows share
                                ' the sheet.
                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                                    .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                                    .MatchCase = False
                                    .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                                    .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                                    .Apply()
                                End With
                            Catch ex As Exception
                            End Try
                            Globals.ThisAddIn.Application.Range("A2").Select
                            ' Copies A2's number format down the whole of column A, header
                            ' included. Row 1's alignment and bold are set again below.
                            Globals.ThisAddIn.Application.Selection.Copy
                            Globals.ThisAddIn.Application.Range("A1:A1048576").Select
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteFormats, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)

                            Globals.ThisAddIn.Application.CutCopyMode = False

                            Globals.ThisAddIn.Application.Range("A2").Select
                            Try
                                ' The balance sheet is only a staging area and is dropped once its
                                ' rows are copied.
                                Globals.ThisAddIn.Application.ActiveWorkbook.worksheets(TblName).delete
                            Catch ex As Exception
                            End Try
                            Try
                                ' The voucher sheet is selected again after the staging sheet is
                                ' deleted, so the alignment, date format and comma style below
                                ' apply to it.
                                Globals.ThisAddIn.Application.Sheets(LedgerName1).Select
                                Globals.ThisAddIn.Application.Cells(1, 1).select
                            Catch ex As Exception
                            End Try

                            Try

                                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                                ' Columns D, E and F are right-aligned together with A. In the A:F
                                ' layout they hold the voucher number, debit and credit.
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
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                                ' The format changes how real date values are shown, such as the
                                ' StartDate19 and EndDate19 values written to the balance rows.
                                ' Cells holding text keep their own form.
                                Globals.ThisAddIn.Application.Selection.NumberFormat = "dd/mm/yyyy"
                            Catch ex As Exception
                            End Try


                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                            Catch ex As Exception
                            End Try

                            Globals.ThisAddIn.Application.Cells(1, 1).select
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                        Catch ex As Exception

                        End Try

                        ' This ends the progress bar started for the balance step. The Catch below
                        ' ends it too when the step fails before reaching this line.
                        EndProgressBar()
                    Catch ex As Exception
                        EndProgressBar()
                    End Try

                Catch ex As Exception

                End Try
                ' Voucher rows store "-" for a missing type and balance rows carry "OB" or "CB",
                ' so neither kind is removed here for lacking a type.
                Try
                    ' Deletes every row whose column C is blank. SpecialCells raises an error when
                    ' there are none, and the Catch absorbs it.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C").SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Dim R_cnt As Integer
                Try
                    ' EmpCol and HormoniseColName share one Try, so a failure in EmpCol also skips
                    ' HormoniseColName for this sheet.
                    EmpCol()
                    HormoniseColName()
                Catch ex As Exception

                End Try
                ' FreezeHeaderRow has no Try of its own. An exception from it ends the loop
                ' through the outermost Catch, skipping the remaining ledgers.
                FreezeHeaderRow()
                Try
                    Delete_EmptyColumns()
                Catch ex As Exception

                End Try

                Try
                    ' This runs before CumTotal is inserted at G. Any columns it leaves from G
                    ' onward are shifted one to the right by that insert.
                    AddParentAndPrimaryGroup()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.columns.AutoFit

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    ' Toggling twice rebuilds an existing filter over the current used range. With
                    ' no prior filter it ends with none. The AutoFilter.Sort below needs a filter
                    ' to be present.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try

                Try
                    Dim LedName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' rows is counted once before the sort, and the keys cover exactly the data
                    ' rows. For example, 50 used rows give A2:A50 and D2:D50.
                    Dim rows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                    Dim MyRange As String
                    MyRange = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                    MyRange = MyRange.Replace("$", "")

                    Dim splittdOrderaddress() As String = MyRange.Split(":")

                    ' A single-cell used range has no ":" and the index fails into the Catch.
                    Globals.ThisAddIn.Application.ActiveSheet.range("A1:" & splittdOrderaddress(1).ToString() & "").Select

                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedName).AutoFilter.Sort.SortFields.Clear()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedName).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & rows & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedName).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & rows & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedName).AutoFilter.Sort
                        .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                        .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With
                Catch ex As Exception

                End Try



                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' Moving a row by cut and insert leaves the used row count unchanged, so R_cnt
                ' stays the last row through both moves below.
                R_cnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("C:C").Select
                        Dim ObjectExpNumber As String
                        With Globals.ThisAddIn.Application.Selection
                            ' A whole-cell match on "OB" in column C. If nothing is found, Find
                            ' returns Nothing and the Select throws into the Catch.
                            .Find(What:="OB", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn _
                                  :=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, _
                                  SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:= _
                                  XlSearchDirection.xlNext, Matchcase:=False, SearchFormat:= _
                                  False).Select()
                        End With
                        ObjectExpNumber = Globals.ThisAddIn.Application.Selection.Address

                        ObjectExpNumber = REMOVENUMERICAadhar(ObjectExpNumber)

                        ' The opening row is moved to row 2 unless it is already there, so it is
                        ' the first data row for the running total.
                        If ObjectExpNumber = "2" Then

                        Else

                            Globals.ThisAddIn.Application.ActiveSheet.Rows(ObjectExpNumber & ":" & ObjectExpNumber & "").Select()
                            Globals.ThisAddIn.Application.Selection.Cut
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()
                            ' Inserting the cut row at row 2 shifts the rows in between down by
                            ' one. The OB row becomes the first data row and no other row is
                            ' overwritten.
                            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown)
                        End If


                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try

                    '********************************************
                    Try
                        ' Only the first "OB" and the first "CB" found are moved. When the
                        ' Contains condition matched several ledgers, their other balance rows
                        ' stay where the sort put them.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("C:C").Select
                        Dim ObjectExpNumber As String
                        With Globals.ThisAddIn.Application.Selection
                            ' Selecting column C makes C1 the active cell, so the search starts at
                            ' C2 and takes the first whole-cell "CB" below it.
                            .Find(What:="CB", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn _
                                  :=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, _
                                  SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:= _
                                  XlSearchDirection.xlNext, Matchcase:=False, SearchFormat:= _
                                  False).Select()
                        End With
                        ObjectExpNumber = Globals.ThisAddIn.Application.Selection.Address

                        ObjectExpNumber = REMOVENUMERICAadhar(ObjectExpNumber)

                        Globals.ThisAddIn.Application.ActiveSheet.Rows(ObjectExpNumber & ":" & ObjectExpNumber & "").Select()
                        Globals.ThisAddIn.Application.Selection.Cut
                        ' R_cnt was counted before the move. Inserting the cut row at R_cnt + 1
                        ' makes the closing row the last used row; for example, with R_cnt = 50 it
                        ' ends on row 50.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(R_cnt + 1 & ":" & R_cnt + 1 & "").Select()
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                        ' Writing to B2 and to B in row R_cnt replaces the ledger-name cells of
                        ' the moved balance rows with labels. G and H in those rows are cleared
                        ' before the total column is inserted.
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Opening Balance"

                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents

                        Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents

                        ' Assumes the closing row now sits on row R_cnt.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B" & R_cnt & "").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Closing Balance"

                        Globals.ThisAddIn.Application.ActiveSheet.Range("G" & R_cnt & "").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents

                        Globals.ThisAddIn.Application.ActiveSheet.Range("H" & R_cnt & "").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                    Catch ex As Exception
                    End Try

                    Try
                        Dim NRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        ' The total stops one row above the last used row, so the closing row gets
                        ' none. For example, 50 used rows give G2:G49.
                        NRows = NRows - 1

                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
                        ' Existing columns from G onward shift one to the right. The two group
                        ' columns then sit at H and I.
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CumTotal"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                        ' G2 = E2 - F2 seeds the total from the opening row's debit minus credit.
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G3").Select()
                        ' Each later row adds its debit and subtracts its credit. For example,
                        ' 1000 then a debit of 200 gives 1200, then a credit of 500 gives 700.
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=R[-1]C+RC[-2]-RC[-1]"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G3").Select
                        ' With G3 as the last row to total there is nothing to fill, and AutoFill
                        ' onto its own source cell is not attempted.
                        If NRows = 3 Then

                        Else


                            ' xlFillDefault copies G3's relative formula down, so each row refers
                            ' to the row above it. For example, with 10 used rows NRows is 9 and
                            ' G3:G9 is filled.
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G3:G" & NRows & ""), Type:=Microsoft.Office.Interop.Excel.XlAutoFillType.xlFillDefault)
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & NRows & "").Select()
                        Globals.ThisAddIn.Application.Selection.Copy
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                        ' Replacing the formulas with values keeps each total fixed. Otherwise a
                        ' later sort or row move would recompute from new neighbours.
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                        Globals.ThisAddIn.Application.CutCopyMode = False

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.AutoFit
                    Catch ex As Exception
                    End Try

                    Try
                        ' Each mode keeps or drops the group columns by its own pair of check
                        ' boxes.
                        If Rb_CashBankTransactions.Checked = True Then
                            If Chk_Trans_PriGrp.Checked = False Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").Delete()
                            End If
                            If Chk_Trans_Parent.Checked = False Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete()
                            End If
                        ElseIf Rb_CashTransactions.Checked = True Then
                            If Chk_PrimaryGrp_CT.Checked = False Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").Delete()
                            End If
                            If Chk_Parent_CT.Checked = False Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete()
                            End If
                        ElseIf Rb_BankTransactions.Checked = True Then
                            If Chk_PrimaryGrp_BT.Checked = False Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").Delete()
                            End If
                            If Chk_Parent_BT.Checked = False Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete()
                            End If
                        End If

                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
' Ledgers with an empty response land here directly; only the progress bar is ended before the
' next ledger.
Flg:
                ' Every ledger that does not leave by Exit Sub or an exception reaches this label,
                ' so each ends its progress bar here before the next one starts.
                EndProgressBar()
            Next

            Try
                ' Runs once after the loop, on whichever sheet is active at that point.
                HormoniseColName()
            Catch ex As Exception
            End Try

            Try
                ' EmpRow, like HormoniseColName above, runs only on the sheet that is active after
                ' the last ledger. Earlier ledger sheets do not get it.
                EmpRow()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' The form closes only when the loop finishes without an exception reaching the outer
            ' Catch.
            Me.Close()
        Catch ex As Exception
        End Try
        ' This runs after normal completion and after an exception swallowed by the outer Catch.
        ' The Exit Sub paths inside the loop skip it.
        EndProgressBar()

    End Sub

End Class
