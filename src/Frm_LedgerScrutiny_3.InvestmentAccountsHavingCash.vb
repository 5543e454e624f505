' Builds a worksheet of the vouchers, within the chosen date range, of each ledger named in
' Ary_InvestmentHavingCash4Ledgers, the list that InvestmentAccCash4Ledegrs fills with ledgers
' whose primary group contains "Investment". For each name, the text is escaped, an XML export
' request is placed in GlobalVariable1.RequestXML and sent through Response_TallyRequest, and
' accented letters in the reply are repaired. Each voucher in the reply is then flattened into
' rows of DGV_DisplayExt, one row per ledger entry. A voucher's rows are dropped again right away
' unless one of its entries is for the ledger "Cash". After all ledgers are done, the amount
' columns are reduced to digits and ".", and the grid is pasted through the clipboard into a new
' sheet placed after the active one and then formatted; an empty grid gives a "No Records Found"
' sheet instead.
Imports System.Collections.Generic
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Text
Imports Microsoft.Office.Core
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Xml
Imports WINCER_PF.processThread
Imports Microsoft.Office.Interop.Excel
Imports System.Management
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports System.Globalization.CultureInfo
Imports Mixpanel
Imports Microsoft.Win32.TaskScheduler

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each ledger in Ary_InvestmentHavingCash4Ledgers, fetches its vouchers for the chosen
    ''' date range and flattens every ledger entry into one grid row. Vouchers with no "Cash" entry
    ''' are removed, amount text is cleaned, and the grid is pasted into a new worksheet. The grid
    ''' is filled across all ledgers before any sheet is written.
    ''' </summary>
    Private Sub InvestmentAccountsHavingCash()
        ' Both settings are turned back on only in the outer Catch. The connection-error exit
        ' restores ScreenUpdating alone.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' With alerts off, Excel takes its default answer to any prompt raised by the sheet work
        ' below instead of stopping to ask the user.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' DataSource is cleared before Rows.Clear because a data-bound DataGridView throws on
        ' Rows.Clear. The grid is emptied so rows from an earlier run do not mix with this one.
        DGV_DisplayExt.DataSource = Nothing
        ' Columns are left in place here. The ColumnCount = 6 assignment inside the voucher loop
        ' brings the grid to six columns before the first row is added.
        DGV_DisplayExt.Rows.Clear()
        Try
            ' The bar is started once, before the loop. EndProgressBar is then called after each
            ' ledger's reply and again on the exit paths, and from that point processThread.Show
            ' carries the per-ledger status text.
            GlobalVariable1.StartProgressBar1()
            ' Holds the raw reply for the ledger being processed. After cleaning, the same
            ' variable is what gets parsed.
            Dim strresponse As String = Nothing
            ' Cleared before the loop. It is rebuilt in full for each ledger before the request
            ' call reads it.
            GlobalVariable1.RequestXML = Nothing
            ' Ledger is not declared in this method, so after the loop it keeps the escaped form
            ' of the last name.
            For Each item In Ary_InvestmentHavingCash4Ledgers
                ' Each item is a column-0 value that InvestmentAccCash4Ledegrs added from its
                ' query, so ToString gives the ledger name. A DBNull value would give an empty
                ' name.
                Ledger = item.ToString
                ' The name is placed between double quotes inside the XML CHILDOF element, so "&"
                ' must become "&amp;", and double quotes are removed rather than escaped. Accented
                ' letters are sent as numeric character references. Each check below runs in turn,
                ' so every listed character found is replaced.
                If Ledger.Contains("&") Then
                    Try
                        ' This step must come before the numeric references below, because they
                        ' contain "&". If it ran afterwards, an inserted "&#194;" would turn into
                        ' "&amp;#194;". For example, "A & B" is sent as "A &amp; B".
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("""") Then
                    Try
                        ' Removing the quotes keeps the CHILDOF value a single quoted string. For
                        ' example, the name A "B" Ltd is sent as A B Ltd.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Â") Then
                    Try
                        ' Each number is the decimal Unicode code point of the letter being
                        ' replaced. For example, Â is U+00C2, which is 194.
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Ĉ") Then
                    Try
                        ' The capital letters are handled first, then the small letters, in the
                        ' same order. Each Replace changes every occurrence of its letter in the
                        ' name.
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
                        ' Ẑ lies outside the ranges of the other letters in this table, which is
                        ' why its number, 7824, is larger than the rest.
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("â") Then
                    Try
                        ' The small-letter entries mirror the capitals above. Their code points
                        ' differ from the matching capital by 32 for the Latin-1 letters and by 1
                        ' for the others; for example, Â is 194 and â is 226.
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
                        ' Like every entry in the table, ẑ must also appear among the restore
                        ' branches below, or the letter would not be written back into the reply.
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception
                    End Try
                Else
                    ' The Else belongs only to the ẑ check and leaves Ledger unchanged.
                    Ledger = Ledger
                End If
                ' These run after the "&" step, so the "&" in "&lt;" and "&gt;" is not escaped a
                ' second time. For example, "A<B" is sent as "A&lt;B".
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")

                ' This Try covers both building the request and the call. Any exception that
                ' reaches its Catch ends the whole method.
                Try
                    ' The dates are built from Day/Month/Year with no zero padding and wrapped in
                    ' double quotes, so day 5 of month 4 is sent as "5/4/yyyy". FETCH lists the
                    ' voucher fields the parsing below depends on.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST>" &
                                                "<TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC>" &
                                                "<STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG>" &
                                                "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE>" &
                                                "</STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF>" &
                                                "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" &
                                                "</COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ' Cleared so that the value tested later for Nothing comes only from this
                    ' ledger's call.
                    strresponse = Nothing
                    ' The call takes no arguments, so the request built above reaches it only
                    ' through GlobalVariable1.RequestXML. That value must be set before this line.
                    strresponse = GlobalVariable1.Response_TallyRequest()
                    Try
                        ' The escaped name from the request is used to choose which accented
                        ' letter to write back. Every "?" and replacement character in the whole
                        ' response becomes that letter, not only those inside the name. Each
                        ' letter here must match a branch in the escaping table above, or its name
                        ' comes back with "?" stripped by the Else branch.
                        If Ledger.Contains("&#194;") Then
                            Try
                                ' Both "?" and U+FFFD are replaced, so either form in the reply is
                                ' turned into the letter.
                                strresponse = strresponse.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                strresponse = strresponse.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                strresponse = strresponse.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                strresponse = strresponse.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                strresponse = strresponse.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                strresponse = strresponse.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                strresponse = strresponse.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                strresponse = strresponse.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                strresponse = strresponse.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                strresponse = strresponse.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                strresponse = strresponse.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                strresponse = strresponse.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            ' Ẑ and ẑ are tested last within their case groups, matching their
                            ' position in the escaping table.
                            Try
                                strresponse = strresponse.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            ' The small-letter branches are tested only after every capital branch
                            ' has failed to match.
                            Try
                                strresponse = strresponse.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                strresponse = strresponse.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                strresponse = strresponse.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                strresponse = strresponse.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                strresponse = strresponse.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                strresponse = strresponse.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                strresponse = strresponse.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                strresponse = strresponse.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                strresponse = strresponse.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                strresponse = strresponse.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                strresponse = strresponse.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                strresponse = strresponse.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                strresponse = strresponse.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                strresponse = strresponse.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ' No accented letter was escaped, so every "?" in the response is
                            ' deleted, including any inside narrations or other text.
                            strresponse = strresponse.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' HttpReplace takes no arguments, and nothing here uses its result. It
                        ' runs here and again just after this block, so on a successful request it
                        ' is called twice for the ledger.
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A failure here leaves the whole method, so the remaining ledgers are skipped
                    ' and no sheet is written.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    ' This runs even when the call inside the block above threw and its error was
                    ' swallowed.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try


                ' The bar is ended for each ledger as soon as its reply has arrived, before any
                ' parsing.
                GlobalVariable1.EndProgressBar()

                ' Ledger holds the escaped text here, so the message shows it in escaped form. For
                ' example, "A & B" is shown as "Extracting A &amp; B Transactions...Please
                ' wait...".
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' In VB an empty string also equals Nothing, so an empty reply skips this ledger
                ' and the loop moves on to the next one.
                If strresponse = Nothing Then
                    ' Ends the bar again so the skip path leaves the same state as the parsing
                    ' path.
                    GlobalVariable1.EndProgressBar()
                    Continue For
                End If
                Try
                    Dim strref As String = strresponse
                    ' Encoded line breaks and "&quot;" entities are removed before parsing. Line
                    ' breaks and quotes inside narrations therefore do not reach the sheet.
                    Dim pattern_head As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    ' The CRLF pair is listed first, so it is removed as one match. Because every
                    ' match is replaced with an empty string, the order does not change the
                    ' result. A new Regex is built on each pass of the ledger loop.
                    Dim regex_head As Regex = New Regex(pattern_head, RegexOptions.Compiled)
                    Dim output_head As String = regex_head.Replace(strref, "")
                    ' If the regex step throws, strresponse keeps the unfiltered reply and parsing
                    ' goes on with it.
                    strresponse = output_head
                Catch ex As Exception
                End Try

                Try
                    ' XML 1.0 does not allow control character 5, so it is turned into a space
                    ' before parsing. Otherwise XmlDocument.Load would reject the text.
                    strresponse = strresponse.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try

                Try
                    'Load the XML

                    Dim XMLdoc As New XmlDocument()

                    ' If the text still does not parse, the fallback reads the file at
                    ' pfFolderPath\WINCER\T_CAAT\test_Db.XML. GetNewXMLFile must leave a loadable
                    ' file there. The file is deleted only at the end of a run that writes rows.
                    Try
                        ' Loading from a StringReader parses the text as it already is in memory,
                        ' so no further decoding is applied.
                        XMLdoc.Load(New StringReader(strresponse))

                    Catch ex As Exception
                        GetNewXMLFile(strresponse)
                        ' If this second load also throws, the Catch at the end of this ledger's
                        ' block skips the ledger's remaining steps, and the loop moves on to the
                        ' next name.
                        XMLdoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' The absolute path selects every VOUCHER element under the collection. If the
                    ' reply has a different layout, the list is empty and this ledger adds no
                    ' rows.
                    Dim customerList As XmlNodeList =
                XMLdoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    Try
                        ' Each voucher node is handled on its own. Its rows are always added at
                        ' the end of the grid, after those of earlier vouchers and ledgers.
                        For Each node As XmlNode In customerList
                            ' k counts grid rows added for this voucher, and invValLedAry collects
                            ' its ledger names. Both are reset for every voucher, so the "Cash"
                            ' check sees one voucher at a time.
                            Dim k As Integer = 0
                            Dim invValLedAry As New System.Collections.ArrayList
                            ' date_format_change starts as Nothing, so a voucher without a usable
                            ' DATE gets an empty date cell.
                            Dim dateval As String = "", vchtype As String = "", vchRefno As String = "", date_format_change As String = Nothing

                            Try
                                ' All three reads share one Try. If DATE is missing, the node is
                                ' Nothing and the exception also skips VOUCHERTYPENAME and
                                ' VOUCHERNUMBER, which then stay "".
                                dateval = node.SelectSingleNode("DATE").InnerText
                                vchtype = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                                vchRefno = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                            Catch ex As Exception
                            End Try

                            Try
                                ' An empty or missing DATE skips the conversion and leaves the
                                ' date cell blank.
                                If dateval IsNot Nothing AndAlso dateval <> "" Then
                                    ' DATE is read as yyyymmdd. Characters 6-7 are the day, 4-5
                                    ' the month passed to getMonthName, and 0-3 the year, giving
                                    ' "dd Month yyyy". The Catch builds the same text.
                                    date_format_change = CDate(dateval.Substring(6, 2) & "/" & dateval.Substring(4, 2) & "/" & dateval.Substring(0, 4))
                                    ' The CDate result is overwritten on the next line, so that
                                    ' call matters only because it can throw. Either way, the cell
                                    ' ends up with the same "dd Month yyyy" text.
                                    date_format_change = dateval.Substring(6, 2) & " " & getMonthName(dateval.Substring(4, 2)) & " " & dateval.Substring(0, 4)
                                End If
                            Catch ex As Exception
                                ' If DATE has fewer than eight characters, Substring throws again
                                ' here. No Try of its own catches that, so the exception reaches
                                ' the Try around the voucher loop, and the rest of this ledger's
                                ' vouchers are skipped.
                                date_format_change = dateval.Substring(6, 2) & " " & getMonthName(dateval.Substring(4, 2)) & " " & dateval.Substring(0, 4)
                            End Try

                            Try
                                ' Refresh repaints the grid before the column count is set. The
                                ' Try keeps a failure here from stopping the row from being added.
                                DGV_DisplayExt.Refresh()
                                ' Rows.Add needs columns to exist. The grid has no data source, so
                                ' six plain columns are created here before the first row. Later
                                ' calls keep the count at 6.
                                DGV_DisplayExt.ColumnCount = 6
                            Catch ex As Exception

                            End Try
                            ' Rows.Add appends at the end, so RowCount - 1 always points at the
                            ' row just added, which every cell write below relies on.
                            DGV_DisplayExt.Rows.Add()
                            ' k starts at 1 here even when the voucher has no entries, so an
                            ' entry-less voucher's row (with ledger blank) is also removed by the
                            ' "Cash" check below.
                            k = k + 1

                            ' Grid columns are 0 date, 1 ledger name, 2 voucher type, 3 voucher
                            ' number, 4 amounts with "-", and 5 the other amounts. Sheet columns A
                            ' to F follow the same order.
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = date_format_change
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vchtype
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vchRefno
                            ' The three lists are read in this order: LEDGERENTRIES.LIST,
                            ' ALLLEDGERENTRIES.LIST, then the accounting allocations. A voucher's
                            ' rows keep that order in the grid.
                            Dim ledger_Nodes As XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                            ' z counts entries across all three lists of this voucher, not per
                            ' list. Only the very first entry found, in whichever list, fills the
                            ' row added above. Every later entry adds its own row repeating date,
                            ' type and number.
                            Dim z As Integer = 0
                            For Each ledger_Node_row As XmlNode In ledger_Nodes
                                ' The first entry reuses the row added before the loop. This keeps
                                ' a voucher with exactly one entry at one row.
                                If z = 0 Then
                                    Dim invLedg As String = "", invLedgVal As String = ""
                                    Try
                                        ' If LEDGERNAME is missing, invLedg stays "" and nothing
                                        ' is added to invValLedAry. If only AMOUNT is missing, the
                                        ' name is added and the amount stays "".
                                        invLedg = ledger_Node_row.SelectSingleNode("LEDGERNAME").InnerText
                                        invValLedAry.Add(invLedg)
                                        invLedgVal = ledger_Node_row.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    ' An empty name is written as an empty cell, and the row still
                                    ' takes part in the "Cash" check.
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = invLedg
                                    ' Amounts containing "-" go to column 4 and all others to
                                    ' column 5. When the text holds "=", only the part after the
                                    ' first "=" is kept before the currency prefix is removed. For
                                    ' example, "x = -₹ 500.00" gives " 500.00". The leftover space
                                    ' is dropped by the digit cleanup after the loop.
                                    If invLedgVal.Contains("-") Then
                                        If invLedgVal.Contains("=") Then
                                            Dim Arysplit As String()
                                            Dim strsplit As String
                                            ' When the text has more than one "=", Arysplit(1)
                                            ' stops at the second one. For example, "a=b=c" gives
                                            ' "b".
                                            Arysplit = invLedgVal.Split("=")
                                            strsplit = Arysplit(1)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = strsplit.Replace("-₹ ", "")
                                        Else
                                            ' Every "-" is removed, not only a leading one. For
                                            ' example, "-500.00" becomes "500.00".
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = invLedgVal.Replace("-", "")
                                        End If
                                    Else
                                        If invLedgVal.Contains("=") Then
                                            Dim Arysplit As String()
                                            Dim strsplit As String
                                            Arysplit = invLedgVal.Split("=")
                                            strsplit = Arysplit(1)
                                            ' The pattern matches only when there are spaces on
                                            ' both sides of the symbol. For example, "x = ₹
                                            ' 500.00" splits to " ₹ 500.00", which becomes
                                            ' "500.00".
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = strsplit.Replace(" ₹ ", "")
                                        Else
                                            ' The text is stored as received. Any separators or
                                            ' symbols left in it are stripped by the digit cleanup
                                            ' after the ledger loop.
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = invLedgVal
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    ' Each later entry gets a new row, so a voucher with n entries
                                    ' across the three lists fills n rows.
                                    DGV_DisplayExt.Rows.Add()
                                    ' k must grow with every added row, or the "Cash" removal
                                    ' below would leave some of this voucher's rows behind.
                                    k = k + 1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = date_format_change
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vchtype
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vchRefno
                                    ' Same reads as in the first-entry branch, with the same
                                    ' defaults when a node is missing.
                                    Dim invLedg As String = "", invLedgVal As String = ""
                                    Try
                                        invLedg = ledger_Node_row.SelectSingleNode("LEDGERNAME").InnerText
                                        invValLedAry.Add(invLedg)
                                        invLedgVal = ledger_Node_row.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = invLedg
                                    If invLedgVal.Contains("-") Then
                                        If invLedgVal.Contains("=") Then
                                            Dim Arysplit As String()
                                            Dim strsplit As String
                                            Arysplit = invLedgVal.Split("=")
                                            strsplit = Arysplit(1)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = strsplit.Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = invLedgVal.Replace("-", "")
                                        End If
                                    Else
                                        If invLedgVal.Contains("=") Then
                                            Dim Arysplit As String()
                                            Dim strsplit As String
                                            Arysplit = invLedgVal.Split("=")
                                            strsplit = Arysplit(1)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = strsplit.Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = invLedgVal
                                        End If
                                    End If
                                End If
                                ' z grows even when the reads failed, so an entry without
                                ' LEDGERNAME still uses up the shared first row.
                                z = z + 1
                            Next
                            Try
                                ' Entries are also read from ALLLEDGERENTRIES.LIST and from
                                ' accounting allocations under inventory entries. A failure inside
                                ' one of these lists ends only that list; rows already added stay.
                                Dim allledger_Nodes As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                                ' z carries over from the first list. If LEDGERENTRIES.LIST had
                                ' entries, even the first entry here adds a new row. For example,
                                ' one entry there and two here give three rows and k = 3.
                                For Each allledger_Node_row As XmlNode In allledger_Nodes
                                    If z = 0 Then
                                        Dim invLedg As String = "", invLedgVal As String = ""
                                        Try
                                            invLedg = allledger_Node_row.SelectSingleNode("LEDGERNAME").InnerText
                                            invValLedAry.Add(invLedg)
                                            invLedgVal = allledger_Node_row.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        ' Reached only when the first list was empty, so this
                                        ' entry fills the row added before the loops.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = invLedg
                                        If invLedgVal.Contains("-") Then
                                            If invLedgVal.Contains("=") Then
                                                Dim Arysplit As String()
                                                Dim strsplit As String
                                                Arysplit = invLedgVal.Split("=")
                                                strsplit = Arysplit(1)
                                                ' The same amount rules as in the first list apply,
                                                ' so both lists produce the same cell formats.
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = strsplit.Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = invLedgVal.Replace("-", "")
                                            End If
                                        Else
                                            If invLedgVal.Contains("=") Then
                                                Dim Arysplit As String()
                                                Dim strsplit As String
                                                Arysplit = invLedgVal.Split("=")
                                                strsplit = Arysplit(1)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = strsplit.Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = invLedgVal
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_DisplayExt.Refresh()
                                            DGV_DisplayExt.ColumnCount = 6
                                        Catch ex As Exception
                                        End Try
                                        ' Each later entry of this list adds its own row,
                                        ' repeating the voucher's date, type and number.
                                        DGV_DisplayExt.Rows.Add()
                                        ' k keeps counting across all three lists, so the removal
                                        ' below covers rows from every list.
                                        k = k + 1
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = date_format_change
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vchtype
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vchRefno
                                        Dim invLedg As String = "", invLedgVal As String = ""
                                        Try
                                            invLedg = allledger_Node_row.SelectSingleNode("LEDGERNAME").InnerText
                                            invValLedAry.Add(invLedg)
                                            invLedgVal = allledger_Node_row.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = invLedg
                                        If invLedgVal.Contains("-") Then
                                            If invLedgVal.Contains("=") Then
                                                Dim Arysplit As String()
                                                Dim strsplit As String
                                                Arysplit = invLedgVal.Split("=")
                                                strsplit = Arysplit(1)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = strsplit.Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = invLedgVal.Replace("-", "")
                                            End If
                                        Else
                                            If invLedgVal.Contains("=") Then
                                                Dim Arysplit As String()
                                                Dim strsplit As String
                                                Arysplit = invLedgVal.Split("=")
                                                strsplit = Arysplit(1)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = strsplit.Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = invLedgVal
                                            End If
                                        End If
                                    End If
                                    ' After this loop, z is the number of entries found in the
                                    ' first two lists together.
                                    z = z + 1
                                Next
                            Catch ex As Exception
                            End Try
                            Try
                                ' The relative path picks up the allocations of every inventory
                                ' entry of this voucher, in document order, not just those of the
                                ' first inventory entry.
                                Dim allcostcategory_Nodes As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                For Each allcostcategory_Node_row As XmlNode In allcostcategory_Nodes
                                    ' Reached only when neither earlier list had any entry, so the
                                    ' allocation fills the row added before the loops.
                                    If z = 0 Then
                                        Dim invLedg As String = "", invLedgVal As String = ""
                                        Try
                                            invLedg = allcostcategory_Node_row.SelectSingleNode("LEDGERNAME").InnerText
                                            invValLedAry.Add(invLedg)
                                            invLedgVal = allcostcategory_Node_row.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = invLedg
                                        If invLedgVal.Contains("-") Then
                                            If invLedgVal.Contains("=") Then
                                                Dim Arysplit As String()
                                                Dim strsplit As String
                                                Arysplit = invLedgVal.Split("=")
                                                strsplit = Arysplit(1)
                                                ' Allocation amounts go through the same "-" and "="
                                                ' handling, so debit and credit columns stay
                                                ' consistent across the three sources.
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = strsplit.Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = invLedgVal.Replace("-", "")
                                            End If
                                        Else
                                            If invLedgVal.Contains("=") Then
                                                Dim Arysplit As String()
                                                Dim strsplit As String
                                                Arysplit = invLedgVal.Split("=")
                                                strsplit = Arysplit(1)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = strsplit.Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = invLedgVal
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_DisplayExt.Refresh()
                                            DGV_DisplayExt.ColumnCount = 6
                                        Catch ex As Exception
                                        End Try
                                        ' Each further allocation adds a row after everything this
                                        ' voucher has added so far.
                                        DGV_DisplayExt.Rows.Add()
                                        ' Counted like the rows of the other two lists, so the
                                        ' total k matches the voucher's rows.
                                        k = k + 1
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = date_format_change
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = vchtype
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = vchRefno
                                        Dim invLedg As String = "", invLedgVal As String = ""
                                        Try
                                            invLedg = allcostcategory_Node_row.SelectSingleNode("LEDGERNAME").InnerText
                                            invValLedAry.Add(invLedg)
                                            invLedgVal = allcostcategory_Node_row.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = invLedg
                                        If invLedgVal.Contains("-") Then
                                            If invLedgVal.Contains("=") Then
                                                Dim Arysplit As String()
                                                Dim strsplit As String
                                                Arysplit = invLedgVal.Split("=")
                                                strsplit = Arysplit(1)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = strsplit.Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = invLedgVal.Replace("-", "")
                                            End If
                                        Else
                                            If invLedgVal.Contains("=") Then
                                                Dim Arysplit As String()
                                                Dim strsplit As String
                                                Arysplit = invLedgVal.Split("=")
                                                strsplit = Arysplit(1)
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = strsplit.Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = invLedgVal
                                            End If
                                        End If
                                    End If
                                    ' z is used only to decide between filling the first row and
                                    ' adding a new one.
                                    z = z + 1
                                Next
                            Catch ex As Exception
                            End Try
                            Try
                                ' A voucher is kept only when one of its entries has a ledger name
                                ' exactly equal to "Cash". ArrayList.Contains compares whole
                                ' strings and is case-sensitive, so "Cash-in-hand" or "cash" do
                                ' not match. Otherwise the last k rows are removed. That works
                                ' only because this voucher's rows are always the last k rows in
                                ' the grid.
                                If invValLedAry.Contains("Cash") Then
                                Else
                                    ' For example, a voucher with three entries and none named
                                    ' "Cash" has k = 3, so three rows are removed and the grid
                                    ' returns to its size before that voucher. If one entry is
                                    ' "Cash", all three rows stay, including the non-cash ones.
                                    For i = 1 To k
                                        DGV_DisplayExt.Rows.RemoveAt(DGV_DisplayExt.Rows.Count - 1)
                                    Next
                                End If
                            Catch ex As Exception

                            End Try
                        Next
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                End Try
            Next
            Try
                ' Every character except digits and "." is deleted, so the cells hold plain
                ' numeric text. For example, " ₹ 1,23,456.00" becomes "123456.00". Column 4 also
                ' loses any "-" first. Empty cells are left as they are.
                For i = 0 To DGV_DisplayExt.Rows.Count - 1
                    ' Cells that were never written are Nothing and are skipped, so the debit or
                    ' credit side that a row does not use stays empty.
                    If DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing Then
                        ' The "-" removal here happens before the digit filter, which would also
                        ' drop it.
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                        Dim strH4 As String
                        strH4 = DGV_DisplayExt.Rows(i).Cells(4).Value
                        ' In VB, "" = Nothing is True, so an empty string is also skipped and
                        ' written back as it is.
                        If strH4 <> Nothing Then
                            Dim h As String = strH4
                            ' The loop walks the copy h while strH4 shrinks. Each Replace removes
                            ' every copy of the character at once, so a character that appears
                            ' again later in the loop changes nothing more.
                            For Each c As Char In h
                                If (c >= "0"c AndAlso c <= "9"c) OrElse c = "."c Then

                                Else
                                    ' For example, "1,234.50 Dr" loses the comma, the space, "D"
                                    ' and "r", and becomes "1234.50". More than one "." would
                                    ' survive unchanged.
                                    strH4 = strH4.Replace(CStr(c), String.Empty)

                                End If
                            Next
                        End If
                        ' The cleaned value is written back as text. What Excel makes of it
                        ' happens at the paste.
                        DGV_DisplayExt.Rows(i).Cells(4).Value = strH4
                    End If
                    If DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim strH5 As String
                        ' The cell value is an Object, and VB converts it to String here.
                        strH5 = DGV_DisplayExt.Rows(i).Cells(5).Value
                        If strH5 <> Nothing Then
                            Dim h As String = strH5
                            For Each c As Char In h
                                If (c >= "0"c AndAlso c <= "9"c) OrElse c = "."c Then

                                Else
                                    strH5 = strH5.Replace(CStr(c), String.Empty)

                                End If
                            Next
                        End If
                        ' Column 5 goes through the same filter as column 4, except that there is
                        ' no separate "-" step.
                        DGV_DisplayExt.Rows(i).Cells(5).Value = strH5
                    End If
                Next
            Catch ex As Exception

            End Try

            ' These alignments change only how the grid itself displays. The sheet gets its own
            ' alignment after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment =
                DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment =
                DataGridViewContentAlignment.MiddleRight

            ' Set before the empty check, so both the empty path and the filled path leave it set.
            GFName = "InvestAccHavingCash"
            ' With no rows, a sheet showing "No Records Found" is added and the method returns.
            ' EmpRow and AutoFilter at the end are not run on this path.
            If DGV_DisplayExt.RowCount = 0 Then
                ' Ends the bar before the empty sheet is built.
                GlobalVariable1.EndProgressBar()
                Try


                    ' The first argument (Before) is omitted and the second is After, so the new
                    ' sheet goes right after the active one. Excel activates a sheet added this
                    ' way, and every ActiveSheet call that follows relies on that.
                    Dim sheet4 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
                    Dim sheet_name As String
                    ' The same base name is used on the filled path, so either outcome goes
                    ' through ListOfSheetNames in the same way.
                    sheet_name = "InvestAccHavingCash"
                    Try
                        ' If naming fails, the sheet keeps Excel's default name and the run
                        ' continues.
                        SheetFileName = GlobalVariable1.ListOfSheetNames(sheet_name)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception
                    End Try
                    ' The whole sheet is cleared and stays selected, so the bold below applies to
                    ' every cell, A1 included.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    ' On a newly added sheet there is normally nothing to clear. The step empties
                    ' every cell either way.
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    ' Autofit widens column A to fit the message.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    ' This Exit Sub leaves from inside the Try, so the Exit Sub below is reached
                    ' only when a step above throws.
                    Exit Sub
                Catch ex As Exception

                End Try
                ' Reached after a failure in the empty-sheet steps. The method ends with whatever
                ' part of the sheet was written.
                Exit Sub
            End If
            ' Same placement as above. The new sheet becomes active, and all writes below go to
            ' it.
            Dim sheet1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
            Dim sheet_name1 As String
            sheet_name1 = "InvestAccHavingCash"
            Try
                ' The base name goes through ListOfSheetNames, and its result becomes the sheet
                ' name.
                SheetFileName = GlobalVariable1.ListOfSheetNames(sheet_name1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try
            Try
                ' Called after the sheet is named and before anything is written to it. Its result
                ' is not used here.
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            ' Headers go in row 1. The data is pasted from A3, so row 2 stays empty.
            For c = 0 To DGV_DisplayExt.Columns.Count - 1
                ' The headers come from the grid columns' HeaderText. This method sets none of
                ' them itself.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = DGV_DisplayExt.Columns(c).HeaderText.ToString()
            Next

            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            ' Missing.Value stands in for the omitted second argument of Range, so only A1 is
            ' addressed.
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlSheet
                ' Bolds all of row 1, where the headers were just written.
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The grid is copied without headers because row 1 already has them. This replaces
                ' whatever the user had on the clipboard.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' SelectAll makes sure GetClipboardContent covers every row and column, not just
                ' the current cell.
                DGV_DisplayExt.SelectAll()

                ' The UnicodeText format holds the cells with tabs between columns and line breaks
                ' between rows. If that format is absent, TryCast gives Nothing, SetText throws,
                ' and the outer Catch ends the method.
                Dim clipText As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(clipText, TextDataFormat.UnicodeText)

                ' Paste writes at the active cell, so selecting A3 fixes where the first grid row
                ' lands.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()

                ' Excel splits the tab-separated clipboard text into cells, one grid row per sheet
                ' row.
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            ' After this call, xlSheet is not used again. The later lines reach the same sheet
            ' through ActiveSheet.
            releaseObject1(xlSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' These left alignments over the used range are partly overridden further down for
            ' columns A and D to F.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

            ' Column A is set left here and then right-aligned in the block further down.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

            ' With row 2 selected, FreezePanes fixes row 1 on screen.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            'Select A1 cell to default
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            ' The header row is centred both ways. This overrides the left alignment just applied
            ' to the used range for row 1.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            ' Autofit runs again so the widths take into account the bold, centred headers.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Columns wider than 80 are capped at 80 and wrapped, so long ledger names or
            ' narrations do not make a column run off the screen.
            For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ' The whole column is selected because the width is read and set through
                ' Selection. Counting from column 1 works because the used range starts at column
                ' A, where the headers are.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                ' For example, a column that autofit made 120 wide is cut to 80 and wrapped, while
                ' one 60 wide is left alone.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If

                ' Moves the selection back to the header cell before the next column.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next

            Try
                ' This overrides the left alignment set above: column A (date) and columns D to F
                ' are right-aligned. Cells(1, 4) is column D, the voucher number.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                ' Cell A2 lies in column A, so selecting its entire column right-aligns the dates.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                ' Application.Cells without ActiveSheet still refers to the active sheet, which is
                ' the new one.
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                ' Leaves the cursor at A1 once the alignment changes are done.
                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' E and F hold the cleaned amounts from grid columns 4 and 5.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                ' The built-in Comma style adds thousands separators and two decimals. It changes
                ' only how the numbers are shown.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try


            ' Returns the selection to A1 before the cleanup steps.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            ' Ends the bar again after the formatting is done.
            GlobalVariable1.EndProgressBar()

            Try
                ' The temporary XML from the parse fallback is removed only here, after a run that
                ' produced rows.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' Unlike the calls around it, this one has no Try of its own. An exception from it
            ' goes to the outer Catch, which turns the Excel settings back on.
            GlobalVariable1.FreezeHeaderRow()
            Try
                ' Called last among the sheet steps. A failure here is ignored and the run still
                ' finishes normally.
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception

            End Try
            ' Leaves A1 selected as the final state of the new sheet.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        ' These run after a normal finish and after the outer Catch, but not after any of the
        ' early Exit Sub paths.
        Try
            ' EmpRow runs with whatever sheet is active. After a normal finish, that is the new
            ' sheet.
            EmpRow()
        Catch ex As Exception
        End Try
        Try
            ' With a single cell, Excel extends AutoFilter to the block of filled cells around A1.
            ' Because the paste starts at A3, the range it covers depends on what row 2 holds by
            ' this point.
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' AutoFilter with no arguments switches filtering off if it is already on for the
            ' sheet, and on otherwise.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try
    End Sub

End Class
