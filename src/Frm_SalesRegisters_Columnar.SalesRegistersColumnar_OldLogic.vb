' Requests the voucher lines of every ledger ticked in Chk_SelectLedger through
' GlobalVariable1.Response_TallyRequest and turns them into a sorted, formatted Excel sheet with a
' computed NetAmount column. For each ledger, the name is escaped into RequestXML and the XML
' reply is cleaned and parsed into parallel lists. Those lists fill DGV_LedVch_Summary with one
' row per voucher date. After the loop, the grid is pasted into a new sheet through the clipboard
' and reshaped. It is then queried back with a SELECT ... GROUP BY built from its own headers, and
' that result replaces the source sheet. State is shared through fields and globals such as
' Ledger, RequestXML, SheetFileName, GFName, gREQryStr and cDs. Most Excel steps act on whatever
' sheet is active, so the order of Add, Select and Delete calls decides which sheet each step
' changes.
Imports WINCER_PF
Imports System.Data.Odbc
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools
Imports T_CAAT.GlobalVariable1

Partial Public Class Frm_SalesRegisters_Columnar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Most steps sit in empty catches, so a failure lets the method carry on with partial results
    ''' rather than stop. The user sees a message only for no ticked ledger, no reply, an unreadable
    ''' ledger, or an empty query result.
    ''' </summary>
    Private Sub SalesRegistersColumnar_OldLogic()

        'Code Added on 25/04/2022 for T_CAAT Tallybridge Concept


        If Chk_SelectLedger.CheckedItems.Count = 0 Then
            MessageBox.Show("Please Enter/ Select a ledger name", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Try
            Dim str As String = Nothing
            ' RequestXML is cleared once here and then rebuilt from scratch for every ledger
            ' below, so each request carries only the current ledger's name.
            RequestXML = Nothing

            Try
                ' The progress display stays up across the ledger loop; EndProgressBar is called
                ' inside the loop after each scratch sheet is removed, and again on the error
                ' paths.
                STartProgressBar()
                processThread.Show("Extracting the Results...Please wait...")


                ' Each ticked item is fetched and parsed on its own. Its rows are appended to
                ' DGV_LedVch_Summary, which is not cleared in this method, so the grid ends up
                ' holding the rows of all ticked ledgers in tick order.
                For Each ItemChecked In Chk_SelectLedger.CheckedItems

                    ' Ledger is a shared field, not a local. After the escapes below it holds the
                    ' XML-ready form, and the readable name is recovered only through HtmlDecode
                    ' where cells and messages need it.
                    Ledger = ItemChecked.ToString
                    ' Each check below runs in turn, so every listed character found is rewritten.
                    If Ledger.Contains("&") = True Then
                        Try
                            ' Ledger is put as raw text inside the LEDGERNAME element. A bare "&",
                            ' "<" or ">" would make the request invalid XML.
                            Ledger = Ledger.Replace("&", "&amp;")
                        Catch ex As Exception

                        End Try
                    End If
                    ' Angle brackets are escaped for every name without a Contains check; Replace
                    ' simply leaves the text unchanged when neither character is present.
                    Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                    If Ledger.Contains("'") = True Then
                        ' An apostrophe leaves the name unchanged.
                        Try

                        Catch ex As Exception

                        End Try
                    End If
                    ' A double quote is dropped rather than escaped, so a name such as A"B is
                    ' requested as AB, and the grid's ledger column shows AB too.
                    If Ledger.Contains(Chr(34)) = True Then
                        Try
                            Ledger = Ledger.Replace(Chr(34), "")
                        Catch ex As Exception

                        End Try
                    End If
                    ' The accented replacements run after the & escape. Had they run first, the &
                    ' that opens each new reference such as &#194; would itself become &amp;, and
                    ' the name sent would no longer match the ledger.
                    If Ledger.Contains("Â") = True Then                        ' Â
                        Try
                            ' Accented letters are sent as decimal character references. "Â" is
                            ' code point 194, so it becomes "&#194;".
                            Ledger = Ledger.Replace("Â", "&#194;")               'Â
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
                        Try                                                   'Ẑ
                            Ledger = Ledger.Replace("Ẑ", "&#7824;")          'Ẑ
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

                    ' Any exception while building, sending or reworking the request lands in the
                    ' catch below, which reports no response but does not skip the ledger. The
                    ' empty-text check before the clipboard call is what stops processing of a
                    ' failed reply.
                    Try
                        'EXPLCATION                                                         
                        'DSPVCHDATE; VOUCHER DATE
                        'DSPVCHTYPE; VOUCHER TYPE                                           
                        'DSPEXPLVCHNUMBER; VOUCHER NUMBER                                   
                        'DSPVCHLEDACCOUNT; LEDGER NAME      
                        'DSPVCHDRAMT; DEBIT AMOUNT                                          
                        'DSPVCHCRAMT; CREDIT AMOUNT   

                        RequestXML = "<ENVELOPE>"
                        ' The header asks for a data export of the report named in ID. The static
                        ' variables pass the export format and the escaped ledger name the report
                        ' is run for.
                        RequestXML = RequestXML & "<HEADER>"
                        RequestXML = RequestXML & "<VERSION>1</VERSION>"
                        RequestXML = RequestXML & "<TALLYREQUEST>Export</TALLYREQUEST>"
                        RequestXML = RequestXML & "<TYPE>Data</TYPE>"
                        RequestXML = RequestXML & "<ID>Ledger Vouchers</ID>"
                        RequestXML = RequestXML & "</HEADER>"
                        RequestXML = RequestXML & "<BODY>"
                        RequestXML = RequestXML & "<DESC>"
                        RequestXML = RequestXML & "<STATICVARIABLES>"
                        RequestXML = RequestXML & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>"
                        RequestXML = RequestXML & "<LEDGERNAME>" & Ledger & "</LEDGERNAME>"
                        RequestXML = RequestXML & "</STATICVARIABLES>"
                        RequestXML = RequestXML & "<TDL>"
                        RequestXML = RequestXML & "<TDLMESSAGE>"
                        ' ISMODIFY makes this TDL block alter the existing report rather than
                        ' define a new one. Each ADD sets one report variable, including the date
                        ' range taken from the two date pickers.
                        RequestXML = RequestXML & "<REPORT NAME=" & Chr(34) & "Ledger Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">"
                        RequestXML = RequestXML & "<ADD> SET:ExplodeVNum :" & Chr(34) & "Yes" & Chr(34) & "</ADD>"
                        RequestXML = RequestXML & "<ADD> SET: ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>"
                        ' Day, month and year are joined without zero padding, so day 5 of month 4
                        ' gives 5/4/ followed by the year. The to-date on the next line uses the
                        ' same form.
                        RequestXML = RequestXML & "<ADD> SET: SVFROMDATE :" & Chr(34) & Ext_StrDate.Value.Day & "/" & Ext_StrDate.Value.Month & "/" & Ext_StrDate.Value.Year & Chr(34) & "</ADD>"
                        RequestXML = RequestXML & "<ADD> SET: SVTODATE :" & Chr(34) & Ext_EndDate.Value.Day & "/" & Ext_EndDate.Value.Month & "/" & Ext_EndDate.Value.Year & Chr(34) & "</ADD>"
                        RequestXML = RequestXML & "<ADD> SET:ExplodeNarrFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>"
                        RequestXML = RequestXML & "</REPORT>"
                        RequestXML = RequestXML & "</TDLMESSAGE>"
                        RequestXML = RequestXML & "</TDL>"
                        RequestXML = RequestXML & "</DESC>"
                        RequestXML = RequestXML & "</BODY>"
                        RequestXML = RequestXML & "</ENVELOPE>"


                        str = Nothing
                        ' It is called without arguments right after RequestXML is filled, and its
                        ' result is the raw reply text that every later step reworks.
                        str = GlobalVariable1.Response_TallyRequest()


                        If Ledger.Contains("&#194;") = True Then                                      'Â
                            Try
                                str = str.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") = True Then                                      'Ĉ
                            Try
                                str = str.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") = True Then                                      'Ê
                            Try
                                str = str.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") = True Then                                      'Ĝ
                            Try
                                str = str.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") = True Then                                      'Ĥ
                            Try
                                str = str.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") = True Then                                      'Î
                            Try
                                str = str.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") = True Then                                       'Ĵ
                            Try
                                str = str.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") = True Then                                       'Ô
                            Try
                                str = str.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") = True Then                                       'Ŝ
                            Try
                                str = str.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") = True Then                                       'Û
                            Try
                                str = str.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Û")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#372;") = True Then                                       'Ŵ
                            Try
                                str = str.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") = True Then                                       'Ŷ
                            Try
                                str = str.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") = True Then                                       'Ẑ
                            Try
                                str = str.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") = True Then                                       'â
                            Try
                                str = str.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") = True Then                                       'ĉ
                            Try
                                str = str.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") = True Then                                       'ê
                            Try
                                str = str.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") = True Then                                       'ĝ
                            Try
                                str = str.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") = True Then                                       'ĥ
                            Try
                                str = str.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") = True Then                                       'î
                            Try
                                str = str.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") = True Then                                       'ĵ
                            Try
                                str = str.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") = True Then                                       'ô
                            Try
                                str = str.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") = True Then                                       'ŝ
                            Try
                                str = str.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") = True Then                                       'û
                            Try
                                str = str.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "û")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#373;") = True Then                                       'ŵ
                            Try
                                str = str.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") = True Then                                       'ŷ
                            Try
                                str = str.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") = True Then                                       'ẑ
                            Try
                                str = str.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                str = str.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ' With no listed accented letter in the name, every ? in the reply is
                            ' deleted, so any field text ending in a question mark loses it.
                            str = str.Replace("?", "")
                        End If

                        ' An envelope with nothing inside means no lines came back for this
                        ' ledger. Continue For moves to the next ledger before a scratch sheet is
                        ' added or the grid is touched.
                        If str.Contains("<ENVELOPE></ENVELOPE>") = True Then
                            Continue For
                        End If

                        Try
                            GlobalVariable1.HttpReplace()
                        Catch ex As Exception

                        End Try

                    Catch ex As Exception
                        ' The failure is reported and the loop body carries on with whatever str
                        ' holds. If that is Nothing or empty, the check before the clipboard call
                        ' skips to the next ledger.
                        GlobalVariable1.EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        GlobalVariable1.EndProgressBar()
                    End Try

                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try
                    Dim s As String = Nothing

                    s = RTxt_XML1.Text
                    s = str
                    ' Clipboard.SetText throws on Nothing or an empty string, so such a response
                    ' moves on to the next ledger.
                    If String.IsNullOrEmpty(s) Then Continue For
                    Clipboard.SetText(s)

                    ' Worksheets.Add places the new sheet after the active one and makes it
                    ' active. That is why the later ActiveSheet.Delete removes this scratch sheet
                    ' and not the user's sheet.
                    Dim wsheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)


                    Try
                        Try
                            ' Carriage returns and line feeds become single spaces, so the tag
                            ' patterns below can match across what were line breaks; the six-space
                            ' pattern further down relies on the spacing that results.
                            s = s.Replace(vbCr, " ")
                        Catch ex As Exception

                        End Try
                        Try
                            s = s.Replace(vbLf, " ")
                        Catch ex As Exception

                        End Try

                        ' Each DSPVCHDATE element later yields one grid row, so removing the empty
                        ' ones keeps them from producing rows.
                        If s.Contains("<DSPVCHDATE></DSPVCHDATE>") = True Then
                            s = s.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                        End If

                        ' An empty VCHLEDNARREXPLOSION is added after every credit amount, so each
                        ' voucher carries a narration element.
                        If s.Contains("</DSPVCHCRAMT>") = True Then
                            s = s.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                        End If

                        ' Where a real narration element already followed the credit amount,
                        ' separated by exactly six spaces, the empty one just inserted is taken
                        ' out again. That leaves one narration element per voucher; any other
                        ' spacing leaves both in place.
                        If s.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") = True Then
                            s = s.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                        End If
                    Catch ex As Exception

                    End Try

                    ' From here str, not s, carries the reworked reply forward to the parsing
                    ' steps.
                    str = s

                    Try
                        str = str.Replace(Chr(34), "").Trim
                    Catch ex As Exception

                    End Try

                    Try
                        ' The clipboard copy of the reply is cleared here; the grid later puts its
                        ' own text on the clipboard for the paste into Excel.
                        System.Windows.Forms.Clipboard.Clear()
                    Catch ex As Exception

                    End Try

                    Try
                        ' DisplayAlerts is set False so Excel deletes the scratch sheet without
                        ' asking; nothing in this method switches it back on.
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Delete
                    Catch ex As Exception

                    End Try
                    GlobalVariable1.EndProgressBar()
                    ' Ledger still holds its escapes here, so the message can show "&amp;" or
                    ' "&#194;".
                    processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                    ' In VB, comparing a string with Nothing is also True for an empty string.
                    ' Exit Try here leaves the Try that wraps the whole For loop, so the remaining
                    ' ticked ledgers are not fetched and control goes straight to the
                    ' sheet-building code.
                    If str = Nothing Then
                        GlobalVariable1.EndProgressBar()
                        Exit Try
                    End If
                    Try
                        Dim input As String = str
                        ' Encoded line breaks and &quot; are removed before parsing, so they never
                        ' reach the cells.
                        Dim inputPattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                        Dim output As String = inputPattern.Replace(input, "")
                        str = output

                    Catch ex As Exception

                    End Try

                    Try
                        ' Chr(5) is a control character that XML 1.0 does not allow in text, so it
                        ' is stripped before XmlDocument parses the reply.
                        str = str.Replace(Chr(5), "")
                    Catch ex As Exception

                    End Try

                    Try
                        Dim doc As New XmlDocument

                        Try

                            ' The reply is parsed from memory first. If that throws, the text is
                            ' handed to GetNewXMLFile and the document is loaded from test_Db.XML
                            ' under pfFolderPath instead. If that load also fails, the outer catch
                            ' reports the ledger as unreadable.
                            doc.Load(New StringReader(str))

                        Catch ex As Exception
                            GetNewXMLFile(str)
                            doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                        End Try

                        Try
                            str = str.Replace("&amp:", "&")
                        Catch ex As Exception

                        End Try

                        Dim xmlnode As XmlNodeList
                        ' The absolute path /ENVELOPE matches only a root element of that name, so
                        ' this list holds one node or none; with none, no rows are added for the
                        ' ledger.
                        xmlnode = doc.DocumentElement.SelectNodes("/ENVELOPE")


                        ' The parallel lists each collect one field. A voucher's values must sit
                        ' at the same index in every list, which holds only while each voucher
                        ' supplies one element of every kind, in document order.
                        Dim Str_DSPVCHDATE As String = Nothing
                        Dim myarray_DSPVCHDATE As New ArrayList
                        Dim Str_DSPVCHLEDACCOUNT As String = Nothing
                        Dim myarray_DSPVCHLEDACCOUNT As New ArrayList
                        Dim Str_DSPVCHTYPE As String = Nothing
                        Dim myarray_DSPVCHTYPE As New ArrayList
                        Dim Str_DSPEXPLVCHNUMBER As String = Nothing
                        Dim myarray_DSPEXPLVCHNUMBER As New ArrayList
                        Dim Str_DSPVCHDRAMT As String = Nothing
                        Dim myarray_DSPVCHDRAMT As New ArrayList
                        Dim Str_DSPVCHCRAMT As String = Nothing
                        Dim myarray_DSPVCHCRAMT As New ArrayList
                        Dim Str_DSPVCHNARRATION As String = Nothing
                        Dim myarray_DSPVCHNARRATION As New ArrayList

                        For Each xmlnode1 As XmlNode In xmlnode

                            Dim node1 As XmlNodeList

                            Dim y As Int32 = Nothing
                            y = 0

                            node1 = xmlnode1.SelectNodes("DSPVCHDATE")
                            For Each xmlnode2 As XmlNode In node1
                                Try
                                    Str_DSPVCHDATE = xmlnode2.InnerText
                                    ' The date text is wrapped as CDate('...') in the grid. After
                                    ' pasting, column A is searched and both the CDate(' prefix
                                    ' and the ') suffix are removed, leaving the bare date text in
                                    ' each cell.
                                    Str_DSPVCHDATE = "CDate('" + Str_DSPVCHDATE + "')"
                                    myarray_DSPVCHDATE.Add(Str_DSPVCHDATE)
                                Catch ex As Exception

                                End Try

                            Next
                            Dim node2 As XmlNodeList

                            node2 = xmlnode1.SelectNodes("DSPVCHLEDACCOUNT")
                            For Each xmlnode3 As XmlNode In node2
                                Try
                                    Str_DSPVCHLEDACCOUNT = xmlnode3.InnerText
                                    myarray_DSPVCHLEDACCOUNT.Add(Str_DSPVCHLEDACCOUNT)
                                Catch ex As Exception

                                End Try

                            Next

                            Dim node3 As XmlNodeList
                            node3 = xmlnode1.SelectNodes("DSPVCHTYPE")
                            For Each xmlnode4 As XmlNode In node3
                                Try
                                    If xmlnode4.InnerText <> "" Then
                                        Str_DSPVCHTYPE = xmlnode4.InnerText
                                    Else
                                        ' An empty voucher type is stored as -, so these cells are
                                        ' never blank. This matters because rows with blanks in
                                        ' column D are deleted later.
                                        Str_DSPVCHTYPE = "-"
                                    End If
                                    myarray_DSPVCHTYPE.Add(Str_DSPVCHTYPE)
                                Catch ex As Exception

                                End Try

                            Next

                            Dim node4 As XmlNodeList
                            node4 = xmlnode1.SelectNodes("DSPEXPLVCHNUMBER")
                            For Each xmlnode5 As XmlNode In node4
                                Try
                                    If xmlnode5.InnerText <> "" Then
                                        Str_DSPEXPLVCHNUMBER = xmlnode5.InnerText
                                        ' The first six characters are cut, then the rest is
                                        ' trimmed and its last character dropped: a 10-character
                                        ' text abcdefghij becomes ghij and then ghi. Text shorter
                                        ' than six characters makes Remove throw, so nothing is
                                        ' added and this list becomes one shorter than the date
                                        ' list.
                                        Str_DSPEXPLVCHNUMBER = Str_DSPEXPLVCHNUMBER.Remove(0, 6) 'Remove Fiest <=> Character
                                        Str_DSPEXPLVCHNUMBER = Str_DSPEXPLVCHNUMBER.Trim.Remove(Str_DSPEXPLVCHNUMBER.Trim.Length - 1)
                                    Else
                                        Str_DSPEXPLVCHNUMBER = "-"
                                    End If
                                    myarray_DSPEXPLVCHNUMBER.Add(Str_DSPEXPLVCHNUMBER)
                                Catch ex As Exception

                                End Try

                            Next

                            Dim node5 As XmlNodeList
                            node5 = xmlnode1.SelectNodes("DSPVCHDRAMT")
                            For Each xmlnode6 As XmlNode In node5
                                Try
                                    Str_DSPVCHDRAMT = xmlnode6.InnerText
                                    ' Every minus sign is removed, so a debit written as -1500.00
                                    ' is stored as 1500.00. Credit amounts in the next list keep
                                    ' their text unchanged.
                                    Str_DSPVCHDRAMT = Str_DSPVCHDRAMT.Replace("-", "")
                                    myarray_DSPVCHDRAMT.Add(Str_DSPVCHDRAMT)
                                Catch ex As Exception

                                End Try

                            Next

                            Dim node6 As XmlNodeList
                            node6 = xmlnode1.SelectNodes("DSPVCHCRAMT")
                            For Each xmlnode7 As XmlNode In node6
                                Try
                                    Str_DSPVCHCRAMT = xmlnode7.InnerText
                                    myarray_DSPVCHCRAMT.Add(Str_DSPVCHCRAMT)
                                Catch ex As Exception

                                End Try

                            Next

                            ' One row is added per DSPVCHDATE node, and each cell takes the entry
                            ' at index i of its list. When a list is shorter, the index throws,
                            ' the catch swallows it, and that cell stays empty.
                            For i = 0 To node1.Count - 1
                                DGV_LedVch_Summary.Rows.Add()

                                Try
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = myarray_DSPVCHDATE(i)
                                Catch ex As Exception

                                End Try

                                Try
                                    ' Character references in the ledger name are turned back for
                                    ' the ledger column.
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = System.Net.WebUtility.HtmlDecode(Ledger)
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = myarray_DSPVCHLEDACCOUNT(i)
                                Catch ex As Exception

                                End Try


                                Try
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = myarray_DSPVCHTYPE(i)
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = myarray_DSPEXPLVCHNUMBER(i)
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = myarray_DSPVCHDRAMT(i)
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = myarray_DSPVCHCRAMT(i)
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(7).Value = myarray_DSPVCHNARRATION(i)
                                Catch ex As Exception

                                End Try

                            Next
                        Next

                    Catch ex As Exception
                        ' A parse or grid error for this ledger is shown with the readable name,
                        ' and the loop goes on to the next ticked ledger.
                        GlobalVariable1.EndProgressBar()
                        MessageBox.Show("Could not read the transactions of " & System.Net.WebUtility.HtmlDecode(Ledger) & ": " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try

                Next

            Catch ex As Exception

            End Try

            ' GFName is set here and passed to ListOfSheetNames through sh below; it is reset to
            ' LedVch_Extract before the query step.
            GFName = "Ledger_Voucher"
            ' No ledger produced a row, so no sheet is built, and screen updating is turned back
            ' on before leaving.
            If DGV_LedVch_Summary.RowCount = 0 Then
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            ' A fresh sheet is added after the active one and becomes active, so the ActiveSheet
            ' calls up to the query step target it.
            Dim wsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)

            Dim sh As String = GFName

            Try
                ' The name from ListOfSheetNames is kept in SheetFileName, which the final cleanup
                ' uses to delete a sheet by name. If renaming fails, the sheet keeps Excel's
                ' default name.
                SheetFileName = GlobalVariable1.ListOfSheetNames(sh)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception

            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            Dim h As Int32 = 0
            For h = 0 To DGV_LedVch_Summary.Columns.Count - 1
                ' Headers go to row 1. Excel cells are 1-based, hence h + 1 for grid column h.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, h + 1) = DGV_LedVch_Summary.Columns(h).HeaderText.ToString
            Next

            Dim xlSheet As Object
            Dim Optional1 As Object = System.Reflection.Missing.Value
            xlSheet = Globals.ThisAddIn.Application.ActiveSheet
            xlSheet.Range("A1", Optional1).EntireRow.Font.Bold = True
            ' Headers are left out of the copy because row 1 already holds them.
            ' GetClipboardContent yields tab-separated Unicode text for the selected cells, which
            ' Excel's Paste then splits into columns.
            DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_LedVch_Summary.SelectAll()
            Dim gg As String = DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText)
            Clipboard.SetText(gg, TextDataFormat.UnicodeText)

            ' The target starts at A2 and ends at the column that ConvertToLetter gives for the
            ' grid's column count, on row RowCount + 1, so 50 grid rows fill rows 2 to 51.
            xlSheet.Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, Optional1).Select()
            xlSheet.Paste()

            System.Windows.Forms.Clipboard.Clear()

            xlSheet = Nothing
            releaseObject1(xlSheet)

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
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Dim colindex As Object
            ' After autofit, any column wider than 80 is capped at 80 and set to wrap, so long
            ' text stays readable without stretching the sheet.
            For colindex = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colindex + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colindex + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colindex + 1).select
            Next

            GlobalVariable1.FreezeHeaderRow()

            If DGV_LedVch_Summary.RowCount = 0 Then
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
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
            ' Removing the wrapper in Excel rather than in the grid turns each cell such as
            ' CDate('x') back into just x.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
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
                Globals.ThisAddIn.Application.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                ' SpecialCells throws when column D has no blank cell, so the catch is the normal
                ' path when every row has a value; otherwise each row with a blank in D is
                ' removed.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete  'Added on 25/05/2022
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                ' The fallback XML file under pfFolderPath is deleted once the sheet is built, so
                ' it is not left behind for a later run.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try


        Try
            EndProgressBar()
            TL_DeleteColumn() 'Added on 16/06/2022
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                ' Find looks for a whole-cell match of Narration in row 1. When there is none it
                ' returns Nothing, Select then throws, and the catch leaves all columns in place.
                ' REMOVEALPHA's result on the found address is used as the column reference.
                Globals.ThisAddIn.Application.Selection.Find(What:="Narration",
                After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole,
                SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False,
                SearchFormat:=False).Select
                Dim str As String = Globals.ThisAddIn.Application.Selection.Address
                str = REMOVEALPHA(str)
                Globals.ThisAddIn.Application.ActiveSheet.Columns(str & ":" & str).EntireColumn.Delete
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

        Try
            GlobalVariable1.HormoniseColName()
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        EndProgressBar()

        Del_EmpCol()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select

        Dim str1 As String = Nothing
        Dim ResultShtName As String = ""
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
            ' The VchNumber column is set to General so its values show without a number format
            ' picked up earlier. If the header is missing, only A1 is selected.
            Globals.ThisAddIn.Application.Selection.Find(What:="VchNumber",
            After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole,
            SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False,
            SearchFormat:=False).Select
            str1 = Globals.ThisAddIn.Application.Selection.Address
            str1 = REMOVEALPHA(str1)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(str1 & ":" & str1).Select
            Globals.ThisAddIn.Application.Selection.NumberFormat = "General"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        End Try
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            GlobalVariable1.STartProgressBar()

            ' Sheet_Name becomes the table in the query; written as [name$], it addresses the
            ' whole worksheet as a table for Excel's SQL drivers.
            Dim Sheet_Name As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim fstr As String = ""
            Dim str_Group_By As String = ""
            Try
                ' Headers are read from row 1 across the used columns. A blank header gives
                ' Nothing, the dot replace on it throws and is ignored, and an empty [] name is
                ' still written.
                For i = 1 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    Dim st_Col As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value
                    Try
                        ' Dots in a header are written as # in the query, matching the # that the
                        ' result sheet's header row later turns back into a dot.
                        st_Col = st_Col.Replace(".", "#")
                    Catch ex As Exception

                    End Try
                    ' Every column becomes a First(...) field and also a GROUP BY key. For a sheet
                    ' S with headers Date and Amt., the lists read First([S$].[Date]) as
                    ' [Date],First([S$].[Amt#]) as [Amt#] and [S$].[Date],[S$].[Amt#], each
                    ' trimmed of its trailing comma.
                    fstr = fstr & "First([" & Sheet_Name & "$].[" & st_Col & "]) as [" & st_Col & "],"
                    str_Group_By = str_Group_By & "[" & Sheet_Name & "$].[" & st_Col & "],"
                Next
                fstr = fstr.TrimEnd(",")
                str_Group_By = str_Group_By.TrimEnd(",")

            Catch ex As Exception

            End Try

            GFName = "LedVch_Extract"

            ' Grouping on all columns merges rows that are identical in every column into one, and
            ' First picks that shared value, so the result holds each distinct row once.
            Dim strQuery As String = ("SELECT " & fstr & " FROM [" & Sheet_Name & "$] Group By " & str_Group_By) & ""   'Group By is used to remove the duplicate ledger name.
            ' gREQryStr and GlobalVariable1.s are both set before FrmResultsEarlyBinding, which is
            ' called without arguments, runs.
            gREQryStr = strQuery

            GlobalVariable1.s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

            Dim frmnav As New FrmNavigate

            With frmnav
                ' A False result ends the method at once, leaving the combined sheet and the alert
                ' settings as they are. Otherwise cDs.Tables(0) is read for its row count.
                If FrmResultsEarlyBinding() = False Then
                    Exit Sub
                End If
                If cDs.Tables(0).Rows.Count = 0 Then
                    EndProgressBar()
                    MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False

                ' LoadClassify runs before ExportToExcel on the same form instance, and the sheet
                ' active afterwards is taken as the result sheet.
                .LoadClassify()
                .ExportToExcel()
                ResultShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

            End With

            Try
                ' The source sheet is deleted and the result sheet takes its name, so later steps
                ' that use Sheet_Name or the active sheet reach the query result.
                Globals.ThisAddIn.Application.Sheets(Sheet_Name).Delete
                Globals.ThisAddIn.Application.Sheets(ResultShtName).Select
                Globals.ThisAddIn.Application.ActiveSheet.Name = Sheet_Name

                Globals.ThisAddIn.Application.Columns("E:F").Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Globals.ThisAddIn.Application.Range("A1").Select
                Globals.ThisAddIn.Application.Rows("1:1").Select
                Try
                    ' Only row 1 is searched, so a # inside data cells is kept while the header
                    ' names get their dots back.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#", Replacement:=".", LookAt:=XlLookAt.xlPart,
                        SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                        ReplaceFormat:=False)
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.Range("A1").Select

            Catch ex As Exception

            End Try

            Try
                ' The VchNumber formatting is repeated here because the result sheet has replaced
                ' the sheet formatted earlier.
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                Globals.ThisAddIn.Application.Selection.Find(What:="VchNumber",
                After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole,
                SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False,
                SearchFormat:=False).Select
                Dim str2 As String = Globals.ThisAddIn.Application.Selection.Address
                str2 = REMOVEALPHA(str2)
                Globals.ThisAddIn.Application.ActiveSheet.Columns(str2 & ":" & str2).Select
                Globals.ThisAddIn.Application.Selection.NumberFormat = "General"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            End Try

            EndProgressBar()

        Catch ex As Exception

        End Try

        Dim Sheet_Name1 As String
        Sheet_Name1 = Globals.ThisAddIn.Application.ActiveSheet.Name

        Try
            Dim SheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' UsedRange.Rows.Count serves as the last row number, which is right while the used
            ' range starts at row 1. With 120 rows the keys cover A2:A120, D2:D120 and E2:E120, in
            ' that order of priority.
            Dim XL_LastRow_AllCol As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).Sort.SortFields.Clear
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A" & XL_LastRow_AllCol), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D" & XL_LastRow_AllCol), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E" & XL_LastRow_AllCol), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).Sort
                ' The sort range spans every column up to XFD, the last column Excel allows, and
                ' Header = xlYes keeps row 1 in place.
                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD" & XL_LastRow_AllCol))
                .Header = XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = XlSortOrientation.xlSortColumns
                .SortMethod = XlSortMethod.xlPinYin
                .Apply()

            End With

        Catch ex As Exception

        End Try

        Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Try
                ' Cutting D:G and inserting it at C moves those four columns to the left of C: a
                ' sheet ordered a,b,c,d,e,f,g becomes a,b,d,e,f,g,c.
                Globals.ThisAddIn.Application.Columns("D:G").Select
                Globals.ThisAddIn.Application.Selection.Cut
                Globals.ThisAddIn.Application.Columns("C:C").select
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)
                Globals.ThisAddIn.Application.Range("A2").select
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
        Try

            Dim sheetname1 As String = Nothing


            ' Sheet_Name1 was read from the active sheet right after the query step, so the
            ' Narration search runs on that sheet even if another sheet was activated in between.
            Globals.ThisAddIn.Application.Sheets(Sheet_Name1).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
            Globals.ThisAddIn.Application.Selection.Find(What:="Narration",
After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole,
SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False,
SearchFormat:=False).Select
            Dim tr1 As String = Globals.ThisAddIn.Application.Selection.Address
            tr1 = REMOVEALPHA(tr1)
            Globals.ThisAddIn.Application.ActiveSheet.Columns(tr1 & ":" & tr1).EntireColumn.Delete
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select
        ' The selection runs from column H to where End(xlToRight) stops, and all of those columns
        ' are deleted, pulling anything beyond them left.
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
        Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select
        ' Column G is moved to C, pushing the old C onward one place: a,b,c,d,e,f,g becomes
        ' a,b,g,c,d,e,f.
        Globals.ThisAddIn.Application.Selection.Cut
        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Globals.ThisAddIn.Application.Selection.AutoFilter()

        Globals.ThisAddIn.Application.Columns.AutoFit

        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
        EndProgressBar()

        Try
            Dim GtotalRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("H1").Select
            ' NetAmount in H is G minus F for each row, so 500 in F and 1200 in G give 700.
            ' AutoFill copies the relative formula down to the last used row.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-1]-RC[-2]"
            Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("H2:H" & GtotalRow))

            Globals.ThisAddIn.Application.ActiveSheet.Range("H2:H" & GtotalRow).Select

            ' Pasting H over itself as values replaces the formulas with their numbers, so later
            ' column moves or deletions cannot change them.
            Globals.ThisAddIn.Application.Selection.Copy
            Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False _
            , Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False


            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.AutoFit
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

            ' Each AutoFilter call with no arguments toggles the filter. The pair therefore leaves
            ' its on or off state as it was, while rebuilding it over the current columns,
            ' including H.
            Globals.ThisAddIn.Application.Selection.AutoFilter
            Globals.ThisAddIn.Application.Selection.AutoFilter

        Catch ex As Exception

        End Try

        Try
            ' SalesRegisterColumnarMacro runs on the finished sheet; any error in it is ignored,
            ' and the cleanup below still runs.
            SalesRegisterColumnarMacro()
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The sheets named by PSheetName and SheetFileName are deleted with alerts off. If
            ' either is missing, the rest of this block, including the comma style from column E
            ' rightwards, is skipped.
            Globals.ThisAddIn.Application.Sheets(PSheetName).Delete
            Globals.ThisAddIn.Application.Sheets(SheetFileName).Delete
            Globals.ThisAddIn.Application.Sheets(ResultShtName).Select
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select

            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception

        End Try


    End Sub

End Class
