' Fetches the vouchers posted to each ledger in Ary_FixedAssetsLedgers from Tally through XML
' requests, turns every ledger entry of those vouchers into a row of the form's DGV_DisplayExt
' grid, and copies the grid onto a new worksheet of the active Excel workbook. For each ledger,
' the name is escaped into a request, the response is repaired and parsed, and failures are
' collected and reported together after the loop. Once all ledgers are read, the amount cells are
' cut down to digits and dots, pasted under a header row through the clipboard, and formatted. A
' last pass filters the sheet so that only rows whose column E amount is at least 5000 remain, and
' then drops column F.
Imports Microsoft.Office.Interop
Imports WINCER_PF
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.IO
Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

#Region "FixedAssets4AdditionalValue"

    ''' <summary>
    ''' Runs the whole extraction in one pass: it requests and parses each ledger in turn, gathers
    ''' rows in DGV_DisplayExt, then writes, formats and filters one new sheet. Ledger, RequestXML,
    ''' SheetFileName and GFName are assigned without being declared here, so their values outlive
    ''' the call. The outer Try ends after the sheet formatting. EmpRow and the final filtering run
    ''' after it even when that Try caught an error, but not after either Exit Sub.
    ''' </summary>
    Private Sub FixedAssets4AdditionalValue()
        ' Screen redraw and Excel prompts stay off for the whole run. The outer Catch turns both
        ' back on, and the connection-error exit in the loop turns screen updating back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The data source is detached first because a DataGridView bound to a data source refuses
        ' Rows.Clear. Afterwards the grid is unbound, which lets rows be added one at a time with
        ' Rows.Add below.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()
        Try
            ' Loop counter used later to copy each grid column's header text onto row 1 of the
            ' sheet.
            Dim tabcount As Integer
            ' Started once before the loop. EndProgressBar is called after each ledger's request
            ' and again on each exit path.
            StartProgressBar1()

            '*********************************************************************************Tally GateWay****************************************************
            Dim str As String = Nothing

            ' Cleared only here, before the loop, so each ledger's request overwrites the previous
            ' one when one of the option buttons is checked.
            RequestXML = Nothing
            ' Holds the names of ledgers whose response was empty or could not be read. It uses
            ' the unescaped p.ToString, so the final message shows the names as given.
            Dim Failed_Ledgers As New List(Of String)
            ' Each element is turned into text with ToString, and the loop order sets the order of
            ' rows in the grid and on the sheet.
            For Each p As Object In Ary_FixedAssetsLedgers

                ' Ledger is not a local, so after the loop it still holds the escaped form of the
                ' last ledger name.
                Ledger = p.ToString
                ' The ledger name is spliced into the XML request inside CHILDOF, so "&" must
                ' become "&amp;", and "<" "&lt;" after the checks below, or the request is
                ' malformed. Double quotes are removed because the name is already wrapped in
                ' quotes there. Accented letters are sent as XML numeric character references.
                ' Each check below runs in turn, so every listed character found is converted.
                If Ledger.Contains("&") Then
                    Try
                        ' The ampersand is escaped before any letter is converted. If this ran
                        ' later, it would also turn the '&' of each '&#194;'-style reference into
                        ' '&amp;', and the request would carry '&amp;#194;' instead of the letter.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("""") Then
                    Try
                        ' Example: 'Plant "A"' becomes 'Plant A' before it is put between the
                        ' quotes of CHILDOF.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try

                End If
                ' Each check from here swaps one letter for its decimal Unicode code point in
                ' reference form. Â is U+00C2, which is 194, so 'Âb' becomes '&#194;b'. Capitals
                ' come first, then lowercase from the â check, and the same references are
                ' searched for again once the response arrives.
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
                ' This letter's code point, U+1E90, needs four decimal digits, 7824, unlike the
                ' three-digit references above.
                If Ledger.Contains("Ẑ") Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception

                    End Try

                End If
                ' The lowercase forms follow. Latin-1 letters sit 32 above their capitals (Â 194,
                ' â 226), and the others sit one above (Ĉ 264, ĉ 265).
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
                ' Runs on every name, after all the letter swaps. No reference made above contains
                ' '<', so the order makes no difference to them, and 'A<B' becomes 'A&lt;B'.
                Ledger = Ledger.Replace("<", "&lt;")

                ' Only exceptions that escape this block reach the connection-error Catch. The
                ' character restoring and HttpReplace calls below have their own empty Catches, so
                ' in practice the request call and the option-button checks are what can end the
                ' whole run here.
                Try
                    ' Both options build the same request. It asks for the collection of vouchers
                    ' that are children of this ledger, dated from 1 April of year gReMinVal to 31
                    ' March of year gReMaxVal. With 2022 and 2023, the range is 01/04/2022 to
                    ' 31/03/2023. If neither option is checked, RequestXML keeps its earlier
                    ' value, which is Nothing for the first ledger.
                    If Rb_TallyGateway.Checked = True Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE><SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                    str = Nothing
                    ' The response is taken as one string. Nothing or an empty string here means
                    ' the ledger is skipped further down.
                    str = Response_TallyRequest()

                    Try
                        If Ledger.Contains("&#194;") Then
                            Try
                                str = str.Replace("?", "Â")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "Â")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                str = str.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "Ĉ")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                str = str.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "Ê")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                str = str.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "Ĝ")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                str = str.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "Ĥ")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                str = str.Replace("?", "Î")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "Î")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                str = str.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "Ĵ")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                str = str.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "Ô")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                str = str.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "Ŝ")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                str = str.Replace("?", "Û")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "Û")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                str = str.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "Ŵ")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                str = str.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "Ŷ")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                str = str.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "Ẑ")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                str = str.Replace("?", "â")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "â")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                str = str.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "ĉ")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                str = str.Replace("?", "ê")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "ê")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                str = str.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "ĝ")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                str = str.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "ĥ")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                str = str.Replace("?", "î")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "î")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                str = str.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "ĵ")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                str = str.Replace("?", "ô")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "ô")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                str = str.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "ŝ")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                str = str.Replace("?", "û")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "û")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                str = str.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "ŵ")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                str = str.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "ŷ")

                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                str = str.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try

                            Try
                                str = str.Replace("�", "ẑ")

                            Catch ex As Exception

                            End Try
                        Else
                            str = str.Replace("?", "")
                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' This ends the whole run. The remaining ledgers are not requested, no sheet
                    ' is written, and the failed-ledger message is not shown; rows already added
                    ' stay only in the grid.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                    Exit Sub
                End Try
                Try
                    ' Called once more outside the request Try, and its errors are ignored in both
                    ' places.
                    HttpReplace()
                Catch ex As Exception

                End Try

                EndProgressBar()
                ' The message shows the escaped name, so a ledger called 'P & M' appears as 'P
                ' &amp; M'.
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' In VB an empty string compares equal to Nothing, so an empty response also lands
                ' here. The ledger is skipped and named in one message after the loop; rows
                ' gathered for other ledgers are kept.
                If str = Nothing Then

                    EndProgressBar()
                    Failed_Ledgers.Add(p.ToString)
                    Continue For
                End If

                Try
                    Dim Mystmk As String = str
                    ' Encoded line breaks and "&quot;" entities are removed before parsing.
                    ' Multi-line text collapses onto one line, and quotes disappear from values.
                    Dim rx3 = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' Example: 'Line1&#13;&#10;Line2' becomes 'Line1Line2', and 'say
                    ' &quot;hi&quot;' becomes 'say hi'.
                    Dim str3 As String = rx3.Replace(Mystmk, "")
                    str = str3
                Catch ex As Exception

                End Try

                Try
                    ' Character code 5 is not allowed in XML 1.0 text, so XmlDocument.Load would
                    ' reject a response containing it; each one becomes a space instead.
                    str = str.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try

                Try
                    ' Any exception from here to the end of the voucher loop goes to the Catch
                    ' that adds the ledger to Failed_Ledgers. That includes a failed fallback load
                    ' or a DATE too short to cut. Rows already added for that ledger stay in the
                    ' grid.
                    Dim doc As New XmlDocument

                    ' If the text still fails to parse, GetNewXMLFile(str) is called and the file
                    ' pfFolderPath\WINCER\T_CAAT\test_Db.XML is loaded instead. That file is
                    ' deleted once the sheet is built. If that load also fails, the Catch around
                    ' this block skips all vouchers of this ledger and names it in the message
                    ' after the loop.
                    Try
                        doc.Load(New IO.StringReader(str))
                    Catch ex As Exception
                        GetNewXMLFile(str)
                        doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    Dim xNode As XmlNodeList
                    ' The path starts at the document root. A response with no vouchers under
                    ' ENVELOPE/BODY/DATA/COLLECTION gives an empty list, and the ledger then adds
                    ' no rows and is not reported as failed.
                    xNode = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each i As XmlNode In xNode
                        ' Declared inside the loop, so each voucher starts with empty values and
                        ' nothing carries over from the one before.
                        Dim vhDate As String = ""
                        Dim vhType As String = ""
                        Dim vhNum As String = ""
                        Dim Date_ As String = Nothing
                        ' The three fields are read in order inside one Try. If DATE is missing,
                        ' SelectSingleNode returns Nothing and InnerText throws, so type and
                        ' number stay empty even when present. A missing VOUCHERTYPENAME likewise
                        ' leaves the number empty.
                        Try
                            vhDate = i.SelectSingleNode("DATE").InnerText
                            vhType = i.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            vhNum = i.SelectSingleNode("VOUCHERNUMBER").InnerText

                        Catch ex As Exception
                        End Try
                        Try
                            ' DATE is read as yyyymmdd. For '20230415', Substring(6,2) gives '15',
                            ' (4,2) gives '04' and (0,4) gives '2023'. CDate checks those pieces
                            ' as a date, but the next line builds the kept text, '15 ' &
                            ' getMonthName('04') & ' 2023'. If CDate throws, the Catch builds the
                            ' same text, so the shown date does not depend on it. An empty DATE
                            ' leaves Date_ as Nothing.
                            If vhDate IsNot Nothing AndAlso Not vhDate = "" Then
                                Date_ = CDate(vhDate.Substring(6, 2) & "/" & vhDate.Substring(4, 2) & "/" & vhDate.Substring(0, 4))
                                Date_ = vhDate.Substring(6, 2) & " " & getMonthName(vhDate.Substring(4, 2)) & " " & vhDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' If DATE has fewer than eight characters, this Substring throws as
                            ' well. The exception then leaves the voucher loop and ends this
                            ' ledger's extraction.
                            Date_ = vhDate.Substring(6, 2) & " " & getMonthName(vhDate.Substring(4, 2)) & " " & vhDate.Substring(0, 4)
                        End Try
                        Try
                            DGV_DisplayExt.Refresh()
                            ' Setting ColumnCount on the unbound grid makes sure six columns exist
                            ' before a row is added: 0 date, 1 entry ledger name, 2 voucher type,
                            ' 3 voucher number, 4 amount carrying a '-', 5 other amounts. When six
                            ' columns already exist, nothing changes.
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception
                        End Try

                        ' Each voucher starts one row. entryCount counts entries across all three
                        ' entry lists read below, so only the voucher's very first entry, from
                        ' whichever list has one, fills this row. Every later entry adds its own
                        ' row repeating the date, type and number. A voucher with no entries keeps
                        ' a row with blank name and amounts, which the column E filter at the end
                        ' removes.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Date_
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vhType
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vhNum
                        ' LEDGERENTRIES.LIST is read first. This loop has no Try of its own, so an
                        ' error here goes straight to the ledger-level Catch.
                        Dim xNodeDetail As XmlNodeList = i.SelectNodes("LEDGERENTRIES.LIST")
                        Dim entryCount As Integer = 0
                        For Each j As XmlNode In xNodeDetail
                            If entryCount = 0 Then
                                Dim Particular As String = ""
                                Dim Amount As String = ""

                                ' LEDGERNAME is read before AMOUNT, so if the name is missing both
                                ' stay empty. An empty amount has no '-' and lands in column 5 as
                                ' ''.
                                Try
                                    Particular = j.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount = j.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Particular
                                ' The sign test looks at the whole text, including any part before
                                ' '='. For example, '-12500.00' goes to column 4 as '12500.00',
                                ' and '5000.00' goes to column 5 unchanged.
                                If Amount.Contains("-") Then
                                    If Amount.Contains("=") Then
                                        ' Split gives the text around each '=', and index 1 is the
                                        ' part after the first one. For 'x = -₹ 8000' that part is
                                        ' ' -₹ 8000', and removing '-₹ ' leaves ' 8000'. Leftover
                                        ' spaces and symbols are stripped in the cleanup pass
                                        ' after the loop.
                                        Dim Amount1() As String = Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                    End If

                                Else
                                    If Amount.Contains("=") Then
                                        ' For 'x = ₹ 8000', index 1 is ' ₹ 8000', and removing ' ₹
                                        ' ' leaves '8000'.
                                        Dim Amount1() As String = Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                    End If
                                End If
                            Else
                                ' Every later entry gets a new row of its own. It uses the same
                                ' six-column guard, repeats the voucher's date, type and number,
                                ' and routes the amount the same way as the first entry.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception
                                End Try

                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Date_
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vhType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vhNum
                                Dim Particular As String = ""
                                Dim Amount As String = ""

                                Try
                                    Particular = j.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount = j.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Particular
                                If Amount.Contains("-") Then
                                    If Amount.Contains("=") Then
                                        Dim Amount1() As String = Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                    End If

                                Else
                                    If Amount.Contains("=") Then
                                        Dim Amount1() As String = Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                    End If

                                End If
                            End If

                            entryCount = entryCount + 1
                        Next

                        ' ALLLEDGERENTRIES.LIST continues the same entryCount, so if
                        ' LEDGERENTRIES.LIST had no entries, the first entry here fills the
                        ' voucher's first row. An error inside stops only this list for this
                        ' voucher.
                        Try

                            Dim xNodeDetail1 As XmlNodeList = i.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each j As XmlNode In xNodeDetail1
                                If entryCount = 0 Then
                                    Dim Particular As String = ""
                                    Dim Amount As String = ""

                                    Try
                                        Particular = j.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = j.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Particular
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim Amount1() As String = Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If

                                    Else
                                        If Amount.Contains("=") Then
                                            Dim Amount1() As String = Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Date_
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vhType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vhNum
                                    Dim Particular As String = ""
                                    Dim Amount As String = ""

                                    Try
                                        Particular = j.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = j.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Particular
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim Amount1() As String = Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If

                                    Else
                                        If Amount.Contains("=") Then
                                            Dim Amount1() As String = Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If

                                    End If
                                End If

                                entryCount = entryCount + 1
                            Next
                        Catch ex As Exception

                        End Try
                        Try

                            ' Ledger allocations nested under inventory entries are read last,
                            ' with the same row and amount rules. The path visits the
                            ' ACCOUNTINGALLOCATIONS.LIST nodes under every
                            ' ALLINVENTORYENTRIES.LIST child of the voucher.
                            Dim xNodeDetail2 As XmlNodeList = i.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")


                            For Each j As XmlNode In xNodeDetail2
                                If entryCount = 0 Then
                                    Dim Particular As String = ""
                                    Dim Amount As String = ""

                                    Try
                                        Particular = j.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = j.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Particular
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim Amount1() As String = Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If

                                    Else
                                        If Amount.Contains("=") Then
                                            Dim Amount1() As String = Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Date_
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vhType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vhNum
                                    Dim Particular As String = ""
                                    Dim Amount As String = ""

                                    Try
                                        Particular = j.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = j.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Particular
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim Amount1() As String = Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If

                                    Else
                                        If Amount.Contains("=") Then
                                            Dim Amount1() As String = Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If
                                End If

                                entryCount = entryCount + 1
                            Next
                        Catch ex As Exception

                        End Try
                    Next
                Catch ex As Exception
                    ' Reached when even the fallback load fails or an error escapes the voucher
                    ' loop. The remaining vouchers of this ledger are skipped and the next ledger
                    ' is processed.
                    Failed_Ledgers.Add(p.ToString)
                End Try
            Next
            ' One message after all ledgers lists each failed name on its own line below the
            ' heading. Processing then goes on to build the sheet from whatever rows were
            ' collected.
            If Failed_Ledgers.Count > 0 Then MessageBox.Show("Error in extracting the transactions of:" & vbCrLf & String.Join(vbCrLf, Failed_Ledgers), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Try
                ' Cuts both amount cells of every row down to digits and '.'. Column 4 first loses
                ' every '-'. For ' 8,000.00 Dr', the loop then removes ' ', ',', 'D' and 'r',
                ' giving '8000.00'. Each Replace removes every copy of a character, and For Each
                ' walks the text as it was before the loop, so a repeated character only costs an
                ' extra Replace. Empty text compares equal to Nothing and is written back as ''.
                For b As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                    If Not DGV_DisplayExt.Rows(b).Cells(4).Value Is Nothing Then
                        DGV_DisplayExt.Rows(b).Cells(4).Value = (DGV_DisplayExt.Rows(b).Cells(4).Value.ToString).Replace("-", "")
                        Dim Str1 As String = DGV_DisplayExt.Rows(b).Cells(4).Value
                        If Str1 = Nothing Then
                        Else
                            For Each c As Char In Str1
                                Select Case c
                                    Case "0" To "9", "."
                                    Case Else
                                        Str1 = Str1.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(b).Cells(4).Value = Str1
                    End If



                    ' Column 5 gets the same digit-and-dot filter. It needs no separate '-' step,
                    ' because the filter removes '-' too.
                    If Not DGV_DisplayExt.Rows(b).Cells(5).Value Is Nothing Then
                        Dim Str1 As String = DGV_DisplayExt.Rows(b).Cells(5).Value
                        If Str1 = Nothing Then
                        Else
                            For Each c As Char In Str1
                                Select Case c
                                    Case "0" To "9", "."
                                    Case Else
                                        Str1 = Str1.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(b).Cells(5).Value = Str1
                    End If
                Next
            Catch ex As Exception


            End Try

            ' Right alignment here affects only the grid display; the sheet's alignment is set
            ' separately below.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' Set before the empty check, so it has this value on both the empty path and the
            ' filled path.
            GFName = "FixedAssets4AddtValue"

            ' With no rows collected, a sheet saying 'No Records Found' is added and the method
            ' returns at once. None of the formatting, EmpRow or the filtering below runs.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()
                Try
                    ' Worksheets.Add inserts the sheet right after the active one and makes it the
                    ' active sheet, which is why the renaming and writing below go through
                    ' ActiveSheet.
                    Dim Wysheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim ListName As String = "FixedAssets4AddtValue"

                    Try
                        ' The sheet is named 'Vch_' plus the entry looked up for
                        ' 'FixedAssets4AddtValue'. If the lookup or the rename fails, the sheet
                        ' keeps Excel's default name.
                        SheetFileName = GlobalVariable1.ListOfSheetNames(ListName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & SheetFileName
                    Catch ex As Exception

                    End Try
                    ' The whole sheet is selected and cleared, so the Bold set on Selection below
                    ' applies to every cell, not only A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Catch ex As Exception

                End Try
                Exit Sub
            End If
            ' Same new-sheet and naming step as the empty path, now for a sheet that will receive
            ' the grid rows.
            Dim Sheet1_Recquest_Body = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim ListName1 As String = "FixedAssets4AddtValue"

            Try
                SheetFileName = GlobalVariable1.ListOfSheetNames(ListName1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' Row 1 gets the grid's header texts, one cell per column, which gives six cells for
            ' the six columns.
            For tabcount = 0 To DGV_DisplayExt.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, tabcount + 1) = DGV_DisplayExt.Columns(tabcount).HeaderText.ToString
            Next

            Dim activeSheetObj As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With activeSheetObj
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The grid is copied as tab-separated Unicode text without its headers, through
                ' the system clipboard, replacing whatever the clipboard held. Pasting at A3 puts
                ' the first data row on row 3, so row 2 stays empty between the headers and the
                ' data.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                Dim dataobj1 As DataObject = DGV_DisplayExt.GetClipboardContent()

                Dim clipstring1 As String = (TryCast(dataobj1.GetData(DataFormats.UnicodeText), String))

                Clipboard.SetText(clipstring1, TextDataFormat.UnicodeText)

                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With

            ' Only the activeSheetObj reference goes to releaseObject1. Every later step reaches
            ' the sheet through a fresh ActiveSheet call.
            releaseObject1(activeSheetObj)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Top and left alignment are set on the whole used range. The right alignment set
            ' further down then overrides columns A, D, E and F.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' With row 2 selected, FreezePanes freezes the rows above it, which keeps the header
            ' row in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Any used column wider than 80 characters is capped at 80 and set to wrap, so long
            ' names spread over more lines instead of widening the column. A width of 95 becomes
            ' 80 with wrapping, and a width of 40 is left alone.
            For sht = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, sht + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, sht + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, sht + 1).select
            Next
            Try
                ' Selecting A2 and then its entire column right-aligns column A. Columns D, E and
                ' F follow through Application.Cells, which refers to the active sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                ' Excel's built-in 'Comma' style is applied to the two amount columns, E and F.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select
            EndProgressBar()
            Try
                ' Deletes the fallback file written when a response had to be reloaded from disk.
                ' This runs whether or not the fallback was used, and errors are ignored.
                Dim path As String = pfFolderPath & "\WINCER\T_CAAT\test_Db.XML"
                If (System.IO.File.Exists(path)) Then
                    System.IO.File.Delete(path)
                End If
            Catch ex As Exception

            End Try

            FreezeHeaderRow()
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select
        Catch ex As Exception

            ' On any error in the block above, only the Excel settings are restored. No message is
            ' shown, and execution continues with EmpRow and the filtering below.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Try
            ' Called before LR is read, so the row count below reflects whatever EmpRow leaves on
            ' the active sheet.
            Call EmpRow()
        Catch ex As Exception

        End Try

        ' Rows in the used range. Since the header sits in row 1, this is the last used row: 250
        ' when the data runs through row 250.
        Dim LR As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' Toggles AutoFilter on the block around A1. The two passes below filter it on field 5
            ' and delete what is shown.
            Globals.ThisAddIn.Application.Selection.AutoFilter
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & LR & "").Select

            ' Field 5 is column E, the amounts that carried a '-'. The '=' criterion leaves only
            ' rows with a blank E visible, and deleting the selected rows 2 to LR removes them;
            ' ShowAllData brings the rest back. Rows with only a column F amount, or none at all,
            ' are dropped here.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & LR & "").AutoFilter(Field:=5, Criteria1:="=")
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The workbook is saved between the two filter passes, with prompts off so no dialog
            ' appears.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save
            ' LR1 is the row count after the blank rows are gone. The row selection on the next
            ' line still uses the earlier LR.
            Dim LR1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & LR & "").Select()

            ' The second pass shows the rows whose column E value is below 5000 and deletes them,
            ' so only amounts of 5000 or more stay. For example, 4999.99 is removed, while 5000
            ' and 12500 stay.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & LR1 & "").AutoFilter(Field:=5, Criteria1:="<5000", Operator:=Microsoft.Office.Interop.Excel.XlAutoFilterOperator.xlAnd)
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
            ' Column F, the amounts without a '-', is removed, leaving five columns, and E1 is
            ' then titled 'Amount'.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete


            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
