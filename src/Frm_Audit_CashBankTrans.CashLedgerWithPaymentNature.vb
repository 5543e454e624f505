' Builds an XML export request for each ledger checked in Chk_SelectLedger, sends it through
' Response_TallyRequest, then repairs and parses the reply text. Receipt vouchers from each reply
' become rows of DGV_CashDetails, one row per ledger entry. Each entry's amount is split by sign
' into two columns and then cut down to digits and points. The grid is copied through the
' clipboard onto a new worksheet to the right of the active one. That sheet is formatted, then
' filtered so that only rows with an amount in the non-negative column remain. The form fields
' Ledger, RequestXML and SheetFileName carry state between these steps.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.XPath
Imports WINCER_GRD
Imports WINCER_PF
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_CashBankTrans
    Inherits Form

    ''' <summary>
    ''' Requests each checked ledger's vouchers for the chosen year range and keeps only Receipt
    ''' vouchers. It adds one grid row per ledger entry, then writes the grid to a new "Vch_" sheet
    ''' that keeps only rows with a positive amount in a single Amount column.
    ''' </summary>
    Private Sub CashLedgerWithPaymentNature()
        ' These two settings are switched back on only in the outer Catch at 1065. The Exit Sub
        ' paths and the normal path leave them as set here.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Rows.Clear throws on a data-bound grid, so the DataSource is detached first.
        DGV_CashDetails.DataSource = Nothing
        Call DGV_CashDetails.Rows.Clear()
        ' SheetAdded turns True only once the output sheet exists. The outer Catch reads it: an
        ' error before that point ends the method, while an error after it still lets the EmpRow
        ' and filter steps run on the active sheet.
        Dim SheetAdded As Boolean = False
        Try
            Dim voucherNodeList As XmlNodeList
            ' pnodevar1 and pnodevar2 are scratch strings for cleaning grid columns 4 and 5 once
            ' every ledger has been read.
            Dim pnodevar1 As String
            Dim pnodevar2 As String

            ' The progress bar is started once, before any ledger is requested. EndProgressBar is
            ' called after each request and again on several exit paths.
            Call StartProgressBar1()

            Dim ReResponse As String = Nothing
            ' RequestXML is cleared before the loop. If neither connection option is checked, it
            ' is still Nothing when the first ledger's request is sent.
            RequestXML = Nothing
            ' The grid is cleared once, before this loop, so the rows of every checked ledger
            ' accumulate in DGV_CashDetails in list order.
            For Each item In Chk_SelectLedger.CheckedItems
                ' Ledger is a form field. From here on it holds the escaped name used inside the
                ' request, not the text shown in the list.
                Ledger = item.ToString()
                ' Each check below runs in turn, so every listed character found is replaced.
                ' Escaping is needed because the name is spliced as text into the CHILDOF element
                ' of the request XML.
                If Ledger.Contains("&") Then
                    Try
                        ' The ampersand must be escaped before any other replacement. Every later
                        ' step inserts references that start with "&". Escaping afterwards would
                        ' turn "&#194;" into "&amp;#194;", which the reply check below would no
                        ' longer find.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' The "<" is replaced without a Contains check, because Replace returns the same
                ' text when there is nothing to change. A ">" is left as it is, which XML element
                ' text allows.
                Ledger = Ledger.Replace("<", "&lt;")
                If Ledger.Contains("""") Then
                    ' Double quotes are dropped rather than escaped because the name sits inside
                    ' Chr(34) quotes in CHILDOF. A quote left in would end the quoted name early.
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Â") Then
                    ' Each accented letter becomes a numeric character reference of its code
                    ' point. For example, "Â" is U+00C2, which is 194, so it becomes "&#194;". The
                    ' check at 250 looks for these exact references, so the two lists must stay in
                    ' step.
                    Try
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception

                    End Try
                End If
                ' The accented letters are handled one per block, uppercase first. Each block is
                ' independent, so a name holding several listed letters gets all of them
                ' converted.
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
                ' Ẑ lies outside the Latin-1 range. U+1E90 is 7824 in decimal, so its reference
                ' has four digits where the others have three.
                If Ledger.Contains("Ẑ") Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception

                    End Try
                End If
                ' The lowercase letters follow in the same order as the uppercase ones. Their
                ' numbers step from the uppercase ones: +32 for the Latin-1 letters, as in Â 194
                ' to â 226, and +1 for the others, as in Ĉ 264 to ĉ 265.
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

                ' A failure in building or sending the request ends the whole method, not only
                ' this ledger. Later checked ledgers are not requested, rows already in the grid
                ' stay there, and no sheet is written.
                Try
                    ' The request exports a collection of type VOUCHERS:LEDGER in XML format,
                    ' limited by CHILDOF to the current ledger and bounded by the year range. The
                    ' ledger name is the only part that changes per iteration; the dates are the
                    ' same for every ledger.
                    If Me.Rb_TallyGateway.Checked Then
                        ' The period runs from 1 April of gReMinVal to 31 March of gReMaxVal. For
                        ' example, gReMinVal 2023 and gReMaxVal 2024 give "01/04/2023" to
                        ' "31/03/2024", with the quotes inside the element text. Both options
                        ' build identical text. If neither is checked, RequestXML keeps its
                        ' earlier value.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION>" +
                  "<TALLYREQUEST>Export</TALLYREQUEST>" +
                  "<TYPE>Collection</TYPE>" +
                  "<ID>Vouchers of Party</ID></HEADER>" +
                  "<BODY><DESC>" +
                 "<STATICVARIABLES>" +
                 "<EXPLODEFLAG>Yes</EXPLODEFLAG>" +
                 "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" +
                 "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE>" +
                 "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE>" +
                "</STATICVARIABLES>" +
                  "<TDL><TDLMESSAGE>" +
                  "<COLLECTION NAME=" + Chr(34) + "Vouchers of Party" + Chr(34) + " ISMODIFY=" + Chr(34) + "No" + Chr(34) + ">" +
                  "<TYPE>VOUCHERS:LEDGER</TYPE>" +
                  "<CHILDOF>" + Chr(34) & Ledger & Chr(34) + "</CHILDOF>" +
                  "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" +
                  "</COLLECTION>" +
                  "</TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Me.Rb_Custom.Checked Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION>" +
                 "<TALLYREQUEST>Export</TALLYREQUEST>" +
                 "<TYPE>Collection</TYPE>" +
                 "<ID>Vouchers of Party</ID></HEADER>" +
                 "<BODY><DESC>" +
                 "<STATICVARIABLES>" +
                 "<EXPLODEFLAG>Yes</EXPLODEFLAG>" +
                 "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" +
                 "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE>" +
                 "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE>" +
                 "</STATICVARIABLES>" +
                 "<TDL><TDLMESSAGE>" +
                 "<COLLECTION NAME=" + Chr(34) + "Vouchers of Party" + Chr(34) + " ISMODIFY=" + Chr(34) + "No" + Chr(34) + ">" +
                 "<TYPE>VOUCHERS:LEDGER</TYPE>" +
                 "<CHILDOF>" + Chr(34) & Ledger & Chr(34) + "</CHILDOF>" +
                 "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" +
                "</COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                    ReResponse = Nothing
                    ' Response_TallyRequest takes no arguments and is called right after
                    ' RequestXML is set. Its return value is the raw reply text that every later
                    ' step rewrites and parses.
                    ReResponse = Response_TallyRequest()
                    Try
                        If Ledger.Contains("&#194;") Then

                            Try
                                ReResponse = ReResponse.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = ReResponse.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") Then

                            Try
                                ReResponse = ReResponse.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = ReResponse.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                ReResponse = ReResponse.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = ReResponse.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then

                            Try
                                ReResponse = ReResponse.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = ReResponse.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                ReResponse = ReResponse.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = ReResponse.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                ReResponse = ReResponse.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = ReResponse.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then

                            Try
                                ReResponse = ReResponse.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = ReResponse.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                ReResponse = ReResponse.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = ReResponse.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                ReResponse = (ReResponse.Replace("?", "Ŝ"))
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = (ReResponse.Replace("�", "Ŝ"))
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                ReResponse = (ReResponse.Replace("?", "Û"))
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = (ReResponse.Replace("�", "Û"))
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                ReResponse = ReResponse.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = ReResponse.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                ReResponse = (ReResponse.Replace("?", "Ŷ"))
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = (ReResponse.Replace("�", "Ŷ"))
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                ReResponse = (ReResponse.Replace("?", "Ẑ"))
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = (ReResponse.Replace("�", "Ẑ"))
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                ReResponse = (ReResponse.Replace("?", "â"))
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = (ReResponse.Replace("�", "â"))
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                ReResponse = (ReResponse.Replace("?", "ĉ"))
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = (ReResponse.Replace("�", "ĉ"))
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                ReResponse = (ReResponse.Replace("?", "ê"))
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = (ReResponse.Replace("�", "ê"))
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                ReResponse = ReResponse.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = ReResponse.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                ReResponse = ReResponse.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = ReResponse.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                ReResponse = ReResponse.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = ReResponse.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                ReResponse = ReResponse.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = ReResponse.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                ReResponse = ReResponse.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = ReResponse.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                ReResponse = (ReResponse.Replace("?", "ŝ"))
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = (ReResponse.Replace("�", "ŝ"))
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                ReResponse = ReResponse.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = ReResponse.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                ReResponse = (ReResponse.Replace("?", "ŵ"))
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = (ReResponse.Replace("�", "ŵ"))
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                ReResponse = (ReResponse.Replace("?", "ŷ"))
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = (ReResponse.Replace("�", "ŷ"))
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                ReResponse = ReResponse.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                ReResponse = ReResponse.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ReResponse = ReResponse.Replace("?", "")

                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' HttpReplace takes no arguments and is called again right after this Try.
                        ' Errors from either call are ignored.
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' Only failures in building or sending the request reach here, because the
                    ' inner Catches swallow the rest. ScreenUpdating is restored, and
                    ' DisplayAlerts stays as set at 21.
                    Call EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                Call EndProgressBar()
                ' Ledger holds the escaped form here. For example, "A & B" is shown as "A &amp;
                ' B".
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' In Visual Basic, comparing a String to Nothing with "=" is also true for "". An
                ' empty response therefore skips this ledger, and the remaining checked ledgers
                ' are still processed.
                If ReResponse = Nothing Then
                    Call EndProgressBar()
                    Continue For
                End If
                Try
                    ' Remove XML line break and quote entities
                    Dim rawXml As String = ReResponse
                    ' The "&#13;&#10;" alternative is listed first, so a CR/LF pair is removed as
                    ' one match. "&quot;" is removed outright, so double quotes in narrations do
                    ' not reach the grid.
                    Dim lineBreakRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim cleanedXmlString As String = lineBreakRegex.Replace(rawXml, "")
                    ReResponse = cleanedXmlString
                Catch ex As Exception

                End Try

                Try
                    ' Character 0x05 is not allowed in an XML 1.0 document, and Load would reject
                    ' the response if it remained.
                    ReResponse = ReResponse.Replace(Chr(&H5), " ")
                Catch ex As Exception

                End Try
                ' Everything from parsing to the last voucher sits in one Try whose Catch is
                ' empty. An error that escapes the inner Trys silently ends the work on this
                ' ledger, and the loop moves on to the next one.
                Try
                    Dim Doc As New XmlDocument
                    ' With no resolver, external DTDs or entities referenced in the response are
                    ' not fetched during Load.
                    Doc.XmlResolver = Nothing
                    Try
                        ' Loading from a StringReader parses the text as it is. Any encoding named
                        ' in an XML declaration plays no part, because the input is already
                        ' characters.
                        Doc.Load(New StringReader(ReResponse))
                    Catch ex As Exception
                        ' When the in-memory parse fails, the response goes to GetNewXMLFile and
                        ' the document is read from test_Db.XML under pfFolderPath instead. The
                        ' same path is deleted at 1047, but only on the normal path.
                        Call GetNewXMLFile(ReResponse)
                        Doc.Load(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                    End Try
                    ' The absolute path finds VOUCHER elements only directly under
                    ' ENVELOPE/BODY/DATA/COLLECTION. A reply with another shape gives an empty
                    ' list and adds no rows for this ledger.
                    voucherNodeList = Doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    ' Each Receipt voucher that gets past the date step adds at least one grid
                    ' row.
                    For Each vNode As XmlNode In voucherNodeList

                        ' These are declared inside the loop with initial values, so they start
                        ' empty for each voucher. A missing VOUCHERNUMBER therefore leaves an
                        ' empty cell rather than the previous voucher's number.
                        Dim VDate As String = ""
                        Dim VType As String = ""
                        Dim VNum As String = ""
                        Dim ConvDt As String = Nothing
                        ' If DATE or VOUCHERTYPENAME is missing, the exception skips the Receipt
                        ' check below. The voucher is then kept with empty type and number.
                        Try
                            VDate = vNode.SelectSingleNode("DATE").InnerText
                            VType = vNode.SelectSingleNode("VOUCHERTYPENAME").InnerText

                            Try
                                ' Only vouchers whose type text is exactly "Receipt" are kept. The
                                ' comparison is case-sensitive.
                                If VType <> "Receipt" Then
                                    Continue For
                                End If
                            Catch ex As Exception

                            End Try

                            ' VOUCHERNUMBER is read only after the type check passes. If it is
                            ' missing, VNum stays "" and the row keeps an empty number cell.
                            VNum = vNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            ' VDate starts as "" and InnerText is never Nothing, so this condition
                            ' always holds. If DATE was missing, both Substring calls throw. The
                            ' throw from the Catch leaves the voucher loop, and the remaining
                            ' vouchers of this ledger are skipped.
                            If Not VDate Is Nothing = True Or VDate <> "" Then
                                ' DATE is read as YYYYMMDD. The CDate result is overwritten on the
                                ' next line and matters only if it throws, in which case the Catch
                                ' builds the same string. For example, "20230415" gives "15 " &
                                ' getMonthName("04") & " 2023".
                                ConvDt = CDate(VDate.Substring(6, 2) & "/" & VDate.Substring(4, 2) & "/" & VDate.Substring(0, 4))

                                ConvDt = VDate.Substring(6, 2) & " " & getMonthName(VDate.Substring(4, 2)) & " " & VDate.Substring(0, 4)
                            End If
                        Catch ex As Exception

                            ConvDt = VDate.Substring(6, 2) & " " & getMonthName(VDate.Substring(4, 2)) & " " & VDate.Substring(0, 4)
                        End Try

                        Try
                            ' Refresh repaints the grid once per voucher, so rows appear on screen
                            ' while the loop runs.
                            DGV_CashDetails.Refresh()
                            ' ColumnCount is set before each row is added so that Cells(0) to
                            ' Cells(5) exist when indexed. Setting the same value again changes
                            ' nothing.
                            DGV_CashDetails.ColumnCount = 6
                        Catch ex As Exception

                        End Try


                        ' The cells below are reached through RowCount - 1. That is the row just
                        ' added only while the grid has no blank new row for user entry at its
                        ' end.
                        Call DGV_CashDetails.Rows.Add()


                        ' Column layout used throughout: 0 date, 1 ledger name, 2 voucher type, 3
                        ' voucher number, 4 amounts that contained "-", 5 all other amounts. Sheet
                        ' columns A to F follow the same order, which the later filter on F and
                        ' the deletion of E rely on.
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = ConvDt
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = VType
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = VNum
                        ' Three node lists are read per voucher: LEDGERENTRIES.LIST here, then
                        ' ALLLEDGERENTRIES.LIST, then the ACCOUNTINGALLOCATIONS.LIST under each
                        ' ALLINVENTORYENTRIES.LIST. Only the last two loops have their own Try, so
                        ' an error in this first loop abandons the rest of this ledger.
                        Dim LedgerEntryNodeList = (vNode.SelectNodes("LEDGERENTRIES.LIST"))
                        Dim entryIndex As Integer = 0
                        ' entryIndex is not reset between the three node lists below. Only the
                        ' very first entry across LEDGERENTRIES, ALLLEDGERENTRIES and
                        ' ACCOUNTINGALLOCATIONS fills the row added at 639. Every later entry adds
                        ' its own row, repeating date, type and number. A voucher with no entries
                        ' keeps one row with an empty ledger and empty amounts.
                        For Each gNode As XmlNode In LedgerEntryNodeList
                            If entryIndex = 0 Then

                                Dim grpledger As String = ""
                                Dim grpamount As String = ""
                                Try

                                    ' If LEDGERNAME is missing, the exception skips AMOUNT too and
                                    ' both stay "". If only AMOUNT is missing, the ledger name is
                                    ' kept and the amount stays "". An empty amount has no "-", so
                                    ' it goes to column 5 as "", and the later filter removes the
                                    ' row because column F is blank.
                                    grpledger = gNode.SelectSingleNode("LEDGERNAME").InnerText
                                    grpamount = gNode.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception
                                End Try
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = grpledger
                                ' The sign decides the column. A negative AMOUNT goes to column 4
                                ' without its "-", for example "-1500.00" becomes "1500.00". Any
                                ' other AMOUNT goes to column 5 as is. This block is repeated six
                                ' times below, and a change to the rules has to be made in every
                                ' copy.
                                If grpamount.Contains("-") Then
                                    ' With an "=" present, only the text after the first "=" is
                                    ' kept, and the "-₹ " or " ₹ " marker is removed. For example,
                                    ' "…=-₹ 250.00" gives "250.00". Any remaining spaces or
                                    ' separators are stripped by the loop at 904.
                                    If grpamount.Contains("=") Then
                                        Dim removeCurrencySign As String()
                                        removeCurrencySign = grpamount.Split("=")
                                        ' Split at "=" keeps element 1, the text between the first
                                        ' and second "=". A negative amount without the exact "-₹
                                        ' " sequence after the "=" keeps its sign and symbol here.
                                        ' The cleaning loop that runs after all ledgers removes
                                        ' them.
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = removeCurrencySign(1).Replace("-₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = grpamount.Replace("-", "")
                                    End If
                                Else
                                    If grpamount.Contains("=") Then
                                        Dim removeCurrencySign As String()
                                        removeCurrencySign = grpamount.Split("=")
                                        ' For example, "10 USD = ₹ 830.00" splits into "10 USD "
                                        ' and " ₹ 830.00", and removing " ₹ " leaves "830.00".
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = removeCurrencySign(1).Replace(" ₹ ", "")
                                    Else
                                        ' An amount of "0" or "0.00" also lands here. Zero amounts
                                        ' therefore count as non-negative and survive the sheet
                                        ' filter.
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = grpamount
                                    End If
                                End If


                            Else

                                Try
                                    DGV_CashDetails.Refresh()
                                    DGV_CashDetails.ColumnCount = 6
                                Catch ex As Exception

                                End Try


                                ' Each further entry gets its own row. Date, type and number are
                                ' copied onto it, so every row identifies its voucher by itself
                                ' once the sheet is filtered.
                                Call DGV_CashDetails.Rows.Add()


                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = ConvDt
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = VType
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = VNum
                                Dim grpledger As String = ""
                                Dim grpamount As String = ""
                                Try

                                    grpledger = gNode.SelectSingleNode("LEDGERNAME").InnerText
                                    grpamount = gNode.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception
                                End Try
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = grpledger
                                If grpamount.Contains("-") Then
                                    If grpamount.Contains("=") Then
                                        Dim removeCurrencySign As String()
                                        removeCurrencySign = grpamount.Split("=")
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = removeCurrencySign(1).Replace("-₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = grpamount.Replace("-", "")
                                    End If
                                Else
                                    If grpamount.Contains("=") Then
                                        Dim removeCurrencySign As String()
                                        removeCurrencySign = grpamount.Split("=")
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = removeCurrencySign(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = grpamount
                                    End If
                                End If

                            End If
                            ' The counter only grows, so it is 0 only for the voucher's first
                            ' entry. For example, one LEDGERENTRIES entry and two ALLLEDGERENTRIES
                            ' entries give three rows: the first fills the voucher's row, and the
                            ' other two add rows.
                            entryIndex += 1
                        Next

                        Try
                            ' An error in this list is caught here, so the ACCOUNTINGALLOCATIONS
                            ' list below is still read for the same voucher.
                            Dim LedgerEntryNodeList1 = (vNode.SelectNodes("ALLLEDGERENTRIES.LIST"))

                            For Each gNode As XmlNode In LedgerEntryNodeList1
                                If entryIndex = 0 Then

                                    Dim grpledger As String = ""
                                    Dim grpamount As String = ""
                                    Try

                                        grpledger = gNode.SelectSingleNode("LEDGERNAME").InnerText
                                        grpamount = gNode.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = grpledger
                                    If grpamount.Contains("-") Then
                                        If grpamount.Contains("=") Then
                                            Dim removeCurrencySign As String()
                                            removeCurrencySign = grpamount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = removeCurrencySign(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = grpamount.Replace("-", "")
                                        End If
                                    Else
                                        If grpamount.Contains("=") Then
                                            Dim removeCurrencySign As String()
                                            removeCurrencySign = grpamount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = removeCurrencySign(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = grpamount
                                        End If
                                    End If

                                Else

                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try


                                    Call DGV_CashDetails.Rows.Add()


                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = ConvDt
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = VType
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = VNum
                                    Dim grpledger As String = ""
                                    Dim grpamount As String = ""
                                    Try

                                        grpledger = gNode.SelectSingleNode("LEDGERNAME").InnerText
                                        grpamount = gNode.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = grpledger
                                    If grpamount.Contains("-") Then
                                        If grpamount.Contains("=") Then
                                            Dim removeCurrencySign As String()
                                            removeCurrencySign = grpamount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = removeCurrencySign(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = grpamount.Replace("-", "")
                                        End If
                                    Else
                                        If grpamount.Contains("=") Then
                                            Dim removeCurrencySign As String()
                                            removeCurrencySign = grpamount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = removeCurrencySign(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = grpamount
                                        End If
                                    End If

                                End If
                                entryIndex += 1
                            Next
                        Catch ex As Exception

                        End Try

                        Try
                            ' The two-step path collects the allocations under every inventory
                            ' entry of the voucher into one list, in document order.
                            Dim LedgerEntryNodeList2 = (vNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST"))

                            For Each gNode As XmlNode In LedgerEntryNodeList2
                                If entryIndex = 0 Then

                                    Dim grpledger As String = ""
                                    Dim grpamount As String = ""
                                    Try

                                        grpledger = gNode.SelectSingleNode("LEDGERNAME").InnerText
                                        grpamount = gNode.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = grpledger
                                    If grpamount.Contains("-") Then
                                        If grpamount.Contains("=") Then
                                            Dim removeCurrencySign As String()
                                            removeCurrencySign = grpamount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = removeCurrencySign(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = grpamount.Replace("-", "")
                                        End If
                                    Else
                                        If grpamount.Contains("=") Then
                                            Dim removeCurrencySign As String()
                                            removeCurrencySign = grpamount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = removeCurrencySign(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = grpamount
                                        End If
                                    End If

                                Else

                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try


                                    Call DGV_CashDetails.Rows.Add()


                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = ConvDt
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = VType
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = VNum
                                    Dim grpledger As String = ""
                                    Dim grpamount As String = ""
                                    Try

                                        grpledger = gNode.SelectSingleNode("LEDGERNAME").InnerText
                                        grpamount = gNode.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = grpledger
                                    If grpamount.Contains("-") Then
                                        If grpamount.Contains("=") Then
                                            Dim removeCurrencySign As String()
                                            removeCurrencySign = grpamount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = removeCurrencySign(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = grpamount.Replace("-", "")
                                        End If
                                    Else
                                        If grpamount.Contains("=") Then
                                            Dim removeCurrencySign As String()
                                            removeCurrencySign = grpamount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = removeCurrencySign(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = grpamount
                                        End If
                                    End If

                                End If
                                entryIndex += 1
                            Next
                        Catch ex As Exception

                        End Try

                    Next

                Catch ex As Exception

                End Try

            Next
            ' Each amount cell is cut down to digits and ".". For example, "₹ 1,250.50" becomes
            ' "1250.50". A second "." would be kept. An exception stops the loop, and later rows
            ' keep their raw text.
            Try
                ' Rows.Count covers every row added for all ledgers. With no rows, lastRowIndex is
                ' -1 and the loop does not run.
                Dim lastRowIndex As Integer = DGV_CashDetails.Rows.Count - 1
                For i As Integer = 0 To lastRowIndex

                    If DGV_CashDetails.Rows(i).Cells(4).Value Is Nothing Then
                    Else
                        DGV_CashDetails.Rows(i).Cells(4).Value = DGV_CashDetails.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        pnodevar1 = DGV_CashDetails.Rows(i).Cells(4).Value
                        ' A String compared with "<>" to Nothing is also false for "", so empty
                        ' cells are written back unchanged.
                        If pnodevar1 <> Nothing Then
                            ' For Each walks the string as it was when the loop began, so
                            ' reassigning pnodevar1 inside does not disturb it. Each Replace drops
                            ' every copy of that character at once, so a later repeat of the same
                            ' character finds nothing left to remove.
                            For Each s As Char In pnodevar1
                                Select Case (s)
                                    Case "0"c, "9"c, "8"c, "7"c, "6"c, "5"c, "4"c, "3"c,
                                         "2"c, "1"c, "."c
                                    Case Else
                                        pnodevar1 = pnodevar1.Replace(s, String.Empty)
                                End Select
                            Next
                        End If ' Cut off string was nothing or empty.
                        DGV_CashDetails.Rows(i).Cells(4).Value = pnodevar1
                    End If


                    If DGV_CashDetails.Rows(i).Cells(5).Value Is Nothing Then
                    Else
                        ' Column 5 gets no separate "-" removal, because values there were stored
                        ' only when they had no "-". The character filter would drop one anyway.
                        pnodevar2 = DGV_CashDetails.Rows(i).Cells(5).Value
                        If pnodevar2 <> Nothing Then
                            For Each s As Char In pnodevar2
                                Select Case (s)
                                    Case "0"c, "9"c, "8"c, "7"c, "6"c, "5"c, "4"c, "3"c,
                                         "2"c, "1"c, "."c
                                    Case Else
                                        pnodevar2 = pnodevar2.Replace(s, String.Empty)
                                End Select
                            Next
                        End If ' Cut off string was nothing or empty.
                        ' A cell that held only symbols, such as "₹", ends as "". That counts as
                        ' blank for the sheet filter, so its row is deleted there.
                        DGV_CashDetails.Rows(i).Cells(5).Value = pnodevar2
                    End If
                Next
            Catch ex As Exception

            End Try

            ' These alignments affect only how the grid shows its cells. The copied text carries
            ' no alignment, so the sheet is aligned separately below.
            DGV_CashDetails.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_CashDetails.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' Zero rows means no Receipt entries across all checked ledgers. A marker sheet is
            ' written instead, and the method returns before the clipboard, filter and cleanup
            ' steps.
            If DGV_CashDetails.RowCount = 0 Then
                ' An error while building the marker sheet is swallowed, and the method still ends
                ' the progress bar and returns.
                Try
                    ' Worksheets.Add takes (Before, After, Count, Type). Passing the active sheet
                    ' as After inserts the new sheet to its right and makes it active.
                    Dim objSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
                    Dim FileNamefromFullPath As String = GFName
                    Try
                        ' If the rename fails, for example because of a duplicate name or more
                        ' than 31 characters, the error is swallowed and the sheet keeps Excel's
                        ' default name.
                        SheetFileName = ListOfSheetNames(FileNamefromFullPath)
                        Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                    Catch ex As Exception

                    End Try
                    ' A1:XFD1048576 is every cell of a sheet with 16384 columns and 1048576 rows.
                    ' The bold at 962 therefore applies to the whole selection, not only to A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    ' The sheet is new, so clearing it changes nothing visible. It leaves the
                    ' whole sheet selected for the bold setting that follows.
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try
                Call EndProgressBar()
                Exit Sub

            End If

            ' The output sheet goes to the right of the active sheet and becomes active. Every
            ' later step works through ActiveSheet, so nothing else may change the active sheet
            ' until the filter steps finish.
            Dim pastedObjSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Type.Missing, Type.Missing)
            SheetAdded = True
            Dim FileNamefrom As String = GFName
            Try
                ' The naming matches the no-records branch. If the rename fails, the data sheet
                ' keeps Excel's default name and the rest of the formatting still runs.
                SheetFileName = ListOfSheetNames(FileNamefrom)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' Header texts go in row 1, and the data is pasted from row 3, leaving row 2 empty.
            For colu As Integer = 0 To DGV_CashDetails.Columns.Count - 1
                ' Grid column colu goes to sheet column colu + 1, so grid columns 0 to 5 fill A to
                ' F and the header texts line up with the pasted data.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colu + 1) = DGV_CashDetails.Columns(colu).HeaderText.ToString
            Next

            Dim ws1 As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim missingValue As Object = Type.Missing
            ' Range("A1", Type.Missing) is the single cell A1, so EntireRow makes the whole header
            ' row bold.
            ws1.Range("A1", missingValue).EntireRow.Font.Bold = True
            ' Without header text, the copied block holds only data rows as tab-separated Unicode
            ' text.
            DGV_CashDetails.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            ' GetClipboardContent returns only the selected cells, so every cell is selected
            ' first. This also replaces any selection the user made in the grid.
            DGV_CashDetails.SelectAll()

            ' With UnicodeText, GetData gives one line per row and tab-separated fields per cell.
            ' TryCast leaves gData as Nothing, instead of throwing, if that format is absent.
            Dim gData As String = TryCast(DGV_CashDetails.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

            ' This replaces whatever the user had on the clipboard. If gData is Nothing, SetText
            ' throws and the outer Catch takes over.
            Clipboard.SetText(gData, TextDataFormat.UnicodeText)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
            ' Grid row 0 lands in sheet row 3.
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            Call releaseObject1(ws1)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Panes freeze above the active row, so selecting row 2 keeps row 1 visible.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' Row 1 is centered both ways after the used-range alignment. The later whole-column
            ' right alignment of A and D to F then applies to their header cells too.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
            ' Columns are fitted again after the header row is made bold.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Columns are capped at a width of 80 and wrap their text, so long ledger names do not
            ' stretch the sheet.
            For col = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select
            Next
            ' Errors while aligning are ignored. The filter steps that follow do not depend on
            ' alignment.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                ' This right alignment of column A overrides the left alignment set at 1006.
                ' Columns D, E and F are also right-aligned.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                ' Application.Cells refers to the active sheet, so these columns belong to the
                ' output sheet.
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
                ' E and F hold grid columns 4 and 5, the two amount columns. The Comma style gives
                ' their numeric cells thousands separators.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Call EndProgressBar()
            Try
                ' test_Db.XML is written only when a reply fails to parse in memory. The Exists
                ' check covers runs where no reply needed that fallback.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Call FreezeHeaderRow()


            Try
                Call HormoniseColName()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

        Catch ex As Exception
            ' After an error once the new sheet was added, execution still continues into EmpRow
            ' and the filter steps below, acting on whichever sheet is active.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' Before the sheet exists there is nothing to filter, so the method ends here.
            ' ScreenUpdating and DisplayAlerts have already been switched back on above.
            If Not SheetAdded Then
                Call EndProgressBar()
                Exit Sub
            End If
        End Try

        Try
            ' EmpRow acts on the active sheet. Its errors are ignored so that the filter and
            ' column steps still run.
            Call EmpRow()
        Catch ex As Exception

        End Try

        ' UsedRange is taken to start at row 1, where the header sits. For example, a header plus
        ' 10 data rows gives rowCount 11 and filters $A$1:$F$11.
        Dim rowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            ' DisplayAlerts is switched off again, because the outer Catch may have turned it back
            ' on.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Rows with a blank F are those whose entry had a "-" or no amount. For example, sheet
            ' row 3 with F "500.00" stays, while row 4 with E "500.00" and F blank is deleted.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' The sheet is new and has no filter yet, so this toggle turns AutoFilter on for the
            ' header region.
            Globals.ThisAddIn.Application.Selection.AutoFilter
            ' The data rows are selected before the filter is set, so the later Delete acts on
            ' this selection. Row 1, the header, is outside it and is kept.
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & rowCount).Select
            ' Field 6 is sheet column F, which holds grid column 5, the non-negative amounts. The
            ' "=" criteria matches blank cells, so only rows without a column F amount stay
            ' visible.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & rowCount).AutoFilter(Field:=6, Criteria1:="=")
            ' Rows 2 to rowCount were selected before the filter was applied. Excel deletes only
            ' the visible rows of a filtered selection, so this removes rows whose column F is
            ' blank. That includes entries that had only a negative amount, and the empty row 2 if
            ' still present.
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' ShowAllData clears the blank criteria so the remaining rows show again before column
            ' E is removed. An error here or in the later steps is swallowed, which leaves both
            ' amount columns in place.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' Column E holds the negative amounts from grid column 4. After this deletion, the old
            ' column F shifts into E and is renamed "Amount", so the sheet ends with a single
            ' amount column.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select
            ' E1 now holds the header that moved left from F. It is overwritten with "Amount" as
            ' plain text.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception

        End Try
    End Sub

End Class
