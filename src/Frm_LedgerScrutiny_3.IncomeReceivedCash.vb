' Builds a worksheet of cash vouchers, handling each name in Ary_IncomeReceivedCash4Ledgers in
' turn. Each name is escaped into the class field Ledger and placed in an XML export request held
' in the field RequestXML. The reply from Response_TallyRequest has its lost accented letters
' patched, is parsed, and becomes rows of DGV_DisplayExt, one row per ledger entry. A voucher's
' rows are dropped again unless one of its entries names a ledger exactly "Cash". After the last
' name, the amount cells are cut down to digits and dots, the grid is pasted through the clipboard
' into a new sheet after the active one, and that sheet is formatted.
Imports System.IO
Imports System.Management
Imports Microsoft.Office.Interop.Excel.XlHAlign
Imports Microsoft.Office.Interop.Excel.XlVAlign
Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Most steps sit in their own Try with an empty Catch, so a failure on one field, voucher or
    ''' ledger only skips that part and the run goes on. Only an exception while building the
    ''' request or calling Response_TallyRequest ends the whole method early, through the Catch with
    ''' the connection message.
    ''' </summary>
    Private Sub IncomeReceivedCash()
        Try


            ' Redraws and Excel prompts stay off while the grid and sheet are built. The
            ' connection-error exit turns ScreenUpdating back on, and the failure exit at the end
            ' restores both settings.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The grid is unbound before Rows.Clear because a DataGridView bound to a data source
            ' does not let its rows be cleared directly. From here on, rows are added by hand, six
            ' cells wide.
            DGV_DisplayExt.DataSource = Nothing
            DGV_DisplayExt.Rows.Clear()
            StartProgressBar1()

            ' XMLFromTally holds one ledger's response at a time and is overwritten on each pass.
            ' RequestXML is a class field rather than a local.
            Dim XMLFromTally As String = Nothing
            RequestXML = Nothing
            ' Every ledger name gets its own request and response, and responses are never merged.
            ' The grid rows of all ledgers build up together until the loop ends.
            For Each item In Ary_IncomeReceivedCash4Ledgers
                ' Ledger is a class field, so after the loop it still holds the last ledger name
                ' in its escaped form.
                Ledger = item.ToString
                ' The checks below run in turn from top to bottom, so a name holding several of
                ' these characters has every one rewritten.
                If Ledger.Contains("&") Or Ledger.Contains("<") Then
                    Try
                        ' The name goes into the element text of CHILDOF, where a bare "&" or "<"
                        ' would make the request malformed XML.
                        Ledger = Ledger.Replace("&", "&amp;").Replace("<", "&lt;")
                    Catch ex As Exception

                    End Try
                End If
                ' A double quote is dropped rather than escaped because the name is placed between
                ' literal double quotes inside CHILDOF, where a quote in the name would end that
                ' quoted value early. A name written A "B" C is sent as A B C.
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "")

                    Catch ex As Exception

                    End Try
                End If
                ' The "&" escaping above must stay ahead of these letter checks. If it ran
                ' afterwards, it would also catch the "&" of "&#194;" and send "&amp;#194;"
                ' instead.
                If Ledger.Contains("Â") Then
                    Try
                        ' Accented letters are sent as decimal character references, for example
                        ' "Â" becomes "&#194;", its Unicode code point. The response branches
                        ' further down test for these same references, so both lists must change
                        ' together.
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
                ' Lowercase letters have references of their own. For the Latin-1 letters the
                ' lowercase form is 32 higher ("Â" 194, "â" 226); for the other letters it is one
                ' higher ("Ĉ" 264, "ĉ" 265). Any letter added here also needs an ElseIf branch in
                ' the response chain below.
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


                ' Exceptions from building the request or from Response_TallyRequest land in the
                ' Catch at the end of this block, which ends the method. Errors while patching the
                ' response are caught inside and do not.
                Try
                    ' Each date goes in as day/month/year, taken from the picker's date parts with
                    ' no zero padding, and wrapped in literal double quotes made by the doubled ""
                    ' escapes. The escaped ledger name is quoted the same way inside CHILDOF.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                    XMLFromTally = Nothing
                    ' The request reaches this call through the shared field RequestXML, set on
                    ' the line above, not through a parameter. That field must be assigned before
                    ' the call each time.
                    XMLFromTally = Response_TallyRequest()

                    ' If Response_TallyRequest returned Nothing, the first Replace below throws
                    ' and this block's empty Catch leaves XMLFromTally as Nothing. The empty check
                    ' further down then skips the ledger.
                    Try
                        ' The escaped Ledger shows which accented letter the name held. Only the
                        ' first matching reference in this chain is used: a name holding both "Â"
                        ' and "ê" gets every lost mark in the response restored as "Â".
                        If Ledger.Contains("&#194;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "Â")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "Î")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "â")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "ê")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "î")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "ô")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "û")
                            Catch ex As Exception

                            End Try


                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                XMLFromTally = XMLFromTally.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLFromTally = XMLFromTally.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            XMLFromTally = XMLFromTally.Replace("?", "")
                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' A connection failure stops the whole run, not just this ledger. Rows already
                    ' gathered in the grid are never written to a sheet, and the file cleanup and
                    ' the calls after the outer Try do not run.
                    EndProgressBar()

                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    ' Any ledger that reaches this line has already passed through HttpReplace
                    ' once inside the block above.
                    HttpReplace()
                Catch ex As Exception

                End Try
                ' The progress bar is ended and the processThread message shown once per ledger,
                ' after its response is in hand and before it is parsed.
                EndProgressBar()
                ' The message shows the name after escaping, so "&" appears as "&amp;".
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")


                ' In VB a String compared with Nothing is also true for "". An empty response
                ' therefore skips just this ledger, and the run goes on with the next one.
                If XMLFromTally = Nothing Then
                    EndProgressBar()
                    ' Continue For keeps the grid rows from earlier ledgers and goes on to the
                    ' next name.
                    Continue For
                End If


                Try


                    Dim input1 = XMLFromTally

                    ' Encoded line breaks and &quot; entities are removed before parsing, so text
                    ' reaches the grid without line breaks or double quotes.
                    Dim REptn As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)

                    Dim Result1 = REptn.Replace(input1, "")

                    XMLFromTally = Result1
                Catch ex As Exception

                End Try
                Try

                    ' Chr(5) is a control character that XML 1.0 does not allow, so it becomes a
                    ' space before parsing. Left in, XmlDocument.Load would reject the text.
                    XMLFromTally = XMLFromTally.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try

                Try


                    Dim xmldoc1 As New System.Xml.XmlDocument
                    ' With no resolver, the document loads without fetching any DTD or external
                    ' entity it refers to.
                    xmldoc1.XmlResolver = Nothing
                    Try
                        xmldoc1.Load(New StringReader(XMLFromTally))
                    Catch ex As Exception

                        ' When the text will not parse, GetNewXMLFile is given it and the document
                        ' is loaded from test_Db.XML under pfFolderPath instead. If that load also
                        ' fails, the empty Catch at the end of this block skips the rest of the
                        ' ledger.
                        GetNewXMLFile(XMLFromTally)
                        xmldoc1.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try


                    Dim ProductList_1 As System.Xml.XmlNodeList
                    ' The path is absolute, so it is matched from the document root. Each VOUCHER
                    ' node becomes one group of grid rows.
                    ProductList_1 = xmldoc1.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each LedProductnode As Xml.XmlNode In ProductList_1

                        ' VchColCount counts the rows this voucher adds, so they can be taken off
                        ' the end of the grid again. Ary_LED_Name collects the ledger names of its
                        ' entries for the Cash test.
                        Dim VchColCount As Integer = 0
                        Dim Ary_LED_Name As New ArrayList
                        Dim VoucherDate As String = "" : Dim VchTYpe As String = "" : Dim VchNo As String = ""
                        Dim VOUCHER_Date As String = Nothing
                        ' All three fields share one Try. If a node is missing, its InnerText
                        ' throws and the later fields keep "". A voucher with no VOUCHERTYPENAME
                        ' therefore also shows no VOUCHERNUMBER.
                        Try
                            VoucherDate = LedProductnode.SelectSingleNode("DATE").InnerText
                            VchTYpe = LedProductnode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            VchNo = LedProductnode.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            ' DATE is read as eight characters, yyyymmdd: Substring(0, 4) is the
                            ' year, (4, 2) the month and (6, 2) the day. An empty DATE leaves
                            ' VOUCHER_Date as Nothing and the date cell blank.
                            If VoucherDate IsNot Nothing AndAlso VoucherDate <> "" Then
                                ' If CDate rejects the day/month/year text under the current
                                ' culture, the Catch builds the same text as the next line. The
                                ' cell value therefore does not depend on that check.
                                VOUCHER_Date = CStr(CDate(VoucherDate.Substring(6, 2) & "/" & VoucherDate.Substring(4, 2) & "/" & VoucherDate.Substring(0, 4)))

                                ' The stored text is the day, the month name from getMonthName
                                ' given the two-digit month, and the year, separated by spaces.
                                VOUCHER_Date = VoucherDate.Substring(6, 2) & " " & getMonthName(VoucherDate.Substring(4, 2)) & " " & VoucherDate.Substring(0, 4)

                            End If
                        Catch ex As Exception
                            ' A DATE shorter than eight characters
                            ' throws again here. That leaves the voucher loop and skips the
                            ' remaining vouchers of this ledger.
                            VOUCHER_Date = VoucherDate.Substring(6, 2) & " " & getMonthName(VoucherDate.Substring(4, 2)) & " " & VoucherDate.Substring(0, 4)
                        End Try

                        Try

                            DGV_DisplayExt.Refresh()
                            ' ColumnCount is set before every Rows.Add because the unbound grid
                            ' may have no columns yet. Cells 0 to 5 hold the date, ledger name,
                            ' voucher type, voucher number, the amount of a negative entry and the
                            ' amount of a non-negative entry.
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception

                        End Try

                        ' The voucher's first row is added here with its date, type and number.
                        ' The first ledger entry found, from whichever of the three lists has one
                        ' first, fills its other cells.
                        DGV_DisplayExt.Rows.Add()
                        VchColCount += 1
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VOUCHER_Date
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchTYpe
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo

                        'First Record

                        Dim ProductList2 As System.Xml.XmlNodeList = LedProductnode.SelectNodes("LEDGERENTRIES.LIST")
                        ' LedMasEFCount is not reset between the three lists below, so only the
                        ' voucher's very first entry uses the row added above. Every later entry
                        ' gets a new row, including the first entry of ALLLEDGERENTRIES.LIST when
                        ' LEDGERENTRIES.LIST had any.
                        Dim LedMasEFCount As Integer = 0

                        For Each LedProductnode2 As Xml.XmlNode In ProductList2
                            If LedMasEFCount = 0 Then

                                Dim LedgerName As String = ""
                                Dim LedgerAmount As String = ""
                                Try
                                    ' A missing LEDGERNAME leaves the name "" and keeps it out of
                                    ' Ary_LED_Name. A missing AMOUNT leaves "", which the checks
                                    ' below write to cell 5.
                                    LedgerName = LedProductnode2.SelectSingleNode("LEDGERNAME").InnerText
                                    Ary_LED_Name.Add(LedgerName)
                                    LedgerAmount = LedProductnode2.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                ' An amount with a minus sign goes to cell 4, any other to cell 5.
                                ' With "=", only the text between the first and second "=" is
                                ' kept. For example, for "X = -₹ 250", words(1) is " -₹ 250",
                                ' which becomes " 250"; the digit filter after the loop strips the
                                ' leading space.
                                If LedgerAmount.Contains("-") Then
                                    If LedgerAmount.Contains("=") Then
                                        Dim words As String() = LedgerAmount.Split(New Char() {"="c})
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = words(1).Replace("-₹ ", "")
                                    Else
                                        ' Without "=", every minus sign is removed, so "-1500.00"
                                        ' becomes "1500.00".
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                    End If

                                Else
                                    If LedgerAmount.Contains("=") Then
                                        Dim words As String() = LedgerAmount.Split(New Char() {"="c})
                                        ' The positive form is expected as " ₹ " with a space on
                                        ' each side. Any other spacing is left for the digit
                                        ' filter after the loop.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = words(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount

                                    End If

                                End If
                            Else
                                ' Each later entry repeats the voucher's date, type and number on
                                ' a row of its own, so every row still reads on its own once
                                ' pasted.
                                Try

                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows.Add()
                                ' Counted so that the Cash test below can remove this row too.
                                VchColCount += 1
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VOUCHER_Date
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchTYpe
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo

                                Dim LedgerName As String = ""
                                Dim LedgerAmount As String = ""
                                Try
                                    LedgerName = LedProductnode2.SelectSingleNode("LEDGERNAME").InnerText
                                    Ary_LED_Name.Add(LedgerName)
                                    LedgerAmount = LedProductnode2.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                If LedgerAmount.Contains("-") Then
                                    If LedgerAmount.Contains("=") Then
                                        Dim words As String() = LedgerAmount.Split(New Char() {"="c})
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = words(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                    End If

                                Else
                                    If LedgerAmount.Contains("=") Then
                                        Dim words As String() = LedgerAmount.Split(New Char() {"="c})
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = words(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount

                                    End If

                                End If

                            End If
                            ' Incremented after every entry, whether or not its fields could be
                            ' read.
                            LedMasEFCount += 1
                        Next
                        'Second Record
                        Try
                            ' This list has its own Try. An error partway through skips its
                            ' remaining entries, and the third list and the Cash test still run.
                            Dim ProductList3 As System.Xml.XmlNodeList = LedProductnode.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each LedProductnode3 As Xml.XmlNode In ProductList3
                                If LedMasEFCount = 0 Then

                                    Dim LedgerName As String = ""
                                    Dim LedgerAmount As String = ""
                                    Try
                                        LedgerName = LedProductnode3.SelectSingleNode("LEDGERNAME").InnerText
                                        Ary_LED_Name.Add(LedgerName)
                                        LedgerAmount = LedProductnode3.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    If LedgerAmount.Contains("-") Then
                                        If LedgerAmount.Contains("=") Then
                                            Dim words As String() = LedgerAmount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = words(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If

                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Dim words As String() = LedgerAmount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = words(1).Replace(" ₹ ", "")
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
                                    VchColCount += 1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VOUCHER_Date
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchTYpe
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo

                                    Dim LedgerName As String = ""
                                    Dim LedgerAmount As String = ""
                                    Try
                                        LedgerName = LedProductnode3.SelectSingleNode("LEDGERNAME").InnerText
                                        Ary_LED_Name.Add(LedgerName)
                                        LedgerAmount = LedProductnode3.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    If LedgerAmount.Contains("-") Then
                                        If LedgerAmount.Contains("=") Then
                                            Dim words As String() = LedgerAmount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = words(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If

                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Dim words As String() = LedgerAmount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = words(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount

                                        End If

                                    End If

                                End If
                                LedMasEFCount += 1
                            Next
                        Catch ex As Exception

                        End Try

                        'Third Record

                        Try
                            ' Accounting allocations nested under inventory entries are the third
                            ' source of ledger entries. They fill rows in exactly the same way as
                            ' the two lists above and share the same counter.
                            Dim ProductList4 As System.Xml.XmlNodeList = LedProductnode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each LedProductnode4 As Xml.XmlNode In ProductList4
                                If LedMasEFCount = 0 Then

                                    Dim LedgerName As String = ""
                                    Dim LedgerAmount As String = ""
                                    Try
                                        LedgerName = LedProductnode4.SelectSingleNode("LEDGERNAME").InnerText
                                        Ary_LED_Name.Add(LedgerName)
                                        LedgerAmount = LedProductnode4.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    If LedgerAmount.Contains("-") Then
                                        If LedgerAmount.Contains("=") Then
                                            Dim words As String() = LedgerAmount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = words(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If

                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Dim words As String() = LedgerAmount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = words(1).Replace(" ₹ ", "")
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
                                    VchColCount += 1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VOUCHER_Date
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchTYpe
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNo

                                    Dim LedgerName As String = ""
                                    Dim LedgerAmount As String = ""
                                    Try
                                        LedgerName = LedProductnode4.SelectSingleNode("LEDGERNAME").InnerText
                                        Ary_LED_Name.Add(LedgerName)
                                        LedgerAmount = LedProductnode4.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    If LedgerAmount.Contains("-") Then
                                        If LedgerAmount.Contains("=") Then
                                            Dim words As String() = LedgerAmount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = words(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If

                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Dim words As String() = LedgerAmount.Split(New Char() {"="c})
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = words(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount

                                        End If

                                    End If

                                End If
                                LedMasEFCount += 1
                            Next
                        Catch ex As Exception

                        End Try

                        Try
                            ' ArrayList.Contains compares whole strings with Equals, so only a
                            ' ledger named exactly "Cash" keeps the voucher. "cash" or "Cash
                            ' Account" does not.
                            If Ary_LED_Name.Contains("Cash") Then
                            Else
                                ' This voucher's rows are the last ones in the grid, so removing
                                ' VchColCount rows from the end removes exactly them. A voucher
                                ' that added three rows and has no Cash entry triggers three
                                ' RemoveAt calls. A voucher with no entries still loses its first
                                ' row, since its name list is empty.
                                For alpha As Integer = 1 To VchColCount
                                    DGV_DisplayExt.Rows.RemoveAt(DGV_DisplayExt.Rows.Count - 1)

                                Next
                            End If
                        Catch ex As Exception

                        End Try
                    Next 'Voucher
                Catch ex As Exception

                End Try
            Next
            Try
                ' Runs once over the whole grid after every ledger is done. Each amount cell keeps
                ' only digits and dots.
                For index As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                    If DGV_DisplayExt.Rows(index).Cells(4).Value IsNot Nothing Then
                        ' Cell 4 has its minus signs removed first; the filter below would remove
                        ' them as well.
                        DGV_DisplayExt.Rows(index).Cells(4).Value = DGV_DisplayExt.Rows(index).Cells(4).Value.ToString.Replace("-", "")
                        Dim str As String = DGV_DisplayExt.Rows(index).Cells(4).Value
                        ' An empty cell text compares equal to Nothing, so it skips the filter and
                        ' is written back as it was.
                        If str <> Nothing Then
                            ' For Each walks the string as it was when the loop began, so
                            ' reassigning str inside is allowed. Each unwanted character is
                            ' removed everywhere at its first visit, so "1,500.00 Dr" becomes
                            ' "1500.00".
                            For Each c As Char In str
                                Select Case c
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        'case ok
                                    Case Else
                                        str = str.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(index).Cells(4).Value = str
                    End If
                    If DGV_DisplayExt.Rows(index).Cells(5).Value IsNot Nothing Then
                        Dim str As String = DGV_DisplayExt.Rows(index).Cells(5).Value
                        If str <> Nothing Then
                            ' The same filter as for cell 4, without the separate minus removal.
                            For Each c As Char In str
                                Select Case c
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        'case ok
                                    Case Else
                                        str = str.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(index).Cells(5).Value = str
                    End If
                Next
            Catch ex As Exception

            End Try

            ' These alignments affect only the grid on the form, not the worksheet.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' The report name is stored in the class field GFName before the sheet is made.
            GFName = "IncomeReceivedCash"

            ' No rows can mean no vouchers, no usable responses, or that the Cash test removed
            ' every voucher. In each case a sheet is still added to hold the "No Records Found"
            ' line.
            If DGV_DisplayExt.RowCount = 0 Then

                EndProgressBar()

                Try
                    ' The second argument of Worksheets.Add is After, so the new sheet goes right
                    ' after the active sheet and becomes the active sheet that the following lines
                    ' edit.
                    Dim ws As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                    Dim Excelfilename As String = "IncomeReceivedCash"

                    Try
                        ' A naming failure is ignored, and the sheet keeps the name Excel gave it.
                        SheetFileName = ListOfSheetNames(Excelfilename)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch
                    End Try

                    ' The whole sheet is selected and cleared. The selection is still the whole
                    ' sheet when the bold font is set below, so every cell becomes bold, A1
                    ' included.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch

                End Try

            Else

                ' Add the statement to delimit the data in clipboard by comma
                Dim ws As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Excelfilename As String = "IncomeReceivedCash"

                Try
                    ' Named from ListOfSheetNames with the same base text as the empty-result
                    ' branch; a failure leaves Excel's name.
                    SheetFileName = ListOfSheetNames(Excelfilename)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch
                End Try

                Try
                    ' Delimiters runs before the paste. If it fails, the error is ignored and the
                    ' paste still happens.
                    Delimiters()
                Catch ex As Exception

                End Try
                For alpha As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                    ' Row 1 takes the grid's column header texts, one cell per grid column.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, alpha + 1) = DGV_DisplayExt.Columns(alpha).HeaderText.ToString
                Next alpha

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.Font.Bold = True


                ' Without header text, the clipboard holds only data rows. The DataGridView text
                ' form separates the cells of a row with tabs and puts each row on its own line,
                ' so Excel splits the text into columns on paste.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                Dim DataObj As DataObject = DGV_DisplayExt.GetClipboardContent()
                If DataObj IsNot Nothing Then
                    Dim AllData As String = CStr(DataObj.GetData(DataFormats.UnicodeText))
                    ' Only the Unicode text form goes back onto the clipboard, replacing the other
                    ' formats GetClipboardContent produced.
                    Clipboard.SetText(AllData, TextDataFormat.UnicodeText)
                    ' Pasting at A3 leaves row 2 empty between the header row and the data.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                End If
                Globals.ThisAddIn.Application.ActiveSheet.Paste()


                ' releaseObject1 is given the sheet reference ws. The later lines reach the same
                ' sheet through ActiveSheet.
                releaseObject1(ws)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = xlHAlignLeft
                ' Column A is set left here but ends up right-aligned, because the block further
                ' down right-aligns it after this line.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = xlHAlignLeft
                ' FreezePanes freezes above the selected row, so selecting row 2 first keeps
                ' header row 1 in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                ' Row 1 is centred and bold after the sheet-wide alignments above, so the header
                ' keeps its own alignment.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = xlVAlignCenter   '-4108    'xlCenter 
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Setting Wrap Text
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    ' The loop bound is read once from UsedRange. Any column wider than 80 is
                    ' capped at 80 and its text wrapped.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.wraptext = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()

                Next
                Try
                    ' Columns A, D, E and F are right-aligned: the date, the voucher number and
                    ' both amount columns. Application.Cells refers to the active sheet, which is
                    ' the new one.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = xlHAlignRight '-4152='xlRight
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = xlHAlignRight '-4152='xlRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = xlHAlignRight '-4152='xlRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = xlHAlignRight '-4152='xlRight

                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                Catch ex As Exception

                End Try
                Try
                    ' E and F hold grid cells 4 and 5, the two amount columns. Comma is a built-in
                    ' Excel cell style.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            End If
        Catch ex As Exception

        End Try
        ' Both the normal path and any error swallowed by the outer Catch reach this line. Only
        ' the Exit Sub in the connection-error handler skips it.
        EndProgressBar()

        Try
            ' The test_Db.XML file under GlobalVariable1.pfFolderPath is removed once all ledgers
            ' are done. A failed delete is ignored.
            If File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception

        End Try
        ' FreezeHeaderRow has no Try of its own, so an exception from it leaves this method to its
        ' caller. HormoniseColName and EmpRow are each guarded.
        FreezeHeaderRow()
        Try
            HormoniseColName()
        Catch ex As Exception

        End Try
        Try


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


        Catch ex As Exception


            ' If selecting A1 fails, screen updating and alerts are switched back on and the
            ' method ends without calling EmpRow.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Exit Sub
        End Try

        Try
            ' EmpRow runs last, on whichever sheet is active at this point, normally the sheet
            ' built above.
            EmpRow()
        Catch ex As Exception

        End Try

    End Sub

End Class
