' Builds one Excel worksheet per checked ledger that keeps only the vouchers dated on a day-month
' key held in Ary_NegativeBal4Cash, then frames them with opening and closing balance rows and a
' running total. For each ledger, control runs in this order: the name is escaped into an XML
' export request, the response from Response_TallyRequest has its characters repaired, and
' XmlDocument parsing fills six parallel lists that are filtered into Dgv_ResultsWithLedgers and
' pasted onto a new "LV_NegCash_" sheet. Two ADO queries over an ODBC data source then fill a
' temporary sheet with OB and CB rows, which are copied under the vouchers, sorted, moved to the
' top and bottom, and used to seed the CumTotal column. The steps share form-level state, chiefly
' Ledger, LedgerName1, TblName, Validation, NoRecord_All and ShtArrangement. Many Excel calls act
' on whatever sheet is active, so the order of sheet adds, selects and pastes must be kept.
Imports System.Management
Imports System.IO
Imports System.Xml
Imports System.Windows.Forms.Ribbon

Imports System.Net.Http
Imports System.Xml.XPath
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports T_CAAT.CustomProgressbar


Imports Microsoft.Mixpanel




Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each checked ledger, this exports vouchers and keeps those dated on a day listed in
    ''' Ary_NegativeBal4Cash. It writes them to an "LV_NegCash_" sheet, then adds opening and
    ''' closing balance rows from an ODBC query and a running balance column.
    ''' </summary>
    Private Sub NegativeBalInCash4Ledgers()

        ' With alerts off, the sheet deletes at 505 and 1239 run without a confirmation prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' ScreenUpdating is switched back on only before each message box and on the path for a
        ' ledger without rows. A pass that runs to its end leaves both settings off, and the
        ' method never turns DisplayAlerts back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' CheckedItems is read right after this call, so the loop covers whatever is checked
            ' once GlobalVariable1.SelectAll returns. An error from it is ignored, and the user's
            ' own checks are then used as they stand.
            GlobalVariable1.SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception
        End Try
        Dgv_ResultsWithLedgers.Rows.Clear()
        ' Rows.Add at 662 throws on a data-bound DataGridView, so the grid is unbound first.
        Dgv_ResultsWithLedgers.DataSource = Nothing
        Try
            StartProgressBar1()
            Dim Result As String = Nothing
            ' RequestXML is form-level state and is rebuilt for every ledger before
            ' Response_TallyRequest is called. Resetting it here only clears text left from an
            ' earlier run of this method.
            RequestXML = Nothing


            ' Ledger is a form-level field reassigned from the raw item text at the top of each
            ' pass, so the XML escapes and the later SQL edits never stack across ledgers. A pass
            ' that leaves the method with Exit Sub ends the whole run, and the remaining checked
            ' ledgers are not processed.
            For Each itemChecked As Object In Chk_ListOfLedgers.CheckedItems

                Ledger = itemChecked.ToString
                ' Clearing per pass makes the RowCount test after parsing count only this ledger's
                ' kept vouchers. The grid then holds exactly the rows that are pasted onto this
                ' ledger's sheet.
                Dgv_ResultsWithLedgers.Rows.Clear()
                ' Each check below runs in turn, so every listed character found is replaced.
                If Ledger.Contains("&") = True Then
                    Try
                        ' Ledger is placed unescaped into the XML request body. A bare "&" would
                        ' make the envelope fail to parse.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' Ampersands are escaped before "<" so that the "&" inside a new "&lt;" is not
                ' escaped a second time. Swapping the two steps would send "&amp;lt;". For
                ' example, "A<B & C" becomes "A&lt;B &amp; C".
                Ledger = Ledger.Replace("<", "&lt;")
                ' Apostrophes are left as they are in the XML request. They matter only for the
                ' SQL balance queries, where a name that contains one takes the word-by-word
                ' Contains path instead of an exact match.
                If Ledger.Contains("'") = True Then
                End If
                ' Before the balance queries, the quote entity is undone again together with &lt;
                ' and &amp;. Those three characters therefore reach the SQL text in plain form,
                ' while the accented-letter references stay as they were sent.
                If Ledger.Contains("""") = True Then
                    Try
                        Ledger = Ledger.Replace("""", "&quot;")
                    Catch ex As Exception
                    End Try

                End If
                If Ledger.Contains("Â") = True Then
                    Try
                        ' Accented letters are sent as decimal character references. For example,
                        ' Â is code point 194, so it becomes "&#194;".
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception
                    End Try
                End If
                ' Letters outside Latin-1 use the same scheme with larger numbers. Ĉ is U+0108,
                ' which is 264 in decimal, hence "&#264;".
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
                ' Ẑ is U+1E90, and 0x1E90 = 4096 + 14×256 + 9×16 = 7824, so its reference needs
                ' four digits.
                If Ledger.Contains("Ẑ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception
                    End Try

                End If
                ' Lowercase letters get their own checks because String.Replace is case-sensitive,
                ' so "â" is untouched by the "Â" rule. For example, "â" is U+00E2 and becomes
                ' "&#226;".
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
                ' Only Ledger passes through the replacements above. StartingDate and EndingDate
                ' are inserted into SVFROMDATE and SVTODATE as they stand. Every step from here to
                ' HttpReplace sits in this one Try, so any exception in it is reported as no
                ' response.
                Try
                    ' Export request for the ledger's vouchers between StartingDate and
                    ' EndingDate. The ledger name goes into LEDGERNAME as it stands after the
                    ' replacements above.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & StartingDate & """</ADD><ADD> SET: SVTODATE :""" & EndingDate & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    Result = Nothing
                    ' For a name with none of the listed letters, a Nothing result makes the plain
                    ' Replace in the final Else throw, and the outer Catch reports no response.
                    ' For a name with a listed letter, the inner Catch blocks absorb that error
                    ' instead. The empty test below then routes it to Le, because Visual Basic's =
                    ' treats Nothing as equal to "".
                    Result = Response_TallyRequest()
                    ' The fix-up is chosen by the entity left in Ledger, so it runs only for names
                    ' that went through the matching branch above. Every "?" and U+FFFD in the
                    ' whole response becomes that one letter, not only the ones in the ledger
                    ' name. The empty Catch covers a Nothing response.
                    If Ledger.Contains("&#194;") Then
                        ' The branches are tested in the same order as the escapes, and only the
                        ' first match runs. A name holding both Â and ê therefore has every "?" in
                        ' the response turned into Â and none into ê.
                        Try
                            Result = Result.Replace("?", "Â")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "Â")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#264;") Then
                        Try
                            Result = Result.Replace("?", "Ĉ")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "Ĉ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#202;") Then
                        Try
                            Result = Result.Replace("?", "Ê")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "Ê")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#284;") Then
                        Try
                            Result = Result.Replace("?", "Ĝ")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "Ĝ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#292;") Then
                        Try
                            Result = Result.Replace("?", "Ĥ")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "Ĥ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#206;") Then
                        Try
                            Result = Result.Replace("?", "Î")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "Î")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#308;") Then
                        Try
                            Result = Result.Replace("?", "Ĵ")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "Ĵ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#212;") Then
                        Try
                            Result = Result.Replace("?", "Ô")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "Ô")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#348;") Then
                        Try
                            Result = Result.Replace("?", "Ŝ")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "Ŝ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#219;") Then
                        Try
                            Result = Result.Replace("?", "Û")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "Û")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#372;") Then
                        Try
                            Result = Result.Replace("?", "Ŵ")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "Ŵ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#374;") Then
                        Try
                            Result = Result.Replace("?", "Ŷ")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "Ŷ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#7824;") Then
                        Try
                            Result = Result.Replace("?", "Ẑ")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "Ẑ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#226;") Then
                        Try
                            Result = Result.Replace("?", "â")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "â")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#265;") Then
                        Try
                            Result = Result.Replace("?", "ĉ")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "ĉ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#234;") Then
                        Try
                            Result = Result.Replace("?", "ê")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "ê")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#285;") Then
                        Try
                            Result = Result.Replace("?", "ĝ")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "ĝ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#293;") Then
                        Try
                            Result = Result.Replace("?", "ĥ")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "ĥ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#238;") Then
                        Try
                            Result = Result.Replace("?", "î")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "î")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#309;") Then
                        Try
                            Result = Result.Replace("?", "ĵ")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "ĵ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#244;") Then
                        Try
                            Result = Result.Replace("?", "ô")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "ô")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#349;") Then
                        Try
                            Result = Result.Replace("?", "ŝ")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "ŝ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#251;") Then
                        Try
                            Result = Result.Replace("?", "û")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "û")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#373;") Then
                        Try
                            Result = Result.Replace("?", "ŵ")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "ŵ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#375;") Then
                        Try
                            Result = Result.Replace("?", "ŷ")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "ŷ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#7825;") Then
                        Try
                            Result = Result.Replace("?", "ẑ")
                        Catch ex As Exception
                        End Try
                        Try
                            Result = Result.Replace("�", "ẑ")
                        Catch ex As Exception
                        End Try
                    Else
                        ' Names without one of the listed letters get every "?" removed from the
                        ' whole response.
                        Result = Result.Replace("?", "")
                    End If
                    ' An empty envelope means no vouchers. Validation becomes "Yes" and control
                    ' jumps to Le, which skips the sheet building and the balance queries for this
                    ' ledger.
                    If Result = "" OrElse Result.Contains("<ENVELOPE></ENVELOPE>") = True Then
                        Validation = "Yes"
                        GoTo Le
                    Else
                        ' Validation is form-level state and is read again after the sheet is
                        ' built. "No" sends this ledger down the full formatting branch there,
                        ' while "Yes" is set only together with the jump to Le.
                        Validation = "No"
                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try
                    End If

                Catch ex As Exception
                    ' The failure path ends the bar, restores screen updating and jumps to Le. The
                    ' loop then goes on to the next checked ledger instead of leaving the method.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    GoTo Le
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                Dim MyString As String = Nothing
                MyString = RTxt_XML.Text
                MyString = Result

                ' Clipboard.SetText rejects Nothing or empty text. Neither can reach this point,
                ' because both jumped to Le earlier. This line is outside any inner Try, so an
                ' error here falls to the outermost Catch and stops the whole run.
                Clipboard.SetText(MyString)
                ' Worksheets.Add makes the new sheet active, so the ActiveSheet.Delete at 505
                ' removes this same sheet.
                Dim oSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))


                Try
                    Try
                        ' After CR and LF become spaces, the pattern at 489 matches only where
                        ' exactly six characters of whitespace separate the tags.
                        MyString = MyString.Replace(vbCr, " ")
                    Catch ex As Exception
                    End Try
                    Try
                        MyString = MyString.Replace(vbLf, " ")
                    Catch ex As Exception
                    End Try
                    ' Empty date elements are removed so they are not selected as date nodes.
                    If MyString.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                        MyString = MyString.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                    End If
                    ' An empty VCHLEDNARREXPLOSION is added after every credit amount. The next
                    ' step removes it again wherever one already follows after that exact spacing.
                    If MyString.Contains("</DSPVCHCRAMT>") Then
                        MyString = MyString.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                    End If
                    If MyString.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                        MyString = MyString.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                    End If
                Catch ex As Exception
                End Try
                ' From here on, Result holds the cleaned copy and the raw response is no longer
                ' kept. Every later step, including the file fallback for parsing, sees the edited
                ' text.
                Result = MyString
                Try
                    ' Every double-quote character is dropped from the whole text, and the ends
                    ' are trimmed. &quot; entities are left for the regular expression further
                    ' down, which removes them separately.
                    Result = Result.Replace(ChrW(&H22), "").Trim
                Catch ex As Exception
                End Try
                Try
                    ' The next use of the clipboard is the grid copy, which sets its own text
                    ' before pasting, so clearing here leaves nothing from the response for that
                    ' paste to pick up.
                    Clipboard.Clear()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Delete
                Catch ex As Exception
                End Try

                EndProgressBar()
                ' Ledger still holds its escaped form here, so a name such as "A & B" appears as
                ' "A &amp; B" in the message passed to WINCER_PF.processThread.Show.
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' In Visual Basic, Result = Nothing is also True when Result is "". Empty text
                ' therefore skips the regular expression and goes straight to the Chr(5) step.
                If Result = Nothing Then

                    EndProgressBar()
                Else
                    Try
                        Dim inputString As String = Result
                        ' Removes encoded CR/LF and &quot; entities before parsing.
                        Dim rgx As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                        Dim replacement As String = ""
                        Dim outputString As String = rgx.Replace(inputString, replacement)
                        Result = outputString
                    Catch ex As Exception
                    End Try
                End If
                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow, so Load would
                    ' fail on it.
                    Result = Result.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try
                Dim doc As XmlDocument
                Dim SearchResult As XmlNodeList
                Try
                    doc = New XmlDocument
                    ' With no resolver, Load fetches no external DTD or entities.
                    doc.XmlResolver = Nothing
                    Try
                        ' StringReader feeds the text straight to Load. The file route is tried
                        ' only if this parse throws. A second failure falls to the Catch that adds
                        ' the ledger to NoRecord_All.
                        doc.Load(New StringReader(Result))
                    Catch ex As Exception
                        ' If parsing fails, the text is written to test_Db.XML and loaded from
                        ' that file. The file is deleted only in the branch at 921.
                        GetNewXMLFile(Result)
                        doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    Try
                        Result = Result.Replace("&amp:", "&")
                    Catch ex As Exception
                    End Try

                    ' The XPath is absolute, so the loop runs once over the root ENVELOPE.
                    SearchResult = doc.DocumentElement.SelectNodes("/ENVELOPE")
                    ' Each scratch string feeds one list and is declared inside the pass, so it
                    ' starts as Nothing for every ledger. Between nodes it keeps the previous
                    ' node's value, and the voucher-number Catch relies on that.
                    Dim DSPVCHDATE As String = Nothing
                    Dim List_DSPVCHDATE As New ArrayList
                    Dim DSPVCHLEDACCOUNT As String = Nothing
                    Dim List_DSPVCHLEDACCOUNT As New ArrayList

                    Dim DSPVCHTYPE As String = Nothing
                    Dim List_DSPVCHTYPE As New ArrayList

                    Dim DSPEXPLVCHNUMBER As String = Nothing
                    Dim List_DSPEXPLVCHNUMBER As New ArrayList

                    Dim DSPVCHDRAMT As String = Nothing
                    Dim List_DSPVCHDRAMT As New ArrayList

                    Dim DSPVCHCRAMT As String = Nothing
                    Dim List_DSPVCHCRAMT As New ArrayList

                    For Each book As XmlNode In SearchResult
                        Dim testi = 0
                        ' DateNodes.Count sets how many row indexes the loop below tries, not the
                        ' length of List_DSPVCHDATE. Every other list is read with the same index.
                        Dim DateNodes As XmlNodeList = book.SelectNodes("DSPVCHDATE")
                        For Each node As XmlNode In DateNodes
                            Try
                                ' Only dates with text are added, so List_DSPVCHDATE gets one
                                ' entry per non-empty date node, in document order.
                                If node.InnerText <> "" Then
                                    DSPVCHDATE = node.InnerText
                                    ' Dates are stored wrapped as CDate('...'). The wrapper is
                                    ' removed again for the key at 637 and in column A by the
                                    ' Replace calls after Scrn.
                                    DSPVCHDATE = "CDate('" + DSPVCHDATE + "')"
                                    List_DSPVCHDATE.Add(DSPVCHDATE)
                                Else
                                    DSPVCHDATE = "-"
                                End If
                            Catch ex As Exception
                            End Try
                        Next

                        ' Ledger account text is added as given, empty or not, so this list gets
                        ' one entry for every DSPVCHLEDACCOUNT node.
                        For Each node As XmlNode In book.SelectNodes("DSPVCHLEDACCOUNT")
                            Try
                                DSPVCHLEDACCOUNT = node.InnerText
                                List_DSPVCHLEDACCOUNT.Add(DSPVCHLEDACCOUNT)
                            Catch ex As Exception
                            End Try
                        Next

                        For Each node As XmlNode In book.SelectNodes("DSPVCHTYPE")
                            Try
                                ' Empty voucher types become "-", so each type node still adds one
                                ' entry and this list stays in step with the others.
                                If node.InnerText <> "" Then
                                    DSPVCHTYPE = node.InnerText
                                Else
                                    DSPVCHTYPE = "-"
                                End If
                                List_DSPVCHTYPE.Add(DSPVCHTYPE)
                            Catch ex As Exception
                            End Try
                        Next

                        For Each node As XmlNode In book.SelectNodes("DSPEXPLVCHNUMBER")
                            Try
                                If node.InnerText <> "" Then
                                    DSPEXPLVCHNUMBER = node.InnerText
                                    ' Drops the first six characters, then trims and drops the
                                    ' last character. Text shorter than that throws, and the text
                                    ' reached so far is added instead.
                                    DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Remove(0, 6)
                                    ' For example, "abcdef123)" loses "abcdef" to become "123)",
                                    ' trims to the same text, and then loses its last character,
                                    ' leaving "123".
                                    DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Trim.Remove(DSPEXPLVCHNUMBER.Trim.Length - 1)
                                Else
                                    DSPEXPLVCHNUMBER = "-"
                                End If

                                List_DSPEXPLVCHNUMBER.Add(DSPEXPLVCHNUMBER)
                            Catch ex As Exception
                                ' Adding in the Catch keeps this list at one entry per node even
                                ' when trimming fails, so the later rows stay aligned.
                                List_DSPEXPLVCHNUMBER.Add(DSPEXPLVCHNUMBER)
                            End Try
                        Next

                        For Each node As XmlNode In book.SelectNodes("DSPVCHDRAMT")
                            Try
                                DSPVCHDRAMT = node.InnerText
                                ' Every "-" is removed from debit amounts, so they are stored
                                ' unsigned. Credit amounts are kept as received.
                                DSPVCHDRAMT = DSPVCHDRAMT.Replace("-", "")
                                List_DSPVCHDRAMT.Add(DSPVCHDRAMT)
                            Catch ex As Exception
                            End Try
                        Next

                        For Each node As XmlNode In book.SelectNodes("DSPVCHCRAMT")
                            Try
                                DSPVCHCRAMT = node.InnerText
                                ' Credit amounts keep any sign and are added even when empty, one
                                ' entry per node, in the same way as the debit list.
                                List_DSPVCHCRAMT.Add(DSPVCHCRAMT)
                            Catch ex As Exception
                            End Try
                        Next


                        ' Row i takes the i-th entry of every list. The rows line up only when
                        ' each voucher has exactly one element of each kind. A missing or skipped
                        ' entry in any list shifts every later row of that column.
                        For i = 0 To DateNodes.Count - 1

                            Dim Date1 As String = List_DSPVCHDATE(i).ToString
                            Try

                                ' Builds the day-month key that is compared against
                                ' Ary_NegativeBal4Cash. The CDate wrapper is removed and the first
                                ' six characters are kept. A trailing "-" means a one-digit day,
                                ' so it is trimmed and a "0" is prefixed. For example,
                                ' "5-Apr-2023" gives "5-Apr-", then "05-Apr", and "15-Apr-2023"
                                ' gives "15-Apr". The year is dropped, so the same day and month
                                ' in any year match.
                                Date1 = Date1.Replace("CDate('", "")
                                Date1 = Date1.Replace("')", "")
                                Date1 = Date1.Substring(0, 6)
                                Try
                                    Dim LastChar As String = Date1.Substring(Date1.Length - 1)
                                    If LastChar = "-" Then
                                        Date1 = Date1.TrimEnd("-")
                                        Date1 = "0" & Date1
                                    Else
                                        Date1 = Date1
                                    End If
                                Catch ex As Exception
                                End Try

                                ' A voucher row is kept only if its day-month key is in
                                ' Ary_NegativeBal4Cash. That list must hold keys in the same
                                ' "dd-Mon" form built above.
                                If Ary_NegativeBal4Cash.Contains(Date1) Then
                                Else
                                    ' Contains compares whole strings, including case, so the list
                                    ' must hold "05-Apr" exactly. "05-apr" or "5-Apr" would not
                                    ' match, and the voucher would be skipped.
                                    Continue For
                                End If
                            Catch ex As Exception
                                ' Fallback check with a plain string comparison, reached only if
                                ' the key building above threw.
                                Dim exists As Boolean = Ary_NegativeBal4Cash.ToArray().Any(Function(item) CStr(item) = Date1)
                                If exists = False Then
                                    Continue For
                                End If
                            End Try

                            ' Each cell is written to the row just added, at index RowCount - 1,
                            ' inside its own Try. A list shorter than DateNodes therefore leaves
                            ' only that one cell blank and still keeps the row.
                            Dgv_ResultsWithLedgers.Rows.Add()
                            Try
                                Dgv_ResultsWithLedgers.Rows(Dgv_ResultsWithLedgers.RowCount - 1).Cells(0).Value = List_DSPVCHDATE(i)
                            Catch ex As Exception
                            End Try
                            Try
                                Dgv_ResultsWithLedgers.Rows(Dgv_ResultsWithLedgers.RowCount - 1).Cells(1).Value = List_DSPVCHLEDACCOUNT(i)
                            Catch ex As Exception
                            End Try
                            Try
                                Dgv_ResultsWithLedgers.Rows(Dgv_ResultsWithLedgers.RowCount - 1).Cells(2).Value = List_DSPVCHTYPE(i)
                            Catch ex As Exception
                            End Try
                            Try
                                Dgv_ResultsWithLedgers.Rows(Dgv_ResultsWithLedgers.RowCount - 1).Cells(3).Value = List_DSPEXPLVCHNUMBER(i)
                            Catch ex As Exception

                            End Try
                            Try
                                ' Debit lands in grid column 4 and credit in column 5. These
                                ' become sheet columns E and F, which the Comma style, the first
                                ' sort and the CumTotal formula refer to.
                                Dgv_ResultsWithLedgers.Rows(Dgv_ResultsWithLedgers.RowCount - 1).Cells(4).Value = List_DSPVCHDRAMT(i)
                            Catch ex As Exception

                            End Try
                            Try
                                Dgv_ResultsWithLedgers.Rows(Dgv_ResultsWithLedgers.RowCount - 1).Cells(5).Value = List_DSPVCHCRAMT(i)
                            Catch ex As Exception

                            End Try
                        Next

                    Next
                Catch ex As Exception
                    ' A parse or row-building failure records the ledger in NoRecord_All.
                    NoRecord_All.Add(Ledger)
                    ' Rows added before a failure stay in the grid. Such a ledger is listed in
                    ' NoRecord_All and can still get a sheet built from those rows.
                    EndProgressBar()
                End Try

                ' With no kept rows, no ledger sheet is added. The ledger goes into NoRecord_All,
                ' and the jump to Le records whatever sheet is active instead.
                If Dgv_ResultsWithLedgers.RowCount = 0 Then
                    NoRecord_All.Add(Ledger)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    GoTo Le
                Else
                    Globals.ThisAddIn.Application.ActiveWorkbook.Activate()
                    ' The added sheet becomes active. The renames below use ActiveSheet.
                    Dim oSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim suffix As String = GFName
                    Try
                        ' The rename sits in the same Try as this lookup. If ListOfSheetNames
                        ' throws, the new sheet keeps its default name and LedgerName1 keeps the
                        ' value from the previous ledger.
                        SheetFileName = ListOfSheetNames(suffix)




                        Try
                            ' The sheet name starts from the name with &amp; turned back into "&".
                            ' The text returned by REMOVEALPHANUMERIC then has its spaces made
                            ' into underscores and "/" removed, because Excel rejects "/" in sheet
                            ' names.
                            LedgerName1 = Ledger.Replace("&amp;", "&")
                            LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)




                            LedgerName1 = LedgerName1.Replace(" ", "_")

                            LedgerName1 = LedgerName1.Replace("/", "")

                            Try
                                ' Substring throws on names shorter than the limit, and the Catch
                                ' keeps the whole name.
                                LedgerName1 = LedgerName1.Substring(0, 25)
                            Catch ex As Exception
                                LedgerName1 = LedgerName1
                            End Try
                            LedgerName1 = "LV_NegCash_" & LedgerName1
                            ' LedgerName1 is the name used later to find this sheet again for
                            ' sorting and pasting.
                            Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                        Catch ex As Exception
                            ' The fallback for a failed rename, for example a name already used in
                            ' the workbook. It uses a shorter cut and appends the current
                            ' millisecond.
                            LedgerName1 = Ledger.Replace("&amp;", "&")
                            LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)

                            LedgerName1 = LedgerName1.Replace(" ", "_")

                            LedgerName1 = LedgerName1.Replace("/", "")
                            Try
                                LedgerName1 = LedgerName1.Substring(0, 20)
                            Catch ex1 As Exception
                                LedgerName1 = LedgerName1
                            End Try
                            LedgerName1 = LedgerName1 & "_" & Now.Millisecond

                            LedgerName1 = "LV_NegCash_" & LedgerName1
                            Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                        End Try

                    Catch ex As Exception
                    End Try



                    Try

                        Delimiters()

                    Catch ex As Exception
                    End Try
                    Dim iCol As Integer = 0
                    For iCol = 0 To Dgv_ResultsWithLedgers.Columns.Count - 1

                        ' Sheet column n takes the header of grid column n - 1, so the grid's
                        ' column order is kept. The date lands in A, the voucher number in D, and
                        ' debit and credit in E and F.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1) = Dgv_ResultsWithLedgers.Columns(iCol).HeaderText.ToString

                    Next iCol
                    Dim oRangeXLD1 As Object
                    Dim oSheetG1 As Object = Globals.ThisAddIn.Application.ActiveSheet
                    ' Missing.Value fills Range's optional second argument, so the range is the
                    ' single cell A1, and EntireRow bolds the whole header row.
                    Dim misValue As Object = System.Reflection.Missing.Value
                    Dim oRangeG1 As Object
                    oRangeG1 = oSheetG1
                    oRangeXLD1 = oRangeG1.Range("A1", misValue)

                    oRangeXLD1.EntireRow.Font.Bold = True


                    ' The grid is copied through the clipboard without headers because row 1
                    ' already holds them.
                    Dgv_ResultsWithLedgers.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_ResultsWithLedgers.SelectAll()
                    ' GetClipboardContent returns the selected cells as tab-separated Unicode
                    ' text, one line per grid row. Excel splits that text back into cells when it
                    ' is pasted.
                    Dim s As String = TryCast(Dgv_ResultsWithLedgers.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(s, TextDataFormat.UnicodeText)
                    ' Worksheet.Paste with no destination pastes at the selection. The range ends
                    ' at row RowCount + 1, so 10 grid rows end at row 11.
                    oRangeG1.Range("A2" & ":" & ConvertToLetter(Dgv_ResultsWithLedgers.ColumnCount) & CStr(Dgv_ResultsWithLedgers.RowCount + 1), misValue).Select()
                    oRangeG1.Paste()

                    Clipboard.Clear()

                    oRangeG1 = Nothing
                    releaseObject1(oSheetG1)

                    'Header Format
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    ' FreezePanes freezes everything above the selected row, so selecting row 2
                    ' keeps the header row in view while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()



                    'Wrap Text
                    For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                        ' Columns wider than 80 are capped at 80 and wrapped instead.
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                    Next
                End If
Scrn:
                ' With no rows, or an empty export, only the CDate wrapper is stripped from column
                ' A.
                If Dgv_ResultsWithLedgers.RowCount = 0 Or Validation = "Yes" Then

                    Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                        Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:= _
                        XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:= _
                        XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)
                    Catch ex As Exception
                    End Try
                Else
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                    ' Select followed by Selection.Replace limits the edit to column A. With
                    ' LookAt xlPart, each piece of the CDate('...') wrapper is removed from inside
                    ' the cell, leaving the bare date text.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:= _
                               XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                               ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:= _
                          XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                          ReplaceFormat:=False)

                    Try
                        HormoniseColName()
                    Catch ex As Exception
                    End Try

                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' AutoFilter on a selection toggles filter arrows on the region around A1.
                        ' Whether the filter ends up on therefore depends on its state before this
                        ' call.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception

                    End Try


                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                        'Category
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception
                    End Try

                    Try

                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                        ' Comma is Excel's built-in number style with thousands separators and two
                        ' decimals. Here it is applied to the debit and credit columns E and F.
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try
                    Try

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                        Globals.ThisAddIn.Application.Selection.EntireRow.Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft


                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    Catch ex As Exception
                    End Try

                    Try
                    Catch ex As Exception
                    End Try

                    Try

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                        'SortField
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear
                        ' Sorts by date (A), then by debit (E), below the header row.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2" & ":A1048576"), _
                                SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2" & ":E1048576"), _
                                SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                        Dim oSortFields As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort

                        oSortFields.SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                        ' Header = xlYes keeps row 1 out of the sort. Constants.xlBoth has the
                        ' value 1, the same as xlTopToBottom, so rows are reordered. xlPinYin
                        ' changes only how Chinese text is ordered.
                        oSortFields.Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                        oSortFields.MatchCase = False
                        oSortFields.Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                        oSortFields.SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                        oSortFields.Apply()
                        oSortFields = Nothing
                    Catch ex As Exception
                    End Try

                    Try
                        ' The temporary XML file is removed only in this branch.
                        If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                            IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                        End If

                    Catch ex As Exception
                    End Try
                End If

                Try
                    ' Blocks the UI thread for 2 seconds before the balance queries.
                    System.Threading.Thread.Sleep(2000)

                    Dim StartingPeriod1 As String = Nothing
                    Dim EndingPeriod1 As String = Nothing
                    StartingPeriod1 = Trim(Txt_StartingPeriod1.Text)
                    EndingPeriod1 = Trim(Txt_EndingPeriod1.Text)


                    ' j is UsedRange.Rows.Count + 1, which is the first free row when the used
                    ' range starts in row 1. For example, with a header and 9 voucher rows, j is
                    ' 11 and the balance rows are pasted from row 11.
                    Dim j As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                    Dim TrlBal As String = Nothing
                    Dim TrlBal1 As String = Nothing
                    ' Column order matches the voucher grid plus one balance column: Date, Ledger
                    ' Name, VrcType, VrcNo, balance, Debit, Credit. Single quotes in the period
                    ' text are doubled so the date literal stays one SQL string.
                    TrlBal = "'" & Txt_StartingPeriod1.Text.Replace("'", "''") & "' as [Date] ,$Name as [Ledger Name],'OB' as [VrcType],' ' as [VrcNo], $OpeningBalance,' ' as Debit,' ' as Credit"
                    TrlBal1 = "'" & Txt_EndingPeriod1.Text.Replace("'", "''") & "' as [Date] ,$Name as [Ledger Name],'CB' as [VrcType],' ' as [VrcNo], $_ClosingBalance,' ' as Debit, ' ' as Credit"


                    ' oCon1 is declared outside the inner Try so that the Finally can see it and
                    ' close the connection on every exit. This includes the Exit Sub paths, which
                    ' run the Finally before leaving.
                    Dim oCon1 As Object = Nothing
                    Try
                        StartProgressBar()
                        '2023 JAN 30

                        Dim oRs1 As Object = Nothing
                        Try
                            ' The DSN is chosen by process bitness. An ODBC data source must match
                            ' the bitness of the process that opens it.
                            If IntPtr.Size = 4 Then
                                oCon1 = CreateObject("ADODB.Connection")
                                oCon1.Open("DSN=TallyODBC_9000;")
                            ElseIf IntPtr.Size = 8 Then
                                oCon1 = CreateObject("ADODB.Connection")
                                oCon1.Open("DSN=TallyODBC64_9000;")
                            End If
                        Catch ex As Exception
                            EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Exit Sub leaves the remaining ledgers unprocessed.
                            Exit Sub
                        End Try
                        Dim _Index As Integer = 1
                        Try
                            oRs1 = CreateObject("ADODB.Recordset")
                            ' 3 is the ADO constant adUseClient, so the records are fetched into a
                            ' client-side cursor.
                            oRs1.CursorLocation = 3
                            Try
                                ' Periods are removed, commas become spaces, and &lt;, &quot; and
                                ' &amp; go back to "<", a quote and "&" for the query. Ledger is
                                ' reassigned from the checked item at the start of each pass, so
                                ' these edits last only for this ledger.
                                Ledger = Ledger.Replace(".", "")
                                Ledger = Ledger.Replace(",", " ")
                                Ledger = Ledger.Replace("&lt;", "<").Replace("&quot;", """").Replace("&amp;", "&")
                            Catch ex As Exception
                            End Try
                            Try
                                Dim strOT As String = ""
                                ' For names containing an apostrophe, the first three
                                ' space-separated words are matched with Contains instead of an
                                ' exact name. A word containing "'" loses its last two characters.
                                ' For example, "Ram's Cash Book" gives "$Name Contains 'Ram' And
                                ' $Name Contains 'Cash' And $Name Contains 'Book'". More than one
                                ' ledger can match, which gives more than one opening row.
                                If Ledger.Contains("'") Then
                                    Dim OT As String() = Ledger.Split(" ")
                                    For i As Integer = 0 To OT.Length - 1
                                        Dim wd As String = OT(i).ToString
                                        ' Only the first three words enter the filter, and later
                                        ' words are ignored. For example, "Ram's Cash Book North"
                                        ' is matched on Ram, Cash and Book.
                                        If i < 3 Then
                                            If wd.Contains("'") Then
                                                wd = wd.Substring(0, wd.Length - 2)
                                            End If
                                            ' Only the last two characters are cut, so an
                                            ' apostrophe inside a word stays and is doubled for
                                            ' SQL. For example, "D'Souza's" becomes "D'Souza",
                                            ' which appears as "D''Souza" in the literal.
                                            strOT &= "$Name Contains '" & wd.Replace("'", "''") & "' And "
                                        End If
                                    Next i
                                    ' Peels the trailing " And " one character at a time: space,
                                    ' d, n, A, space. The character before it is always a closing
                                    ' quote, so no word is cut.
                                    strOT = strOT.TrimEnd(" ")
                                    strOT = strOT.TrimEnd("d")
                                    strOT = strOT.TrimEnd("n")
                                    strOT = strOT.TrimEnd("A")
                                    strOT = strOT.TrimEnd(" ")
                                    ' In Open, 1 is adOpenKeyset and 3 is adLockOptimistic. The
                                    ' rows come from the Ledger table, filtered by the joined
                                    ' Contains tests.
                                    oRs1.Open("Select " & TrlBal & " from  Ledger Where " & strOT & "" & "", oCon1, 1, 3)
                                Else
                                    ' Exact-name match. This branch is reached only when the name
                                    ' has no apostrophe, so the literal stays one SQL string.
                                    oRs1.Open("Select " & TrlBal & " from  Ledger Where $Name = '" & Ledger & "'", oCon1, 1, 3)
                                End If
                            Catch ex As Exception
                            End Try

                            Try
                                HttpReplace()
                            Catch ex As Exception
                            End Try
                        Catch ex As Exception
                            ' Only failures outside the inner Try blocks land here, such as
                            ' creating the Recordset. A failed query Open is swallowed above and
                            ' leaves oRs1 unopened.
                            EndProgressBar()
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End Try
                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try
                        ' The added sheet becomes active and receives the balance query results.
                        ' It is deleted at 1239.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                        Try
                            TblName = "TrlBal"

                            ' TblName is form-level state and is used later to delete this
                            ' temporary sheet by name, so it must hold the name that was actually
                            ' applied.
                            Globals.ThisAddIn.Application.ActiveSheet.Name = TblName
                        Catch ex As Exception
                            ' The fallback name adds the time when "TrlBal" is already taken.
                            TblName = "TrlBal" & "_" & Now.Hour & Now.Minute & Now.Second

                            Globals.ThisAddIn.Application.ActiveSheet.Name = TblName
                        End Try
                        Try
                            Delimiters()
                        Catch ex As Exception
                        End Try

                        Dim oQueryTable As Microsoft.Office.Interop.Excel.QueryTable
                        ' The query table writes the recordset's field names in the first row and
                        ' the records below them.
                        oQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRs1, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                        ' Refresh pulls the opening rows onto the temporary sheet. With one
                        ' matching ledger, row 1 holds the field names and row 2 the OB row.
                        oQueryTable.Refresh()

                        Try
                            ' oRs1 is pointed at a fresh Recordset for the closing query on the
                            ' same connection. The first query table has already been refreshed
                            ' from the earlier recordset.
                            oRs1 = CreateObject("ADODB.Recordset")
                            oRs1.CursorLocation = 3

                            Try
                                ' Both queries apply the same edits to Ledger before building
                                ' their filter, so the opening and closing rows are chosen by the
                                ' same name or word test.
                                Ledger = Ledger.Replace(".", "")
                                Ledger = Ledger.Replace(",", " ")
                                Ledger = Ledger.Replace("&lt;", "<").Replace("&quot;", """").Replace("&amp;", "&")
                            Catch ex As Exception
                            End Try
                            Try
                                Dim strOT As String = ""
                                If Ledger.Contains("'") Then
                                    Dim OT As String() = Ledger.Split(" ")
                                    Dim i As Integer
                                    For i = 0 To OT.Length - 1
                                        Dim wd As String = OT(i).ToString
                                        If i < 3 Then
                                            If wd.Contains("'") Then
                                                wd = wd.Substring(0, wd.Length - 2)
                                            End If
                                            strOT &= "$Name Contains '" & wd.Replace("'", "''") & "' And "

                                        End If
                                    Next i
                                    strOT = strOT.TrimEnd(" ")
                                    strOT = strOT.TrimEnd("d")
                                    strOT = strOT.TrimEnd("n")
                                    strOT = strOT.TrimEnd("A")

                                    strOT = strOT.TrimEnd(" ")
                                    oRs1.Open("Select " & TrlBal1 & " from  Ledger Where " & strOT & "" & "", oCon1, 1, 3)
                                Else
                                    oRs1.Open("Select " & TrlBal1 & " from  Ledger Where $Name = '" & Ledger & "'", oCon1, 1, 3)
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
                            MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End Try
                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try
                        ' j1 is the first empty row after the opening-balance rows. The closing
                        ' query is pasted there, and its own field-name row is deleted at 1113.
                        Dim j1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                        oQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRs1, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A" & CStr(j1)))

                        cDs = New DataSet
                        oQueryTable.Refresh()
                        ' The connection is closed only after both refreshes. Setting oCon1 to
                        ' Nothing makes the Finally skip a second Close.
                        oCon1.Close()
                        oCon1 = Nothing
                        '2023 JAN 30
                        Try
                            ' Rows above j1 came from the opening query and get the start date.
                            ' Rows from j1 on are closing rows and get the end date. For example,
                            ' with one ledger the header is row 1, OB is row 2, and j1 = 3, so CB
                            ' is row 3 after the header row is deleted.
                            Dim t1 As Date = CDate(StartDate1)
                            ' CDate converts StartDate1 and EndDate1 using the machine's current
                            ' date settings. If either cannot be parsed, the rest of this Try is
                            ' skipped, and the temporary sheet is neither copied nor deleted.
                            Dim t2 As Date = CDate(EndDate1)

                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.Cells(1, 1).select()
                            ' From A1, End(xlToRight) stops at the last filled cell before a gap,
                            ' so this selects the field-name row of the opening query.
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                            Try
                                ' "$" is removed from the header row only when msoffice equals
                                ' "Excel.Application.14".
                                If msoffice = "Excel.Application.14" Then
                                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="",
                                LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False,
                                SearchFormat:=False, ReplaceFormat:=False)
                                End If
                            Catch ex As Exception
                            End Try

                            'Delete Header Row
                            Globals.ThisAddIn.Application.Rows(CStr(j1) & ":" & CStr(j1)).select()
                            ' Row j1 holds the closing query's own field names. Deleting it moves
                            ' the CB rows up by one, so they start at row j1, the boundary that
                            ' the date loop tests.
                            Globals.ThisAddIn.Application.Selection.entirerow.delete(Shift:=XlDirection.xlUp)


                            Dim LastCellNo As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
                            'Put Date
                            _Index = 2

                            ' _Index starts at 2 to pass over the field-name row. Every row up to
                            ' LastCellNo, opening and closing alike, gets a date and a
                            ' Debit/Credit split.
                            Do While _Index <= LastCellNo

                                If _Index < j1 Then
                                    Globals.ThisAddIn.Application.Cells(_Index, 1).value = t1
                                Else
                                    Globals.ThisAddIn.Application.Cells(_Index, 1).value = t2
                                End If
                                Try
                                    '2023 Sep 23
                                    If Globals.ThisAddIn.Application.Cells(_Index, 5).value > 0 Then
                                        Globals.ThisAddIn.Application.Cells(_Index, 7).value = Globals.ThisAddIn.Application.Cells(_Index, 5).value
                                        Globals.ThisAddIn.Application.Cells(_Index, 6).value = 0
                                    Else
                                        Globals.ThisAddIn.Application.Cells(_Index, 7).value = 0
                                        Globals.ThisAddIn.Application.Cells(_Index, 6).value = Math.Abs(Globals.ThisAddIn.Application.Cells(_Index, 5).value)
                                    End If

                                Catch ex As Exception
                                End Try
                                _Index = _Index + 1
                            Loop
                            ' Column 5 (the raw balance) is removed after its value has been split
                            ' into Debit and Credit.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(5).EntireColumn.Delete

                            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                            ' Turns a UsedRange address like "$A$1:$F$3" into "$A$2:$F$3" so the
                            ' header row is left out. The replace does nothing unless the used
                            ' range starts at A1.
                            Dim RngOB As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                            RngOB = RngOB.Replace("$A$1", "$A$2")
                            Globals.ThisAddIn.Application.ActiveSheet.range(RngOB).select()

                            Try
                                With Globals.ThisAddIn.Application.ActiveSheet.Sort
                                    .SortFields.Clear()

                                    'Sort on the second column of the selection
                                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), _
                                                                        Order:=XlSortOrder.xlAscending)

                                    'The whole table is selected, so the Selection range is used.
                                    .SetRange(Globals.ThisAddIn.Application.Selection)

                                    'Finally, apply sort to do the thing.
                                    .Apply()
                                End With
                                Globals.ThisAddIn.Application.Cells(1, 1).select()

                            Catch ex As Exception
                            End Try

                            ' The header-less range is copied again after the sort, so the sorted
                            ' OB and CB rows are what reach the ledger sheet.
                            Globals.ThisAddIn.Application.ActiveSheet.range(RngOB).select()
                            Globals.ThisAddIn.Application.Selection.Copy()
                            Try
                                ' If this Select throws, the temporary sheet stays active and
                                ' receives the paste instead of the ledger sheet.
                                Globals.ThisAddIn.Application.Sheets(LedgerName1).Select()
                            Catch ex As Exception
                            End Try
                            ' j was taken from the ledger sheet's used rows at 938, before the
                            ' temporary sheet existed. The opening and closing rows land directly
                            ' below the voucher rows.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A" & CStr(j)).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Paste()

                            ' After the paste, the used range covers the vouchers plus the balance
                            ' rows. This sort by column B therefore groups every row of the sheet
                            ' by ledger account before the date sort below.
                            RngOB = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                            RngOB = RngOB.Replace("$A$1", "$A$2")
                            Globals.ThisAddIn.Application.ActiveSheet.range(RngOB).select()
                            Try
                                With Globals.ThisAddIn.Application.ActiveSheet.Sort
                                    .SortFields.Clear()
                                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), _
                                                                        Order:=XlSortOrder.xlAscending)
                                    .SetRange(Globals.ThisAddIn.Application.Selection)
                                    .Apply()
                                End With
                            Catch ex As Exception
                            End Try

                            Dim RngCB1 As String = Globals.ThisAddIn.Application.ActiveSheet.usedRange.address
                            RngCB1 = RngCB1.Replace("$", "")
                            Dim addSplit As String() = RngCB1.Split(":")
                            Try
                                'Sort Date Column
                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear ' start afresh
                                ' Orders the ledger sheet by date, then by voucher number. The
                                ' opening and closing rows sort in with the same keys before they
                                ' are moved at 1359.
                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2" & ":A1048576"), _
                                        SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)


                                'Sort Voucher Number Column
                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2" & ":D1048576"), _
                                        SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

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

                            ' Copies A2's format down the whole column so the pasted balance dates
                            ' match the voucher dates.
                            Globals.ThisAddIn.Application.Range("A2").Select()
                            Globals.ThisAddIn.Application.Selection.Copy()
                            Globals.ThisAddIn.Application.Range("A1:A1048576").Select()
                            ' Only formats are pasted, so the cell values stay as they are. The
                            ' range also covers A1, so the header cell takes A2's format as well.
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteFormats, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
                            ' CutCopyMode = False drops the pending copy, so no later Paste can
                            ' repeat it.
                            Globals.ThisAddIn.Application.CutCopyMode = False

                            Globals.ThisAddIn.Application.Range("A2").Select()

                            Try
                                'Delete Trial Balance Table
                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TblName).delete
                            Catch ex As Exception
                            End Try
                            Try
                                Globals.ThisAddIn.Application.Sheets(LedgerName1).Select()
                                Globals.ThisAddIn.Application.Cells(1, 1).select()

                            Catch ex As Exception
                            End Try

                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                                Globals.ThisAddIn.Application.selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                                Globals.ThisAddIn.Application.selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                                Globals.ThisAddIn.Application.selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                                Globals.ThisAddIn.Application.selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                                Globals.ThisAddIn.Application.Cells(1, 1).select()

                            Catch ex As Exception
                            End Try
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                                ' The dd/mm/yyyy format is applied after all the sorts above. It
                                ' changes how the dates display, not the order they were sorted
                                ' into.
                                Globals.ThisAddIn.Application.Selection.NumberFormat = "dd/mm/yyyy"
                            Catch ex As Exception
                            End Try
                            Try

                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                            Catch ex As Exception
                            End Try

                            Globals.ThisAddIn.Application.Cells(1, 1).select()
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                        Catch ex As Exception
                        End Try

                        EndProgressBar()
                    Catch ex As Exception
                        EndProgressBar()
                    Finally
                        ' Errors from Close are ignored. After a normal pass, oCon1 is already
                        ' Nothing, so nothing is closed here.
                        Try
                            If oCon1 IsNot Nothing Then oCon1.Close()
                        Catch ex As Exception
                        End Try
                    End Try

                Catch ex As Exception
                End Try

                Try
                    ' Removes rows whose column C is blank. SpecialCells raises an error when
                    ' there are no blank cells, and the Catch skips it.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C").specialcells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Try
                    ' EmpCol and HormoniseColName share one Try, so if EmpCol throws,
                    ' HormoniseColName is not run for this sheet.
                    EmpCol()
                    HormoniseColName()
                Catch ex As Exception
                End Try

                ' FreezeHeaderRow is outside any inner Try, so an error from it goes to the
                ' outermost Catch and stops the whole run.
                FreezeHeaderRow()
                Try
                    Delete_EmptyColumns()
                Catch ex As Exception
                End Try

                Try
                    AddParentAndPrimaryGroup()
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' Each call toggles the filter arrows. The sort below reads
                    ' Worksheets(sh).AutoFilter, and without a filter on the sheet the whole sort
                    ' falls into the Catch.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try

                Try
                    Dim sh As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' The sort keys below stop at lastrow, the used row count. That is the last
                    ' data row only when the used range starts in row 1.
                    Dim lastrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Dim TrialBlnce As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                    TrialBlnce = TrialBlnce.Replace("$", "")
                    Dim StringArray() As String = TrialBlnce.Split(":")
                    ' StringArray(1) is the bottom-right cell of the used range, such as "H25"
                    ' from "$A$1:$H$25". A single-cell used range gives no second part, and the
                    ' index error falls to the Catch.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1" & ":" & StringArray(1).ToString & "").Select
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sh).AutoFilter.Sort.SortFields.Clear()
                    ' Sorts below the header by date, then by voucher number, through the sheet's
                    ' AutoFilter.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sh).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2" & ":A" & lastrow), _
                    SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sh).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2" & ":D" & lastrow), _
                    SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sh).AutoFilter.Sort
                        .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                        .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Taken before OB and CB are moved. The CB move and the labels below rely on this
                ' row count.
                Dim TrlBalRowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Try

                    'OB

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()

                        ' Whole-cell match on "OB" in column C. The result of REMOVENUMERICAadhar
                        ' on the found address is used as the row number.
                        Globals.ThisAddIn.Application.Selection.Find(What:="OB", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt _
                            :=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:= _
                            XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()

                        Dim ct1 As String = GlobalVariable1.REMOVENUMERICAadhar(Globals.ThisAddIn.Application.Selection.Address)
                        ' If OB is already in row 2, nothing moves. Otherwise its row is cut and
                        ' inserted under the header.
                        If ct1 = "2" Then
                        Else
                            ' Cutting the OB row and inserting it at row 2 puts it under the
                            ' header and moves the rows that were between down by one. The row
                            ' count does not change.
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(ct1 & ":" & ct1 & "").Select()
                            Globals.ThisAddIn.Application.Selection.Cut
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()
                            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown)
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                    Catch ex As Exception
                    End Try

                    Try

                        'CB
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()


                        ' Find starts after the active cell, which is C1 once column C is
                        ' selected, and stops at the first whole-cell "CB". When no cell matches,
                        ' Find returns Nothing, Select throws, and the Catch leaves the rows in
                        ' place. The OB search works the same way.
                        Globals.ThisAddIn.Application.Selection.Find(What:="CB", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt _
                            :=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:= _
                            XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()

                        Dim ct As String = GlobalVariable1.REMOVENUMERICAadhar(Globals.ThisAddIn.Application.Selection.Address)

                        Globals.ThisAddIn.Application.ActiveSheet.Rows(ct & ":" & ct & "").Select()
                        Globals.ThisAddIn.Application.Selection.Cut

                        ' TrlBalRowCount was taken before the rows were moved. Inserting the cut
                        ' CB row after the last used row moves it into the last row. For example,
                        ' with 10 rows and CB in row 5, CB ends in row 10, which is the row
                        ' labelled below.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(CStr(TrlBalRowCount + 1) & ":" & CStr(TrlBalRowCount + 1) & "").Select()
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown)

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                        ' Labels the first and last rows and clears columns G and H on both of
                        ' them.
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Opening Balance"

                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents

                        Globals.ThisAddIn.Application.ActiveSheet.Range("B" & CStr(TrlBalRowCount)).Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Closing Balance"

                        Globals.ThisAddIn.Application.ActiveSheet.Range("G" & CStr(TrlBalRowCount)).Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.Range("H" & CStr(TrlBalRowCount)).Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                    Catch ex As Exception
                    End Try

                    'Cumulative Balance
                    Try
                        ' Builds the running balance in a new column G. In R1C1 terms, RC[-2] is
                        ' column E (Debit) and RC[-1] is column F (Credit). G2 is the opening
                        ' row's Debit minus Credit. Each later row adds its own Debit minus Credit
                        ' to the row above. For example, G2 = 1000 and row 3 with Debit 0 and
                        ' Credit 1500 gives G3 = -500. ct is the used row count minus one, so the
                        ' last row (Closing Balance) gets no running value. With 10 used rows, the
                        ' fill stops at G9.
                        Dim ct As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        ct = ct - 1
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
                        ' Inserting at G with the format from the left opens a blank column for
                        ' CumTotal. Everything from the old column G onward shifts one column to
                        ' the right.
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CumTotal"

                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G3").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=R[-1]C+RC[-2]-RC[-1]"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G3").Select()
                        ' When ct is 3, G3 is already the last cell to fill, so AutoFill onto
                        ' itself is skipped.
                        If ct = 3 Then
                        Else
                            ' AutoFill copies G3's relative formula down the column, so each row
                            ' adds its own Debit minus Credit to the value in the row above it.
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G3:G" & CStr(ct) & ""))
                        End If

                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & CStr(ct) & "").Select()
                        Globals.ThisAddIn.Application.Selection.Copy
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                        ' Pasting values replaces the formulas, so the column moves and deletes
                        ' below cannot shift their references.
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)

                        Globals.ThisAddIn.Application.CutCopyMode = False

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.AutoFit
                    Catch ex As Exception
                    End Try

                    'Segre Ent Segre Out
                    Try
                        ' The two columns to the right of CumTotal are cut and inserted before C,
                        ' so they become C and D, and the old columns from C onward move two
                        ' places to the right.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("H:I").Select()
                        Globals.ThisAddIn.Application.Selection.Cut
                        '2023 Apr 25
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select

                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try

                    Try
                        ' Column D is deleted before C. Deleting C first would shift the next
                        ' column into D, and the wrong column would be removed.
                        If Chk_PrimaryGroup.Checked = False Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Delete
                        End If
                        If Chk_Parent.Checked = False Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete
                        End If
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try

                ' ShtArrangement records the finished ledger sheet here. The check after Le then
                ' finds the name already listed and adds nothing.
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
' The jumps for an empty export, a failed request and a ledger without rows land here, so the
' ledger still ends the progress bar; the active sheet name is recorded once.
Le:
                EndProgressBar()
                If Not ShtArrangement.Contains(Globals.ThisAddIn.Application.ActiveSheet.Name) Then ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)


            Next



            ' After the loop, these run only on whichever sheet is active.
            Try
                HormoniseColName()
            Catch ex As Exception
            End Try

            Try
                EmpRow()
            Catch ex As Exception
            End Try


            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
        End Try

        ' EndProgressBar runs once more after the outer Try, so it also runs when the outer Catch
        ' has swallowed an error from the loop.
        EndProgressBar()

    End Sub

End Class
