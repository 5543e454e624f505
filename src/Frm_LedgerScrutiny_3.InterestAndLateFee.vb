' For each ledger name in Ary_InterestLateFeeLedgers, builds an XML export request for that
' ledger's vouchers between the two picker dates, gets the reply from Response_TallyRequest,
' cleans the text and parses its vouchers into rows of DGV_DisplayExt. Rows from all ledgers build
' up in the one grid, and the amount columns are then cut down to digits and dots. The grid is
' copied through the clipboard onto a new worksheet, which is then named, formatted and frozen at
' its header row. Form-level fields carry state between these steps: Ledger and RequestXML per
' request, SheetFileName for the sheet, and SheetAdded to decide how a failure ends.
Imports System.Xml
Imports system.IO
Imports System.Data.SqlClient
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Linq
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions
Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fetches the vouchers of each ledger in Ary_InterestLateFeeLedgers for the picker date range.
    ''' It fills DGV_DisplayExt with one row per ledger line: date, ledger name, voucher type,
    ''' voucher number, then two amount columns. It then copies the grid onto a new worksheet placed
    ''' after the active one.
    ''' </summary>
    Private Sub InterestAndLateFee()
        ' Screen updating and alerts stay off for the whole run. The outer Catch sets both back to
        ' True, and the connection-error path below sets back only ScreenUpdating.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' With alerts off, Excel shows no prompts while the new sheet is added, renamed and
        ' cleared.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The grid must be unbound before Rows.Clear, because clearing rows of a bound
        ' DataGridView throws.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()
        ' SheetAdded becomes True only once the data sheet exists. The outer Catch reads it to
        ' choose between returning at once and going on to the EmpRow and AutoFilter steps.
        Dim SheetAdded As Boolean = False
        Try
            ' The progress bar started here is ended with EndProgressBar at several points,
            ' including once after each ledger's reply and again before a sheet is built.
            StartProgressBar1()
            Dim xmlRes As String = Nothing
            ' RequestXML is a form-level field. It is cleared once here and then rebuilt from
            ' scratch for every ledger in the loop.
            RequestXML = Nothing
            ' Rows from every ledger in the list build up in one grid and end up on one sheet.
            For Each Item In Ary_InterestLateFeeLedgers
                ' Ledger is a form-level field, not a local, so after the loop it still holds the
                ' last name in its escaped form. The per-ledger error message uses Item.ToString
                ' instead, which is the unescaped name.
                Ledger = Item.ToString
                ' The name goes into an XML string, so reserved and accented characters are
                ' rewritten first. Each check below runs in turn, so every listed character found
                ' in the name is rewritten.
                If (Ledger.Contains("&")) Then
                    Try
                        ' The ampersand is handled first on purpose. Every later replacement
                        ' produces an entity that starts with "&", and if "&" were rewritten
                        ' afterwards those entities would be escaped a second time. For example,
                        ' "&#194;" would turn into "&amp;#194;".
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("""")) Then
                    Try
                        ' Double quotes are dropped because the name is wrapped in quotes inside
                        ' CHILDOF below.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try
                End If
                ' Each accented letter becomes its decimal character reference, the number being
                ' the letter's Unicode code point. For example, a name "Âbc" is sent as
                ' "&#194;bc", and the XML parser on the other side reads it back as the letter.
                If (Ledger.Contains("Â")) Then
                    Try
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception

                    End Try
                End If
                ' The checks are independent If blocks, not an ElseIf chain. A name with both Â
                ' and Ĉ therefore has both rewritten, to "&#194;" and "&#264;" in turn.
                If (Ledger.Contains("Ĉ")) Then
                    Try
                        Ledger = Ledger.Replace("Ĉ", "&#264;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ê")) Then
                    Try
                        Ledger = Ledger.Replace("Ê", "&#202;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ĝ")) Then
                    Try
                        Ledger = Ledger.Replace("Ĝ", "&#284;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ĥ")) Then
                    Try
                        Ledger = Ledger.Replace("Ĥ", "&#292;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Î")) Then
                    Try
                        Ledger = Ledger.Replace("Î", "&#206;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ĵ")) Then
                    Try
                        Ledger = Ledger.Replace("Ĵ", "&#308;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ô")) Then
                    Try
                        Ledger = Ledger.Replace("Ô", "&#212;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ŝ")) Then
                    Try
                        Ledger = Ledger.Replace("Ŝ", "&#348;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Û")) Then
                    Try
                        Ledger = Ledger.Replace("Û", "&#219;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ŵ")) Then
                    Try
                        Ledger = Ledger.Replace("Ŵ", "&#372;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ŷ")) Then
                    Try
                        Ledger = Ledger.Replace("Ŷ", "&#374;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ẑ")) Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception

                    End Try
                End If
                ' The small letters follow the same pattern as the capitals. For the Latin-1
                ' letters the small form is 32 above the capital, so Â is 194 and â is 226. For
                ' the letters after that range it is 1 above, so Ĉ is 264 and ĉ is 265.
                If (Ledger.Contains("â")) Then
                    Try
                        Ledger = Ledger.Replace("â", "&#226;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ĉ")) Then
                    Try
                        Ledger = Ledger.Replace("ĉ", "&#265;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ê")) Then
                    Try
                        Ledger = Ledger.Replace("ê", "&#234;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ĝ")) Then
                    Try
                        Ledger = Ledger.Replace("ĝ", "&#285;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ĥ")) Then
                    Try
                        Ledger = Ledger.Replace("ĥ", "&#293;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("î")) Then
                    Try
                        Ledger = Ledger.Replace("î", "&#238;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ĵ")) Then
                    Try
                        Ledger = Ledger.Replace("ĵ", "&#309;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ô")) Then
                    Try
                        Ledger = Ledger.Replace("ô", "&#244;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ŝ")) Then
                    Try
                        Ledger = Ledger.Replace("ŝ", "&#349;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("û")) Then
                    Try
                        Ledger = Ledger.Replace("û", "&#251;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ŵ")) Then
                    Try
                        Ledger = Ledger.Replace("ŵ", "&#373;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ŷ")) Then
                    Try
                        Ledger = Ledger.Replace("ŷ", "&#375;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ẑ")) Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception

                    End Try
                Else
                    ' This Else pairs only with the last check, for ẑ. It leaves the name as it is
                    ' and does not undo any replacement made by the earlier blocks.
                    Ledger = Ledger
                End If
                ' Angle brackets are escaped after the ampersand pass, so the "&lt;" and "&gt;"
                ' made here keep their leading "&" unchanged. A name such as "A<B" is sent as
                ' "A&lt;B".
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                ' Everything from building the request through HttpReplace is inside this Try. Any
                ' exception here ends the whole method with the connection message, so the ledgers
                ' still left in the list are not fetched.
                Try
                    ' The dates are sent as day/month/year without zero padding. For example, day
                    ' 5 of month 4 goes out as "5/4/" followed by the year. EXPLODEFLAG asks for
                    ' each voucher's entry lists so the loops below have lines to read.
                    RequestXML = "<ENVELOPE>" & _
                    "<HEADER>" & _
                    "<VERSION>1</VERSION>" & _
                    "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                    "<TYPE>Collection</TYPE>" & _
                    "<ID>Vouchers of Party</ID>" & _
                    "</HEADER>" & _
                    "<BODY>" & _
                    "<DESC>" & _
         "<STATICVARIABLES>" & _
         "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & _
         "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
         "<SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE>" & _
         "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE>" & _
         "</STATICVARIABLES>" & _
                    "<TDL>" & _
                    "<TDLMESSAGE>" & _
                    "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" & _
                    "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
                    "<CHILDOF>""" & Ledger & """</CHILDOF>" & _
                    "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
                    "</COLLECTION>" & _
                    "</TDLMESSAGE>" & _
                    "</TDL>" & _
                    "</DESC>" & _
                    "</BODY>" & _
                    "</ENVELOPE>"
                    ' xmlRes is cleared first so that a value left over from the previous ledger
                    ' cannot remain if the call below throws before it assigns.
                    xmlRes = Nothing
                    ' RequestXML was assigned just above, and this call takes no arguments. The
                    ' reply string it returns is the only input that the cleaning and parsing
                    ' steps below work on.
                    xmlRes = Response_TallyRequest()
                    Try
                        ' When the ledger name was sent with an escaped accented letter, every "?"
                        ' and every U+FFFD replacement character in the whole response becomes
                        ' that one letter. This is not limited to the ledger name, so narration
                        ' and party names change too.
                        If (Ledger.Contains("&#194;")) Then
                            ' Replace with a missing search text returns the string unchanged, so
                            ' these calls do nothing when the reply has no "?". A Nothing reply
                            ' would throw here, and the surrounding empty Catch keeps xmlRes as
                            ' Nothing.
                            Try
                                xmlRes = xmlRes.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                ' This second search text is the Unicode replacement character.
                                ' Both it and a plain "?" are mapped to the same letter, so either
                                ' form in the reply comes back as that letter.
                                xmlRes = xmlRes.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#264;")) Then
                            ' Only the first branch whose entity appears in the escaped name runs.
                            ' For example, with a name holding both Ê and ô, "&#202;" is tested
                            ' before "&#244;", so every "?" in the reply becomes Ê and none
                            ' becomes ô.
                            Try
                                xmlRes = xmlRes.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#202;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#284;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#292;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#206;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#308;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#212;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#348;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#219;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#372;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#374;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#7824;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#226;")) Then
                            ' The small-letter branches come after all the capitals. A name
                            ' holding both Ŝ and â therefore takes the Ŝ branch, because "&#348;"
                            ' is tested first.
                            Try
                                xmlRes = xmlRes.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#265;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#234;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#285;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#293;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#238;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#309;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#244;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#349;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#251;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#373;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#375;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#7825;")) Then
                            Try
                                xmlRes = xmlRes.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                xmlRes = xmlRes.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ' With no escaped letter in the name, every "?" in the response is
                            ' removed, including any in narration or reference text.
                            xmlRes = xmlRes.Replace("?", "")
                        End If
                    Catch ex As Exception

                    End Try
                    ' xmlRes is a local variable, so HttpReplace neither reads nor changes it. It
                    ' is called here inside the request Try and again just after it, and any
                    ' exception from either call is ignored.
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' On a failed request the progress bar is ended and the user is told before
                    ' the method returns. Rows already added for earlier ledgers stay only in the
                    ' grid, because no sheet has been added yet.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                ' The progress bar is ended after each ledger's reply, and a per-ledger status
                ' line takes its place. That line shows the escaped name, so "R&D" appears as
                ' "R&amp;D".
                EndProgressBar()
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' Comparing a String with Nothing in VB is also True for "". An empty response
                ' therefore skips this ledger, and the run moves on to the next one in the list.
                If (xmlRes = Nothing) Then
                    ' The progress bar is ended once more before skipping, so an empty reply
                    ' leaves no bar running while the loop moves on.
                    EndProgressBar()
                    Continue For
                End If
                Try
                    Dim inputString As String = xmlRes
                    Dim outputString As String
                    ' Encoded line breaks and &quot; entities are removed before parsing.
                    ' Narration keeps its text but loses line breaks and quote marks.
                    Dim regex1 As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)

                    ' The alternation tries "&#13;&#10;" before the single forms, so a CR LF pair
                    ' is removed as one match. For example, "Line1&#13;&#10;Line2" becomes
                    ' "Line1Line2".
                    outputString = regex1.Replace(inputString, "")
                    xmlRes = outputString
                Catch ex As Exception

                End Try
                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow, and Load would
                    ' reject the document. It is replaced by a space instead.
                    xmlRes = xmlRes.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try
                ' A failure anywhere in loading or reading this reply shows a message naming the
                ' ledger and moves on to the next one. Rows already added for this ledger's
                ' earlier vouchers stay in the grid.
                Try
                    Dim Document As New XmlDocument
                    ' No resolver is set, so loading never fetches an external DTD or entity.
                    Document.XmlResolver = Nothing
                    Try
                        Document.Load(New StringReader(xmlRes))
                    Catch ex As Exception
                        ' If the string does not parse, the fallback reads test_Db.XML under
                        ' pfFolderPath. That file is deleted again after the sheet is built.
                        GetNewXMLFile(xmlRes)
                        ' The fallback loads from a fixed path under pfFolderPath after
                        ' GetNewXMLFile is handed the reply. If this second load also throws, the
                        ' exception reaches the per-ledger Catch and the ledger's rows are
                        ' skipped.
                        Document.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    Dim xnl As XmlNodeList

                    ' The path is absolute, so only VOUCHER elements under exactly this chain of
                    ' ENVELOPE, BODY, DATA and COLLECTION are read. A reply shaped any other way
                    ' gives an empty list and no rows for the ledger, with no message.
                    xnl = Document.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each xn As XmlNode In xnl
                        Dim Dat As String = ""
                        Dim Vo_Type As String = ""
                        Dim Vo_Number As String = ""
                        ' Vo_Date starts as Nothing, so a voucher with no DATE leaves the date
                        ' column of its rows empty, while type and number also stay as empty
                        ' strings.
                        Dim Vo_Date As String = Nothing
                        Try
                            ' SelectSingleNode returns Nothing when a child is missing, and
                            ' InnerText then throws. A missing DATE also leaves type and number
                            ' empty, because the later reads are skipped.
                            Dat = xn.SelectSingleNode("DATE").InnerText
                            Vo_Type = xn.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Vo_Number = xn.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            ' An empty or missing DATE skips the date step entirely, so the Catch
                            ' below is not reached for that case.
                            If (Dat IsNot Nothing AndAlso Dat <> "") Then
                                ' DATE is read as yyyymmdd: characters 0-3 are the year, 4-5 the
                                ' month, 6-7 the day. CDate only checks that the parts form a real
                                ' date, and its result is replaced on the next line. The Catch
                                ' builds the same "day month-name year" text when that check
                                ' fails.
                                Vo_Date = CDate(Dat.Substring(6, 2) & "/" & Dat.Substring(4, 2) & "/" & Dat.Substring(0, 4))
                                Vo_Date = Dat.Substring(6, 2) & " " & getMonthName(Dat.Substring(4, 2)) & " " & Dat.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' This Catch repeats the same Substring calls. A DATE shorter than 8
                            ' characters throws again here, and that exception goes to the
                            ' per-ledger Catch, so the rest of that ledger's vouchers are not
                            ' read.
                            Vo_Date = Dat.Substring(6, 2) & " " & getMonthName(Dat.Substring(4, 2)) & " " & Dat.Substring(0, 4)
                        End Try
                        Try
                        ' Setting ColumnCount before the first Rows.Add is needed, because a
                        ' DataGridView with no columns throws when a row is added. Setting it
                        ' again to 6 on later vouchers leaves the existing columns as they are.
                        DGV_DisplayExt.Refresh()
                        ' Six columns: 0 date, 1 ledger name, 2 voucher type, 3 voucher number.
                        ' Column 4 takes amounts that carry a minus sign and column 5 all other
                        ' amounts.
                        DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception

                        End Try
                        ' This row belongs to the voucher itself. The first ledger entry found
                        ' fills its name and amount columns.
                        DGV_DisplayExt.Rows.Add()
                        ' Every cell write addresses the last row as RowCount - 1. Because of
                        ' this, each Rows.Add must come before the writes for its own ledger line.
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Vo_Date
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vo_Type
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vo_Number

                        ' Only direct LEDGERENTRIES.LIST children of the voucher are read here.
                        ' Nested entries are picked up by the later inventory path.
                        Dim xnl_L As XmlNodeList = xn.SelectNodes("LEDGERENTRIES.LIST")
                        Dim I As Integer = 0
                        For Each xn_L As XmlNode In xnl_L
                            If (I = 0) Then
                                Dim LedgerName As String = ""
                                Dim LedgerAmount As String = ""
                                Try
                                    ' If LEDGERNAME is missing, both values stay empty. If only
                                    ' AMOUNT is missing, the name is kept and the amount stays
                                    ' empty. An empty amount has no "-" and lands in column 5 as
                                    ' an empty string.
                                    LedgerName = xn_L.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerAmount = xn_L.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                ' An AMOUNT holding "=" keeps only the text between the first and
                                ' second "=". For example, "X = -₹ 150.00" leaves " 150.00" in
                                ' column 4.
                                If (LedgerAmount.Contains("-")) Then
                                    If (LedgerAmount.Contains("=")) Then
                                        Dim splt() As String = LedgerAmount.Split("=")
                                        ' Splitting on "=" and taking element 1 keeps only the
                                        ' text after the first "=". A "-₹ " with a space after the
                                        ' sign is removed here, and any other leftover characters
                                        ' are removed by the cleanup pass.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = splt(1).Replace("-₹ ", "")
                                    Else
                                        ' Only the sign is removed here. Column 4 holds
                                        ' magnitudes, and the sign is already shown by the column
                                        ' choice.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                    End If
                                Else
                                    If (LedgerAmount.Contains("=")) Then
                                        Dim splt() As String = LedgerAmount.Split("=")
                                        ' The currency mark is only stripped when it has a space
                                        ' on both sides. Any other leftover characters are removed
                                        ' by the cleanup loop after all ledgers are read.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = splt(1).Replace(" ₹ ", "")
                                    Else
                                        ' A positive amount without "=" is copied unchanged. Any
                                        ' text around the number is left for the cleanup pass
                                        ' after all ledgers are read.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                    End If

                                End If
                            Else
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception

                                End Try
                                ' Each line after the first gets its own new row. The row repeats
                                ' the voucher's date, type and number, so every row can be read on
                                ' its own once it is on the sheet.
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Vo_Date
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vo_Type
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vo_Number

                                Dim LedgerName As String = ""
                                Dim LedgerAmount As String = ""
                                Try
                                    LedgerName = xn_L.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerAmount = xn_L.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                If (LedgerAmount.Contains("-")) Then
                                    If (LedgerAmount.Contains("=")) Then
                                        Dim splt() As String = LedgerAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = splt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                    End If
                                Else
                                    If (LedgerAmount.Contains("=")) Then
                                        Dim splt() As String = LedgerAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = splt(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                    End If
                                End If
                            End If
                            I = I + 1
                        Next

                        Try
                            ' Vouchers that report their lines under ALLLEDGERENTRIES.LIST are
                            ' read here, in the same way as LEDGERENTRIES.LIST.
                            Dim xnl_AL As XmlNodeList = xn.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each xn_L As XmlNode In xnl_AL
                                If (I = 0) Then
                                    Dim LedgerName As String = ""
                                    Dim LedgerAmount As String = ""
                                    Try
                                        LedgerName = xn_L.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerAmount = xn_L.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    If (LedgerAmount.Contains("-")) Then
                                        If (LedgerAmount.Contains("=")) Then
                                            Dim splt() As String = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = splt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If (LedgerAmount.Contains("=")) Then
                                            Dim splt() As String = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = splt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Vo_Date
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vo_Type
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vo_Number

                                    Dim LedgerName As String = ""
                                    Dim LedgerAmount As String = ""
                                    Try
                                        LedgerName = xn_L.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerAmount = xn_L.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    If (LedgerAmount.Contains("-")) Then
                                        If (LedgerAmount.Contains("=")) Then
                                            Dim splt() As String = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = splt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If (LedgerAmount.Contains("=")) Then
                                            Dim splt() As String = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = splt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If
                                    End If
                                End If
                                I = I + 1
                            Next
                        Catch ex As Exception

                        End Try
                        ' This path goes one level deeper: each inventory entry's accounting lines
                        ' are read with the same rules, and their rows follow any rows from the
                        ' two lists above.
                        Try
                            ' Ledger lines nested under inventory entries are read too, so item
                            ' vouchers still show their accounting side.
                            Dim xnl_AI As XmlNodeList = xn.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each xn_L As XmlNode In xnl_AI
                                If (I = 0) Then
                                    Dim LedgerName As String = ""
                                    Dim LedgerAmount As String = ""
                                    Try
                                        LedgerName = xn_L.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerAmount = xn_L.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    If (LedgerAmount.Contains("-")) Then
                                        If (LedgerAmount.Contains("=")) Then
                                            Dim splt() As String = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = splt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If (LedgerAmount.Contains("=")) Then
                                            Dim splt() As String = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = splt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Vo_Date
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vo_Type
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vo_Number

                                    Dim LedgerName As String = ""
                                    Dim LedgerAmount As String = ""
                                    Try
                                        LedgerName = xn_L.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerAmount = xn_L.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    If (LedgerAmount.Contains("-")) Then
                                        If (LedgerAmount.Contains("=")) Then
                                            Dim splt() As String = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = splt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If (LedgerAmount.Contains("=")) Then
                                            Dim splt() As String = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = splt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If
                                    End If
                                End If
                                I = I + 1
                            Next
                        Catch ex As Exception

                        End Try
                    Next

                Catch ex As Exception
                    ' The message uses Item.ToString, the name as it came from the list, not the
                    ' escaped Ledger, so the user sees the name in its readable form.
                    MessageBox.Show("Error in reading " & Item.ToString & " transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            Next
            ' A single exception in this pass ends it for all remaining rows, and those rows keep
            ' their amounts as they were.
            Try
                ' Strips every character except digits and "." from both amount columns. For
                ' example, "1,234.50 Dr" becomes "1234.50", so thousands separators, currency
                ' marks, letters and spaces all go.
                For i As Integer = 0 To DGV_DisplayExt.Rows.Count - 1 Step +1
                    If DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing Then
                        ' The minus sign is taken off first. The character filter below would
                        ' remove it anyway, since "-" is neither a digit nor ".".
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        ' The cell's Object value is converted to a String here without an
                        ' explicit cast.
                        Dim Str_Dr As String = DGV_DisplayExt.Rows(i).Cells(4).Value
                        ' A VB comparison with Nothing is also True for "", so empty cells are
                        ' left as they are.
                        If (Str_Dr <> Nothing) Then
                            ' The For Each walks the string as it was when the loop began, even
                            ' though Str_Dr is reassigned inside it. Replace removes every copy of
                            ' a character at once, so later copies of the same character find
                            ' nothing left to remove. For example, "₹ 1,200.00" ends as "1200.00".
                            For Each c As Char In Str_Dr
                                Select Case c
                                    Case "0"c To "9"c, "."c
                                    Case Else
                                        Str_Dr = Str_Dr.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(4).Value = Str_Dr
                    End If
                    If DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing Then
                        ' Column 5 gets the same character filter as column 4 but no separate "-"
                        ' step. Negative amounts were already routed to column 4, so this column
                        ' holds no minus sign after the filter.
                        Dim Str_Dr As String = DGV_DisplayExt.Rows(i).Cells(5).Value
                        If (Str_Dr <> Nothing) Then
                            For Each c As Char In Str_Dr
                                Select Case c
                                    Case "0"c To "9"c, "."c
                                    Case Else
                                        Str_Dr = Str_Dr.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(5).Value = Str_Dr
                    End If
                Next
            Catch ex As Exception

            End Try
            ' Right alignment is set on the two amount columns in the grid itself. This is
            ' separate from the alignment applied later on the worksheet.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' GFName is a form-level field set to the report's name. It is not read again in this
            ' method.
            GFName = "InterestAndLateFee"
            ' With no rows, a sheet saying "No Records Found" is added in place of the data sheet.
            If (DGV_DisplayExt.RowCount = 0) Then
                EndProgressBar()
                Try
                    ' Worksheets.Add with only the After argument places the new sheet after the
                    ' active one and activates it. Every later ActiveSheet call then refers to
                    ' this new sheet.
                    Dim ws As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim sheetName As String = "InterestAndLateFee"
                    Try
                        ' If naming fails, the sheet keeps the default name Excel gave it.
                        SheetFileName = ListOfSheetNames(sheetName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception

                    End Try
                    ' This range is the whole grid of an xlsx sheet. Because the selection stays
                    ' on it, the bold set below applies to every cell, not only A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    ' A1 is selected at the end, so the sheet opens at its top-left cell with the
                    ' single message in view.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' Returning here skips the EmpRow and AutoFilter steps at the end of the
                    ' method.
                    Exit Sub
                Catch ex As Exception

                End Try
                ' This second return is reached only when adding or clearing the empty-result
                ' sheet throws. In both cases the method ends without the data-sheet steps.
                Exit Sub
            End If
            ' This is the same Add call as in the empty case, so the data sheet lands just after
            ' whichever sheet was active and becomes the active sheet itself.
            Dim ws1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            ' From this point on, a failure caught by the outer Catch still leads on to EmpRow and
            ' AutoFilter, because the sheet they work on now exists.
            SheetAdded = True
            Dim sheetName1 As String = "InterestAndLateFee"
            Try
                ' ListOfSheetNames is given the base name, and its result is kept in the shared
                ' SheetFileName field as well as used as the new sheet's name.
                SheetFileName = ListOfSheetNames(sheetName1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception

            End Try
            Try
                ' Delimiters runs after the sheet is named and before the headers and data are
                ' written. Any exception from it is ignored.
                Delimiters()
            Catch ex As Exception

            End Try
            ' Headers go in row 1 and the data is pasted from A3, so row 2 stays empty at this
            ' point.
            For c As Integer = 0 To DGV_DisplayExt.Columns.Count - 1 Step +1
                ' Grid column c goes to sheet column c + 1, because Excel cells are numbered from
                ' 1 while grid columns start at 0.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = DGV_DisplayExt.Columns(c).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            ' Missing.Value fills the optional second argument of Range, so the range is A1 alone
            ' and EntireRow widens it to row 1.
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Header text is left out of the copy because row 1 already holds the headers. The
                ' copy goes through the system clipboard and replaces whatever the user had there.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' SelectAll is needed because GetClipboardContent returns only the selected cells.
                ' Its UnicodeText form holds the rows as lines of tab-separated cells. TryCast
                ' gives Nothing if that form is not present.
                DGV_DisplayExt.SelectAll()
                Dim dataObj As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)
                ' Excel splits the pasted tab-separated text into columns starting at A3.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                ' Paste puts the clipboard text at the current selection, A3, so grid row 0 lands
                ' in sheet row 3.
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            ' After releaseObject1 is given xlWorkSheet, the code below reaches the sheet only
            ' through ActiveSheet and never uses that variable again.
            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before FreezePanes freezes everything above it, which is the header
            ' row.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' FreezePanes is set on the active window, so it takes effect on the sheet shown
            ' there, which is the new data sheet.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' Row 1 is centered and bolded after the used range was left-aligned, so the header
            ' row keeps centered text while the data rows stay left-aligned.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Columns wider than 80 after autofit are capped at 80 and wrapped, so long narration
            ' or names do not stretch the sheet.
            For c As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1 Step +1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).entirecolumn.select
                ' ColumnWidth is read from the whole selected column, which was set by autofit
                ' just before this loop.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).entirecolumn.WrapText = True
                End If
                ' Selecting the header cell again leaves a single cell selected before the next
                ' column is examined.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).select
            Next
            Try
                ' These settings come after the left alignment applied to the used range. Column A
                ' and columns D to F end up right-aligned, because the later setting wins.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' A2's entire column is column A, the date column. Right alignment here overrides
                ' the left alignment set for column A earlier.
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                ' Application.Cells refers to the active sheet, which is the new data sheet at
                ' this point.
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception

            End Try
            ' Grid index 4 lands in sheet column 5, E, and index 5 in column 6, F, because the
            ' paste starts at column A.
            Try
                ' Comma style is applied only to the two amount columns, E and F.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                ' "Comma" is a built-in Excel style name. It is applied to the entire columns,
                ' header cells included.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()
            Try
                ' The temporary file is removed whether or not the parsing fallback created it in
                ' this run.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' FreezeHeaderRow is called outside any Try. An exception from it goes to the outer
            ' Catch, and that Catch still continues to EmpRow because SheetAdded is True by this
            ' point.
            FreezeHeaderRow()
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' Both Excel settings are turned back on here before the choice of whether to return
            ' is made.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' A failure before the data sheet existed returns here. Any later failure falls
            ' through to EmpRow and AutoFilter, the same steps a run that succeeds reaches.
            If Not SheetAdded Then Exit Sub
        End Try
        Try
            ' EmpRow runs on the active sheet after a run that succeeds and after a failure that
            ' came once the sheet was added, but never on the empty-result path.
            EmpRow()
        Catch ex As Exception

        End Try
        Try
            ' A1 is selected first, so AutoFilter works from the selection at the top-left cell of
            ' the data sheet.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Range.AutoFilter with no arguments toggles the filter. On a sheet that already has
            ' one, this call turns it off.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try
    End Sub
End Class
