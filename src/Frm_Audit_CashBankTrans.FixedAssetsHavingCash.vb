' Fetches voucher data for each ledger in Ary_FixedAssetsSoldDuringYearLedgers and writes it to a
' new Excel worksheet. For each ledger the name is escaped, an XML export request is sent to
' Tally, and the reply's vouchers are parsed. Each voucher's ledger entries become rows in
' DGV_CashDetails, and a voucher is removed again unless one of its ledger names contains "cash".
' Once every ledger is done, the amount cells are reduced to digits and dots, and the grid is
' pasted onto a new sheet through the clipboard and formatted. The grid is the only state passed
' from the parsing phase to the export phase, and a temporary XML file on disk is used and then
' deleted when a reply cannot be parsed as a string.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop.Excel
Imports WINCER_PF

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole extraction in one pass: one request per ledger, with all rows collected in
    ''' the same grid, then a single export to one new sheet. The grid is cleared only here, before
    ''' the ledger loop, so rows from every ledger in the array end up together on that sheet. Most
    ''' steps sit in their own empty Try/Catch, so a failing step is skipped and the method moves
    ''' on. Only a failure while building or sending a request ends the method early.
    ''' </summary>
    Private Sub FixedAssetsHavingCash()
        ' Turning off redrawing and alerts keeps Excel from repainting after every cell write,
        ' selection and sheet rename below. DisplayAlerts off also stops confirmation prompts from
        ' blocking the sheet operations.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The data source is cleared first because DataGridView.Rows.Clear throws while the grid
        ' is bound to a data source. Once unbound, the grid can be filled row by row with Rows.Add
        ' as the vouchers are parsed.
        DGV_CashDetails.DataSource = Nothing
        DGV_CashDetails.Rows.Clear()
        Try
            ' The progress bar is started once here and ended several times later: per ledger
            ' before the status message, on skip, on error and at the end.
            GlobalVariable1.StartProgressBar1()
            Dim requestContent As String = Nothing
            ' The shared request text starts as Nothing, so a request from an earlier run is not
            ' carried into the first ledger.
            GlobalVariable1.RequestXML = Nothing
            ' Each element is converted with ToString, so the array can hold any objects whose
            ' text is a ledger name. An empty array skips the loop, leaves the grid empty and
            ' leads to the "No Records Found" sheet further down.
            For Each Ledger_Name As Object In Ary_FixedAssetsSoldDuringYearLedgers
                ' Ledger is a field and keeps the escaped form, so the progress message below
                ' shows "&amp;" for "&".
                Ledger = Ledger_Name.ToString
                ' Each check below runs in turn, so every listed character found is replaced.
                If Ledger.Contains("&") Then
                    Try
                        ' "&" must be escaped before any numeric reference is inserted below.
                        ' Otherwise the "&" that starts those references would be escaped again:
                        ' "Â" would first become "&#194;" and then "&amp;#194;", and Tally would
                        ' receive the literal text instead of the letter.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' "<" is escaped because the name is placed inside the CHILDOF element text. A raw
                ' "<" there would start a new tag and break the request XML.
                Ledger = Ledger.Replace("<", "&lt;")
                If Ledger.Contains("""") Then
                    Try
                        ' Double quotes are removed rather than escaped because the name is
                        ' wrapped in Chr(34) quotes inside CHILDOF. For example, a ledger named
                        ' Plant "A" is sent as Plant A.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Â") Then 'A WITH CIRCUMFLEX ACCENT
                    Try
                        ' &#194; is the decimal Unicode character reference for this letter, and
                        ' an XML reader resolves it back to the same letter. The reference also
                        ' serves as the marker that selects which letter to restore in the reply
                        ' further down.
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĉ") Then 'C WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("Ĉ", "&#264;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ê") Then 'E WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("Ê", "&#202;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĝ") Then 'G WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("Ĝ", "&#284;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĥ") Then 'H WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("Ĥ", "&#292;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Î") Then 'I WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("Î", "&#206;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĵ") Then 'J WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("Ĵ", "&#308;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ô") Then 'O WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("Ô", "&#212;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŝ") Then 'S WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("Ŝ", "&#348;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Û") Then 'U WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("Û", "&#219;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŵ") Then 'W WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("Ŵ", "&#372;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŷ") Then 'Y WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("Ŷ", "&#374;")
                    Catch ex As Exception

                    End Try
                End If
                ' The references for the Z letters have more digits because they are above the
                ' Latin-1 range. The format is the same decimal &#n; form, and any XML parser
                ' accepts any valid code point written this way.
                If Ledger.Contains("Ẑ") Then 'Z WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("â") Then 'a WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("â", "&#226;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĉ") Then 'c WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("ĉ", "&#265;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ê") Then 'e WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("ê", "&#234;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĝ") Then 'g WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("ĝ", "&#285;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĥ") Then 'h WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("ĥ", "&#293;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("î") Then 'i WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("î", "&#238;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĵ") Then 'j WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("ĵ", "&#309;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ô") Then 'o WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("ô", "&#244;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŝ") Then 's WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("ŝ", "&#349;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("û") Then 'u WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("û", "&#251;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŵ") Then 'w WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("ŵ", "&#373;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŷ") Then 'y WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("ŷ", "&#375;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ẑ") Then 'z WITH CIRCUMFLEX ACCENT
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception

                    End Try
                Else
                    Ledger = Ledger
                End If
                Try
                    If Rb_TallyGateway.Checked = True Then
                        ' Builds the Tally collection export for vouchers whose parent is this
                        ' ledger. The range runs from "01/04/" plus gReMinVal to "31/03/" plus
                        ' gReMaxVal, both wrapped in quotes, and the FETCH list names the fields
                        ' read from each voucher below. The escaped Ledger is placed between
                        ' Chr(34) quotes in CHILDOF.
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & GlobalVariable1.gReMinVal & Chr(34) & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & GlobalVariable1.gReMaxVal & Chr(34) & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & "><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                    ElseIf Rb_Custom.Checked = True Then
                        ' Builds the same request text as the Tally Gateway branch, so both
                        ' options send identical XML and differ only in which radio button is
                        ' checked.
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & GlobalVariable1.gReMinVal & Chr(34) & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & GlobalVariable1.gReMaxVal & Chr(34) & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & "><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If

                    ' The reply is reset before each call, so a reply from the previous ledger
                    ' cannot be parsed again for this one. The call takes no argument; the request
                    ' it uses is the one just placed in GlobalVariable1.RequestXML.
                    requestContent = Nothing

                    requestContent = GlobalVariable1.Response_TallyRequest()

                    Try
                        ' The numeric reference left in Ledger selects which letter to put back
                        ' into the reply. Because this is an If/ElseIf chain, only the first
                        ' matching reference in this order is used. That letter then replaces
                        ' every "?" and every instance of the second placeholder character
                        ' anywhere in the whole reply, not only in the ledger name.
                        If Ledger.Contains("&#194;") = True Then
                            Try
                                ' Replace on a Nothing reply throws NullReferenceException. The
                                ' Try keeps that from escaping, and the empty-reply check further
                                ' down then skips the ledger.
                                requestContent = requestContent.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "Â")
                            Catch ex As Exception

                            End Try


                        ElseIf Ledger.Contains("&#264;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#284;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") = True Then
                            Try
                                requestContent = requestContent.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                requestContent = requestContent.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ' When the ledger name had none of the listed letters, every "?" is
                            ' removed from the whole reply, including any that appear in
                            ' narrations or other voucher text.
                            requestContent = requestContent.Replace("?", "")

                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' Reached when building the request or fetching the reply throws. The progress
                    ' bar is closed, the message is shown and screen updating is restored. Exit
                    ' Sub then leaves the method entirely, so the remaining ledgers are not
                    ' fetched and no worksheet is created.
                    GlobalVariable1.EndProgressBar()

                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try


                ' The progress bar is ended and the status text is shown for each ledger in turn.
                ' The text uses Ledger in its escaped form.
                GlobalVariable1.EndProgressBar()
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' For a String, = Nothing is also true for "". An empty reply for any one ledger
                ' therefore skips that ledger, and the remaining ledgers are still fetched.
                If requestContent = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Continue For
                End If
                Try
                    ' These references are removed from the raw reply text before it is parsed.
                    ' Parsing would turn them into real line breaks and quote characters inside
                    ' DATE, LEDGERNAME, AMOUNT and other values. After this step, multi-line
                    ' values arrive in the grid as one line.
                    Dim sValue As String = requestContent

                    ' Regex object for various newlines and the quote character
                    Dim newLinesAndQuoteRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)

                    ' Replace each occurrence with an empty string
                    Dim status As String = newLinesAndQuoteRegex.Replace(sValue, "")

                    requestContent = status
                Catch ex As Exception

                End Try

                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow in documents, and
                    ' it would make XmlDocument.Load fail. Each one is replaced with a space so
                    ' the reply can be parsed.
                    requestContent = requestContent.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try
                Try
                    Dim xmlDocument As XmlDocument

                    ' A new document is built for each ledger, so nodes from one reply are never
                    ' mixed with another.
                    xmlDocument = New XmlDocument()
                    Try
                        ' First attempt: parse the reply directly from memory through a
                        ' StringReader.
                        xmlDocument.Load(New StringReader(requestContent))
                    Catch ex As Exception

                        ' If parsing the string fails, GetNewXMLFile receives the reply and the
                        ' document is loaded from test_Db.XML under pfFolderPath instead. That
                        ' file is deleted after the sheet is built. If this second load also
                        ' throws, the outer Try skips the rest of this ledger.
                        GetNewXMLFile(requestContent)
                        xmlDocument.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    Dim books As XmlNodeList
                    ' Only VOUCHER elements at this exact path are read. A reply with a different
                    ' root layout gives an empty list, which adds no rows for this ledger.
                    books = xmlDocument.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each book As XmlNode In books
                        ' i counts the grid rows added for this voucher. It is the number removed
                        ' again when the voucher has no cash ledger.
                        Dim i As Integer = 0
                        ' Collects the lower-cased names of every ledger entry in this voucher.
                        ' After all three entry lists are read, it is used for the "cash" test.
                        Dim LedgerNames As New ArrayList
                        Dim GetDate As String = ""

                        Dim GetVoucherType As String = ""
                        Dim GetVNo As String = ""
                        ' GetVNo_New ends up holding the formatted voucher date, not a number. It
                        ' goes into the first grid column.
                        Dim GetVNo_New As String = Nothing

                        Try
                            ' SelectSingleNode returns Nothing for a missing child, and reading
                            ' InnerText on it throws. The reads happen in this order, so a missing
                            ' VOUCHERTYPENAME also leaves GetVNo as "", because the catch skips
                            ' the remaining read.
                            GetDate = book.SelectSingleNode("DATE").InnerText
                            GetVoucherType = book.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            GetVNo = book.SelectSingleNode("VOUCHERNUMBER").InnerText

                        Catch ex As Exception

                        End Try
                        Try
                            ' DATE is read as eight characters in YYYYMMDD form. Substring(6, 2)
                            ' is the day, Substring(4, 2) the month and Substring(0, 4) the year.
                            If GetDate IsNot Nothing AndAlso GetDate <> "" Then
                                ' CDate works here only as a check that the pieces form a valid
                                ' date. Its result is overwritten on the next line by the day, the
                                ' text from getMonthName for the month, and the year, separated by
                                ' spaces.
                                GetVNo_New = CDate(GetDate.Substring(6, 2) & "/" & GetDate.Substring(4, 2) & "/" & GetDate.Substring(0, 4))
                                GetVNo_New = GetDate.Substring(6, 2) & " " & getMonthName(GetDate.Substring(4, 2)) & " " & GetDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' Builds the same text when CDate rejects the pieces. If DATE is
                            ' shorter than eight characters, Substring throws here as well, and
                            ' the exception leaves this voucher's Try and reaches the ledger-level
                            ' handler.
                            GetVNo_New = GetDate.Substring(6, 2) & " " & getMonthName(GetDate.Substring(4, 2)) & " " & GetDate.Substring(0, 4)
                        End Try

                        Try
                            Me.DGV_CashDetails.Refresh()
                            ' Setting six columns before every Rows.Add makes sure cells 0 to 5
                            ' exist on the new row. On a grid that has not been set up yet,
                            ' Cells(4) or Cells(5) would otherwise be out of range.
                            Me.DGV_CashDetails.ColumnCount = 6
                        Catch ex As Exception

                        End Try
                        ' The first row for a voucher is added here, before any entry is read. The
                        ' first ledger entry found in any of the three lists fills in this row
                        ' instead of adding its own.
                        DGV_CashDetails.Rows.Add()
                        i = i + 1
                        ' Column map for each row: 0 is the date, 1 the ledger name, 2 the voucher
                        ' type, 3 the voucher number, 4 the amount with a minus sign and 5 the
                        ' amount without one. The first four values are repeated on every row of
                        ' the same voucher.
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = GetVNo_New
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = GetVoucherType
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = GetVNo
                        Dim ledgersEntries As XmlNodeList
                        ledgersEntries = book.SelectNodes("LEDGERENTRIES.LIST")
                        ' This one counter runs across all three entry lists, so "first entry"
                        ' means the first found in LEDGERENTRIES.LIST, then ALLLEDGERENTRIES.LIST,
                        ' then the inventory allocations. Only that one entry reuses the row added
                        ' above.
                        Dim LedEntriesListCounter As Integer = 0
                        For Each bookTitle As XmlNode In ledgersEntries
                            If LedEntriesListCounter = 0 Then
                                Dim GetLedgerName As String = ""
                                Dim GetLedgerAmount As String = ""
                                Try
                                    GetLedgerName = bookTitle.SelectSingleNode("LEDGERNAME").InnerText
                                    ' Names are stored in lower case so that the later "cash" test
                                    ' matches "Cash", "CASH" and any other casing.
                                    LedgerNames.Add(LCase(GetLedgerName))
                                    ' If LEDGERNAME is missing, the catch skips this read, so the
                                    ' amount stays "" as well. An empty amount contains neither
                                    ' "-" nor "=", and it lands as "" in column 5.
                                    GetLedgerAmount = bookTitle.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = GetLedgerName
                                ' The sign decides the column: text with "-" goes to column 4 and
                                ' all other text goes to column 5. For example, "-2500.00" has no
                                ' "=", loses its "-" and is written to column 4 as "2500.00",
                                ' while "2500.00" goes unchanged to column 5.
                                If GetLedgerAmount.Contains("-") Then
                                    If GetLedgerAmount.Contains("=") Then
                                        ' When the amount contains "=", only the part after the
                                        ' first "=" is kept, with the "-₹ " prefix removed. Any
                                        ' text still left is stripped to digits and dots by the
                                        ' cleanup loop after all ledgers.
                                        Dim Amount As String() = GetLedgerAmount.Split("=")
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Amount(1).Replace("-₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = GetLedgerAmount.Replace("-", "")
                                    End If
                                Else
                                    If GetLedgerAmount.Contains("=") Then
                                        Dim Amount As String() = GetLedgerAmount.Split("=")
                                        ' The positive form drops " ₹ " with its spaces. What
                                        ' remains is later cut down to digits and dots like column
                                        ' 4.
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Amount(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = GetLedgerAmount
                                    End If
                                End If
                            Else
                                ' Every entry after the first gets a new row, with the voucher's
                                ' date, type and number copied into it.
                                Try
                                    Me.DGV_CashDetails.Refresh()
                                    Me.DGV_CashDetails.ColumnCount = 6
                                Catch ex As Exception

                                End Try
                                ' Each added row raises i by one, so i always equals the number of
                                ' rows this voucher has put at the end of the grid.
                                DGV_CashDetails.Rows.Add()
                                i = i + 1
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = GetVNo_New
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = GetVoucherType
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = GetVNo

                                Dim GetLedgerName As String = ""
                                Dim GetLedgerAmount As String = ""
                                Try
                                    GetLedgerName = bookTitle.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerNames.Add(LCase(GetLedgerName))
                                    GetLedgerAmount = bookTitle.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try

                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = GetLedgerName
                                If GetLedgerAmount.Contains("-") Then
                                    If GetLedgerAmount.Contains("=") Then
                                        Dim Amount As String() = GetLedgerAmount.Split("=")
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Amount(1).Replace("-₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = GetLedgerAmount.Replace("-", "")
                                    End If
                                Else
                                    If GetLedgerAmount.Contains("=") Then
                                        Dim Amount As String() = GetLedgerAmount.Split("=")
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Amount(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = GetLedgerAmount
                                    End If
                                End If

                            End If

                            LedEntriesListCounter = LedEntriesListCounter + 1
                        Next
                        ' Entries under ALLLEDGERENTRIES.LIST are read with the same rules. If
                        ' LEDGERENTRIES.LIST was empty, the counter is still 0, and the first
                        ' entry here fills the voucher's first row.
                        Try
                            Dim allLedgersEntries As XmlNodeList
                            allLedgersEntries = book.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each bookTitle As XmlNode In allLedgersEntries
                                If LedEntriesListCounter = 0 Then
                                    Dim GetLedgerName As String = ""
                                    Dim GetLedgerAmount As String = ""
                                    Try
                                        GetLedgerName = bookTitle.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNames.Add(LCase(GetLedgerName))
                                        GetLedgerAmount = bookTitle.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = GetLedgerName
                                    If GetLedgerAmount.Contains("-") Then
                                        If GetLedgerAmount.Contains("=") Then
                                            Dim Amount As String() = GetLedgerAmount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Amount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = GetLedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If GetLedgerAmount.Contains("=") Then
                                            Dim Amount As String() = GetLedgerAmount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Amount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = GetLedgerAmount
                                        End If
                                    End If
                                Else
                                    Try
                                        Me.DGV_CashDetails.Refresh()
                                        Me.DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashDetails.Rows.Add()
                                    i = i + 1
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = GetVNo_New
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = GetVoucherType
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = GetVNo

                                    Dim GetLedgerName As String = ""
                                    Dim GetLedgerAmount As String = ""
                                    Try
                                        GetLedgerName = bookTitle.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNames.Add(LCase(GetLedgerName))
                                        GetLedgerAmount = bookTitle.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try

                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = GetLedgerName
                                    If GetLedgerAmount.Contains("-") Then
                                        If GetLedgerAmount.Contains("=") Then
                                            Dim Amount As String() = GetLedgerAmount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Amount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = GetLedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If GetLedgerAmount.Contains("=") Then
                                            Dim Amount As String() = GetLedgerAmount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Amount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = GetLedgerAmount
                                        End If
                                    End If
                                End If

                                LedEntriesListCounter = LedEntriesListCounter + 1
                            Next
                        Catch ex As Exception

                        End Try
                        Try

                            Dim AllInventoryLedgersEntries As XmlNodeList
                            ' Ledger allocations nested inside inventory entries are read with the
                            ' same rules. This covers vouchers whose ledgers appear only under
                            ' ALLINVENTORYENTRIES.LIST.
                            AllInventoryLedgersEntries = book.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each bookTitle As XmlNode In AllInventoryLedgersEntries
                                If LedEntriesListCounter = 0 Then
                                    Dim GetLedgerName As String = ""
                                    Dim GetLedgerAmount As String = ""
                                    Try
                                        GetLedgerName = bookTitle.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNames.Add(LCase(GetLedgerName))
                                        GetLedgerAmount = bookTitle.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = GetLedgerName
                                    If GetLedgerAmount.Contains("-") Then
                                        If GetLedgerAmount.Contains("=") Then
                                            Dim Amount As String() = GetLedgerAmount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Amount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = GetLedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If GetLedgerAmount.Contains("=") Then
                                            Dim Amount As String() = GetLedgerAmount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Amount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = GetLedgerAmount
                                        End If
                                    End If
                                Else
                                    Try
                                        Me.DGV_CashDetails.Refresh()
                                        Me.DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashDetails.Rows.Add()
                                    i = i + 1
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = GetVNo_New
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = GetVoucherType
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = GetVNo

                                    Dim GetLedgerName As String = ""
                                    Dim GetLedgerAmount As String = ""
                                    Try
                                        GetLedgerName = bookTitle.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNames.Add(LCase(GetLedgerName))
                                        GetLedgerAmount = bookTitle.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try

                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = GetLedgerName
                                    If GetLedgerAmount.Contains("-") Then
                                        If GetLedgerAmount.Contains("=") Then
                                            Dim Amount As String() = GetLedgerAmount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Amount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = GetLedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If GetLedgerAmount.Contains("=") Then
                                            Dim Amount As String() = GetLedgerAmount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Amount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = GetLedgerAmount
                                        End If
                                    End If
                                End If

                                LedEntriesListCounter = LedEntriesListCounter + 1
                            Next
                        Catch ex As Exception

                        End Try
                        Try
                            ' A voucher is kept when any of its lower-cased ledger names contains
                            ' "cash" as a substring, such as "cash" or "petty cash". A voucher
                            ' with no readable entries has an empty list, so it fails the test.
                            Dim arrCount = LedgerNames.ToArray()
                            Dim IsContainsCash As Boolean = arrCount.Any(Function(x) x.ToString().Contains("cash"))
                            If IsContainsCash = True Then

                            Else
                                ' Removes the last i rows, which are exactly this voucher's rows
                                ' because they were the last ones added. For example, a voucher
                                ' with three entries and no cash ledger adds three rows (i = 3),
                                ' and all three are removed.
                                For k = 1 To i
                                    DGV_CashDetails.Rows.RemoveAt(DGV_CashDetails.Rows.Count - 1)
                                Next
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                Catch ex As Exception

                End Try
            Next
            ' Runs once over every collected row, after all ledgers are done. Amount text in
            ' columns 4 and 5 is reduced to digits and dots before export.
            Try
                For Row As Integer = 0 To DGV_CashDetails.Rows.Count - 1
                    If DGV_CashDetails.Rows(Row).Cells(4).Value IsNot Nothing Then
                        ' Any remaining "-" is removed from the debit column, so a value such as
                        ' "-1500" that came through the "=" path loses its sign too.
                        DGV_CashDetails.Rows(Row).Cells(4).Value = DGV_CashDetails.Rows(Row).Cells(4).Value.ToString.Replace("-", "")
                        Dim strHSNNO As String
                        strHSNNO = DGV_CashDetails.Rows(Row).Cells(4).Value
                        If strHSNNO <> Nothing Then
                            For Each c As Char In strHSNNO
                                ' Every character that is not a digit or "." is removed wherever
                                ' it appears. For example, "₹ 1,500.00" becomes "1500.00". The For
                                ' Each walks the original text, so removing characters from
                                ' strHSNNO does not disturb the loop.
                                If ((c <> "0") AndAlso (c <> "1") AndAlso (c <> "2") AndAlso (c <> "3") AndAlso (c <> "4") AndAlso (c <> "5") AndAlso (c <> "6") AndAlso (c <> "7") AndAlso (c <> "8") AndAlso (c <> "9") AndAlso (c <> ".")) Then
                                    strHSNNO = strHSNNO.Replace(c, String.Empty)
                                End If
                            Next
                        End If
                        ' The cleaned text is written back as a string. Excel converts it to a
                        ' number when it is pasted.
                        DGV_CashDetails.Rows(Row).Cells(4).Value = strHSNNO


                    End If
                    ' Column 5 goes through the same character filter, without the separate "-"
                    ' removal, since the filter drops "-" as well.
                    If DGV_CashDetails.Rows(Row).Cells(5).Value IsNot Nothing Then
                        Dim strHSNNO As String
                        strHSNNO = DGV_CashDetails.Rows(Row).Cells(5).Value
                        If strHSNNO <> Nothing Then
                            For Each c As Char In strHSNNO
                                If ((c <> "0") AndAlso (c <> "1") AndAlso (c <> "2") AndAlso (c <> "3") AndAlso (c <> "4") AndAlso (c <> "5") AndAlso (c <> "6") AndAlso (c <> "7") AndAlso (c <> "8") AndAlso (c <> "9") AndAlso (c <> ".")) Then
                                    strHSNNO = strHSNNO.Replace(c, String.Empty)
                                End If
                            Next
                        End If
                        DGV_CashDetails.Rows(Row).Cells(5).Value = strHSNNO
                    End If
                Next
            Catch ex As Exception

            End Try
            ' Right-aligns the two amount columns in the grid itself. The sheet gets its own
            ' alignment after pasting.
            DGV_CashDetails.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_CashDetails.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' No voucher with a cash ledger was found in any reply, so a sheet with only a message
            ' is produced instead of the export.
            If DGV_CashDetails.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                Try
                    ' The second argument of Worksheets.Add is After, so the new sheet goes right
                    ' after the current active sheet. Excel makes the added sheet active, which is
                    ' why the following lines work on ActiveSheet.
                    Dim ExcelSheetNew = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim GVFileNameNew As String = GFName
                    Try
                        ' The sheet is renamed to "Vch_" plus the name from ListOfSheetNames. If
                        ' Excel rejects the name, for example a duplicate or one longer than 31
                        ' characters, the catch keeps the default name.
                        SheetFileName = ListOfSheetNames(GVFileNameNew)
                        Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                    Catch ex As Exception

                    End Try
                    ' Selects the full sheet grid and clears it. The bold setting below then
                    ' applies to that whole selection.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try

                ' Leaves before the export steps, so the temporary XML file is not deleted and
                ' FreezeHeaderRow, HormoniseColName and the outer handler are not reached. EmpRow
                ' and AutoFilter are not called on this path either.
                Exit Sub
            End If

            ' The data sheet is added after the active sheet and named the same way as the "No
            ' Records Found" sheet.
            Dim ExcelSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim GVFileName As String = GFName
            Try
                SheetFileName = ListOfSheetNames(GVFileName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' Row 1 takes the grid's column header texts, so the sheet columns match the grid
            ' order: A for the date through F for the credit amount.
            For i = 0 To DGV_CashDetails.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_CashDetails.Columns(i).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim NAR As Object = xlWorkSheet
            ' Range("A1", Missing) refers to A1 alone, and EntireRow widens it to the whole header
            ' row.
            With NAR.Range("A1", misValue)
                .EntireRow.Font.Bold = True
            End With
            ' The grid is copied without its header row, because the headers are already on row 1.
            ' SelectAll makes GetClipboardContent include every cell, and it returns the text
            ' tab-separated by column and line-separated by row.
            DGV_CashDetails.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_CashDetails.SelectAll()

            ' GetClipboardContent would return Nothing with no cells selected. That cannot happen
            ' here, because SelectAll runs on a grid already known to have rows.
            Dim sData As String = TryCast(DGV_CashDetails.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(sData, TextDataFormat.UnicodeText)

            ' Pasting starts at A3, so row 2 stays empty between the headers and the data.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Paste()

            NAR = Nothing
            ' NAR points to the same worksheet object as xlWorkSheet, so NAR is cleared first and
            ' the COM reference is then released through releaseObject1. Later lines reach the
            ' sheet again through ActiveSheet.
            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' Freezing panes with row 2 selected keeps row 1, the headers, visible while
            ' scrolling. FreezeHeaderRow is called again near the end.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            'Limit the column width to 80 and wrap wider columns
            For col = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                ' Each used column is autofitted and then capped at width 80. Wider columns are
                ' narrowed and set to wrap, so long narrations or ledger names grow in height
                ' instead of width.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select()
            Next

            Try
                ' Sets column A and then columns D, E and F to right alignment. This replaces the
                ' left alignment given to column A and the used range a few lines above.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight


                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Catch ex As Exception

            End Try
            'Add Comma
            Try
                ' Applies Excel's built-in "Comma" style to E and F, the columns that receive grid
                ' cells 4 and 5. The cleaned amounts then show thousand separators.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            GlobalVariable1.EndProgressBar()
            Try


                ' Removes the temporary file that the parse fallback may have loaded from. This
                ' runs only once the export is finished, so a fallback for any ledger still had
                ' its file available.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT" & "\" & "test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT" & "\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' Re-applies the frozen header row after all the reformatting, selecting and
            ' autofitting above.
            GlobalVariable1.FreezeHeaderRow()
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

        Catch ex As Exception
            ' These settings are switched back on here, when an exception reaches the outer
            ' handler. The early error path for a failed request restores only ScreenUpdating.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Try
            ' Called both after a normal export and after the outer handler, because it sits
            ' outside the main Try.
            EmpRow()

        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' AutoFilter is applied from A1 of the active sheet. Called with no arguments, it
            ' toggles the filter arrows on the block of cells around A1, including the header row.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try
    End Sub

End Class
