' Builds a month's sales register in Excel from the ledgers checked in Chk_SelectLedger1. For each
' ledger it puts an export request in RequestXML, takes the reply from Response_TallyRequest,
' restores accented letters, parses the VOUCHER nodes, keeps sale-type vouchers and adds one
' DGV_DisplayExt row per ledger entry. After the loop it can fill parent and primary group over
' ODBC, reduces the amount columns to digits and dots, and picks the sheet name from MonthName and
' the Details or Summary radio button. The grid is then pasted through the clipboard into a new
' sheet, where it is formatted and sorted, trimmed in Summary mode and cleared of unchecked
' optional columns. The method reads the form-level Month_StartDate, Month_EndDate, MonthName and
' xlApp without setting them, and it writes Ledger, RequestXML, GFName and Ary_SelectedMonthNames.
Imports System.Data
Imports System.Data.Odbc
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports WINCER_PF
Imports WINCER_GRD
Imports System.Text.RegularExpressions

Partial Public Class Frm_SalesReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fetches the month's vouchers for each checked ledger from Tally, lists one grid row per
    ''' ledger entry, optionally adds parent and primary group, then writes, sorts and formats a new
    ''' Excel sheet named from GFName.
    ''' </summary>
    Private Sub SalesVouchers_MonthlyLedgerWise4AutoSeries()
        ' Progress display starts before any grid or Excel work. Every way out of the method calls
        ' EndProgressBar first: the connection error, the empty response, the empty sheet, and the
        ' normal or exception path at the end.
        STartProgressBar()
        ' This status text lasts only until the first ledger is processed, when the per-ledger
        ' "Extracting ... Transactions" message replaces it.
        processThread.Show("Extracting the Results...Please wait...")

        ' Alerts are off so that the row and column deletions below run without confirmation
        ' prompts. On success both settings stay off after this method.
        xlApp.ScreenUpdating = False
        ' xlApp must already have an active workbook and an active sheet, because the new result
        ' sheet is added after whichever sheet is active at that point.
        xlApp.DisplayAlerts = False
        ' The grid must be unbound before Rows.Clear; DataGridView does not allow clearing the
        ' rows of a data-bound grid.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()

        ' Set from the new sheet's UsedRange once the data is pasted and formatted. It then bounds
        ' the selection, the six sort keys and the sort range, so it has to include the header
        ' row.
        Dim xl_LastRowNo As Integer
        ' Holds the sheet name as actually set, so the workbook's Sort object is reached by name
        ' through Worksheets rather than through ActiveSheet.
        Dim xl_CurntSheetName As String

        ' This Try covers the whole extraction and export. An exception that escapes the inner
        ' handlers goes to the Catch at the end, which restores the Excel settings; the final
        ' EndProgressBar and the row 1 formatting still run after it.
        Try
            StartProgressBar1()
            ' Holds one ledger's response text at a time. It is set to Nothing again just before
            ' each request, so text from the previous ledger is never parsed twice.
            Dim xmlStr As String = Nothing
            ' The request string is rebuilt in full for every ledger, and only the last one built
            ' stays in this field after the loop.
            RequestXML = Nothing

            ' Reused for every voucher. It holds the LEDGERENTRIES.LIST nodes of the voucher being
            ' read.
            Dim DetLgrEntry As XmlNodeList
            ' Reused for two lists of each voucher, first ALLLEDGERENTRIES.LIST and then the
            ' inventory accounting allocations. The second assignment replaces the first list.
            Dim SubledgerEntry As XmlNodeList

            ' Rows from every checked ledger build up in the one grid, and all of them go to a
            ' single sheet. Ledger and RequestXML are form-level fields that each iteration
            ' overwrites.
            For Each ItmchkItems In Chk_SelectLedger1.CheckedItems
                ' Ledger takes the checked item's text and is then escaped in place. The escaped
                ' form is what goes into the request, what the reply fix-up tests, and what the
                ' progress message shows.
                Ledger = ItmchkItems.ToString

                ' Each check below runs in turn, so every listed character found is handled. "&"
                ' has to become "&amp;" because Ledger is pasted raw into the CHILDOF element of
                ' the XML request below. Apostrophes and double quotes are removed rather than
                ' escaped, so the name sent no longer contains them.
                If Ledger.Contains("&") Then
                    ' Contains has already confirmed a match, so this Replace always changes the
                    ' name. For example, "R&D Sales" is sent as "R&amp;D Sales".
                    Try
                        Dim SQry As String = Ledger.Replace("&", "&amp;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                ' The apostrophe is simply dropped. For example, "Owner's Account" is sent as
                ' "Owners Account", and that shortened name is also what shows in the progress
                ' message.
                If Ledger.Contains("'") Then
                    Try
                        Dim SQry As String = Ledger.Replace("'", "")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                ' Ledger is placed between literal double quotes inside CHILDOF. Removing any
                ' embedded quote keeps exactly one opening quote and one closing quote around the
                ' name there.
                If Ledger.Contains("""") Then
                    Try
                        Dim SQry As String = Ledger.Replace("""", "")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Â") Then
                    ' Accented letters are sent as decimal numeric character references. For
                    ' example, "Â" is code point 194, so it goes out as "&#194;". The "&" of such
                    ' a reference must not pass through the "&amp;" branch, which running that
                    ' branch first guarantees.
                    Try
                        Dim SQry As String = Ledger.Replace("Â", "&#194;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                ' The same pattern repeats for a fixed set of circumflex letters, upper case first
                ' and then lower case. Any non-ASCII letter outside this set goes into the request
                ' unchanged.
                If Ledger.Contains("Ĉ") Then
                    Try
                        Dim SQry As String = Ledger.Replace("Ĉ", "&#264;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ê") Then
                    Try
                        Dim SQry As String = Ledger.Replace("Ê", "&#202;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĝ") Then
                    Try
                        Dim SQry As String = Ledger.Replace("Ĝ", "&#284;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĥ") Then
                    Try
                        Dim SQry As String = Ledger.Replace("Ĥ", "&#292;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Î") Then
                    Try
                        Dim SQry As String = Ledger.Replace("Î", "&#206;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĵ") Then
                    Try
                        Dim SQry As String = Ledger.Replace("Ĵ", "&#308;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ô") Then
                    Try
                        Dim SQry As String = Ledger.Replace("Ô", "&#212;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŝ") Then
                    Try
                        Dim SQry As String = Ledger.Replace("Ŝ", "&#348;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Û") Then
                    Try
                        Dim SQry As String = Ledger.Replace("Û", "&#219;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŵ") Then
                    Try
                        Dim SQry As String = Ledger.Replace("Ŵ", "&#372;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŷ") Then
                    Try
                        Dim SQry As String = Ledger.Replace("Ŷ", "&#374;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ẑ") Then
                    Try
                        Dim SQry As String = Ledger.Replace("Ẑ", "&#7824;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                ' Contains and Replace compare ordinally and case-sensitively, so each lower-case
                ' letter needs its own check. "â" becomes "&#226;", which is 32 above the 194 used
                ' for "Â".
                If Ledger.Contains("â") Then
                    Try
                        Dim SQry As String = Ledger.Replace("â", "&#226;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĉ") Then
                    Try
                        Dim SQry As String = Ledger.Replace("ĉ", "&#265;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ê") Then
                    Try
                        Dim SQry As String = Ledger.Replace("ê", "&#234;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĝ") Then
                    Try
                        Dim SQry As String = Ledger.Replace("ĝ", "&#285;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĥ") Then
                    Try
                        Dim SQry As String = Ledger.Replace("ĥ", "&#293;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("î") Then
                    Try
                        Dim SQry As String = Ledger.Replace("î", "&#238;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĵ") Then
                    Try
                        Dim SQry As String = Ledger.Replace("ĵ", "&#309;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ô") Then
                    Try
                        Dim SQry As String = Ledger.Replace("ô", "&#244;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŝ") Then
                    Try
                        Dim SQry As String = Ledger.Replace("ŝ", "&#349;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("û") Then
                    Try
                        Dim SQry As String = Ledger.Replace("û", "&#251;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŵ") Then
                    Try
                        Dim SQry As String = Ledger.Replace("ŵ", "&#373;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŷ") Then
                    Try
                        Dim SQry As String = Ledger.Replace("ŷ", "&#375;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                End If
                ' The Else belongs only to this last check. It therefore runs whenever "ẑ" is
                ' absent, whatever the earlier checks replaced, and leaves Ledger exactly as the
                ' earlier checks made it.
                If Ledger.Contains("ẑ") Then
                    Try
                        Dim SQry As String = Ledger.Replace("ẑ", "&#7825;")
                        Ledger = SQry
                    Catch ex As Exception

                    End Try
                Else
                    Ledger = Ledger
                End If

                ' Month_StartDate and Month_EndDate are inserted into the request exactly as they
                ' are, and this method never formats or checks them. If anything in this Try
                ' throws, the Catch below ends the whole run.
                Try
                    ' The request asks for the "Vouchers of Party" collection of type
                    ' VOUCHERS:LEDGER, limited to vouchers of Ledger between Month_StartDate and
                    ' Month_EndDate. Both dates are wrapped in double quotes inside their
                    ' elements.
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
                        "<SVFROMDATE TYPE=""Date"">""" & _
                        Month_StartDate & _
                        """</SVFROMDATE>" & _
                        "<SVTODATE TYPE=""Date"">""" & _
                        Month_EndDate & _
                        """</SVTODATE>" & _
                        "</STATICVARIABLES>" & _
                        "<TDL>" & _
                        "<TDLMESSAGE>" & _
                        "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" & _
                        "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
                        "<CHILDOF>""" & _
                        Ledger & _
                        """</CHILDOF>" & _
                        "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
                        "</COLLECTION>" & _
                        "</TDLMESSAGE>" & _
                        "</TDL>" & _
                        "</DESC>" & _
                        "</BODY>" & _
                        "</ENVELOPE>"

                    ' RequestXML is fully assigned before this call, and the call itself takes no
                    ' argument. The reply text becomes the only input to the fix-up and parsing
                    ' steps that follow.
                    xmlStr = Nothing
                    xmlStr = Response_TallyRequest()

                    ' Only the first branch whose escaped letter is in Ledger runs. For example, a
                    ' name holding both "Â" and "ê" restores every "?" as "Â", because that branch
                    ' comes first.
                    Try

                        ' This branch only matches when the same letter was escaped in Ledger
                        ' above. It then turns every "?" and every U+FFFD replacement character
                        ' anywhere in the response into that letter, not just those in the ledger
                        ' name. When no escaped letter is present, every "?" in the response is
                        ' removed.
                        If Ledger.Contains("&#194;") Then
                            Try
                                ' For example, with Ledger holding "&#194;me", reply text "?me
                                ' Stores" becomes "Âme Stores". Every other "?" in the reply
                                ' becomes "Â" as well.
                                xmlStr = xmlStr.Replace("?", "Â")
                            Catch ex As Exception
                            End Try

                            Try
                                xmlStr = xmlStr.Replace("�", "Â")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                xmlStr = xmlStr.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then

                            Try
                                xmlStr = xmlStr.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                xmlStr = xmlStr.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else

                            ' For example, "?me Stores" becomes "me Stores". If
                            ' Response_TallyRequest returned Nothing, this Replace (or the one in
                            ' a matched branch) throws, the Catch below swallows it, and the
                            ' Nothing check further down ends the run.
                            xmlStr = xmlStr.Replace("?", "")
                        End If

                    Catch ex As Exception
                    End Try

                    Try
                        ' HttpReplace takes no arguments and returns nothing, and xmlStr is not
                        ' passed to it. Any effect it has must therefore be on form-level state.
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' Any failure while building the request or handling the response leaves the
                    ' method at once, skipping the remaining ledgers. Only ScreenUpdating is
                    ' restored here; DisplayAlerts stays False.
                    EndProgressBar()
                    ' The nested handlers swallow failures in the reply fix-up and in HttpReplace.
                    ' That leaves the request building and Response_TallyRequest itself as the
                    ' main sources of this message.
                    MessageBox.Show("Error in Tally Connection: " + ex.Message, _
                                    "eCAAT", MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information)

                    xlApp.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    ' This second call runs only when the Try above finished normally, because
                    ' that Try's Catch leaves the method. Failures are ignored here as well.
                    HttpReplace()
                Catch ex As Exception

                End Try
                EndProgressBar()
                ' Ledger here is the escaped name. A ledger called "R&D" therefore shows as
                ' "R&amp;D" in this message.
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' VB treats an empty string as equal to Nothing, so an empty response also lands
                ' here. Exit Sub then ends the whole run: later ledgers are not fetched and no
                ' sheet is written.
                If xmlStr = Nothing Then
                    EndProgressBar()
                    Exit Sub
                Else

                    Try
                        Dim strIn As String = xmlStr
                        ' Encoded CR/LF and &quot; entities are removed from the raw text before
                        ' parsing. Quotation marks inside narrations and names therefore vanish
                        ' rather than being decoded.
                        Dim regex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                        ' For example, "Line one&#13;&#10;Line two" becomes "Line oneLine two",
                        ' with no space left where the break was.
                        Dim str2 As String = regex.Replace(strIn, "")
                        xmlStr = str2
                    Catch ex As Exception

                    End Try

                    Try
                        ' A fresh document is made for each ledger. Its vouchers are appended to
                        ' the grid, which is not cleared between ledgers, so rows from every
                        ' checked ledger pile up in one list.
                        Dim doc1 As New XmlDocument()
                        Dim xnd As XmlNode
                        Dim xNodLst As XmlNodeList
                        Try
                            ' If the text does not parse, the fallback loads test_Db.XML from
                            ' pfFolderPath. GetNewXMLFile(xmlStr) therefore has to leave a
                            ' loadable file at that path. If that load fails too, the Catch at the
                            ' end of this block skips all vouchers of this ledger. The file is
                            ' deleted near the end of the method.
                            doc1.Load(New StringReader(xmlStr))
                        Catch ex As Exception
                            Call GetNewXMLFile(xmlStr)
                            doc1.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                        End Try

                        ' This absolute path reads only VOUCHER elements sitting directly under
                        ' ENVELOPE/BODY/DATA/COLLECTION. A reply shaped any other way gives an
                        ' empty list and no rows for this ledger, with no message shown.
                        xNodLst = doc1.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                        For Each xnd In xNodLst
                            ' Every voucher starts from fresh values. A node missing from one
                            ' voucher therefore shows as blank and never carries over the previous
                            ' voucher's value.
                            Dim sk As String = ""
                            Dim sj As String = ""
                            Dim si As String = ""
                            Dim sName As String = ""
                            Dim vchDt As String = Nothing
                            Dim vchDt2 As String = Nothing
                            Dim ISOPTIONAL As String = "NO"

                            Try
                                ' A missing DATE throws straight to the Catch below, which skips
                                ' the type test, the number and the optional flag. The voucher is
                                ' still listed, with blank date, type and number.
                                sk = xnd.SelectSingleNode("DATE").InnerText

                                sj = xnd.SelectSingleNode("VOUCHERTYPENAME").InnerText

                                ' The voucher type is matched case-insensitively on the substring
                                ' "sale". "Sales" and "Sales Return" pass, while "Credit Note" is
                                ' skipped. If VOUCHERTYPENAME is missing, the exception skips this
                                ' test and the voucher is kept with a blank type.
                                Try
                                    Dim s1 As String = LCase(sj)
                                    If Not s1.Contains("sale") Then
                                        ' Continue For leaves the Try and moves to the next
                                        ' voucher before any grid row is added. A filtered voucher
                                        ' leaves nothing behind in the grid.
                                        Continue For
                                    End If
                                Catch ex As Exception

                                End Try


                                ' A missing VOUCHERNUMBER also throws to the Catch, so ISOPTIONAL
                                ' is never read and the number cell stays blank.
                                si = xnd.SelectSingleNode("VOUCHERNUMBER").InnerText
                                ' A missing ISOPTIONAL node throws into the Catch below and leaves
                                ' the number without the "(Optional) " prefix. The date and type
                                ' already read are kept.
                                ISOPTIONAL = xnd.SelectSingleNode("ISOPTIONAL").InnerText
                                ' The flag is compared case-insensitively, so "Yes", "YES" and
                                ' "yes" all count. For example, number "45" is shown as
                                ' "(Optional) 45", and the amount clean-up pass leaves this column
                                ' alone.
                                If LCase(ISOPTIONAL) = LCase("Yes") Then
                                    si = "(Optional) " + si
                                End If

                            Catch ex As Exception

                            End Try

                            'Transaction PartyName
                            Try
                                ' A missing PARTYNAME leaves sName empty. It feeds only grid
                                ' column 6 of this voucher's rows.
                                sName = xnd.SelectSingleNode("PARTYNAME").InnerText
                            Catch ex As Exception
                            End Try
                            Try
                                ' The narration goes only into this voucher's first row. A missing
                                ' NARRATION leaves vchDt2 as Nothing, and that cell then stays
                                ' empty.
                                vchDt2 = xnd.SelectSingleNode("NARRATION").InnerText

                                ' Any literal "&#13;&#10;" text left after parsing is removed
                                ' here, which joins the lines it separated without adding a space.
                                vchDt2 = vchDt2.Replace("&#13;&#10;", "")
                            Catch ex As Exception

                            End Try
                            Try
                                ' An empty sk skips this block. DATE is read as yyyyMMdd:
                                ' "20240415" becomes "15 " &
                                ' getMonthName("04") & " 2024". A DATE shorter than 8 characters
                                ' never reaches this block; it leaves the date cell empty.
                                If sk IsNot Nothing AndAlso sk.Length >= 8 Then

                                    vchDt = CDate(sk.Substring(6, 2) & "/" & sk.Substring(4, 2) & "/" & sk.Substring(0, 4))
                                    vchDt = sk.Substring(6, 2) & " " & getMonthName(sk.Substring(4, 2)) & " " & sk.Substring(0, 4)

                                End If

                            Catch ex As Exception
                                ' Builds the same day, month-name and year text as the Try, so a
                                ' date string that CDate rejects still gets a displayed value.
                                vchDt = sk.Substring(6, 2) & " " & getMonthName(sk.Substring(4, 2)) & " " & sk.Substring(0, 4)
                            End Try

                            ' The row for the voucher is added before its entry lists are read. A
                            ' voucher with no entries at all still shows as one row, with ledger
                            ' and amounts left blank.
                            DGV_DisplayExt.Rows.Add()
                            ' Grid columns used: 0 date, 1 ledger, 2 voucher type, 3 number, 4
                            ' minus-signed amount, 5 other amount, 6 party, 7 narration, 8 parent,
                            ' 9 primary group.
                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(0).Value = vchDt
                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(2).Value = sj
                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(3).Value = si
                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(6).Value = sName
                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(7).Value = vchDt2

                            ' k counts entries across all three entry lists of one voucher and is
                            ' not reset between them. The first entry found fills the row already
                            ' added for the voucher. Each later entry adds a row that repeats
                            ' date, type, number and party but leaves the narration blank. For
                            ' example, a voucher with two LEDGERENTRIES and one inventory
                            ' allocation gives three rows, with the narration only on the first.
                            ' If LEDGERENTRIES.LIST is empty, the first ALLLEDGERENTRIES entry
                            ' fills that first row instead.
                            DetLgrEntry = xnd.SelectNodes("LEDGERENTRIES.LIST")
                            Dim k As Integer = 0
                            For Each detxnod As XmlNode In DetLgrEntry

                                If k = 0 Then

                                    Dim lgrName As String = ""
                                    Dim lgrAmt As String = ""
                                    Try
                                        ' If LEDGERNAME is missing, the exception comes before
                                        ' AMOUNT is read, so both stay empty. If only AMOUNT is
                                        ' missing, the name is kept and the amount stays empty.
                                        lgrName = detxnod.SelectSingleNode("LEDGERNAME").InnerText
                                        lgrAmt = detxnod.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(1).Value = lgrName
                                    ' Amounts with a minus sign go to column 4 and all others to
                                    ' column 5, so the sign itself is dropped. When the text holds
                                    ' "=", only the part after the first "=" is kept. For example,
                                    ' "... = -₹ 500.00" gives " 500.00". Leftover spaces and
                                    ' separators are stripped in the clean-up pass later.
                                    If lgrAmt.Contains("-") Then
                                        If lgrAmt.Contains("=") Then
                                            ' Split keeps everything after the first "=" up to any
                                            ' second "=" as sp(1). A text with "=" at its very end
                                            ' gives an empty amount.
                                            Dim sp As String() = lgrAmt.Split("=")
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = sp(1).Replace("-₹ ", "")
                                        Else
                                            ' Plain amounts drop every minus sign, for example
                                            ' "-1500.00" to "1500.00".
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = lgrAmt.Replace("-", "")
                                        End If
                                    Else

                                        If lgrAmt.Contains("=") Then
                                            Dim sp As String() = lgrAmt.Split("=")
                                            ' " ₹ " is removed including both spaces, so " ₹
                                            ' 500.00" becomes "500.00".
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = sp(1).Replace(" ₹ ", "")
                                        Else
                                            ' A text with neither "-" nor "=" is stored unchanged,
                                            ' for example "2500.00". Anything other than digits
                                            ' and dots is stripped later in the clean-up pass.
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = lgrAmt
                                        End If

                                    End If
                                Else
                                    DGV_DisplayExt.Rows.Add()

                                    DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(0).Value = vchDt
                                    DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(2).Value = sj
                                    DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(3).Value = si
                                    DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(6).Value = sName

                                    Dim lgrName As String = ""
                                    Dim lgrAmt As String = ""
                                    Try
                                        lgrName = detxnod.SelectSingleNode("LEDGERNAME").InnerText
                                        lgrAmt = detxnod.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(1).Value = lgrName
                                    ' This is the same sign split as for the voucher's first
                                    ' entry. Each later entry only fills its own newly added row,
                                    ' never an earlier one.
                                    If lgrAmt.Contains("-") Then
                                        If lgrAmt.Contains("=") Then
                                            Dim sp As String() = lgrAmt.Split("=")
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = sp(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = lgrAmt.Replace("-", "")
                                        End If
                                    Else
                                        If lgrAmt.Contains("=") Then
                                            Dim sp As String() = lgrAmt.Split("=")
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = sp(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = lgrAmt
                                        End If
                                    End If
                                End If

                                ' k goes up for every entry, even when its name and amount could
                                ' not be read. A failed first entry still takes the voucher's
                                ' first row, and the next entry starts a new row.
                                k = k + 1

                            Next

                            Try
                                ' Entries from LEDGERENTRIES.LIST, ALLLEDGERENTRIES.LIST and
                                ' inventory accounting allocations are each added as separate
                                ' rows. Nothing merges entries that name the same ledger.
                                SubledgerEntry = xnd.SelectNodes("ALLLEDGERENTRIES.LIST")
                                ' If an entry throws partway through this list, the rows already
                                ' added stay and the rest of the list is skipped. The inventory
                                ' allocations below are still read.
                                For Each detxnod As XmlNode In SubledgerEntry

                                    If k = 0 Then

                                        Dim lgrName As String = ""
                                        Dim lgrAmt As String = ""
                                        Try
                                            lgrName = detxnod.SelectSingleNode("LEDGERNAME").InnerText
                                            lgrAmt = detxnod.SelectSingleNode("AMOUNT").InnerText

                                        Catch ex As Exception

                                        End Try

                                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(1).Value = lgrName
                                        If lgrAmt.Contains("-") Then
                                            If lgrAmt.Contains("=") Then
                                                Dim sp As String() = lgrAmt.Split("=")
                                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = sp(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = lgrAmt.Replace("-", "")
                                            End If
                                        Else
                                            If lgrAmt.Contains("=") Then
                                                Dim sp As String() = lgrAmt.Split("=")
                                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = sp(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = lgrAmt
                                            End If
                                        End If
                                    Else
                                        DGV_DisplayExt.Rows.Add()
                                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(0).Value = vchDt
                                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(2).Value = sj
                                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(3).Value = si
                                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(6).Value = sName

                                        Dim lgrName As String = ""
                                        Dim lgrAmt As String = ""
                                        Try
                                            lgrName = detxnod.SelectSingleNode("LEDGERNAME").InnerText
                                            lgrAmt = detxnod.SelectSingleNode("AMOUNT").InnerText

                                        Catch ex As Exception

                                        End Try

                                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(1).Value = lgrName
                                        If lgrAmt.Contains("-") Then
                                            If lgrAmt.Contains("=") Then
                                                Dim sp As String() = lgrAmt.Split("=")
                                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = sp(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = lgrAmt.Replace("-", "")
                                            End If
                                        Else
                                            If lgrAmt.Contains("=") Then
                                                Dim sp As String() = lgrAmt.Split("=")
                                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = sp(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = lgrAmt
                                            End If
                                        End If
                                    End If

                                    k = k + 1
                                Next

                            Catch ex As Exception

                            End Try

                            Try
                                ' This path takes ACCOUNTINGALLOCATIONS.LIST nodes from every
                                ' ALLINVENTORYENTRIES.LIST of the voucher, in document order.
                                ' Allocations from several inventory lines each get a row of their
                                ' own.
                                SubledgerEntry = xnd.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                For Each detxnod As XmlNode In SubledgerEntry

                                    If k = 0 Then

                                        Dim lgrName As String = ""
                                        Dim lgrAmt As String = ""
                                        Try
                                            lgrName = detxnod.SelectSingleNode("LEDGERNAME").InnerText
                                            lgrAmt = detxnod.SelectSingleNode("AMOUNT").InnerText

                                        Catch ex As Exception

                                        End Try

                                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(1).Value = lgrName
                                        If lgrAmt.Contains("-") Then
                                            If lgrAmt.Contains("=") Then
                                                Dim sp As String() = lgrAmt.Split("=")
                                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = sp(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = lgrAmt.Replace("-", "")
                                            End If
                                        Else
                                            If lgrAmt.Contains("=") Then
                                                Dim sp As String() = lgrAmt.Split("=")
                                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = sp(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = lgrAmt
                                            End If
                                        End If
                                    Else
                                        DGV_DisplayExt.Rows.Add()
                                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(0).Value = vchDt
                                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(2).Value = sj
                                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(3).Value = si
                                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(6).Value = sName

                                        Dim lgrName As String = ""
                                        Dim lgrAmt As String = ""
                                        Try
                                            lgrName = detxnod.SelectSingleNode("LEDGERNAME").InnerText
                                            lgrAmt = detxnod.SelectSingleNode("AMOUNT").InnerText

                                        Catch ex As Exception

                                        End Try

                                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(1).Value = lgrName
                                        If lgrAmt.Contains("-") Then
                                            If lgrAmt.Contains("=") Then
                                                Dim sp As String() = lgrAmt.Split("=")
                                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = sp(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = lgrAmt.Replace("-", "")
                                            End If
                                        Else
                                            If lgrAmt.Contains("=") Then
                                                Dim sp As String() = lgrAmt.Split("=")
                                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = sp(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = lgrAmt
                                            End If
                                        End If
                                    End If

                                    k = k + 1
                                Next

                            Catch ex As Exception

                            End Try
                        Next
                    Catch ex As Exception
                    End Try

                End If
            Next

            ' The parent and primary-group columns are filled whenever either box is checked. The
            ' one not wanted is deleted from the sheet further down. Any ODBC failure is shown,
            ' skips the lookup and leaves both columns empty.
            If Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True Then
                Try
                    ' conn1 starts with no connection string. The bitness check below gives it one
                    ' of the two DSNs before Open is called.
                    Dim conn1 As OdbcConnection = New OdbcConnection
                    ' Gets one row per ledger master. Name, parent and primary group land in
                    ' columns 0, 1 and 2, in the order the SELECT lists them.
                    Dim dt_MstLedAll As System.Data.DataTable = New System.Data.DataTable
                    Try
                        ' The DSN is chosen by process bitness: a 4-byte IntPtr means a 32-bit
                        ' process, an 8-byte one a 64-bit process. Both connect on port 9000.
                        If IntPtr.Size = 4 Then
                            conn1 = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            conn1 = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception

                    End Try

                    Dim sqlQuery As String = ""
                    ' The matching loop reads the result columns by position, not by name. The
                    ' SELECT must therefore keep the order Name, Parent, PrimaryGroup.
                    sqlQuery = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    ' Open is outside the inner Try–Finally, so a failed Open goes straight to the
                    ' outer Catch and its message box. The Close in the Finally runs only once
                    ' Open has succeeded.
                    conn1.Open()
                    Try
                        Dim da As OdbcDataAdapter = New OdbcDataAdapter(sqlQuery, conn1)
                        da.Fill(dt_MstLedAll)
                    Finally
                        conn1.Close()
                    End Try

                    ' Ledgers are matched by case-insensitive name against grid column 1. Every
                    ' master row is compared with every grid row, so the cost grows with ledgers
                    ' times rows.
                    For Each row As DataRow In dt_MstLedAll.Rows
                        For i = 0 To DGV_DisplayExt.RowCount - 1

                            ' Every grid row with a matching ledger name gets the values, so one
                            ' master row can fill many grid rows. If the master list holds a name
                            ' twice, ignoring case, the later row's values overwrite the earlier
                            ' ones.
                            If LCase(row(0)) = LCase(DGV_DisplayExt.Rows(i).Cells(1).Value) Then

                                DGV_DisplayExt.Rows(i).Cells(8).Value = row(1)
                                DGV_DisplayExt.Rows(i).Cells(9).Value = row(2)
                            End If
                        Next
                    Next


                Catch ex As Exception
                    ' Only the exception text is shown. The grid keeps whatever lookup values were
                    ' filled before the failure, and the export carries on.
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            End If

            ' An exception in this pass stops it for all remaining rows, which then keep their
            ' amount text unfiltered. The export still goes ahead.
            Try

                ' This pass reduces columns 4 and 5 to digits and "." only. For example,
                ' "1,25,000.50" becomes "125000.50". Any text that is not a number, such as a
                ' currency label, is lost, and a value with no digits becomes "".
                For Itm = 0 To DGV_DisplayExt.Rows.Count - 1
                    ' Cells that were never set are Nothing and are skipped, so they stay Nothing
                    ' and paste as empty cells.
                    If Not DGV_DisplayExt.Rows(Itm).Cells(4).Value Is Nothing Then

                        ' Minus signs are removed first in column 4. The character filter below
                        ' would remove them anyway, since "-" is not in its allowed set.
                        DGV_DisplayExt.Rows(Itm).Cells(4).Value = DGV_DisplayExt.Rows(Itm).Cells(4).Value.ToString.Replace("-", "")

                        Dim Stm765g As String = DGV_DisplayExt.Rows(Itm).Cells(4).Value
                        ' In VB, comparing a string with Nothing treats Nothing and "" alike. An
                        ' empty string therefore skips the filter and is written back unchanged.
                        If Stm765g <> Nothing Then
                            ' For Each walks the string as it was when the loop began, so
                            ' reassigning Stm765g inside the loop does not disturb it. Replace
                            ' removes every occurrence of the character in one go.
                            For Each charItm In Stm765g
                                Select Case charItm
                                    Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "."

                                    Case Else
                                        ' For example, "₹ 1,500.00" loses "₹", the space and the
                                        ' comma in turn and ends as "1500.00". A value with two
                                        ' dots, such as "1.500.00", keeps both dots.
                                        Stm765g = Stm765g.Replace(charItm, String.Empty)

                                End Select
                            Next
                        End If


                        DGV_DisplayExt.Rows(Itm).Cells(4).Value = Stm765g

                    End If
                    If Not DGV_DisplayExt.Rows(Itm).Cells(5).Value Is Nothing Then
                        ' Column 5 has no separate minus step, because its amounts were taken only
                        ' from texts without a minus sign.
                        Dim Stm76 As String = DGV_DisplayExt.Rows(Itm).Cells(5).Value
                        If Stm76 <> Nothing Then
                            For Each charItm In Stm76
                                Select Case charItm
                                    Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "."

                                    Case Else
                                        Stm76 = Stm76.Replace(charItm, String.Empty)

                                End Select
                            Next
                        End If


                        DGV_DisplayExt.Rows(Itm).Cells(5).Value = Stm76

                    End If
                Next

            Catch ex As Exception

            End Try

            ' This alignment affects only the on-screen grid. The sheet's alignment is set
            ' separately after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' GFName keeps its previous value when MonthName matches none of these cases or
            ' neither radio button is checked.
            If MonthName = "AllVch_April" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_April"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_April"
                End If
            ElseIf MonthName = "AllVch_May" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_May"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_May"
                End If
            ElseIf MonthName = "AllVch_June" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_June"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_June"
                End If
            ElseIf MonthName = "AllVch_July" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_July"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_July"
                End If
            ElseIf MonthName = "AllVch_August" Then
                ' From August to February the sheet names use short month forms, while April to
                ' July and March are written out in full. ListOfSheetNames receives whichever text
                ' GFName holds.
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_Aug"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_Aug"
                End If
            ElseIf MonthName = "AllVch_September" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_Sep"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_Sep"
                End If
            ElseIf MonthName = "AllVch_October" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_Oct"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_Oct"
                End If
            ElseIf MonthName = "AllVch_November" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_Nov"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_Nov"
                End If
            ElseIf MonthName = "AllVch_December" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_Dec"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_Dec"
                End If
            ElseIf MonthName = "AllVch_January" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_Jan"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_Jan"
                End If
            ElseIf MonthName = "AllVch_February" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_Feb"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_Feb"
                End If
            ElseIf MonthName = "AllVch_March" Then
                If Rb_MW_Details.Checked = True Then
                    GFName = "SalesReg_Det_March"
                ElseIf Rb_MW_Summary.Checked = True Then
                    GFName = "SalesReg_Sum_march"
                End If
            End If

            ' With no rows, a sheet is still created and marked "No Records Found". Exit Sub then
            ' skips the temp-file cleanup and the final header formatting below. ScreenUpdating
            ' and DisplayAlerts stay False.
            If DGV_DisplayExt.RowCount = 0 Then
                ' The new sheet goes after the active sheet and becomes active, and every later
                ' ActiveSheet call refers to it. If renaming fails, for example on a name already
                ' used in the workbook, Excel's default name stays and nothing is added to
                ' Ary_SelectedMonthNames.
                xlApp.ActiveWorkbook.Worksheets.Add(After:=xlApp.ActiveWorkbook.Sheets(xlApp.ActiveSheet.name))

                Dim FolName As String = GFName
                Dim abc As String

                Try
                    ' The name used for the sheet and recorded in Ary_SelectedMonthNames is what
                    ' ListOfSheetNames returns, not GFName itself.
                    abc = ListOfSheetNames(FolName)
                    xlApp.ActiveSheet.Name = abc
                    Ary_SelectedMonthNames.Add(abc)

                Catch ex As Exception

                End Try

                Try
                    ' The sheet is new, so clearing it only guards the single cell written next.
                    xlApp.ActiveSheet.Range("A1:XFD1048576").Select()
                    xlApp.Selection.ClearContents()

                    ' The message goes into A1, the cell that would otherwise hold the first
                    ' header.
                    xlApp.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    xlApp.ActiveSheet.Columns.AutoFit()
                    xlApp.ActiveSheet.Range("A1").Select()

                Catch ex As Exception

                End Try

                EndProgressBar()
                Exit Sub

            Else

                ' Same sheet creation and naming as the empty case. The name from ListOfSheetNames
                ' is recorded only if the rename succeeds.
                xlApp.ActiveWorkbook.Worksheets.Add(After:=xlApp.ActiveWorkbook.Sheets(xlApp.ActiveSheet.name))

                Dim FolName As String = GFName
                Dim abc As String
                Try
                    abc = ListOfSheetNames(FolName)
                    xlApp.ActiveSheet.Name = abc
                    Ary_SelectedMonthNames.Add(abc)

                Catch ex As Exception

                End Try
                Try
                    ' Delimiters is called with the new sheet active and before the paste. It gets
                    ' nothing from this method, and any exception it raises is ignored.
                    Delimiters()
                Catch ex As Exception

                End Try

                For X = 0 To DGV_DisplayExt.Columns.Count - 1
                    xlApp.ActiveSheet.cells(1, X + 1) = DGV_DisplayExt.Columns(X).HeaderText.ToString
                Next

                ' A second, late-bound reference to the new sheet. It is used only to bold row 1
                ' and is then passed to releaseObject1.
                Dim xlWorkSheet As Object = xlApp.ActiveSheet
                ' Missing.Value fills Range's optional second argument, so the range is just A1
                ' and EntireRow is row 1.
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                End With

                ' Data reaches Excel through the clipboard as tab-separated text, which replaces
                ' whatever the user had copied. Headers are left out because row 1 already holds
                ' them. Excel parses the pasted text itself, so dates and amounts become typed
                ' values only where Excel recognises them.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' GetClipboardContent returns only the selected cells, so every cell has to be
                ' selected first. Rows are copied in the order the grid displays them.
                DGV_DisplayExt.SelectAll()
                Dim myObj As String = TryCast(DGV_DisplayExt.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
                ' UnicodeText keeps accented names intact in the tab-separated text, where tabs
                ' separate cells and line breaks separate rows.
                Clipboard.SetText(myObj, TextDataFormat.UnicodeText)
                xlApp.ActiveSheet.Range("A2").Select()
                ' Paste puts the block's top-left cell at the cell just selected, A2. Without that
                ' selection the data would land wherever the selection happened to be.
                xlApp.ActiveSheet.Paste()
                ' Called after the sheet's last use through xlWorkSheet. Every later step reaches
                ' the sheet again through xlApp.ActiveSheet.
                releaseObject1(xlWorkSheet)

                With xlApp.ActiveSheet
                    .Tab.ColorIndex = 33
                    .columns.autofit()
                    ' Top alignment is set for the whole used range. Row 1 is changed to centered
                    ' a few steps below.
                    .UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    .UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    .Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes freezes row 1, the header.
                    .Rows(2).Select()
                    .Application.ActiveWindow.FreezePanes = True

                    .cells(1, 1).select
                    With .Cells(1, 1)
                        .Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                        .EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                        ' Inside With .Cells(1, 1), the relative .cells(1, 1) is A1 again, so this
                        ' bolds row 1 a second time.
                        .cells(1, 1).EntireRow.font.bold = True

                    End With
                    ' A second autofit runs after the header is bolded and centered, so the column
                    ' widths also fit the bold header text.
                    .columns.autofit()
                End With

                ' Autofit can produce very wide columns. Any column over 80 units is capped at 80
                ' and wrapped instead.
                For ColmnAutofi = 0 To xlApp.ActiveSheet.UsedRange.columns.count - 1
                    ' Each column is selected so that xlApp.Selection refers to it. Both the check
                    ' and the cap act on the selection, in Excel's ColumnWidth unit, which counts
                    ' characters of the standard font.
                    xlApp.ActiveSheet.cells(1, ColmnAutofi + 1).entirecolumn.select()
                    If xlApp.Selection.ColumnWidth > 80 Then
                        xlApp.Selection.ColumnWidth = 80
                        xlApp.ActiveSheet.cells(1, ColmnAutofi + 1).entirecolumn.WrapText = True
                    End If
                    ' Selecting the header cell again leaves a single cell selected before the
                    ' next column is handled.
                    xlApp.ActiveSheet.cells(1, ColmnAutofi + 1).select()

                Next
                Try

                    ' This runs after the left alignment set on UsedRange, so columns A, D, E and
                    ' F end up right-aligned.
                    xlApp.ActiveSheet.Range("A2").Select()
                    ' Selecting A2 and then its entire column selects the whole of column A.
                    xlApp.Selection.entirecolumn.select()
                    xlApp.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    ' xlApp.Cells refers to the active sheet, so these are columns D, E and F of
                    ' the new sheet. D holds voucher numbers, while E and F hold the amounts.
                    xlApp.Cells(1, 4).entirecolumn.select()
                    xlApp.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    xlApp.Cells(1, 5).entirecolumn.select()
                    xlApp.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    xlApp.Cells(1, 6).entirecolumn.select()
                    xlApp.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    xlApp.Cells(1, 1).select()

                Catch ex As Exception

                End Try

                Try
                    xlApp.ActiveSheet.Columns("E:F").EntireColumn.Select()
                    ' The built-in "Comma" style changes only how E and F are displayed. Values
                    ' that Excel took as numbers get separators, and values it kept as text look
                    ' the same as before.
                    xlApp.Selection.Style = "Comma"

                Catch ex As Exception

                End Try

                ' UsedRange.Rows.Count equals the last row number only because the sheet's data
                ' starts in row 1.
                xl_LastRowNo = xlApp.ActiveSheet.UsedRange.Rows.count
                xl_CurntSheetName = xlApp.ActiveSheet.Name

                Try
                    If Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True Then
                        ' When the parent or group lookup ran, the data spans 10 columns (A:J);
                        ' otherwise it spans 8 (A:H), and I:J hold only headers.
                        xlApp.ActiveSheet.Range("A1:J" & xl_LastRowNo & "").Select()
                    Else
                        xlApp.ActiveSheet.Range("A1:H" & xl_LastRowNo & "").Select()
                    End If

                    xlApp.ActiveSheet.Range("A2").Activate()

                    ' SortFields persist on a sheet, so clearing them first makes sure that only
                    ' the six keys added below decide the order.
                    xlApp.ActiveWorkbook.Worksheets(xl_CurntSheetName & "").Sort.SortFields.Clear()
                    With xlApp.ActiveWorkbook.Worksheets(xl_CurntSheetName & "").Sort.SortFields
                        ' Keys apply in the order they are added: A, then B to F, all ascending by
                        ' value. Column A orders by date only where Excel parsed the pasted dates;
                        ' otherwise it sorts as text.
                        .Add(Key:=xlApp.ActiveSheet.Range("A2:A" & xl_LastRowNo & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    End With
                    With xlApp.ActiveWorkbook.Worksheets(xl_CurntSheetName & "").Sort.SortFields
                        .Add(Key:=xlApp.ActiveSheet.Range("B2:B" & xl_LastRowNo & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    End With

                    With xlApp.ActiveWorkbook.Worksheets(xl_CurntSheetName & "").Sort.SortFields
                        .Add(Key:=xlApp.ActiveSheet.Range("C2:C" & xl_LastRowNo & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    End With

                    With xlApp.ActiveWorkbook.Worksheets(xl_CurntSheetName & "").Sort.SortFields
                        .Add(Key:=xlApp.ActiveSheet.Range("D2:D" & xl_LastRowNo & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    End With

                    With xlApp.ActiveWorkbook.Worksheets(xl_CurntSheetName & "").Sort.SortFields
                        ' After A to D, rows with the same date, ledger, type and number are
                        ' ordered by the minus-signed amount. The other amount decides only after
                        ' that.
                        .Add(Key:=xlApp.ActiveSheet.Range("E2:E" & xl_LastRowNo & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    End With
                    With xlApp.ActiveWorkbook.Worksheets(xl_CurntSheetName & "").Sort.SortFields
                        .Add(Key:=xlApp.ActiveSheet.Range("F2:F" & xl_LastRowNo & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    End With

                    With xlApp.ActiveWorkbook.Worksheets(xl_CurntSheetName & "").Sort
                        If Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True Then

                            .SetRange(xlApp.ActiveSheet.Range("A1:J" & xl_LastRowNo & ""))

                        Else

                            .SetRange(xlApp.ActiveSheet.Range("A1:H" & xl_LastRowNo & ""))

                        End If

                        ' Header = xlYes keeps row 1 out of the sort.
                        .Header = XlYesNoGuess.xlYes
                        ' With MatchCase off, text that differs only in case, such as "abc" and
                        ' "ABC", sorts as equal.
                        .MatchCase = False
                        .Orientation = Microsoft.Office.Interop.Excel.Constants.xlTopToBottom
                        .SortMethod = XlSortMethod.xlPinYin
                        ' Apply sorts by all six keys in one pass. If building a key or applying
                        ' the sort fails, the Catch below is reached and the sheet stays in pasted
                        ' order.
                        .Apply()
                    End With

                    xlApp.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                    ' The exception is only kept in a local variable. No message is shown and the
                    ' method carries on, the same as in the handlers further down.
                    Dim objError As System.Exception = ex
                End Try


                Try

                    ' Details mode changes nothing here, so every pasted row stays.
                    If Rb_MW_Details.Checked = True Then

                    ElseIf Rb_MW_Summary.Checked = True Then

                        ' Rows are deleted after the sort, so the rows kept stay in sorted order.
                        ' Row 1 is never deleted, because E1 holds the header text. For example, a
                        ' voucher with one minus-signed and one other entry keeps only the
                        ' minus-signed row.
                        Try
                            ' Summary mode keeps only rows with a value in column E, which is grid
                            ' column 4, the amounts that carried a minus sign. SpecialCells raises
                            ' an error when there are no blank cells, and the Catch absorbs it.
                            xlApp.ActiveSheet.Columns("E").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()

                        Catch ex As Exception
                            Dim objError As System.Exception = ex

                        End Try


                    End If

                Catch ex As Exception
                    Dim objError As System.Exception = ex
                End Try

                Try
                    xlApp.ActiveSheet.Cells.Select
                    xlApp.ScreenUpdating = False

                    ' Columns are scanned from 20 down to 1 so that deleting a column only shifts
                    ' columns already visited. The match is on exact header text. Renaming a grid
                    ' column header ("PartyLedgerName", "Narration", "PrimaryGroup", "Parent")
                    ' means that column is never removed.
                    Dim j As Integer
                    j = 20
                    Do Until j < 1
                        ' Cells(1, j) is read again for each of the four checks. A column that
                        ' shifts into position j after a deletion is therefore also tested against
                        ' the remaining names.
                        If Chk_MW_PartyLedgerName.Checked = False Then
                            If xlApp.ActiveSheet.Cells(1, j).Value = "PartyLedgerName" Then
                                xlApp.ActiveSheet.Columns(j).Select
                                xlApp.Selection.Delete
                            End If
                        End If
                        If Chk_MW_Narration.Checked = False Then
                            If xlApp.ActiveSheet.Cells(1, j).Value = "Narration" Then
                                xlApp.ActiveSheet.Columns(j).Select
                                xlApp.Selection.Delete
                            End If
                        End If
                        If Chk_MW_Trans_PriGrp.Checked = False Then
                            If xlApp.ActiveSheet.Cells(1, j).Value = "PrimaryGroup" Then
                                xlApp.ActiveSheet.Columns(j).Select
                                xlApp.Selection.Delete
                            End If
                        End If
                        If Chk_MW_Trans_Parent.Checked = False Then
                            If xlApp.ActiveSheet.Cells(1, j).Value = "Parent" Then
                                xlApp.ActiveSheet.Columns(j).Select
                                xlApp.Selection.Delete
                            End If
                        End If

                        j = j - 1
                    Loop
                Catch ex As Exception
                    Dim objError As System.Exception = ex
                End Try

            End If

            ' Only the path that pasted data reaches this point, because the empty-sheet path has
            ' already left the method.
            xlApp.ActiveSheet.cells(1, 1).select

            EndProgressBar()

            Try

                ' Removes the file that the parse fallback may have written, so a later run cannot
                ' load stale data from it.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' Called with the new sheet active, after the header row has already been frozen
            ' above. It receives nothing from this method.
            Call FreezeHeaderRow()

            xlApp.ActiveSheet.cells(1, 1).select()
            xlApp.ActiveSheet.Range("A1").Select()
            ' AutoFilter with no arguments toggles the filter, so on this new sheet it turns
            ' filtering on.
            xlApp.Selection.AutoFilter()
        Catch ex As Exception
            ' Settings are restored only when an exception reaches here.
            xlApp.ScreenUpdating = True
            xlApp.DisplayAlerts = True

        End Try

        ' Runs on every path that reaches the end of the Try, normally or through the Catch. The
        ' early Exit Sub paths skip it but call EndProgressBar themselves.
        EndProgressBar()

        ' These steps run after the Try and apply to whichever sheet is active. If an exception
        ' came before the new sheet was added, that is the user's original sheet, whose row 1 then
        ' gets centered and bolded.
        xlApp.ActiveSheet.Cells(1, 1).Select
        With xlApp.ActiveSheet.Cells(1, 1)
            .Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            .EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            ' The relative .cells(1, 1) is A1 again, so this bolds row 1. On the data path that
            ' row is already bold.
            .cells(1, 1).EntireRow.font.bold = True

        End With

    End Sub

End Class
