' Fetches the vouchers posted to each ledger in Ary_FixedAssetsLedgers for the period set in the
' two date pickers, and puts one grid row per ledger entry into DGV_DisplayExt. It then turns that
' grid into a new worksheet. For each ledger, the name is escaped and placed in an XML export
' request held in RequestXML. The reply from Response_TallyRequest is patched, cleaned and parsed
' with XmlDocument. After all ledgers are done, the amount columns are cut down to digits and
' points, the grid is pasted onto a new sheet through the clipboard, and two AutoFilter passes
' delete rows with an empty column E or a column E below 5000 before column F is dropped. The form
' fields Ledger, RequestXML, GFName and SheetFileName are written along the way.
Imports Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions

Partial Public Class Frm_LedgerScrutiny_3
    ''' <summary>
    ''' Takes no parameters and returns nothing. Its input comes from form controls and fields, and
    ''' its output goes to DGV_DisplayExt and to a new sheet in the active workbook. Most steps sit
    ''' in their own Try blocks with empty Catches. An exception outside them reaches the outer
    ''' Catch, which restores screen updating and alerts, shows the message and returns.
    ''' </summary>
    Private Sub FixedAssets4AdditionalValue()
        ' Screen updating and alerts are switched off for the whole run. The outer Catch turns
        ' both back on. The connection-error exit turns on only screen updating.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The grid must be unbound before Rows.Clear, because a data-bound DataGridView throws
        ' when its rows are cleared in code. Below, rows are added by hand, one per ledger entry.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()
        ' r later holds the used-row count of the finished sheet. It bounds the rows selected for
        ' both AutoFilter deletions at the end.
        Dim r As Integer
        Try
            ' The progress bar is started once, before the loop. EndProgressBar is called at the
            ' end of every ledger and again on the empty-reply, error and final paths.
            StartProgressBar1()
            Dim TallyResponse As String = Nothing
            ' RequestXML is cleared once here. It is then rebuilt for every ledger just before
            ' Response_TallyRequest, which is called with no arguments.
            RequestXML = Nothing
            ' Each entry is turned into text with ToString and stored in the form field Ledger.
            ' All escaping below rewrites that field, so after the loop Ledger holds the last
            ' escaped name, not the raw one.
            For Each Led As Object In Ary_FixedAssetsLedgers
                Ledger = Led.ToString
                ' Each check below runs in turn, so every listed character found in the name is
                ' replaced. The & check runs first, so an entity added by a later check is never
                ' escaped again. For example "Plant & Machinery" is sent as
                ' "Plant &amp; Machinery".
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' Double quotes are deleted rather than escaped. The name is later wrapped in
                ' literal quote marks inside CHILDOF, where a quote inside it would end the value
                ' early. A name such as 12" Lathe is therefore requested as 12 Lathe.
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try
                End If
                ' From here on, each listed circumflex letter, capital and small, becomes a
                ' decimal numeric character reference; Â becomes &#194;, for instance. The same
                ' entity strings are searched for again after the reply arrives, to decide which
                ' letter to put back into it.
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
                ' Angle brackets are escaped last, after the & step, so the & inside &lt; and &gt;
                ' is not escaped a second time. A name A<B goes out as A&lt;B.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                Try

                    ' The request asks for a collection of vouchers under the ledger named in
                    ' CHILDOF, fetching the fields listed in FETCH. Day, month and year are joined
                    ' with slashes without zero padding and wrapped in quote marks. A picker on
                    ' day 5 of month 4 therefore gives 5/4/ followed by the four-digit year.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    TallyResponse = Nothing
                    ' The reply comes back as one string. An exception here, or while building the
                    ' request above, lands in the Catch further down. That Catch ends the whole
                    ' method, so no later ledger is fetched.
                    TallyResponse = Response_TallyRequest()
                    ' The whole restoring chain sits in one Try. If the reply is Nothing, any
                    ' Replace on it throws and is swallowed, and the reply stays Nothing for the
                    ' empty check below.
                    Try
                        ' Only the first entity in this chain that the escaped name contains
                        ' decides the letter. Every ? and every replacement character in the whole
                        ' reply, not only inside the name, becomes that one letter. A name with
                        ' both Ê and ô takes the Ê branch, so every such character comes back as
                        ' Ê.
                        If Ledger.Contains("&#194;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Î")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                TallyResponse = TallyResponse.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                TallyResponse = TallyResponse.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ' With no listed circumflex letter in the name, every ? in the reply
                            ' is deleted, wherever it appears in the text.
                            TallyResponse = TallyResponse.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' HttpReplace takes no arguments and nothing it returns is used here. It
                        ' runs once inside this Try and again just after it, and exceptions are
                        ' ignored both times.
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' The message is shown and screen updating is restored, then the method
                    ' returns. Ledgers not yet processed are left out, and no sheet is created for
                    ' the ones already read.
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

                ' Ledger is shown after escaping, so a name containing & appears with &amp;.
                PRISAREX_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' In Visual Basic an empty string also equals Nothing, so an empty reply is
                ' skipped as well, and the next ledger is requested.
                If TallyResponse = Nothing Then
                    EndProgressBar()
                    Continue For
                End If
                Try
                    Dim str As String = TallyResponse
                    ' Encoded line breaks and &quot; entities are deleted outright. Multi-line
                    ' narrations are therefore joined without a separator and lose their quote
                    ' marks.
                    Dim regex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' The entities are removed from the raw text before parsing, so they never
                    ' reach XmlDocument. If the regex step throws, the reply is parsed unchanged.
                    Dim stringReplaced As String = regex.Replace(str, "")
                    TallyResponse = stringReplaced
                Catch ex As Exception

                End Try


                Try
                    ' Character 5 is a control character that XML 1.0 does not allow in a
                    ' document, so XmlDocument.Load would reject the text. Each one becomes a
                    ' space.
                    TallyResponse = TallyResponse.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try

                Try
                    Dim xd As New System.Xml.XmlDocument

                    Try
                        ' The reply is first parsed straight from memory. If that fails,
                        ' GetNewXMLFile is given the reply, and test_Db.XML under pfFolderPath is
                        ' loaded instead. If that load fails too, the exception reaches the Catch
                        ' around the voucher loop, and this ledger adds no rows.
                        xd.Load(New IO.StringReader(TallyResponse))
                    Catch ex As Exception
                        GetNewXMLFile(TallyResponse)
                        xd.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                    End Try


                    ' The absolute path selects the VOUCHER elements of the reply's collection. A
                    ' reply with any other shape gives an empty list, so that ledger adds no rows.
                    Dim nodes As System.Xml.XmlNodeList = xd.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each nd As Xml.XmlNode In nodes
                        Dim VchDateAsString, VchTypeAsString, VchNumAsString As String
                        VchDateAsString = "" : VchTypeAsString = "" : VchNumAsString = ""
                        ' date1 stays Nothing when DATE is empty or missing. Every row of that
                        ' voucher then has a blank date cell.
                        Dim date1 As String = Nothing
                        Try
                            ' The three fields are read in order inside one Try. If DATE is
                            ' missing, SelectSingleNode returns Nothing and reading InnerText
                            ' throws before the later reads, so type and number stay empty as
                            ' well.
                            VchDateAsString = nd.SelectSingleNode("DATE").InnerText
                            VchTypeAsString = nd.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            VchNumAsString = nd.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                        End Try


                        Try
                            If VchDateAsString IsNot Nothing AndAlso VchDateAsString <> "" Then
                                ' DATE is read as yyyyMMdd, so "20230415" gives "15 " &
                                ' getMonthName("04") & " 2023". The CDate result is overwritten on
                                ' the next line, so both paths produce the same text. A DATE
                                ' shorter than 8 characters makes the
                                ' Substring in the Catch throw as well. That exception reaches the
                                ' Catch of the enclosing Try, and the remaining vouchers of this
                                ' ledger are skipped.
                                date1 = CDate(VchDateAsString.Substring(6, 2) & "/" & VchDateAsString.Substring(4, 2) & "/" & VchDateAsString.Substring(0, 4))
                                date1 = VchDateAsString.Substring(6, 2) & " " & getMonthName(VchDateAsString.Substring(4, 2)) & " " & VchDateAsString.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            date1 = VchDateAsString.Substring(6, 2) & " " & getMonthName(VchDateAsString.Substring(4, 2)) & " " & VchDateAsString.Substring(0, 4)
                        End Try
                        Try
                            DGV_DisplayExt.Refresh()
                            ' Setting ColumnCount to 6 creates six unbound columns on the first
                            ' voucher, and later calls with the same value leave them as they are.
                            ' The columns hold date, ledger name, voucher type, voucher number,
                            ' the minus-signed amount and any other amount.
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception
                        End Try
                        ' The first row of each voucher is created up front with date, type and
                        ' number. The first ledger entry found then fills that row's name and
                        ' amount. A voucher with no entries in any of the three lists keeps this
                        ' row with those cells empty.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = date1
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchTypeAsString
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumAsString
                        ' i counts entries across all three lists of the voucher and is never
                        ' reset between them. Only the very first entry fills the row added above;
                        ' every later one, from whichever list, adds its own row. For example, one
                        ' LEDGERENTRIES.LIST entry plus two ALLLEDGERENTRIES.LIST entries give
                        ' three rows.
                        Dim nodeSubList_Ledger As System.Xml.XmlNodeList = nd.SelectNodes("LEDGERENTRIES.LIST")
                        Dim i As Integer = 0
                        For Each node As System.Xml.XmlNode In nodeSubList_Ledger
                            If i = 0 Then
                                Dim LedgerName, LedgerAmount As String
                                LedgerName = "" : LedgerAmount = ""
                                Try
                                    ' LEDGERNAME is read before AMOUNT inside one Try, so a
                                    ' missing name also leaves the amount empty. An empty amount
                                    ' has no minus sign, so it lands in column 5 as an empty
                                    ' string.
                                    LedgerName = node.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerAmount = node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                ' A minus sign anywhere sends the amount to column 4, otherwise it
                                ' goes to column 5. If the text has an =, only the part after the
                                ' first = is kept, and the currency prefix is removed. For
                                ' example, x = -₹ 800.00 leaves " 800.00", and a plain -1500.00
                                ' becomes 1500.00.
                                If LedgerAmount.Contains("-") Then
                                    If LedgerAmount.Contains("=") Then
                                        Dim splitedAmt() As String = LedgerAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = splitedAmt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                    End If

                                Else
                                    If LedgerAmount.Contains("=") Then
                                        Dim splitedAmt() As String = LedgerAmount.Split("=")
                                        ' For an unsigned amount, the prefix removed is ₹ with a
                                        ' space on each side. So x = ₹ 800.00 gives 800.00, and
                                        ' any other stray characters are stripped in the pass
                                        ' after the loop.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = splitedAmt(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                    End If
                                End If
                            Else
                                ' Each entry after the first gets a fresh row with the voucher's
                                ' date, type and number repeated. Every sheet row therefore
                                ' carries its own voucher details when it is filtered later.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = date1
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchTypeAsString
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumAsString
                                Dim LedgerName, LedgerAmount As String
                                LedgerName = "" : LedgerAmount = ""
                                Try
                                    LedgerName = node.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerAmount = node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                If LedgerAmount.Contains("-") Then
                                    If LedgerAmount.Contains("=") Then
                                        Dim splitedAmt() As String = LedgerAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = splitedAmt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                    End If
                                Else
                                    If LedgerAmount.Contains("=") Then
                                        Dim splitedAmt() As String = LedgerAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = splitedAmt(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                    End If
                                End If

                            End If
                            i = i + 1
                        Next
                        ' This Try wraps the whole loop, so an exception on one entry abandons the
                        ' rest of this list. The inventory allocations below are still read.
                        Try

                            ' These entries are handled exactly like LEDGERENTRIES.LIST entries.
                            ' Because i carries on from the previous list, one of them fills the
                            ' first row only when the voucher had no LEDGERENTRIES.LIST entry.
                            Dim nodeSubList_AllLedger As System.Xml.XmlNodeList = nd.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each Allnode As System.Xml.XmlNode In nodeSubList_AllLedger
                                If i = 0 Then
                                    Dim LedgerName, LedgerAmount As String
                                    LedgerName = "" : LedgerAmount = ""
                                    Try
                                        LedgerName = Allnode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerAmount = Allnode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    If LedgerAmount.Contains("-") Then
                                        If LedgerAmount.Contains("=") Then
                                            Dim splitedAmt() As String = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = splitedAmt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Dim splitedAmt() As String = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = splitedAmt(1).Replace(" ₹ ", "")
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
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = date1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchTypeAsString
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumAsString
                                    Dim LedgerName, LedgerAmount As String
                                    LedgerName = "" : LedgerAmount = ""
                                    Try
                                        LedgerName = Allnode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerAmount = Allnode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    If LedgerAmount.Contains("-") Then
                                        If LedgerAmount.Contains("=") Then
                                            Dim splitedAmt() As String = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = splitedAmt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Dim splitedAmt() As String = LedgerAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = splitedAmt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If
                                    End If

                                End If
                                i = i + 1
                            Next
                        Catch ex As Exception

                        End Try
                        Try

                            ' Ledger allocations nested under inventory entries are read last,
                            ' with the same split of amounts into columns 4 and 5. The path is
                            ' relative to the voucher node, so only allocations under that
                            ' voucher's own ALLINVENTORYENTRIES.LIST elements are taken.
                            Dim nodes1 As System.Xml.XmlNodeList = nd.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each Allnode As System.Xml.XmlNode In nodes1
                                If i = 0 Then
                                    Dim EnrydetAmt, LedgerNames As String
                                    EnrydetAmt = ""
                                    LedgerNames = ""
                                    Try
                                        LedgerNames = Allnode.SelectSingleNode("LEDGERNAME").InnerText
                                        EnrydetAmt = Allnode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerNames
                                    If EnrydetAmt.Contains("-") Then
                                        If EnrydetAmt.Contains("=") Then
                                            Dim splitedAmt() As String = EnrydetAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = splitedAmt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = EnrydetAmt.Replace("-", "")
                                        End If

                                    Else
                                        If EnrydetAmt.Contains("=") Then
                                            Dim splitedAmt() As String = EnrydetAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = splitedAmt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = EnrydetAmt
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = date1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchTypeAsString
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumAsString
                                    Dim EnrydetAmt, LedgerNames As String
                                    EnrydetAmt = ""
                                    LedgerNames = ""
                                    Try
                                        LedgerNames = Allnode.SelectSingleNode("LEDGERNAME").InnerText
                                        EnrydetAmt = Allnode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerNames
                                    If EnrydetAmt.Contains("-") Then
                                        If EnrydetAmt.Contains("=") Then
                                            Dim splitedAmt() As String = EnrydetAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = splitedAmt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = EnrydetAmt.Replace("-", "")
                                        End If

                                    Else
                                        If EnrydetAmt.Contains("=") Then
                                            Dim splitedAmt() As String = EnrydetAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = splitedAmt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = EnrydetAmt
                                        End If
                                    End If
                                End If
                                i = i + 1
                            Next

                        Catch ex As Exception

                        End Try


                    Next
                Catch ex As Exception

                End Try
            Next

            Try


                ' This pass runs over every grid row after all ledgers have been fetched. Column 4
                ' first loses any minus sign still left, then both amount columns keep only digits
                ' and points, so 1,500.00 Dr becomes 1500.00. A cell holding an empty string is
                ' written back unchanged.
                For j = 0 To DGV_DisplayExt.Rows.Count - 1
                    If DGV_DisplayExt.Rows(j).Cells(4).Value IsNot Nothing Then
                        DGV_DisplayExt.Rows(j).Cells(4).Value = DGV_DisplayExt.Rows(j).Cells(4).Value.ToString.Replace("-", "")
                        Dim strng_4 As String = DGV_DisplayExt.Rows(j).Cells(4).Value
                        If strng_4 <> Nothing Then
                            ' For Each takes its enumerator once, so the loop walks the string as
                            ' it was before any Replace. Each Replace removes every copy of that
                            ' character, so meeting the same character later has no further
                            ' effect.
                            For Each c As Char In strng_4
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        strng_4 = strng_4.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(j).Cells(4).Value = strng_4
                    End If
                    If DGV_DisplayExt.Rows(j).Cells(5).Value IsNot Nothing Then
                        Dim strng_5 As String = DGV_DisplayExt.Rows(j).Cells(5).Value
                        If strng_5 <> Nothing Then
                            For Each c As Char In strng_5
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        strng_5 = strng_5.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(j).Cells(5).Value = strng_5
                    End If
                Next
            Catch ex As Exception

            End Try

            ' These alignments apply only to the grid on screen. The sheet gets its own alignment
            ' after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' GFName is set before the branch, so it holds this value on both the empty path and
            ' the filled path.
            GFName = "FixedAssets4AddtValue"
            ' With no rows at all, a new sheet saying No Records Found is added and the method
            ' returns. That return skips EmpRow and the filter steps at the end.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()
                Try
                    ' Worksheets.Add places the new sheet after the active one and makes it
                    ' active. That is why every following line can work through ActiveSheet.
                    Dim Newsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim sheetnameS = "FixedAssets4AddtValue"
                    Try

                        ' The name returned by ListOfSheetNames is stored in SheetFileName before
                        ' it is applied. If naming throws, the sheet keeps the default name Excel
                        ' gave it.
                        SheetFileName = ListOfSheetNames(sheetnameS)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch

                    End Try


                    ' A1:XFD1048576 covers every cell of a worksheet. The whole new sheet is
                    ' cleared, and through the same selection every cell is set to bold.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Catch ex As Exception
                End Try
                Exit Sub
            Else


                ' As in the empty case, the sheet is added after the active one and becomes
                ' ActiveSheet for everything that follows.
                Dim Newsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim sheetname = "FixedAssets4AddtValue"
                Try

                    SheetFileName = ListOfSheetNames(sheetname)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch

                End Try
                Try
                    ' Delimiters runs on the new, empty sheet before any data is written, and any
                    ' exception from it is ignored.
                    Delimiters()
                Catch ex As Exception

                End Try
                ' Row 1 receives the grid's header texts, one per column. Sheet columns A to F
                ' therefore line up with grid columns 0 to 5.
                For co As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, co + 1) = DGV_DisplayExt.Columns(co).HeaderText.ToString
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim missingValue As Object = System.Reflection.Missing.Value
                Dim ws As Object = xlWorkSheet
                ws.Range("A1", missingValue).EntireRow.Font.Bold = True
                ' The grid is copied without headers as Unicode text, which puts tabs between
                ' cells and line breaks between rows. That text replaces whatever was on the
                ' system clipboard. Pasting at A3 leaves row 2 empty between the header and the
                ' data.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                Dim mDataString As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(mDataString, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                ws = Nothing
                releaseObject1(xlWorkSheet)


                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Selecting row 2 before turning on FreezePanes freezes everything above it, so
                ' header row 1 stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Every used column has just been autofitted. Any column wider than 80 is then
                ' capped at 80 with wrapping on, so long ledger names wrap instead of stretching
                ' the column.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then

                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
                Next
                Try
                    ' Columns A, D, E and F are right-aligned here, which overrides the sheet-wide
                    ' left alignment set above. Application.Cells refers to the active sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 1).select
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select  'Format the Debit and Credit as Accounting, 2-decimal
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                EndProgressBar()
                Try
                    ' The temporary XML file written by the fallback parse is deleted only on this
                    ' path. The empty-grid path returns before reaching it.
                    If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                        System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception
                End Try
                FreezeHeaderRow()
                Try
                    HormoniseColName()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            End If
        Catch ex As Exception
            ' This Catch handles any exception not caught further in. It restores both Excel
            ' settings and shows the message, then returns before EmpRow and the filtering.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            ' EmpRow runs on the finished sheet before the used-row count is taken, so r reflects
            ' whatever rows remain after it.
            EmpRow()
        Catch ex As Exception

        End Try
        ' UsedRange starts at row 1 here, so r is the last used row number. For example, r of 120
        ' selects rows 2:120 and filters $A$1:$F$120.
        r = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' AutoFilter on A1 turns the filter buttons on for the data block. Rows 2 to r are
            ' selected before the filter is set. With a filter active, deleting that selection of
            ' whole rows removes only the rows still visible.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & r & "").Select()

            ' Field 5 is column E, and the criterion = shows only blank cells. The deletion
            ' therefore removes every row whose column E is empty, meaning every entry whose
            ' amount went to column F. ShowAllData then unhides the remaining rows.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & r & "").AutoFilter(Field:=5, Criteria1:="=")
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The workbook is saved after the first deletion and before the second. The saved file
            ' therefore still holds column E amounts below 5000 and still has column F.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            ' TotalRows counts the rows left after the blank deletion and bounds the second filter
            ' range. The row selection still uses the earlier r, which is at least as large.
            Dim TotalRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & r & "").Select()
            ' The second filter shows rows whose column E is below 5000, and deleting them keeps
            ' only amounts of 5000 or more. A row with 4999.99 is removed, while one with 5000
            ' stays.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & TotalRows & "").AutoFilter(Field:=5, Criteria1:="<5000", Operator:=XlAutoFilterOperator.xlAnd)
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            ' Only column E amounts are left, so column F is dropped and the E header is renamed
            ' Amount. The sheet ends with date, ledger name, voucher type, voucher number and
            ' Amount.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete
            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try
    End Sub

End Class
