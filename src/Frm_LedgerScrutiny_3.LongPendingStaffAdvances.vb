' Builds an XML export request for each ledger in Ary_LongPendingStaffAdvancesLedgers in turn, and
' turns the text returned by Response_TallyRequest into rows of DGV_DisplayExt and then into a new
' Excel worksheet. For each ledger, the name is escaped into RequestXML, and the response is
' repaired, cleaned and parsed with XmlDocument so that each voucher entry becomes one grid row.
' When the loop ends, both amount columns are cut down to digits and dots. The grid then reaches
' the sheet through the clipboard, or a "No Records Found" sheet is added when there are no rows.
' The method relies on class-level state it does not declare, such as Ledger, RequestXML,
' pfFolderPath, GFName and SheetFileName.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports WINCER_PF.processThread
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports WINCER_PF
Imports System.Management

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    Private Sub LongPendingStaffAdvances()
        ' Screen updating and alert prompts are turned off so that the many selections and
        ' formatting calls below do not redraw or prompt one at a time. The outer Catch near the
        ' end turns both back on if the main block fails.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' A data-bound DataGridView rejects Rows.Clear, so the data source is detached first. Rows
        ' from an earlier run are gone before the first ledger is read, and the grid then holds
        ' only rows added by this method.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()
        Try
            StartProgressBar1()
            ' HttpData holds one ledger's response text at a time and is set back to Nothing just
            ' before each request.
            Dim HttpData As String = Nothing
            RequestXML = Nothing
            ' Ledger is a class-level field, not a loop variable, so after the loop it still holds
            ' the last ledger's name in its escaped request form. Each item becomes text through
            ' ToString, so a non-string entry is requested by whatever ToString returns.
            For Each item As Object In Ary_LongPendingStaffAdvancesLedgers
                Ledger = item.ToString()

                ' Each check below runs in turn, so every listed character found is escaped.
                If Ledger.Contains("&") Or Ledger.Contains("<") Then
                    Try
                        ' The name goes inside the CHILDOF element of the request, where a bare
                        ' "&" or "<" would make the XML malformed.
                        Ledger = Ledger.Replace("&", "&amp;").Replace("<", "&lt;")
                    Catch ex As Exception

                    End Try
                End If
                ' The name is placed between double quotes inside CHILDOF, so quotes within the
                ' name are dropped rather than escaped. A ledger whose name contains quotes is
                ' therefore requested by its name without them.
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try
                    'uppper case specific language character
                End If
                ' These character-reference replacements must stay after the "&" escaping above.
                ' If they ran first, the "&" of "&#194;" would be escaped again and the request
                ' would carry "&amp;#194;" instead of the reference. Only the upper- and
                ' lower-case letters listed in this chain become references; any other non-ASCII
                ' character goes into the request unchanged.
                If Ledger.Contains("Â") Then
                    Try
                        ' Accented letters are sent as numeric character references, so "Â"
                        ' becomes "&#194;". The response step below tests for this escaped form to
                        ' know which letter to restore.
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
                    'lower case specific language character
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
                    ' The escaped name sits between double quotes inside CHILDOF, so the
                    ' collection asks only for vouchers under that one ledger. The two dates are
                    ' built from Day, Month and Year with no zero padding, day first: day 5 of
                    ' month 3 is written as 5/3/ followed by the year, and that text sits in
                    ' double quotes inside SVFROMDATE and SVTODATE. Both pickers are read again
                    ' for each ledger, so every ledger in a run uses the same range.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" & """" & Ledger & """" & "</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    HttpData = Nothing
                    ' Response_TallyRequest is called with no argument; the request built above is
                    ' held only in the RequestXML field, which is assigned just before this call.
                    HttpData = Response_TallyRequest()
                    Try
                        ' The first escaped letter found in this chain picks the one letter used
                        ' for the whole response, with upper case checked before lower case. Every
                        ' "?" and every U+FFFD replacement character in the response becomes that
                        ' letter, including a "?" in unrelated narration or reference text. For a
                        ' name holding both "Â" and "ê", every such character becomes "Â".
                        If Ledger.Contains("&#194;") Then
                            Try
                                HttpData = HttpData.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                HttpData = HttpData.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                HttpData = HttpData.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                HttpData = HttpData.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                HttpData = HttpData.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                HttpData = HttpData.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                HttpData = HttpData.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                HttpData = HttpData.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                HttpData = HttpData.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                HttpData = HttpData.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                HttpData = HttpData.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                HttpData = HttpData.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                HttpData = HttpData.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                HttpData = HttpData.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                HttpData = HttpData.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                HttpData = HttpData.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                HttpData = HttpData.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                HttpData = HttpData.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                HttpData = HttpData.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                HttpData = HttpData.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                HttpData = HttpData.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                HttpData = HttpData.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                HttpData = HttpData.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                HttpData = HttpData.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                HttpData = HttpData.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                HttpData = HttpData.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                HttpData = HttpData.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ' When the name held none of the listed letters, every "?" in the
                            ' response is deleted, wherever it appears, while U+FFFD replacement
                            ' characters are left as they are.
                            HttpData = HttpData.Replace("?", "")
                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        ' HttpReplace runs inside its own Try, so an exception from it neither
                        ' reaches the connection-error Catch below nor stops this ledger.
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' Any failure while building the request or getting the response ends the
                    ' whole method. Ledgers not yet requested are skipped and no worksheet is
                    ' written, and this Exit Sub also bypasses the EmpRow and AutoFilter steps at
                    ' the end.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    ' This call is reached only after the request block above completes, because
                    ' that block's Catch leaves the method; any exception it raises is ignored.
                    HttpReplace()
                Catch ex As Exception

                End Try
                EndProgressBar()

                ' Ledger is shown in its escaped form, so a name "A&B" appears as "A&amp;B".
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' In VB a String compared with Nothing is also equal when it is "". An empty
                ' response therefore skips this ledger like a null one, and the loop moves on to
                ' the next ledger.
                If HttpData = Nothing Then
                    EndProgressBar()
                    Continue For
                End If
                Try
                    Dim StrLine As String = HttpData
                    ' Encoded line breaks and &quot; entities are removed before parsing, so names
                    ' and narrations lose their line breaks and double quotes.
                    Dim regex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' The pattern lists the two-reference line break first, so a CR followed by LF
                    ' is removed as one match, and the single &#10; and &#13; alternatives then
                    ' catch lone breaks. The replacement runs over the whole response text, tags
                    ' and values alike.
                    Dim str As String = regex.Replace(StrLine, "")
                    HttpData = str
                Catch ex As Exception

                End Try
                Try
                    ' XML 1.0 allows no control character with code 5, so XmlDocument.Load would
                    ' reject text containing one. Each such character is turned into a space
                    ' before parsing.
                    HttpData = HttpData.Replace(ChrW(5), " ")
                Catch ex As Exception

                End Try
                Try
                    Dim xDoc As New XmlDocument()
                    Try
                        ' Loading through a StringReader parses the string exactly as held in
                        ' memory, so an encoding named in an XML declaration does not change how
                        ' its characters are read.
                        xDoc.Load(New System.IO.StringReader(HttpData))
                    Catch ex As Exception
                        ' If the text still fails to parse, GetNewXMLFile is given the text and
                        ' the document is loaded from test_Db.XML under pfFolderPath instead. If
                        ' that load also fails, the outer Catch reports it, skips every voucher of
                        ' this ledger and the loop moves on to the next ledger.
                        GetNewXMLFile(HttpData)
                        xDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' The path is absolute, so it is matched from the document root even though
                    ' SelectNodes is called on the root element. A response whose VOUCHER elements
                    ' sit anywhere else gives an empty list, and no rows are added for this
                    ' ledger.
                    Dim CollectionNode As XmlNodeList = xDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each VoucherNode As XmlNode In CollectionNode

                        ' The three fields start as empty strings, so a voucher missing any of
                        ' them still yields a row, with empty cells where data was missing.
                        ' VNDate_Formatted starts as Nothing and stays that way when the date
                        ' cannot be formatted.
                        Dim VNDate As String = ""
                        Dim VNVoucherType As String = ""
                        Dim VNVoucherNumber As String = ""
                        Dim VNDate_Formatted As String = Nothing

                        Try
                            ' The fields are read in this order inside one Try. If DATE is
                            ' missing, SelectSingleNode returns Nothing and InnerText throws, so
                            ' the type and number stay empty even when present. A missing
                            ' VOUCHERTYPENAME likewise leaves the number empty.
                            VNDate = VoucherNode.SelectSingleNode("DATE").InnerText
                            VNVoucherType = VoucherNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            VNVoucherNumber = VoucherNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            ' Characters 1–4 are taken as the year, 5–6 as the month and 7–8 as
                            ' the day. The CDate result is replaced on the next line by day, month
                            ' name from getMonthName and year, separated by spaces. When CDate
                            ' rejects the parts, the Catch builds that same text if the date has
                            ' at least eight characters. A shorter or empty date leaves the cell
                            ' empty.
                            If VNDate IsNot Nothing Or VNDate <> "" Then
                                VNDate_Formatted = CStr(CDate(VNDate.Substring(6, 2) & "/" & VNDate.Substring(4, 2) & "/" & VNDate.Substring(0, 4)))
                                VNDate_Formatted = VNDate.Substring(6, 2) & " " & getMonthName(VNDate.Substring(4, 2)) & " " & VNDate.Substring(0, 4)
                            End If


                        Catch ex As Exception
                            If VNDate.Length >= 8 Then VNDate_Formatted = VNDate.Substring(6, 2) & " " & getMonthName(VNDate.Substring(4, 2)) & " " & VNDate.Substring(0, 4)
                        End Try

                        Try
                            DGV_DisplayExt.Refresh()
                            ' Rows.Add throws on a grid with no columns, so the column count is
                            ' set to six before each row is added. Setting it again when it is
                            ' already six leaves the existing columns as they are.
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception

                        End Try
                        ' Each voucher starts a new row carrying its date, type and number, and
                        ' the loops below fill in its first entry's name and amount. When the
                        ' voucher has no entries in any of the three lists, the name and both
                        ' amount cells of this row stay empty.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VNDate_Formatted
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VNVoucherType
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VNVoucherNumber

                        ' TrackingNumInt counts entries across all three entry lists of this
                        ' voucher and is not reset between them. Only the entry seen while it is 0
                        ' writes into the row added above; every later entry adds a new row
                        ' repeating the date, type and number. Two LEDGERENTRIES.LIST entries plus
                        ' one inventory allocation therefore give three rows. This loop has no Try
                        ' of its own, so an error here goes to the Catch that reports the ledger.
                        Dim LedgerEntriesNode As XmlNodeList = VoucherNode.SelectNodes("LEDGERENTRIES.LIST")
                        Dim TrackingNumInt As Integer = 0
                        For Each _Node As XmlNode In LedgerEntriesNode
                            If TrackingNumInt = 0 Then
                                Dim VNLedgerName As String = ""
                                Dim VNAmount As String = ""

                                Try
                                    ' Name and amount are read in one Try, so a missing LEDGERNAME
                                    ' also leaves the amount empty. An empty amount contains no
                                    ' "-", so it is written to cell 5 as an empty string.
                                    VNLedgerName = _Node.SelectSingleNode("LEDGERNAME").InnerText
                                    VNAmount = _Node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = VNLedgerName
                                ' The sign decides the column, and only one of the two amount
                                ' cells is set on a row. Text holding "-" goes to cell 4 with its
                                ' hyphens removed; anything else goes to cell 5. So -1500.00 lands
                                ' in cell 4 as 1500.00, while 1500.00 lands in cell 5 unchanged.
                                If VNAmount.Contains("-") Then
                                    If VNAmount.Contains("=") Then
                                        ' When the amount text holds "=", only the part after the
                                        ' first "=" is kept and the "-₹ " prefix is removed. For
                                        ' text ending in "= -₹ 400.00", separ(1) is " -₹ 400.00"
                                        ' and the cell gets " 400.00"; the digit filter after the
                                        ' ledger loop later strips the leading space.
                                        Dim separ() As String = VNAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = separ(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = VNAmount.Replace("-", "")
                                    End If
                                Else
                                    If VNAmount.Contains("=") Then
                                        Dim separX() As String = VNAmount.Split("=")
                                        ' Here the prefix removed is " ₹ ", with a space on both
                                        ' sides. Text after "=" laid out differently keeps its
                                        ' symbol until the digit filter after the ledger loop
                                        ' removes it.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = separX(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = VNAmount
                                    End If

                                End If
                            Else
                                ' Every entry after the first repeats the six-column guard and the
                                ' row setup, so each entry gets its own row with its own name and
                                ' amount under the voucher's date, type and number.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VNDate_Formatted
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VNVoucherType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VNVoucherNumber
                                Dim VNLedgerName As String = ""
                                Dim VNAmount As String = ""

                                Try
                                    VNLedgerName = _Node.SelectSingleNode("LEDGERNAME").InnerText
                                    VNAmount = _Node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = VNLedgerName
                                If VNAmount.Contains("-") Then
                                    If VNAmount.Contains("=") Then
                                        Dim separ() As String = VNAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = separ(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = VNAmount.Replace("-", "")
                                    End If
                                Else
                                    If VNAmount.Contains("=") Then
                                        Dim separX() As String = VNAmount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = separX(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = VNAmount
                                    End If

                                End If

                            End If
                            ' The count rises for every entry, including one whose name or amount
                            ' could not be read, so such an entry still uses up the voucher's
                            ' first row.
                            TrackingNumInt = TrackingNumInt + 1
                        Next

                        Try
                            ' ALLLEDGERENTRIES.LIST entries are handled exactly like those above
                            ' and continue the same count. When the voucher already had
                            ' LEDGERENTRIES.LIST entries, every entry here gets a row of its own.
                            ' An error in this list ends only this list for the voucher, and rows
                            ' already added stay.
                            Dim LedgerEntriesNodeALL As XmlNodeList = VoucherNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each _Node As XmlNode In LedgerEntriesNodeALL
                                If TrackingNumInt = 0 Then
                                    Dim VNLedgerName As String = ""
                                    Dim VNAmount As String = ""

                                    Try
                                        VNLedgerName = _Node.SelectSingleNode("LEDGERNAME").InnerText
                                        VNAmount = _Node.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = VNLedgerName
                                    If VNAmount.Contains("-") Then
                                        If VNAmount.Contains("=") Then
                                            Dim separ() As String = VNAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = separ(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = VNAmount.Replace("-", "")
                                        End If
                                    Else
                                        If VNAmount.Contains("=") Then
                                            Dim separX() As String = VNAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = separX(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = VNAmount
                                        End If

                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VNDate_Formatted
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VNVoucherType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VNVoucherNumber
                                    Dim VNLedgerName As String = ""
                                    Dim VNAmount As String = ""

                                    Try
                                        VNLedgerName = _Node.SelectSingleNode("LEDGERNAME").InnerText
                                        VNAmount = _Node.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = VNLedgerName
                                    If VNAmount.Contains("-") Then
                                        If VNAmount.Contains("=") Then
                                            Dim separ() As String = VNAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = separ(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = VNAmount.Replace("-", "")
                                        End If
                                    Else
                                        If VNAmount.Contains("=") Then
                                            Dim separX() As String = VNAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = separX(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = VNAmount
                                        End If

                                    End If

                                End If
                                TrackingNumInt = TrackingNumInt + 1
                            Next
                        Catch ex As Exception

                        End Try

                        Try
                            ' The relative two-step path collects the accounting allocations under
                            ' every inventory entry of the voucher, in document order. They are
                            ' handled like the two lists above and continue the same count.
                            Dim LedgerEntriesNodeALL As XmlNodeList = VoucherNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            For Each _Node As XmlNode In LedgerEntriesNodeALL

                                If TrackingNumInt = 0 Then
                                    Dim VNLedgerName As String = ""
                                    Dim VNAmount As String = ""

                                    Try
                                        VNLedgerName = _Node.SelectSingleNode("LEDGERNAME").InnerText
                                        VNAmount = _Node.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = VNLedgerName
                                    If VNAmount.Contains("-") Then
                                        If VNAmount.Contains("=") Then
                                            Dim separ() As String = VNAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = separ(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = VNAmount.Replace("-", "")
                                        End If
                                    Else
                                        If VNAmount.Contains("=") Then
                                            Dim separX() As String = VNAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = separX(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = VNAmount
                                        End If

                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VNDate_Formatted
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VNVoucherType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VNVoucherNumber
                                    Dim VNLedgerName As String = ""
                                    Dim VNAmount As String = ""

                                    Try
                                        VNLedgerName = _Node.SelectSingleNode("LEDGERNAME").InnerText
                                        VNAmount = _Node.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = VNLedgerName
                                    If VNAmount.Contains("-") Then
                                        If VNAmount.Contains("=") Then
                                            Dim separ() As String = VNAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = separ(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = VNAmount.Replace("-", "")
                                        End If
                                    Else
                                        If VNAmount.Contains("=") Then
                                            Dim separX() As String = VNAmount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = separX(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = VNAmount
                                        End If

                                    End If
                                End If
                                TrackingNumInt = TrackingNumInt + 1
                            Next
                        Catch ex As Exception

                        End Try

                    Next
                Catch ex As Exception
                    ' Reached when both parse attempts fail or a row write outside the inner Try
                    ' blocks throws. The remaining vouchers of this ledger are skipped, rows
                    ' already added for it stay in the grid, and the loop goes on with the next
                    ' ledger.
                    MessageBox.Show("Unable to read " & Ledger & " Transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

            Next

            Try
                ' Once all ledgers are done, both amount cells of every grid row are cleaned, so
                ' only digits and dots remain. A cell that is still Nothing, meaning its row's
                ' amount went to the other column, is left alone.
                For aa As Integer = 0 To DGV_DisplayExt.Rows.Count - 1

                    If DGV_DisplayExt.Rows(aa).Cells(4).Value IsNot Nothing Then
                        DGV_DisplayExt.Rows(aa).Cells(4).Value = DGV_DisplayExt.Rows(aa).Cells(4).Value.ToString.Replace("-", "")

                        Dim strParam As String = CStr(DGV_DisplayExt.Rows(aa).Cells(4).Value)
                        If strParam <> Nothing Then
                            ' For Each walks the string as it was when the loop began, and each
                            ' Replace removes every copy of a rejected character at once. "
                            ' 1,234.50 Dr" therefore ends as "1234.50", and a cell with no digits
                            ' or dots ends as an empty string.
                            For Each c As Char In strParam
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                        'do nothing
                                    Case Else
                                        'character removal
                                        strParam = strParam.Replace(CStr(c), String.Empty)
                                End Select
                            Next
                        End If

                        DGV_DisplayExt.Rows(aa).Cells(4).Value = strParam
                    End If

                    ' Cell 5 has no separate hyphen removal, but the same digit-and-dot filter
                    ' drops any hyphen anyway.
                    If DGV_DisplayExt.Rows(aa).Cells(5).Value IsNot Nothing Then
                        Dim strParam As String = CStr(DGV_DisplayExt.Rows(aa).Cells(5).Value)
                        If strParam <> Nothing Then
                            For Each c As Char In strParam
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                        'do nothing
                                    Case Else
                                        'character removal
                                        strParam = strParam.Replace(CStr(c), String.Empty)
                                End Select
                            Next
                        End If

                        DGV_DisplayExt.Rows(aa).Cells(5).Value = strParam
                    End If
                Next
            Catch ex As Exception
            End Try
            ' Only the grid's two amount columns are right-aligned here. The worksheet gets its
            ' own alignment further down, because the clipboard copy carries text only.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


            GFName = "LP_StaffAdvances"
            ' With no rows from any ledger, a sheet is still added and states that nothing was
            ' found, so every run that reaches this point leaves a sheet behind.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()
                Try
                    ' The active sheet is passed as the After argument, so the new sheet goes
                    ' right after it and becomes the active sheet. Every later step works through
                    ' ActiveSheet and depends on this.
                    Dim path As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
                    Try
                        ' If naming fails, the error is ignored and the sheet keeps the default
                        ' name Excel gave it.
                        SheetFileName = ListOfSheetNames("LP_StaffAdvances")
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception
                    End Try
                    ' The whole sheet is selected and cleared, so the Bold set after writing A1
                    ' applies to that entire selection, not just to A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try
                ' Leaving here skips the test_Db.XML removal, FreezeHeaderRow, HormoniseColName,
                ' EmpRow and the AutoFilter step that the filled-sheet path goes through.
                Exit Sub
            Else
                Dim path As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
                Try
                    SheetFileName = ListOfSheetNames("LP_StaffAdvances")
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception
                End Try
                'Write to worksheet
                Try
                    ' Delimiters is called before anything is written or pasted, inside its own
                    ' Try, so a failure there does not stop the sheet from being filled.
                    Delimiters()
                Catch ex As Exception

                End Try
                ' Row 1 gets each grid column's HeaderText in order, so grid index n lands in
                ' sheet column n + 1. The date is in A, the voucher number in D, and amount
                ' indices 4 and 5 in E and F.
                For ColumnCount As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColumnCount + 1) = DGV_DisplayExt.Columns(ColumnCount).HeaderText.ToString()
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' Leaving out header text limits the copy to data rows. The paste target is
                    ' A3, so row 2 stays empty between the headers and the data. The copy is
                    ' tab-separated Unicode text with one line per row, which Excel spreads over
                    ' columns when pasting.
                    DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_DisplayExt.SelectAll()
                    Dim result As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    ' SetText replaces whatever the user had on the clipboard. It throws for a
                    ' null or empty string, which would end in the outer Catch.
                    Windows.Forms.Clipboard.SetText(result, TextDataFormat.UnicodeText)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                End With
                ' After releaseObject1, the code reaches the sheet through ActiveSheet again
                ' rather than through xlWorkSheet.
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes keeps row 1 fixed on screen while the
                ' data scrolls.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.Activesheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.Activesheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' Columns are autofitted again after row 1 is centred and bolded, so the widths
                ' checked in the loop below reflect the final header styling.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Each used column is checked after autofit. A column wider than 80 is cut to 80
                ' and set to wrap, so one autofitted to 120 ends at 80 with wrapped text, while
                ' one at 30 is left as it is.
                For d As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, d + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, d + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, d + 1).select
                Next

            End If

            Try
                ' Column A is selected through A2 and right-aligned, which overrides the left
                ' alignment set for column A above; columns D, E and F follow. Application.Cells
                ' refers to the active sheet, so these calls act on the newly added sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception

            End Try

            Try 'numeric format
                ' The Comma style goes on E:F, the columns holding grid cells 4 and 5, so only the
                ' two amount columns take that number format.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            EndProgressBar()

            Try
                ' test_Db.XML is the file read when direct parsing fails. It is removed once after
                ' all ledgers, however many of them needed it.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' FreezeHeaderRow has no Try of its own, unlike HormoniseColName and EmpRow, so an
            ' error from it goes to the outer Catch.
            FreezeHeaderRow()
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

        Catch ex As Exception
            ' Any failure not handled above ends up here. Screen updating and alerts are turned
            ' back on, and the method still goes on to EmpRow and the AutoFilter step below.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Try
            ' EmpRow sits outside the main Try, so it runs after a normal finish and after an
            ' error caught there, but not after either Exit Sub.
            EmpRow()
        Catch ex As Exception

        End Try

        'Autofilter
        Try
            ' Range.AutoFilter with no arguments toggles the filter drop-downs on the data region
            ' around A1. On a sheet that has no filter yet, such as a newly added one, this turns
            ' them on.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try
    End Sub


End Class
