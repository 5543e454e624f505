' Builds one month's purchase register. For each ledger ticked in Chk_SelectLedger1, it sends a
' collection request, adjusts the text of the XML reply, and lays out each purchase voucher's
' entries as rows of DGV_DisplayExt. After the ledger loop, an optional ODBC lookup adds parent
' and primary group, amounts are cut down to plain numbers, and the grid reaches a new worksheet
' through the clipboard. Month_StartDate, Month_EndDate and MonthName are read here but never
' assigned, so the caller sets them first. RequestXML and Ledger are form fields that carry the
' current request and ledger between steps, and GFName and Ary_SelectedMonthNames carry the sheet
' naming out.
Imports System.Xml

Partial Public Class Frm_PurchaseRegisters
    Inherits Form

    ''' <summary>
    ''' This reads one month's vouchers for each checked ledger into DGV_DisplayExt, optionally adds
    ''' each ledger's parent and primary group, and then writes the grid to a new worksheet. The new
    ''' sheet is sorted, formatted and trimmed to the columns the user selected.
    ''' </summary>
    Private Sub PurchaseVouchers_MonthlyLedgerWise()
        ' Every way out of this method reaches an EndProgressBar call, including the early exits.
        ' On a normal run, EndProgressBar is called once per ledger, again after the sheet is
        ' built, and once more at the very end.
        STartProgressBar()
        ' The text shown here is replaced for each ledger by the "Extracting ... Transactions"
        ' message further down.
        WINCER_PF.processThread.Show("Extracting the Results...Please wait...")
        ' Screen updating stays off while the whole sheet is built. Only the connection-error exit
        ' and the outer catch set it back to True, and the column-removal step switches it off
        ' again.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' With alerts off, Excel's prompts during sheet insertion and row or column deletion are
        ' not shown.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Unbinding keeps the grid's own columns, which this method addresses only by index: 0
        ' date, 1 ledger, 2 voucher type, 3 voucher number, 4 debit, 5 credit, 6 party, 7
        ' narration, 8 parent, 9 primary group. The same indexes later give the sheet columns A to
        ' J.
        DGV_DisplayExt.DataSource = Nothing
        ' Rows.Clear throws on a data-bound DataGridView, so the binding has to be removed first.
        DGV_DisplayExt.Rows.Clear()
        ' Declared once outside the loop and set back to Nothing before each request, so one
        ' ledger's reply never carries into the next.
        Dim ResponseFromTally As String = Nothing
        Try
            StartProgressBar1()
            ResponseFromTally = Nothing
            RequestXML = Nothing
            ' Rows are appended across all checked ledgers without clearing, so one sheet holds
            ' the register for all of them. With nothing checked, the loop body never runs, the
            ' grid stays empty and the month gets the "No Records Found" sheet.
            For Each SelectLedgerList As Object In Chk_SelectLedger1.CheckedItems
                ' Ledger takes the item's display text, and the escaping below rewrites this same
                ' field. The grid's ledger cells later come from LEDGERNAME in the reply, not from
                ' this value.
                Ledger = SelectLedgerList.ToString
                ' The name is inserted into the request XML unescaped, so "&" must become "&amp;"
                ' for the request to stay well-formed. The name is also wrapped in double quotes
                ' inside CHILDOF, which is why an embedded double quote is dropped. Accented
                ' letters are sent as numeric character references. Every matching check below is
                ' applied.
                If Ledger.Contains("&") Then
                    ' The "&" escape has to run before the accented-letter replacements. Those
                    ' insert references that start with "&", and escaping afterwards would turn
                    ' "&#234;" into "&amp;#234;", which an XML parser reads as the literal
                    ' characters &#234; rather than ê.
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' Apostrophes are removed rather than escaped, so a ledger listed as Owner's
                ' Capital is requested under the name Owners Capital.
                If Ledger.Contains("'") Then
                    Try
                        Ledger = Ledger.Replace("'", "")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                ' Only the circumflex letters listed here are turned into character references,
                ' upper case first and then lower case. Other accented letters such as é pass
                ' through unchanged. Example: "Fête Supplies" is sent as "F&#234;te Supplies".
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
                ' The lower-case checks mirror the upper-case ones. A name that mixes both cases
                ' collects a reference for each letter it contains.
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
                ' The request is plain string concatenation, so Month_StartDate and Month_EndDate
                ' go into SVFROMDATE and SVTODATE in whatever text form they hold. FETCH lists
                ' DATE, PARTYNAME, NARRATION and ALLLEDGERENTRIES.LIST, which the voucher parser
                ' below reads.
                Try
                    ' This builds a collection request for vouchers under the ledger (CHILDOF),
                    ' limited to Month_StartDate through Month_EndDate. Both dates are wrapped in
                    ' double quotes inside the date elements.
                    RequestXML = "<ENVELOPE>" &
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
                                        "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Month_StartDate & Chr(34) & "</SVFROMDATE>" &
                                        "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Month_EndDate & Chr(34) & "</SVTODATE>" &
                                        "</STATICVARIABLES>" &
                                        "<TDL>" &
                                        "<TDLMESSAGE>" &
                                        "<COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & ">" &
                                        "<TYPE>VOUCHERS:LEDGER</TYPE>" &
                                        "<CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF>" &
                                        "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" &
                                        "</COLLECTION>" &
                                        "</TDLMESSAGE>" &
                                        "</TDL>" &
                                        "</DESC>" &
                                        "</BODY>" &
                                        "</ENVELOPE>"
                    ResponseFromTally = Nothing
                    ' RequestXML is a field and is not passed to Response_TallyRequest; it is
                    ' assigned just before this call. If the call returns Nothing, the first
                    ' Replace below throws, the catch swallows it, and the empty-response check
                    ' after this block ends the run.
                    ResponseFromTally = Response_TallyRequest()
                    ' Only the first matching branch runs, upper-case letters before lower-case
                    ' ones. Example: a name holding both Ê and â contains "&#202;" and "&#226;".
                    ' The &#202; branch wins, so every "?" and U+FFFD in the reply becomes Ê.
                    Try
                        ' The branch is chosen by which entity the escaping step put into Ledger,
                        ' so it restores the same accented character. Every "?" and every U+FFFD
                        ' in the whole response becomes that one character.
                        If Ledger.Contains("&#194;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResponseFromTally = ResponseFromTally.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ' With no escaped character in the ledger name, every "?" is removed
                            ' from the response.
                            ResponseFromTally = ResponseFromTally.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' HttpReplace takes no arguments and ResponseFromTally is a local
                        ' variable, so the call cannot change the reply text held here. Any
                        ' exception it raises is ignored and the run goes on.
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' A failure while building or sending the request ends the whole run after
                    ' showing the message. Ledgers already read stay in the grid, but they are not
                    ' written to a sheet.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                ' Ledger is still in its escaped form here. A name that contained "&" or a
                ' circumflex letter therefore shows "&amp;" or its "&#...;" reference in the
                ' status text.
                EndProgressBar()
                WINCER_PF.processThread.Show("Extracting " + Ledger + " Transactions...Please wait...")
                ' In VB, comparing a String to Nothing with "=" is also true for "", so an empty
                ' response ends the run here as well. Exit Sub leaves both the ledger loop and the
                ' method, so any later checked ledgers are not fetched and no sheet is written.
                If ResponseFromTally = Nothing Then
                    EndProgressBar()
                    Exit Sub
                End If

                ' This pass runs after the character restoration and over the whole reply, so it
                ' also reaches element text such as narrations and ledger names. Example: "Line
                ' one&#13;&#10;Line two" becomes "Line oneLine two".
                Try
                    Dim input As String = ResponseFromTally
                    ' Encoded CR/LF entities and &quot; are removed from the raw text before
                    ' parsing, so they never reach the node values as line breaks or quote marks.
                    Dim regex As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                    Dim result As String = regex.Replace(input, "")
                    ResponseFromTally = result
                Catch ex As Exception
                End Try
                Try
                    ' Character code 5 is not allowed in XML 1.0 text, and XmlDocument.Load
                    ' rejects the document if it is present. It is turned into a space before
                    ' parsing.
                    ResponseFromTally = ResponseFromTally.Replace(ChrW(5), " ")
                Catch ex As Exception
                End Try
                Try
                    Dim xmlDoc As New Xml.XmlDocument
                    ' If the string does not parse, the retry reads test_Db.XML under pfFolderPath
                    ' after calling GetNewXMLFile. The file is deleted near the end of a
                    ' successful run.
                    Try
                        xmlDoc.Load(New IO.StringReader(ResponseFromTally))
                    Catch ex As Exception
                        ' The retry load sits outside any inner Try. If the file does not parse
                        ' either, the exception reaches the catch that closes this parsing block.
                        ' No vouchers are added for this ledger, rows from earlier ledgers stay,
                        ' and the loop moves on to the next checked ledger.
                        GetNewXMLFile(ResponseFromTally)
                        xmlDoc.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' Only VOUCHER elements directly under ENVELOPE/BODY/DATA/COLLECTION are read.
                    ' Anything else in the response is ignored.
                    Dim xmlNodeList_Vch As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    Dim xmlNode_Vch As XmlNode

                    ' Each VOUCHER node yields one grid row per entry found in its three entry
                    ' lists, or a single row when it has none. The header variables below are
                    ' reset for every voucher, so no value leaks from the previous one.
                    For Each xmlNode_Vch In xmlNodeList_Vch
                        Dim Vch_Date As String = ""
                        Dim Vch_VoucherType As String = ""
                        Dim Vch_VoucherNo As String = ""
                        Dim Vch_Party As String = ""
                        ' Narration starts as Nothing rather than "", so a voucher without a
                        ' NARRATION element leaves cell 7 holding Nothing.
                        Dim Vch_Narration As String = Nothing
                        Dim ConvertedDate As String = Nothing
                        Dim IsOptinal As String = "NO"

                        ' Date, type, number and the optional flag share one Try, so the first
                        ' missing element stops the rest. A voucher with no VOUCHERTYPENAME skips
                        ' the purchase check and is listed with an empty type. One with no
                        ' VOUCHERNUMBER keeps its type but has an empty number and no optional
                        ' prefix.
                        Try
                            Vch_Date = xmlNode_Vch.SelectSingleNode("DATE").InnerText
                            Vch_VoucherType = xmlNode_Vch.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            ' Only voucher types whose name contains "purchase", ignoring case,
                            ' are listed. Continue For skips every other voucher before any grid
                            ' row is added for it.
                            Try
                                Dim getVch As String = LCase(Vch_VoucherType)
                                ' Example: "Purchase", "Purchase Import" and "GST PURCHASE" all
                                ' pass once lowered, while "Debit Note" is skipped.
                                If getVch.Contains("purchase") = True Then
                                Else
                                    Continue For
                                End If
                            Catch ex As Exception
                            End Try
                            Vch_VoucherNo = xmlNode_Vch.SelectSingleNode("VOUCHERNUMBER").InnerText
                            IsOptinal = xmlNode_Vch.SelectSingleNode("ISOPTIONAL").InnerText
                            ' A voucher flagged ISOPTIONAL = Yes (any case) keeps its row, but its
                            ' number is prefixed with "(Optional) " so it can be told apart in the
                            ' register.
                            If LCase(IsOptinal) = LCase("Yes") Then
                                ' Example: number "45" with ISOPTIONAL "Yes" is shown as
                                ' "(Optional) 45", and the same text is repeated on every row of
                                ' that voucher.
                                Vch_VoucherNo = "(Optional) " + Vch_VoucherNo
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            ' If PARTYNAME is missing, Vch_Party stays "" and the party cell of
                            ' every row for this voucher is empty.
                            Vch_Party = xmlNode_Vch.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            Vch_Narration = xmlNode_Vch.SelectSingleNode("NARRATION").InnerText
                            Vch_Narration = Vch_Narration.Replace("&#13;&#10;", "")
                        Catch ex As Exception
                        End Try

                        Try
                            ' The CDate result is overwritten on the next line, so both this path
                            ' and the catch produce the same display text. The catch covers dates
                            ' that CDate rejects under the current culture.
                            If Not Vch_Date Is Nothing AndAlso Vch_Date <> "" Then
                                ' Vch_Date is read as yyyymmdd: characters 0–3 are the year, 4–5
                                ' the month and 6–7 the day. Example: "20240415" becomes "15 " &
                                ' getMonthName("04") & " 2024".
                                ConvertedDate = CDate(Vch_Date.Substring(6, 2) + "/" + Vch_Date.Substring(4, 2) + "/" + Vch_Date.Substring(0, 4))
                                ConvertedDate = Vch_Date.Substring(6, 2) + " " + getMonthName(Vch_Date.Substring(4, 2)) + " " + Vch_Date.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' An empty date skips the If above and leaves ConvertedDate as
                            ' Nothing, so the date cell stays empty. A non-empty date shorter than
                            ' eight characters makes Substring throw again here, outside any inner
                            ' Try. The parsing block's catch then drops this ledger's remaining
                            ' vouchers, while rows already added stay.
                            ConvertedDate = Vch_Date.Substring(6, 2) + " " + getMonthName(Vch_Date.Substring(4, 2)) + " " + Vch_Date.Substring(0, 4)
                        End Try


                        ' The cells are addressed as RowCount - 1, which assumes the row just
                        ' added is the grid's last row.
                        DGV_DisplayExt.Rows.Add()
                        ' If the voucher has no entries in any of the three lists, this row is all
                        ' it gets, with the ledger and both amount cells empty.
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = ConvertedDate
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vch_VoucherType
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_VoucherNo
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = Vch_Party
                        ' Narration is written only on the voucher's first row. The extra rows
                        ' added for later entries leave cell 7 empty.
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(7).Value = Vch_Narration
                        'LEDGER ENTRIES-I
                        Dim xmlNodeList_Ledgers As XmlNodeList = xmlNode_Vch.SelectNodes("LEDGERENTRIES.LIST")
                        Dim xmlNode_Ledgers As XmlNode
                        ' One counter spans all three entry lists below (LEDGERENTRIES.LIST,
                        ' ALLLEDGERENTRIES.LIST and inventory ACCOUNTINGALLOCATIONS.LIST) and is
                        ' never reset between them. Only the voucher's first entry, from whichever
                        ' list supplies it, goes into the row added above. Each later entry adds
                        ' its own row that repeats date, type, number and party. Example: one
                        ' ledger entry plus two inventory allocations give three grid rows for
                        ' that voucher.
                        Dim count As Integer = 0
                        ' A bare element name selects only the direct LEDGERENTRIES.LIST children
                        ' of this voucher, in document order, which is also the order in which
                        ' their rows are added.
                        For Each xmlNode_Ledgers In xmlNodeList_Ledgers
                            'First Entry
                            If count = 0 Then
                                Dim LedgerName As String = ""
                                Dim LedgerAmount As String = ""
                                ' Name and amount share one Try. With no LEDGERNAME, both stay "".
                                ' With no AMOUNT, the name is kept but the amount is "", which
                                ' contains neither "-" nor "=" and so puts "" in the credit cell.
                                Try
                                    LedgerName = xmlNode_Ledgers.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerAmount = xmlNode_Ledgers.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                ' The ledger cell filled here is also the key that the ODBC lookup
                                ' after the ledger loop matches on.
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                Dim Ary_LedgerAmount() As String
                                ' The sign picks the column and is then dropped: text containing
                                ' "-" goes to the debit cell (4), anything else to the credit cell
                                ' (5). When the text contains "=", only the part between the first
                                ' and second "=" is kept, and the rupee prefix is stripped from
                                ' it. Example: "-2500.00" gives Cells(4) = "2500.00", and
                                ' "2500.00" gives Cells(5) = "2500.00".
                                If LedgerAmount.Contains("-") Then
                                    If LedgerAmount.Contains("=") Then
                                        Ary_LedgerAmount = LedgerAmount.Split("=")
                                        ' Example: "X=-₹ 8000.00" splits into "X" and "-₹
                                        ' 8000.00", and the cell gets "8000.00". The debit test
                                        ' looks for "-" anywhere in the text, not only at its
                                        ' start.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary_LedgerAmount(1).Replace("-₹ ", "")
                                    Else
                                        ' Every "-" in the text is removed, so the debit cell
                                        ' shows the amount unsigned. The sign survives only as the
                                        ' choice of column 4.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                    End If
                                Else
                                    If LedgerAmount.Contains("=") Then
                                        Ary_LedgerAmount = LedgerAmount.Split("=")
                                        ' The pattern removed includes its leading space, so "X= ₹
                                        ' 700.00" splits into "X" and " ₹ 700.00", and the cell
                                        ' gets "700.00".
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary_LedgerAmount(1).Replace(" ₹ ", "")
                                    Else
                                        ' Credit text is stored unchanged here. Currency marks and
                                        ' thousands separators are stripped later by the amount
                                        ' pass after the ledger loop.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                    End If
                                End If
                            Else
                                ' Each later entry gets its own row with the voucher header fields
                                ' repeated, so every row can be sorted and filtered on its own.
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = ConvertedDate
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vch_VoucherType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_VoucherNo
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = Vch_Party
                                Dim LedgerName As String = ""
                                Dim LedgerAmount As String = ""
                                Try
                                    LedgerName = xmlNode_Ledgers.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerAmount = xmlNode_Ledgers.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                Dim Ary_LedgerAmount() As String
                                ' This uses the same debit/credit split as the first-entry branch,
                                ' applied to the row just added.
                                If LedgerAmount.Contains("-") Then
                                    If LedgerAmount.Contains("=") Then
                                        Ary_LedgerAmount = LedgerAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary_LedgerAmount(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                    End If
                                Else
                                    If LedgerAmount.Contains("=") Then
                                        Ary_LedgerAmount = LedgerAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary_LedgerAmount(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                    End If
                                End If
                            End If
                            ' The counter goes up for every entry, even one whose name or amount
                            ' could not be read. A failed first entry therefore still leaves later
                            ' entries on rows of their own.
                            count += 1
                        Next
                        Try
                            ' Entries from this list are added after, not instead of, those from
                            ' LEDGERENTRIES.LIST, so a voucher that carries both lists gets rows
                            ' from both.
                            Dim xmlNodeList_Ledgers_Amounts As XmlNodeList = xmlNode_Vch.SelectNodes("ALLLEDGERENTRIES.LIST")
                            Dim xmlNode_Ledgers_Amounts As XmlNode
                            For Each xmlNode_Ledgers_Amounts In xmlNodeList_Ledgers_Amounts
                                ' count carries over from the LEDGERENTRIES.LIST loop, so this
                                ' branch fills the voucher's first row only when that list had no
                                ' entries.
                                If count = 0 Then
                                    Dim LedgerName As String = ""
                                    Dim LedgerAmount As String = ""
                                    Try
                                        LedgerName = xmlNode_Ledgers_Amounts.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerAmount = xmlNode_Ledgers_Amounts.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                    Dim Ary_LedgerAmount() As String
                                    If LedgerAmount.Contains("-") Then
                                        If LedgerAmount.Contains("=") Then
                                            Ary_LedgerAmount = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary_LedgerAmount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Ary_LedgerAmount = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary_LedgerAmount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If
                                    End If
                                Else
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = ConvertedDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vch_VoucherType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_VoucherNo
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = Vch_Party
                                    Dim LedgerName As String = ""
                                    Dim LedgerAmount As String = ""
                                    Try
                                        LedgerName = xmlNode_Ledgers_Amounts.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerAmount = xmlNode_Ledgers_Amounts.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    Dim Ary_LedgerAmount() As String
                                    If LedgerAmount.Contains("-") Then
                                        If LedgerAmount.Contains("=") Then
                                            Ary_LedgerAmount = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary_LedgerAmount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Ary_LedgerAmount = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary_LedgerAmount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If
                                    End If
                                End If
                                count += 1
                            Next
                        Catch ex As Exception
                        End Try
                        'INVENTORY ENTRIES
                        Try
                            ' The path reaches only the accounting allocations nested in each
                            ' inventory entry, in document order across all of them. Stock item
                            ' names, quantities and rates are not read, so each row shows the
                            ' allocated ledger and its amount.
                            Dim xmlNodeList_Ledgers_Inventory As XmlNodeList = xmlNode_Vch.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            Dim xmlNode_Ledgers_Inventory As XmlNode
                            For Each xmlNode_Ledgers_Inventory In xmlNodeList_Ledgers_Inventory
                                ' count carries over from both loops above, so this first-row
                                ' branch runs only when neither of them produced an entry.
                                If count = 0 Then
                                    Dim LedgerName As String = ""
                                    Dim LedgerAmount As String = ""
                                    Try
                                        LedgerName = xmlNode_Ledgers_Inventory.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerAmount = xmlNode_Ledgers_Inventory.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                    Dim Ary_LedgerAmount() As String
                                    If LedgerAmount.Contains("-") Then
                                        If LedgerAmount.Contains("=") Then
                                            Ary_LedgerAmount = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary_LedgerAmount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Ary_LedgerAmount = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary_LedgerAmount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If
                                    End If
                                Else
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = ConvertedDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vch_VoucherType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_VoucherNo
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = Vch_Party
                                    Dim LedgerName As String = ""
                                    Dim LedgerAmount As String = ""
                                    Try
                                        LedgerName = xmlNode_Ledgers_Inventory.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerAmount = xmlNode_Ledgers_Inventory.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    Dim Ary_LedgerAmount() As String
                                    If LedgerAmount.Contains("-") Then
                                        If LedgerAmount.Contains("=") Then
                                            Ary_LedgerAmount = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary_LedgerAmount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Ary_LedgerAmount = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary_LedgerAmount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If
                                    End If
                                End If
                                count += 1
                            Next
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                End Try
            Next
            ' Parent and primary group are both fetched when either box is checked. The unwanted
            ' column is deleted later by the header-name loop.
            If Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True Then
                ' The lookup runs once, after every checked ledger has been read, so its cost does
                ' not grow with the number of ledgers fetched.
                Try
                    ' ConStr starts as an unconfigured connection, so the variable is never
                    ' Nothing when Open is reached.
                    Dim ConStr As New Odbc.OdbcConnection
                    ' The query has no filter, so every ledger it returns is loaded into dt_D, not
                    ' only the ones that appear in the grid.
                    Dim dt_D As New DataTable
                    Try
                        ' The DSN depends on process bitness: IntPtr.Size is 4 in a 32-bit Excel
                        ' process and 8 in a 64-bit one. If the size is neither, ConStr stays
                        ' unconfigured and Open fails into the catch below.
                        If IntPtr.Size = 4 Then
                            ConStr = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            ConStr = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try
                    Dim QueryStr_D As String = ""
                    ' The three selected fields are used by position: item 0 is matched against
                    ' the grid's ledger cell, item 1 goes to cell 8 and item 2 to cell 9.
                    ' Reordering the select list changes which cell gets which value.
                    QueryStr_D = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    ConStr.Open()
                    Dim SQLAdapter_D As New Odbc.OdbcDataAdapter(QueryStr_D, ConStr)
                    SQLAdapter_D.Fill(dt_D)
                    ConStr.Close()
                    ' Ledger names are matched ignoring case against grid column 1, and a match
                    ' fills cells 8 (Parent) and 9 (PrimaryGroup). Every ledger row from the
                    ' server is compared with every grid row, so the cost grows with both counts.
                    ' Any ODBC error leaves those cells empty.
                    For Each rowD As DataRow In dt_D.Rows
                        For count As Integer = 0 To DGV_DisplayExt.RowCount - 1
                            ' If two returned rows share a name ignoring case, the later row's
                            ' parent and group overwrite the earlier ones in the same grid rows.
                            If LCase(rowD.Item(0)) = LCase(DGV_DisplayExt.Rows(count).Cells(1).Value) Then
                                DGV_DisplayExt.Rows(count).Cells(8).Value = rowD.Item(1)
                                DGV_DisplayExt.Rows(count).Cells(9).Value = rowD.Item(2)
                            End If
                        Next
                    Next
                Catch ex As Exception
                End Try
            End If
            ' One Try covers every row, so an exception on any row leaves that row and all later
            ' rows unconverted.
            Try
                ' Amounts are cut down to digits and "." so that the Comma style and the numeric
                ' sort see numbers. Example: "₹ 1,250.00" becomes "1250.00". The loop runs over
                ' the original string while the variable is rebuilt, so every character is still
                ' visited.
                For count As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                    If Not DGV_DisplayExt.Rows(count).Cells(4).Value Is Nothing Then
                        DGV_DisplayExt.Rows(count).Cells(4).Value = DGV_DisplayExt.Rows(count).Cells(4).Value.ToString.Replace("-", "")
                        Dim DGV_LedgerDebitAmount_tmp As String = DGV_DisplayExt.Rows(count).Cells(4).Value
                        ' For a String, "<> Nothing" is also False for "". An empty debit cell
                        ' therefore skips the character loop and is written back as "".
                        If DGV_LedgerDebitAmount_tmp <> Nothing Then
                            For Each Letter_tmp As Char In DGV_LedgerDebitAmount_tmp
                                Select Case Letter_tmp
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        DGV_LedgerDebitAmount_tmp = DGV_LedgerDebitAmount_tmp.Replace(Letter_tmp, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(count).Cells(4).Value = DGV_LedgerDebitAmount_tmp
                    End If
                    If Not DGV_DisplayExt.Rows(count).Cells(5).Value Is Nothing Then
                        ' The credit pass mirrors the debit one without the separate hyphen
                        ' removal. A "-" is still dropped by the character loop, so a credit cell
                        ' never shows a sign either.
                        Dim DGV_LedgerCreditAmount_tmp As String = DGV_DisplayExt.Rows(count).Cells(5).Value
                        If DGV_LedgerCreditAmount_tmp <> Nothing Then
                            For Each Letter_tmp As Char In DGV_LedgerCreditAmount_tmp
                                Select Case Letter_tmp
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        DGV_LedgerCreditAmount_tmp = DGV_LedgerCreditAmount_tmp.Replace(Letter_tmp, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(count).Cells(5).Value = DGV_LedgerCreditAmount_tmp
                    End If
                Next
            Catch ex As Exception
            End Try
            ' These alignments affect only the form's grid. The worksheet gets its own alignment
            ' after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' The month key and the Details/Summary choice pick the base sheet name. If neither
            ' radio button is checked, or MonthName matches none of these keys, GFName keeps
            ' whatever value it already had.
            If MonthName = "AllVch_April" Then
                ' Details is tested before Summary. April, May, June, July and March keep the full
                ' month name, while August through February are cut to three letters. Example:
                ' "AllVch_August" with Summary checked gives "PurcReg_Sum_Aug".
                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_April"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_April"
                End If
            ElseIf MonthName = "AllVch_May" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_May"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_May"
                End If
            ElseIf MonthName = "AllVch_June" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_June"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_June"
                End If
            ElseIf MonthName = "AllVch_July" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_July"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_July"
                End If
            ElseIf MonthName = "AllVch_August" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_Aug"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_Aug"
                End If
            ElseIf MonthName = "AllVch_September" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_Sep"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_Sep"
                End If
            ElseIf MonthName = "AllVch_October" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_Oct"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_Oct"
                End If
            ElseIf MonthName = "AllVch_November" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_Nov"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_Nov"
                End If
            ElseIf MonthName = "AllVch_December" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_Dec"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_Dec"
                End If
            ElseIf MonthName = "AllVch_January" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_Jan"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_Jan"
                End If
            ElseIf MonthName = "AllVch_February" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_Feb"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_Feb"
                End If
            ElseIf MonthName = "AllVch_March" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "PurcReg_Det_March"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "PurcReg_Sum_March"
                End If
            End If

            ' An empty result still produces a new sheet, holding only "No Records Found", so each
            ' selected month gets a sheet.
            If DGV_DisplayExt.RowCount = 0 Then
                ' The second argument of Worksheets.Add is After, so the new sheet is placed right
                ' after the active sheet and becomes the active sheet.
                Dim CurrentWorkSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                ' The text returned by ListOfSheetNames becomes the sheet name behind a "Vch_"
                ' prefix and is recorded in Ary_SelectedMonthNames without that prefix.
                Dim NewName As String = GFName
                Try
                    Dim toString_GL As String = ListOfSheetNames(NewName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name() = "Vch_" + toString_GL
                    Ary_SelectedMonthNames.Add(toString_GL)
                Catch ex As Exception
                End Try
                Try
                    ' All four steps share one Try, so an error in any of them skips the ones
                    ' after it, which can leave the message cell unwritten. The address spans
                    ' every cell of a sheet at the largest grid size.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                ' This exit skips the deletion of the fallback XML file and the row-1 formatting
                ' that follows the outer Try.
                EndProgressBar()
                Exit Sub
            End If

            ' From here on, every sheet call goes through Application.ActiveSheet, so the rest of
            ' the method relies on this new sheet staying active.
            Dim CurrentWorkSheet_B As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim NewName_B As String = GFName
            Try
                ' If Excel rejects the name, for example because a sheet with that name already
                ' exists, the error is swallowed. The sheet then keeps its default name, and
                ' nothing is added to Ary_SelectedMonthNames.
                Dim toString_GL As String = ListOfSheetNames(NewName_B)
                Globals.ThisAddIn.Application.ActiveSheet.Name() = "Vch_" + toString_GL
                Ary_SelectedMonthNames.Add(toString_GL)
            Catch ex As Exception
            End Try
            Try
                ' Delimiters takes no arguments. It runs after the sheet is named and before the
                ' header row and paste, and any error it raises is ignored.
                Delimiters()
            Catch ex As Exception
            End Try
            ' Row 1 gets the grid header texts. The grid body is pasted from A2 below, so the
            ' header row and the data columns line up one-to-one.
            For count As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                ' The removal loop near the end finds columns by the exact header texts
                ' "PartyLedgerName", "Narration", "PrimaryGroup" and "Parent". The grid's headers
                ' have to carry those texts for the matching checkboxes to take effect.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, count + 1) = DGV_DisplayExt.Columns(count).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                ' misValue fills Range's optional second argument, so the range is just A1, and
                ' EntireRow makes the whole first row bold.
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' Headers are left out of the copied text because they are already written in row
                ' 1. Copying goes through the Windows clipboard, so whatever the user had there is
                ' replaced.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                ' With every cell selected, the Unicode text holds one line per grid row and
                ' tab-separated cells. The paste splits it the same way, so each grid row lands on
                ' its own sheet row from A2 down.
                Dim ClipboardResult As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                System.Windows.Forms.Clipboard.SetText(ClipboardResult, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            ' After this release, the code goes back to Application.ActiveSheet for every further
            ' sheet call instead of using xlWorkSheet.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Left alignment is set for the whole used range first. Later steps override it for
            ' row 1 and for columns A, D, E and F.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Selecting row 2 before setting FreezePanes keeps row 1 in view while the rows below
            ' scroll.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            ' Autofit runs again after row 1 is made bold, so column widths account for the bold
            ' header text.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Any column wider than 80 is capped at 80 and switched to wrapped text, so long
            ' narrations do not stretch the sheet.
            For k As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ' Only columns inside the used range are examined. Example: a narration column
                ' autofitted to a width of 130 is set to 80 with wrapped text.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).select()
            Next
            ' Right-aligns column A (reached through A2) and columns D, E and F.
            Try
                ' Selecting whole columns also right-aligns their header cells. The row-1
                ' centering after the outer Try runs later and sets those headers back to
                ' centered.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception
            End Try

            Try
                ' Columns E and F hold the debit and credit amounts, shown with Excel's Comma
                ' style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            ' The used range starts at A1 because of the header row, so this count equals the last
            ' data row's number. Example: a header and 25 data rows give 26, and the sort key
            ' ranges become A2:A26 through F2:F26.
            Dim CountOfTotalRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' The sheet name is captured so that the sort below addresses this sheet through
            ' Worksheets(name) rather than whichever sheet is active.
            Dim ActiveSheetName_tmp As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                If Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:J" & CountOfTotalRows & "").Select()
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:H" & CountOfTotalRows & "").Select()
                End If
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Activate()
                ' The sort is built on this sheet's Sort object, so any fields left on it are
                ' cleared first, and the six keys added below are the only ones applied.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveSheetName_tmp).Sort.SortFields.Clear()
                ' Sort keys in order are date, ledger, voucher type, voucher number, debit and
                ' credit, all ascending. Each key range starts at row 2 so that the header is not
                ' a key.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveSheetName_tmp).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & CountOfTotalRows & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveSheetName_tmp).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & CountOfTotalRows & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveSheetName_tmp).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & CountOfTotalRows & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveSheetName_tmp).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & CountOfTotalRows & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveSheetName_tmp).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & CountOfTotalRows & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveSheetName_tmp).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:F" & CountOfTotalRows & ""), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveSheetName_tmp).Sort
                    If Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True Then
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:J" & CountOfTotalRows & ""))
                    Else
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:H" & CountOfTotalRows & ""))
                    End If
                    ' With Header = xlYes, row 1 stays in place while rows 2 onward are reordered.
                    .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                    .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                    ' The sort runs before summary rows and unwanted columns are deleted, so its
                    ' key letters A to F refer to the layout as pasted.
                    .Apply()
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try
            Try
                ' Details keeps every row. If neither option is checked, the sheet is left whole
                ' as well.
                If Rb_MW_Details.Checked = True Then
                ElseIf Rb_MW_Summary.Checked = True Then
                    ' Example: a voucher whose rows carry "-4500.00" and "4500.00" keeps only the
                    ' first row. The second row's amount went to the credit cell, so its E cell is
                    ' blank after the paste.
                    Try
                        ' In summary mode, every row whose column E (the debit amount) is blank is
                        ' deleted, so only debit lines remain. SpecialCells raises an error when
                        ' the column has no blank cell, and the catch turns that case into a
                        ' no-op.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E").SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try
            ' Deleting columns one at a time with screen updating off avoids a repaint after each
            ' deletion.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Dim RemoveCol As Integer = 20
                ' Columns are checked from 20 down to 1 so that a deletion only shifts columns
                ' that were already checked. Going left to right, the column that slides into a
                ' deleted slot would be skipped. Only header cells in the first 20 columns are
                ' compared.
                Do
                    If Chk_MW_PartyLedgerName.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, RemoveCol).Value = "PartyLedgerName" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(RemoveCol).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_MW_Narration.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, RemoveCol).Value = "Narration" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(RemoveCol).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_MW_Trans_PriGrp.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, RemoveCol).Value = "PrimaryGroup" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(RemoveCol).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_MW_Trans_Parent.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, RemoveCol).Value = "Parent" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(RemoveCol).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    RemoveCol -= 1
                Loop While RemoveCol >= 1
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()
            Try
                ' Removes the fallback parse file so a later run cannot load stale XML from it.
                If IO.File.Exists(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") = True Then
                    IO.File.Delete(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            FreezeHeaderRow()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' AutoFilter is applied to the region around A1, which is the header row and the data
            ' below it.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
            ' Screen updating and alerts are turned back on only here, when an exception reaches
            ' this catch.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        ' This runs after the outer Try completes or after its catch, but not on the early Exit
        ' Sub paths. It formats row 1 of whatever sheet is active at that point.
        EndProgressBar()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
    End Sub
End Class
