' Builds a voucher-by-voucher worksheet for every ledger ticked in Chk_ListOfLedgers. For each
' ledger it escapes the name, sends an XML export request through Response_TallyRequest, puts
' accented letters back into the reply, parses the VOUCHER nodes and adds one DGV_DisplayExt row
' per ledger entry or accounting allocation. After the loop, an optional ODBC query fills the
' parent and primary-group columns, and the two amount columns are reduced to digits and dots. The
' grid is then pasted through the clipboard onto a new sheet placed after the active one. The
' method depends on form-level state shared with other members, such as Ledger, Tr_Led,
' RequestXML, SheetFileName, Curr_Symbol, gReMinVal and gReMaxVal. A ledger that fails during
' parsing is skipped and named in one message at the end, while a failed request stops the whole
' run.
Imports System.Data.Odbc
Imports System.Reflection
Imports System.Xml
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports System.IO
Imports WINCER_PF
Imports Mixpanel
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Win32.TaskScheduler
Imports System.Windows

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its input is the checked items of Chk_ListOfLedgers plus shared fields, and its only output
    ''' is a new worksheet in the active workbook. The grid is filled completely first and copied to
    ''' Excel only at the end. Because of that, grid cell indexes 0 to 7 map one-to-one onto sheet
    ''' columns A to H: date, ledger name, voucher type, voucher number, amount containing a minus
    ''' sign, other amount, parent and primary group.
    ''' </summary>
    Private Sub ListOfLedgersDetails4Vouchers()
        ' Screen updating and alerts are switched off before any sheet work starts. Of the exits
        ' shown, only the connection-error exit switches screen updating back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Any error from SelectAll is ignored, so the loop below runs over whatever items are
            ' checked at that moment.
            SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception

        End Try
        DGV_DisplayExt.Rows.Clear()
        ' The grid is unbound here because DataGridView.Rows.Add throws while a DataSource is set,
        ' and every row below is added through Rows.Add.
        DGV_DisplayExt.DataSource = Nothing
        Try
            StartProgressBar1()
            Dim TallyDetails As String = Nothing
            ' Failed_Ledgers collects the names, as listed, of ledgers whose reply could not be
            ' turned into rows. It is reported once after the loop rather than one message per
            ' ledger.
            Dim Failed_Ledgers As New List(Of String)
            ' RequestXML is a form-level field that carries the request envelope. It is reset once
            ' before the loop, and each pass then overwrites it.
            RequestXML = Nothing
            For Each item In Chk_ListOfLedgers.CheckedItems
                Ledger = item.ToString

                ' Ledger is rewritten in place by the escaping steps below, so Tr_Led keeps the
                ' name exactly as listed for the failure message. For example, "A & B" stays in
                ' Tr_Led while Ledger becomes "A &amp; B".
                Tr_Led = Ledger

                ' Each check below runs in turn, so every listed character found is handled:
                ' "A & Â" becomes "A &amp; &#194;". The replacements are decimal XML character
                ' references; for example, Â becomes &#194;.
                If Ledger.Contains("&") Then
                    Try

                        ' The ampersand must be escaped before the accented letters. If it ran
                        ' afterwards, the leading & of every reference would be escaped again, and
                        ' &#194; would become &amp;#194;.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains(Quote) Then
                    Try

                        ' Quote characters are dropped rather than escaped, so they cannot clash
                        ' with the Quote characters that wrap the name inside CHILDOF. A name that
                        ' differs from another only by Quote characters will therefore send the
                        ' same request.
                        Ledger = Ledger.Replace(Quote, "")
                    Catch ex As Exception

                    End Try
                End If
                ' The accented letters are swapped for numeric references before the name is
                ' placed into the request text. The reply chain after the request looks for these
                ' same reference strings to decide which letter to restore.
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
                ' Ẑ and ẑ lie outside the Latin-1 range, so their references carry four digits
                ' (&#7824; and &#7825;). The restoring chain after the request tests for exactly
                ' these strings.
                If Ledger.Contains("Ẑ") Then
                    Try

                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception

                    End Try
                End If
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

                Try
                    ' Both radio options build the same envelope text. When neither is checked,
                    ' RequestXML keeps its previous value, which is Nothing for the first ledger
                    ' in the loop.
                    If Rb_TallyGateway.Checked Then
                        ' The request asks for the collection "Vouchers of Party" of type
                        ' VOUCHERS:LEDGER under the escaped ledger name. The date range runs from
                        ' 1 April of gReMinVal to 31 March of gReMaxVal. For example, gReMinVal
                        ' "2022" and gReMaxVal "2023" give "01/04/2022" to "31/03/2023", each
                        ' wrapped in Quote. EXPLODEFLAG Yes and the FETCH list ask for the
                        ' address, date, party, ledger entries, narration, instrument number,
                        ' reference and entered-by fields of each voucher.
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
                                                        "<SVFROMDATE TYPE=" & Quote & "Date" & Quote & ">" & Quote & "01/04/" + gReMinVal + Quote & "</SVFROMDATE>" &
                                                        "<SVTODATE TYPE=" & Quote & "Date" & Quote & ">" & Quote & "31/03/" + gReMaxVal + Quote & "</SVTODATE>" &
                                                    "</STATICVARIABLES>" &
                                                    "<TDL>" &
                                                        "<TDLMESSAGE>" &
                                                            "<COLLECTION NAME=" & Quote & "Vouchers of Party" & Quote & " ISMODIFY=" & Quote & "No" & Quote & ">" &
                                                                "<TYPE>VOUCHERS:LEDGER</TYPE>" &
                                                                "<CHILDOF>" & Quote & Ledger & Quote & "</CHILDOF>" &
                                                                "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" &
                                                            "</COLLECTION>" &
                                                        "</TDLMESSAGE>" &
                                                    "</TDL>" &
                                                "</DESC>" &
                                            "</BODY>" &
                                        "</ENVELOPE>"
                    ElseIf Rb_Custom.Checked Then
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
                                                        "<SVFROMDATE TYPE=" & Quote & "Date" & Quote & ">" & Quote & "01/04/" + gReMinVal + Quote & "</SVFROMDATE>" &
                                                        "<SVTODATE TYPE=" & Quote & "Date" & Quote & ">" & Quote & "31/03/" + gReMaxVal + Quote & "</SVTODATE>" &
                                                    "</STATICVARIABLES>" &
                                                    "<TDL>" &
                                                        "<TDLMESSAGE>" &
                                                            "<COLLECTION NAME=" & Quote & "Vouchers of Party" & Quote & " ISMODIFY=" & Quote & "No" & Quote & ">" &
                                                                "<TYPE>VOUCHERS:LEDGER</TYPE>" &
                                                                "<CHILDOF>" & Quote & Ledger & Quote & "</CHILDOF>" &
                                                                "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" &
                                                            "</COLLECTION>" &
                                                        "</TDLMESSAGE>" &
                                                    "</TDL>" &
                                                "</DESC>" &
                                            "</BODY>" &
                                        "</ENVELOPE>"
                    End If
                    TallyDetails = Nothing
                    ' Response_TallyRequest takes no arguments and is called right after
                    ' RequestXML is set for this ledger. If it throws, the catch below ends the
                    ' whole run, not just this ledger.
                    TallyDetails = Response_TallyRequest()
                    Try
                        ' Only the first matching branch runs, in the same order as the escaping
                        ' list above. The chosen letter replaces every "?" and every U+FFFD
                        ' replacement character anywhere in the reply, not only inside the ledger
                        ' name. For example, a name holding both Â and ê takes the &#194; branch,
                        ' so every "?" in the reply becomes Â.
                        If Ledger.Contains("&#194;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                TallyDetails = TallyDetails.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                TallyDetails = TallyDetails.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ' With no escaped letter in the name, every "?" in the reply is
                            ' removed, while U+FFFD characters are left as they are.
                            TallyDetails = TallyDetails.Replace("?", "")
                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' A thrown request or parse-preparation error ends the method here. The
                    ' progress bar is closed and screen updating is restored before Exit Sub,
                    ' because the closing EndProgressBar at the end of the method is not reached
                    ' on this path. Rows already in the grid are never written to a sheet.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                EndProgressBar()
                ' This shows the escaped name, so "A & B" is displayed as "A &amp; B".
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' A VB string compared to Nothing is True for both Nothing and "". So an empty
                ' response for a ledger skips that ledger, and the loop moves on to the next one.
                If TallyDetails = Nothing Then
                    EndProgressBar()
                    Continue For
                End If
                Try
                    Dim pText1 As String = TallyDetails
                    ' This strips the encoded line breaks and &quot; entities before parsing. For
                    ' example, "Line1&#13;&#10;Line2" becomes "Line1Line2", so a multi-line
                    ' narration ends up on one line.
                    Dim newRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim pResults As String = newRegex.Replace(pText1, "")
                    TallyDetails = pResults
                Catch ex As Exception

                End Try
                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow in a document, so
                    ' XmlDocument.Load would reject the reply if it stayed. It is turned into a
                    ' space rather than removed so that the surrounding words stay apart.
                    TallyDetails = TallyDetails.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try
                Try
                    Dim xmlDo1 As New XmlDocument()
                    ' With no resolver, Load does not fetch any external DTDs or entities that the
                    ' reply might reference.
                    xmlDo1.XmlResolver = Nothing
                    Try
                        ' If the in-memory parse fails, the response is parsed again from
                        ' test_Db.XML in the program folder. That file is deleted once the sheet
                        ' is written. If this second load also throws, the outer catch skips the
                        ' rest of this ledger and names it in one message after the loop.
                        xmlDo1.Load(New IO.StringReader(TallyDetails))
                    Catch ex As Exception
                        GetNewXMLFile(TallyDetails)
                        xmlDo1.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' The absolute path matches only VOUCHER elements directly under
                    ' ENVELOPE/BODY/DATA/COLLECTION. A reply without such nodes adds no rows and
                    ' raises no error, so that ledger simply contributes nothing.
                    Dim nodeList1 As XmlNodeList = xmlDo1.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each node As XmlNode In nodeList1
                        Dim gDate As String = ""
                        Dim gVouType As String = ""
                        Dim gVouNum As String = ""
                        Dim spDate As String = Nothing
                        ' These defaults keep a row writable when a child element is missing. The
                        ' reads below stop at the first missing element, so if VOUCHERNUMBER is
                        ' absent, gVouNum stays "" and ISOPTIONAL is never read, leaving
                        ' gIsOptional at "NO".
                        Dim gIsOptional As String = "NO"
                        Try
                            gDate = node.SelectSingleNode("DATE").InnerText
                            gVouType = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Continue For here continues the VOUCHER loop, so vouchers of
                                ' type Attendance add no row at all.
                                If gVouType = "Attendance" Then
                                    Continue For
                                End If
                            Catch ex As Exception

                            End Try
                            gVouNum = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                            gIsOptional = node.SelectSingleNode("ISOPTIONAL").InnerText
                            ' The test ignores case, so "Yes", "yes" or "YES" all mark the
                            ' voucher. Voucher number 42 then shows as "(Optional) 42" in every
                            ' row of that voucher.
                            If LCase(gIsOptional) = LCase("Yes") Then
                                gVouNum = "(Optional) " & gVouNum
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            ' DATE is read as yyyymmdd and shown as day, month name and year. For
                            ' example, "20230415" becomes "15", the text getMonthName returns for
                            ' "04", and "2023", joined by spaces.
                            If Not IsNothing(gDate) = True Or gDate <> "" Then
                                ' The CDate result is overwritten on the next line, and the catch
                                ' builds the same text, so the shown date is the same whether or
                                ' not CDate can parse the day/month/year string in the current
                                ' culture.
                                spDate = CStr(CDate(gDate.Substring(6, 2) & "/" & gDate.Substring(4, 2) & "/" & gDate.Substring(0, 4)))
                                spDate = gDate.Substring(6, 2) & " " & getMonthName(gDate.Substring(4, 2)) & " " & gDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' A DATE shorter than eight characters, including an empty one, makes
                            ' this Substring throw as well. That leaves the node loop and lands in
                            ' the catch that adds the ledger to Failed_Ledgers.
                            spDate = gDate.Substring(6, 2) & " " & getMonthName(gDate.Substring(4, 2)) & " " & gDate.Substring(0, 4)
                        End Try
                        Try
                            DGV_DisplayExt.Refresh()
                            ' The grid is sized to eight columns before any row is added, so cell
                            ' indexes 0 to 7 exist on the new row. Errors from this step are
                            ' ignored.
                            DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception

                        End Try
                        ' One row is added per voucher up front, holding date, type and number.
                        ' The first entry found fills its ledger and amount cells, and each later
                        ' entry gets a row of its own. RowCount - 1 is taken as this new row.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = spDate
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = gVouType
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = gVouNum
                        Dim nodeList3 As XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                        ' nodeCount is shared by all three entry lists of one voucher. For
                        ' example, a voucher with two LEDGERENTRIES.LIST items and one
                        ' ACCOUNTINGALLOCATIONS.LIST item gives three rows: the first entry fills
                        ' the row already added, and the other two each add a new row. A voucher
                        ' with no entries keeps one row with empty ledger and amount cells.
                        Dim nodeCount As Integer = 0
                        For Each node1 As XmlNode In nodeList3
                            If nodeCount = 0 Then
                                Dim bname3 As String = ""
                                Dim val2 As String = ""

                                Try
                                    bname3 = node1.SelectSingleNode("LEDGERNAME").InnerText
                                    ' If LEDGERNAME is missing, neither value is read. The row
                                    ' then gets an empty ledger name and an empty amount, because
                                    ' "" contains neither "-" nor "=" and is written to cell 5.
                                    val2 = node1.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = bname3
                                ' Amounts containing a minus sign go to cell 4 with the minus
                                ' removed, and all others go to cell 5. For example, "-1500.00"
                                ' puts "1500.00" in cell 4, while "1500.00" goes to cell 5
                                ' unchanged.
                                If val2.Contains("-") Then
                                    If val2.Contains("=") Then
                                        ' Where the amount holds "=", only the text between the
                                        ' first and second "=" is kept. The minus sign, the
                                        ' currency symbol and the following space are then
                                        ' stripped. For example, with Curr_Symbol "Rs", "x = -Rs
                                        ' 500" keeps " -Rs 500" and writes " 500". The clean-up
                                        ' after the loop removes the leading space.
                                        Dim x3() = val2.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = x3(1).Replace("-" & Curr_Symbol & " ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = val2.Replace("-", "")
                                    End If
                                Else
                                    If val2.Contains("=") Then
                                        Dim x3() = val2.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = x3(1).Replace(" " & Curr_Symbol & " ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = val2
                                    End If
                                End If
                            Else
                                ' Each entry after the first repeats the voucher's date, type and
                                ' number on a row of its own, so every sheet row can be filtered
                                ' on its own.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 8
                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = spDate
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = gVouType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = gVouNum
                                Dim bname3 As String = ""
                                Dim val2 As String = ""

                                Try
                                    bname3 = node1.SelectSingleNode("LEDGERNAME").InnerText
                                    val2 = node1.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = bname3
                                If val2.Contains("-") Then
                                    If val2.Contains("=") Then
                                        Dim x3() = val2.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = x3(1).Replace("-" & Curr_Symbol & " ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = val2.Replace("-", "")
                                    End If
                                Else
                                    If val2.Contains("=") Then
                                        Dim x3() = val2.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = x3(1).Replace(" " & Curr_Symbol & " ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = val2
                                    End If
                                End If
                            End If
                            nodeCount += 1
                        Next
                        Try
                            ' Because nodeCount carries over from LEDGERENTRIES.LIST, these
                            ' entries fill the voucher's first row only when the earlier list was
                            ' empty. Otherwise each one adds its own row with the same date, type
                            ' and number.
                            Dim nodeList_Inv1 As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each node_Inv1 As XmlNode In nodeList_Inv1
                                If nodeCount = 0 Then
                                    Dim bname3_Inv As String = ""
                                    Dim val2_Inv As String = ""
                                    Try
                                        bname3_Inv = node_Inv1.SelectSingleNode("LEDGERNAME").InnerText
                                        val2_Inv = node_Inv1.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = bname3_Inv
                                    If val2_Inv.Contains("-") Then
                                        If val2_Inv.Contains("=") Then
                                            Dim x4() = val2_Inv.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = x4(1).Replace("-" & Curr_Symbol & " ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = val2_Inv.Replace("-", "")
                                        End If
                                    Else
                                        If val2_Inv.Contains("=") Then
                                            Dim x4() = val2_Inv.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = x4(1).Replace(" " & Curr_Symbol & " ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = val2_Inv
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = spDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = gVouType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = gVouNum
                                    Dim bname3_Inv As String = ""
                                    Dim val2_Inv As String = ""
                                    Try
                                        bname3_Inv = node_Inv1.SelectSingleNode("LEDGERNAME").InnerText
                                        val2_Inv = node_Inv1.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = bname3_Inv
                                    If val2_Inv.Contains("-") Then
                                        If val2_Inv.Contains("=") Then
                                            Dim x4() = val2_Inv.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = x4(1).Replace("-" & Curr_Symbol & " ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = val2_Inv.Replace("-", "")
                                        End If
                                    Else
                                        If val2_Inv.Contains("=") Then
                                            Dim x4() = val2_Inv.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = x4(1).Replace(" " & Curr_Symbol & " ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = val2_Inv
                                        End If
                                    End If
                                End If
                                nodeCount += 1
                            Next

                        Catch ex As Exception

                        End Try
                        Try
                            ' The path is relative to the VOUCHER node and reaches the accounting
                            ' allocations nested inside each inventory entry. These rows follow
                            ' the same first-row and new-row rule, with nodeCount still running
                            ' from the two lists above.
                            Dim nodeList_Inv As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each node_Inv As XmlNode In nodeList_Inv
                                If nodeCount = 0 Then
                                    Dim bname3_Inv As String = ""
                                    Dim val2_Inv As String = ""
                                    Try
                                        bname3_Inv = node_Inv.SelectSingleNode("LEDGERNAME").InnerText
                                        val2_Inv = node_Inv.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = bname3_Inv
                                    If val2_Inv.Contains("-") Then
                                        If val2_Inv.Contains("=") Then
                                            Dim x4() = val2_Inv.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = x4(1).Replace("-" & Curr_Symbol & " ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = val2_Inv.Replace("-", "")
                                        End If
                                    Else
                                        If val2_Inv.Contains("=") Then
                                            Dim x4() = val2_Inv.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = x4(1).Replace(" " & Curr_Symbol & " ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = val2_Inv
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = spDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = gVouType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = gVouNum
                                    Dim bname3_Inv As String = ""
                                    Dim val2_Inv As String = ""
                                    Try
                                        bname3_Inv = node_Inv.SelectSingleNode("LEDGERNAME").InnerText
                                        val2_Inv = node_Inv.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = bname3_Inv
                                    If val2_Inv.Contains("-") Then
                                        If val2_Inv.Contains("=") Then
                                            Dim x4() = val2_Inv.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = x4(1).Replace("-" & Curr_Symbol & " ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = val2_Inv.Replace("-", "")
                                        End If
                                    Else
                                        If val2_Inv.Contains("=") Then
                                            Dim x4() = val2_Inv.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = x4(1).Replace(" " & Curr_Symbol & " ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = val2_Inv
                                        End If
                                    End If
                                End If
                                nodeCount += 1
                            Next
                        Catch ex As Exception

                        End Try
                    Next
                Catch ex As Exception
                    ' Any error in parsing or row building for this ledger lands here. The rows
                    ' already added for it stay in the grid, and the loop carries on with the next
                    ' ledger.
                    Failed_Ledgers.Add(Tr_Led)
                End Try

            Next
            ' All failed ledgers are shown in one message, one name per line, after every ledger
            ' has been tried.
            If Failed_Ledgers.Count > 0 Then MessageBox.Show("Error in extracting the transactions of:" & vbCrLf & String.Join(vbCrLf, Failed_Ledgers), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The parent and primary-group lookup runs only when at least one of the two boxes is
            ' ticked. If it is skipped, columns 6 and 7 stay empty and are removed from the sheet
            ' further down.
            If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                Dim odbconnection As OdbcConnection = New OdbcConnection()
                Try
                    Dim dTable1 As DataTable = New DataTable()
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                        ' chosen matches the bitness of the running process. Any other size would
                        ' leave the connection without a connection string, and Open would throw
                        ' into the outer catch.
                        If IntPtr.Size = 4 Then
                            odbconnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            odbconnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception

                    End Try
                    Dim SQLQuery As String

                    SQLQuery = ""
                    ' A single query returns name, parent and primary group for every ledger at
                    ' once. Matching is then done in memory against the grid rows.
                    SQLQuery = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"

                    ' Open and Fill are outside the inner Try. If the DSN is missing or the server
                    ' is closed, control goes to the outer catch, which closes the connection.
                    ' Columns 6 and 7 then stay empty, but the sheet is still written.
                    odbconnection.Open()
                    Dim adapter3 As OdbcDataAdapter = New OdbcDataAdapter(SQLQuery, odbconnection)
                    adapter3.Fill(dTable1)
                    odbconnection.Close()

                    ' Each returned ledger is compared, ignoring case, with column 1 of every grid
                    ' row. For example, a row whose ledger cell is "cash" takes the parent and
                    ' primary group of "Cash". The cost grows with the number of ledgers times the
                    ' number of rows.
                    For Each dRow As DataRow In dTable1.Rows
                        For i As Integer = 0 To DGV_DisplayExt.RowCount - 1
                            If LCase(dRow(0)) = LCase(DGV_DisplayExt.Rows(i).Cells(1).Value) Then
                                DGV_DisplayExt.Rows(i).Cells(6).Value = dRow(1)
                                DGV_DisplayExt.Rows(i).Cells(7).Value = dRow(2)
                            End If
                        Next
                    Next
                Catch ex As Exception
                    odbconnection.Close()
                End Try
            End If

            Try
                ' The clean-up pass keeps only the digits 0 to 9 and "." in both amount columns,
                ' so thousands separators, currency symbols and spaces all go. For example, "Rs
                ' 1,250.50" becomes "1250.50". Empty cells are skipped.
                For i = 0 To DGV_DisplayExt.Rows.Count - 1
                    If Not DGV_DisplayExt.Rows(i).Cells(4).Value Is Nothing Then
                        ' The minus sign is removed from column 4 again here, although the
                        ' character filter below would drop it as well.
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                        Dim tt As String = DGV_DisplayExt.Rows(i).Cells(4).Value
                        ' A VB string equal to Nothing is also equal to "", so empty amounts are
                        ' written back unchanged.
                        If Not tt = Nothing Then
                            ' For Each walks the original text while tt is being rebuilt. Each
                            ' Replace removes every copy of an unwanted character at once, so a
                            ' repeated character is harmless.
                            For Each c As Char In tt
                                Select Case c
                                    Case "0"c To "9"c
                                    Case "."c
                                    Case Else
                                        tt = tt.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(4).Value = tt
                    End If
                    If Not DGV_DisplayExt.Rows(i).Cells(5).Value Is Nothing Then
                        Dim tt1 As String = DGV_DisplayExt.Rows(i).Cells(5).Value
                        If Not tt1 = Nothing Then
                            For Each c As Char In tt1
                                Select Case c
                                    Case "0"c To "9"c
                                    Case "."c
                                    Case Else
                                        tt1 = tt1.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(5).Value = tt1
                    End If
                Next
            Catch ex As Exception

            End Try
            ' These alignments apply only to the grid. The sheet gets its own alignment after the
            ' paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' When no ledger produced any row, a sheet saying "No Records Found" is added instead,
            ' and the method returns early after closing the progress bar itself.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()
                Dim mySheet2 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Try

                    ' The new sheet becomes active on Add, so renaming ActiveSheet names it. A
                    ' name Excel rejects, for example one that is already used or longer than 31
                    ' characters, leaves Excel's default name in place because the error is
                    ' ignored.
                    SheetFileName = ListOfSheetNames(GFName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Exit Sub
            End If

            Tr_Bal = "No"
            ' Worksheets.Add places the sheet after the current active sheet and makes it active.
            ' Every ActiveSheet call that follows therefore works on this new sheet.
            Dim mySheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try

                SheetFileName = ListOfSheetNames(GFName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' Row 1 gets the grid's header texts in grid order, so column i of the grid becomes
            ' sheet column i + 1.
            For i = 0 To DGV_DisplayExt.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_DisplayExt.Columns(i).HeaderText.ToString
            Next
            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The rows are moved as Unicode text through the clipboard, without headers, and
                ' pasted at A2 beneath the header row. Clipboard.SetText replaces whatever text
                ' the user had on the clipboard.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                Dim result As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(result, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            releaseObject1(xlSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' After AutoFit, any column wider than 80 is capped at 80 and set to wrap text, so
            ' long narrations or names do not stretch the sheet.
            For xxxxx = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, xxxxx + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, xxxxx + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, xxxxx + 1).select
            Next
            Try
                ' Column A is set to right alignment here, after the earlier left alignment, and
                ' the later setting is the one that stays. Columns D, E and F are also
                ' right-aligned, while G and H are left-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 7).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 8).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Catch ex As Exception

            End Try
            Try
                ' Columns E and F hold the two amount columns from grid cells 4 and 5, and they
                ' take Excel's built-in Comma style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                ' Column H is deleted before column G. If G were deleted first, H would shift into
                ' G, and the second delete would remove the wrong column.
                If Not Chk_PrimaryGroup.Checked = True Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete
                End If
            Catch ex As Exception

            End Try
            Try
                If Not Chk_Parent.Checked = True Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete
                End If
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            EndProgressBar()
            Try
                ' The fallback XML file written during parsing is removed once the sheet is
                ' complete. Errors while deleting it are ignored.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            FreezeHeaderRow()

            Try
                EmpCol()
                HormoniseColName()
            Catch ex As Exception

            End Try
            ' The filter is switched on from A1, so it covers the header row and the pasted data
            ' below it.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter

        Catch ex As Exception
            ' Any error not handled by a more specific catch ends here with its message. The code
            ' after this Try then closes the progress bar.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        ' This runs after any error caught above, so the progress bar is closed in that case
        ' too.
        EndProgressBar()

    End Sub
End Class
