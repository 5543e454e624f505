' Sends one export request per ledger in Ary_CrCapitalAcct4Ledegrs through
' GlobalVariable1.Response_TallyRequest and keeps only the vouchers in which some ledger entry's
' name contains "cash". Before a name goes into the request it is escaped for XML. The reply is
' then patched for circumflex letters, stripped of encoded line breaks and quotes, and parsed; if
' parsing fails, the reply is rewritten by GetNewXMLFile and loaded from a file instead. Each
' ledger entry of a kept voucher becomes one DGV_CashDetails row, with negative amounts in one
' column and the rest in the next. The grid is cleaned to digits and dots in its amount columns,
' copied through the clipboard into a new sheet named "Vch_" plus a looked-up name, and formatted.
' A grid with no rows gives a "No Records Found" sheet instead.
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

#Region " Basic Methods "
#Region "Cash Credits in Capital Account"
    ''' <summary>
    ''' Reads Ary_CrCapitalAcct4Ledegrs, GlobalVariable1.gReMinVal, gReMaxVal and GFName and the two
    ''' radio buttons, so these must be set before the call. It also needs an active workbook,
    ''' because every sheet step goes through ActiveWorkbook and ActiveSheet. Screen updating and
    ''' alerts are switched off first. Screen updating is turned back on only in the two Catch
    ''' blocks, and alerts only in the outer one.
    ''' </summary>
    Private Sub CashCreditsInCapitalAccount()
        '=========================================================================================================
        '                    CashCreditsInCapitalAccount()
        '           For Fetching the Transactions for all the Cashbook types.
        '=========================================================================================================

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The grid is unbound before Rows.Clear and the Rows.Add calls below, because a
        ' DataGridView bound to a data source throws on manual row changes. Clearing here makes
        ' each run start from an empty grid, and the sheet is built from exactly the rows this run
        ' adds.
        DGV_CashDetails.DataSource = Nothing
        DGV_CashDetails.Rows.Clear()
        Try
            ' StartProgressBar1 runs once here, before the loop, while EndProgressBar is called
            ' again on each pass of the ledger loop and once more at the end.
            GlobalVariable1.StartProgressBar1()
            Dim ResponseFromTally As String = Nothing

            ' Cleared only once, before the loop. Each pass overwrites it when one of the two
            ' radio options is checked. Otherwise it keeps its earlier value.
            GlobalVariable1.RequestXML = Nothing
            ' Each element is turned into text with ToString, so a Nothing element throws, and
            ' only the outer Catch handles that, ending the whole fetch before any sheet is
            ' written. Ledger is assigned without a local Dim, so it lives outside this method and
            ' still holds the last escaped name when the loop ends.
            For Each L As Object In Ary_CrCapitalAcct4Ledegrs
                '======================================================================================================
                Ledger = L.ToString()

                ' The name is spliced into the CHILDOF element of the request, so a raw "&" would
                ' make the request ill-formed XML. Each check below runs in turn, so every listed
                ' character found is converted.
                If Ledger.Contains("&") Then
                    Try
                        ' Escaping "&" has to come before the other steps. "&lt;" and the "&#...;"
                        ' references added below begin with "&", and escaping afterwards would
                        ' turn them into "&amp;lt;" and the like.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try

                    '-----------------------------
                End If
                ' Runs without a Contains test, since Replace returns the text unchanged when "<"
                ' is absent. For example, "A<B" is sent as "A&lt;B".
                Ledger = Ledger.Replace("<", "&lt;")
                If Ledger.Contains(Chr(34)) Then
                    Try
                        ' Double quotes are removed rather than escaped, because the name is
                        ' itself wrapped in double quotes inside CHILDOF and an inner quote would
                        ' end that value early. The request therefore carries the name without its
                        ' quotes.
                        Ledger = Ledger.Replace(Chr(34), "")
                    Catch ex As Exception

                    End Try
                    '-----------------------------

                End If
                If Ledger.Contains("Â") Then
                    ' Each circumflex letter becomes a numeric character reference whose number is
                    ' the letter's decimal code point, e.g. "Â" (194) becomes "&#194;". The reply
                    ' fix-up below tests for these exact references, so both tables must stay in
                    ' step.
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


                Try
                    ' Ledger is placed, in double quotes, inside CHILDOF. The date range runs from
                    ' 1 April of gReMinVal to 31 March of gReMaxVal; for example, "2022" and
                    ' "2023" give 01/04/2022 to 31/03/2023. The parsing below reads DATE,
                    ' VOUCHERTYPENAME, VOUCHERNUMBER and three kinds of ledger-entry lists from
                    ' each voucher.
                    If Rb_TallyGateway.Checked = True Then
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER>" +
                            "<BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" & GlobalVariable1.gReMinVal & """" + "</SVFROMDATE>" +
                            "<SVTODATE TYPE=""Date"">""31/03/" + GlobalVariable1.gReMaxVal + """" + "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" +
                            "<TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """" + "</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE>" +
                            "</TDL></DESC></BODY></ENVELOPE>"

                    ElseIf Rb_Custom.Checked = True Then
                        ' Same request text as the branch above. When neither option is checked,
                        ' RequestXML is not set on this pass and keeps the previous ledger's
                        ' request, or Nothing on the first pass.
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER>" +
                            "<BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""01/04/" & GlobalVariable1.gReMinVal & """" + "</SVFROMDATE>" +
                            "<SVTODATE TYPE=""Date"">""31/03/" + GlobalVariable1.gReMaxVal + """" + "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" +
                            "<TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """" + "</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE>" +
                            "</TDL></DESC></BODY></ENVELOPE>"
                    End If
                    ResponseFromTally = Nothing
                    ' The call takes no arguments; the request built above is left in
                    ' GlobalVariable1.RequestXML just before it. Any exception from building or
                    ' sending reaches the Catch further down, which stops the whole method.
                    ResponseFromTally = GlobalVariable1.Response_TallyRequest()

                    ' If the reply is Nothing, each Replace throws and the Catch around it
                    ' swallows the error. The reply stays Nothing, so the empty-reply test further
                    ' down skips this ledger.
                    Try
                        ' Only the first reference found, in the order of this chain, picks the
                        ' letter. That letter then replaces every "?" and every other placeholder
                        ' character anywhere in the reply, narrations included. For example, a
                        ' name holding both "Ĉ" and "â" contains "&#264;" and "&#226;". "&#264;"
                        ' is tested first, so every "?" becomes "Ĉ".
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
                            ' The name has no circumflex reference, so every "?" in the reply is
                            ' deleted; for example, a narration "Paid?" becomes "Paid". The other
                            ' placeholder character is left as it is on this path.
                            ResponseFromTally = ResponseFromTally.Replace("?", "")
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' HttpReplace is called here inside the request block and again just after
                        ' it. It takes no arguments, and its failures are ignored in both places.
                        Call GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' A failure while building or sending the request ends the whole method. The
                    ' bar is ended, the message is shown and screen updating is turned back on.
                    ' Exit Sub then drops the rows already gathered for earlier ledgers and skips
                    ' the sheet output, EmpRow and the AutoFilter step. Alerts stay off on this
                    ' path.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    Call GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
                ' Called for every ledger right after its request, whether or not the reply holds
                ' data.
                GlobalVariable1.EndProgressBar()
                ' Ledger still holds its escaped form here, so a name with "&" is shown as
                ' "&amp;".
                WINCER_PF.processThread.Show("Extracting " + Ledger + " Transactions...Please wait...")

                ' In Visual Basic a Nothing string compares equal to "", so an empty reply also
                ' skips this ledger, and the rows gathered for the others are still written.
                If ResponseFromTally = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Continue For
                End If
                '------------------------------------------------------------

                Try

                    Dim input As String = ResponseFromTally
                    ' This runs on the raw text before parsing, so encoded line breaks and
                    ' "&quot;" disappear instead of being decoded. For example, "A&#13;&#10;B"
                    ' becomes "AB", and quoted words lose their quotes.
                    Const pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    Const replacement As String = ""
                    Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)
                    ResponseFromTally = result
                Catch ex As Exception

                End Try
                Try
                    ' XML text may not contain control characters such as Chr(5). Each one becomes
                    ' a single space so that the parse below can read the document.
                    ResponseFromTally = ResponseFromTally.Replace(Chr(5), " ") ''...or else "Data at the root level is invalid. Line 1, position 1." error will be come.

                Catch ex As Exception

                End Try
                Try
                    Dim xmlDoc As New XmlDocument

                    Try
                        ' The reply is parsed from memory first. If that fails, GetNewXMLFile gets
                        ' the same text, and the document is loaded from test_Db.XML under
                        ' pfFolderPath, the file deleted near the end of the method. If that load
                        ' fails too, the Catch closing this block skips every voucher of this
                        ' ledger.
                        xmlDoc.Load(New System.IO.StringReader(ResponseFromTally))
                    Catch ex As Exception
                        GetNewXMLFile(ResponseFromTally)
                        xmlDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' The XPath starts at the document root. A reply whose root is not ENVELOPE,
                    ' or that has no VOUCHER under BODY/DATA/COLLECTION, gives an empty list and
                    ' adds no rows.
                    Dim xmlNodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each node As XmlNode In xmlNodes

                        ' i counts the grid rows added for this voucher, and tBank holds the
                        ' lower-cased ledger names seen in its entries. Both start fresh for each
                        ' voucher and feed the cash test after the three entry lists.
                        Dim i As Integer = 0
                        Dim tBank As New ArrayList

                        Dim vDATE As String = ""
                        Dim vTYPENAME As String = ""
                        Dim vNUMBER As String = ""
                        ' Stays Nothing when DATE is missing or empty; the rows of such a voucher
                        ' then get no value in the date column.
                        Dim FormattedDate As String = Nothing
                        Try
                            ' The three reads run in order inside one Try. SelectSingleNode
                            ' returns Nothing for a missing child and InnerText then throws, so a
                            ' missing DATE also leaves the type name and number empty, and a
                            ' missing VOUCHERTYPENAME leaves the number empty.
                            vDATE = node.SelectSingleNode("DATE").InnerText
                            vTYPENAME = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            vNUMBER = node.SelectSingleNode("VOUCHERNUMBER").InnerText

                        Catch ex As Exception

                        End Try

                        Try
                            If vDATE IsNot Nothing AndAlso vDATE <> "" Then
                                ' DATE is read as yyyyMMdd. For example, "20230415" becomes "15 "
                                ' & getMonthName("04") & " 2023". A DATE shorter than eight
                                ' characters makes the Catch throw as well. That ends the
                                ' processing of this ledger's remaining vouchers.
                                FormattedDate = (CDate(vDATE.Substring(6, 2) + "/" + vDATE.Substring(4, 2) + "/" + vDATE.Substring(0, 4)))
                                ' This value replaces the CDate result on the line above, so CDate
                                ' acts only as a check. Whether it succeeds or throws, this line
                                ' and the Catch build the same text: day, getMonthName of the
                                ' month digits, year.
                                FormattedDate = (vDATE.Substring(6, 2) + " " + getMonthName(vDATE.Substring(4, 2)) + " " + vDATE.Substring(0, 4))
                            End If
                        Catch ex As Exception
                            FormattedDate = (vDATE.Substring(6, 2) + " " + getMonthName(vDATE.Substring(4, 2)) + " " + vDATE.Substring(0, 4))
                        End Try


                        Try
                            DGV_CashDetails.Refresh()
                            ' The grid needs six columns before its first Rows.Add; setting the
                            ' count again when it is already six keeps the existing columns. By
                            ' index: 0 date, 1 ledger name, 2 voucher type name, 3 voucher number,
                            ' 4 amounts with a minus sign, 5 other amounts. On the sheet these
                            ' land in columns A to F.
                            DGV_CashDetails.ColumnCount = 6
                            'Date,All.LEDGERENTRIES.LIST/LEDGERNAME, ALLLEDGERENTRIES.LIST/AMOUNT
                        Catch ex As Exception

                        End Try
                        ' Each voucher gets this first row before its entries are read. A voucher
                        ' with no entries therefore still counts one row in i, and with tBank
                        ' empty the cash test below removes it.
                        DGV_CashDetails.Rows.Add()
                        i = (i + 1)
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = FormattedDate
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = vTYPENAME
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = vNUMBER

                        ' The path is relative to the voucher node, so only LEDGERENTRIES.LIST
                        ' elements directly under this voucher are read here.
                        Dim xmlLedgeList As XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                        Dim m As Integer = 0

                        ' m counts entries across all three lists of this voucher and is not reset
                        ' between them. Only the very first entry found, in any list, writes into
                        ' the row added above; each later entry adds its own row repeating the
                        ' date, type name and number.
                        For Each child As XmlNode In xmlLedgeList
                            If m = 0 Then
                                Dim LN As String = ""
                                Dim AMT As String = ""
                                Try
                                    ' The name goes into tBank before AMOUNT is read, so an entry
                                    ' with a name but no AMOUNT still counts for the cash test.
                                    ' Its AMT stays empty and the Else branch writes an empty
                                    ' value to index 5. A missing LEDGERNAME leaves LN empty and
                                    ' adds nothing to tBank.
                                    LN = child.SelectSingleNode("LEDGERNAME").InnerText
                                    tBank.Add(LCase(LN))
                                    AMT = child.SelectSingleNode("AMOUNT").InnerText
                                    'LEDGERENTRIES.LIST/LEDGERNAME, LEDGERENTRIES.LIST/AMOUNT
                                Catch ex As Exception

                                End Try

                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = LN
                                ' The sign decides the column: text with "-" goes to index 4 and
                                ' all other text to index 5. Without "=", "-5000.00" is written as
                                ' "5000.00". With "=", only the piece between the first and any
                                ' second "=" is kept and "-₹ " is removed from it. For example,
                                ' "-10 = -₹ 800" yields " -₹ 800" and then " 800", and the
                                ' clean-up pass after the loop drops the space.
                                If AMT.Contains("-") Then
                                    If AMT.Contains("=") Then
                                        Dim SArr() As String = AMT.Split("=")
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = SArr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = AMT.Replace("-", "")
                                    End If
                                Else
                                    'Debit Section

                                    If AMT.Contains("=") Then
                                        Dim SArr() As String = AMT.Split("=")
                                        ' Here the removed text is " ₹ " with a space on each
                                        ' side; for example, "10 = ₹ 800" keeps " ₹ 800" and
                                        ' writes "800". A piece with other spacing keeps its
                                        ' symbol here, and the digit filter after the loop removes
                                        ' it.
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = SArr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = AMT
                                    End If

                                End If

                            Else
                                ' A later entry takes the same steps as the first, except that it
                                ' adds a new row and copies the voucher's date, type name and
                                ' number into it. i grows with each such row, so the cash test can
                                ' remove them all.
                                Try
                                    DGV_CashDetails.Refresh()
                                    DGV_CashDetails.ColumnCount = 6
                                    'Date,All.LEDGERENTRIES.LIST/LEDGERNAME, ALLLEDGERENTRIES.LIST/AMOUNT
                                Catch ex As Exception

                                End Try
                                DGV_CashDetails.Rows.Add()
                                i = (i + 1)
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = FormattedDate
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = vTYPENAME
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = vNUMBER
                                Dim LN As String = ""
                                Dim AMT As String = ""

                                Try

                                    LN = child.SelectSingleNode("LEDGERNAME").InnerText
                                    tBank.Add(LCase(LN))
                                    AMT = child.SelectSingleNode("AMOUNT").InnerText
                                    'LEDGERENTRIES.LIST/LEDGERNAME, LEDGERENTRIES.LIST/AMOUNT
                                Catch ex As Exception

                                End Try

                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = LN
                                If AMT.Contains("-") Then
                                    If AMT.Contains("=") Then
                                        Dim SArr() As String = AMT.Split("=")
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = SArr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = AMT.Replace("-", "")
                                    End If
                                Else
                                    'Debit Section

                                    If AMT.Contains("=") Then
                                        Dim SArr() As String = AMT.Split("=")
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = SArr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = AMT
                                    End If

                                End If

                            End If
                            m += 1
                        Next

                        Try

                            ' Entries from ALLLEDGERENTRIES.LIST follow the same row rules.
                            ' Because m continues from the list above, their first entry fills the
                            ' voucher's first row only when LEDGERENTRIES.LIST had none.
                            Dim xmlLedgeList_1 As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each child As XmlNode In xmlLedgeList_1
                                If m = 0 Then
                                    Dim LN As String = ""
                                    Dim AMT As String = ""
                                    Try
                                        LN = child.SelectSingleNode("LEDGERNAME").InnerText
                                        tBank.Add(LCase(LN))
                                        AMT = child.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = LN
                                    If AMT.Contains("-") Then
                                        If AMT.Contains("=") Then
                                            Dim SArr() As String = AMT.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = SArr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = AMT.Replace("-", "")
                                        End If
                                    Else
                                        'Debit Section

                                        If AMT.Contains("=") Then
                                            Dim SArr() As String = AMT.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = SArr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = AMT
                                        End If

                                    End If

                                Else
                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                        'Date,All.LEDGERENTRIES.LIST/LEDGERNAME, ALLLEDGERENTRIES.LIST/AMOUNT
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashDetails.Rows.Add()
                                    i = (i + 1)
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = FormattedDate
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = vTYPENAME
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = vNUMBER
                                    Dim LN As String = ""
                                    Dim AMT As String = ""
                                    Try
                                        LN = child.SelectSingleNode("LEDGERNAME").InnerText
                                        tBank.Add(LCase(LN))
                                        AMT = child.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = LN
                                    If AMT.Contains("-") Then
                                        If AMT.Contains("=") Then
                                            Dim SArr() As String = AMT.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = SArr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = AMT.Replace("-", "")
                                        End If
                                    Else
                                        'Debit Section

                                        If AMT.Contains("=") Then
                                            Dim SArr() As String = AMT.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = SArr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = AMT
                                        End If

                                    End If

                                End If
                                m += 1
                            Next

                        Catch ex As Exception

                        End Try

                        Try
                            ' Accounting allocations nested under inventory entries are read last
                            ' with the same rules. Their first one fills the voucher's first row
                            ' only when neither earlier list had an entry.
                            Dim xmlLedgeList_3 As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each child As XmlNode In xmlLedgeList_3
                                If m = 0 Then

                                    Dim LN As String = ""
                                    Dim AMT As String = ""
                                    Try
                                        LN = child.SelectSingleNode("LEDGERNAME").InnerText
                                        tBank.Add(LCase(LN))
                                        AMT = child.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = LN
                                    If AMT.Contains("-") Then
                                        If AMT.Contains("=") Then
                                            Dim SArr() As String = AMT.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = SArr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = AMT.Replace("-", "")
                                        End If
                                    Else
                                        'Debit Section

                                        If AMT.Contains("=") Then
                                            Dim SArr() As String = AMT.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = SArr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = AMT
                                        End If

                                    End If

                                Else
                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                        'Date,All.LEDGERENTRIES.LIST/LEDGERNAME, ALLLEDGERENTRIES.LIST/AMOUNT
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashDetails.Rows.Add()
                                    i = (i + 1)
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = FormattedDate
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = vTYPENAME
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = vNUMBER
                                    Dim LN As String = ""
                                    Dim AMT As String = ""
                                    Try
                                        LN = child.SelectSingleNode("LEDGERNAME").InnerText
                                        tBank.Add(LCase(LN))
                                        AMT = child.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = LN
                                    If AMT.Contains("-") Then
                                        If AMT.Contains("=") Then
                                            Dim SArr() As String = AMT.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = SArr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = AMT.Replace("-", "")
                                        End If
                                    Else
                                        'Debit Section

                                        If AMT.Contains("=") Then
                                            Dim SArr() As String = AMT.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = SArr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = AMT
                                        End If

                                    End If

                                End If
                                m += 1
                            Next

                        Catch ex As Exception

                        End Try

                        Try
                            ' The voucher is kept only if some collected name, already lower-cased
                            ' with LCase, contains "cash". "Petty Cash" matches, and so does any
                            ' name that merely holds those letters, such as "Cashew Sales".
                            ' Otherwise the last i rows are removed, which are exactly the rows
                            ' this voucher added. For example, a voucher with three entries and no
                            ' such name has i = 3 and loses all three rows.
                            Dim itemArray() As Object = tBank.ToArray()
                            If itemArray.Any(Function(x) x.ToString().Contains("cash")) Then

                            Else
                                For j = 1 To i
                                    DGV_CashDetails.Rows.RemoveAt(DGV_CashDetails.Rows.Count - 1)
                                Next

                            End If
                        Catch ex As Exception

                        End Try
                    Next

                Catch ex As Exception

                End Try

            Next

            Try
                ' Runs once every ledger is done and rewrites both amount columns of each row to
                ' digits and dots only. For example, "1,250.00 Dr" becomes "1250.00" and " 800"
                ' becomes "800". A cell holding Nothing is left alone. An empty string also skips
                ' the filter, since it compares equal to Nothing.
                For p As Integer = 0 To DGV_CashDetails.Rows.Count() - 1
                    If DGV_CashDetails.Rows(p).Cells(4).Value Is Nothing Then

                    Else
                        DGV_CashDetails.Rows(p).Cells(4).Value = DGV_CashDetails.Rows(p).Cells(4).Value.ToString().Replace("-", "")
                        Dim Str As String = DGV_CashDetails.Rows(p).Cells(4).Value
                        If Str <> Nothing Then
                            ' For Each walks the text as it was when the loop began while Str
                            ' shrinks. Each Replace removes every copy of that character at once,
                            ' so a repeated character is handled by its first visit.
                            For Each c As Char In Str

                                Select Case c

                                    Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "."c
                                    Case Else
                                        Str = Str.Replace(c, String.Empty)
                                End Select

                            Next
                        End If

                        DGV_CashDetails.Rows(p).Cells(4).Value = Str

                    End If

                    If DGV_CashDetails.Rows(p).Cells(5).Value Is Nothing Then

                    Else
                        ' Index 5 gets the same filter without the separate "-" step; the filter
                        ' drops a minus sign anyway, since it is neither a digit nor a dot.
                        Dim Str1 As String = DGV_CashDetails.Rows(p).Cells(5).Value
                        If Str1 <> Nothing Then
                            For Each c1 As Char In Str1

                                Select Case c1

                                    Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "."c
                                    Case Else
                                        Str1 = Str1.Replace(c1, String.Empty)
                                End Select

                            Next
                        End If
                        DGV_CashDetails.Rows(p).Cells(5).Value = Str1
                    End If

                Next
            Catch ex As Exception

            End Try

            ' Sets right alignment only for how the grid shows the amounts; the sheet gets its own
            ' alignment below.
            DGV_CashDetails.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_CashDetails.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


            ' No row survived for any ledger, either because every reply was empty or because no
            ' voucher touched a cash ledger. A sheet carrying only a notice is added instead of
            ' the data sheet.
            If DGV_CashDetails.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                Try

                    ' Worksheets.Add places the new sheet after the active one and makes it
                    ' active. That is why the following steps work through ActiveSheet.
                    Dim WkSheet1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                    Dim InitialGoodsForSheetFileName As String = GlobalVariable1.GFName
                    Try
                        ' The sheet is named "Vch_" plus the value ListOfSheetNames gives for
                        ' GFName. If that lookup throws, or the rename fails because a sheet with
                        ' that name already exists, the error is swallowed and Excel's default
                        ' name stays.
                        SheetFileName = GlobalVariable1.ListOfSheetNames(InitialGoodsForSheetFileName)
                        Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                    Catch ex As Exception

                    End Try



                    ' Every cell of the new sheet is selected and cleared. The Bold below applies
                    ' to that selection, so the whole sheet is set bold, not just A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True

                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' Exit Sub leaves before the closing EmpRow and AutoFilter steps, and before
                    ' screen updating and alerts are turned back on. The Exit Sub after this Try
                    ' is reached only if a step inside it throws.
                    Exit Sub
                Catch ex As Exception

                End Try


                Exit Sub
            End If

            ' Same insertion as in the empty case: the new sheet goes right after the active one,
            ' and ActiveSheet refers to it for the rest of the method. A failure here has no local
            ' Catch and goes to the outer one.
            Dim WkSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim InitialGoodsForSheetFileName1 As String = GlobalVariable1.GFName


            Try
                SheetFileName = GlobalVariable1.ListOfSheetNames(InitialGoodsForSheetFileName1)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try

            Try
                ' Runs after the new sheet exists and before any data is pasted into it; its
                ' errors are ignored.
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            ' Row 1 takes the grid's header texts, so grid column o lands in sheet column o + 1;
            ' for example, grid index 4 goes to column E.
            For o As Integer = 0 To DGV_CashDetails.Columns.Count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, o + 1) = DGV_CashDetails.Columns(o).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            WkSheet = xlWorkSheet
            WkSheet.Range("A1", misValue).EntireRow.Font.Bold = True

            Dim clipboardData As String
            ' Copying without header text makes the clipboard hold only the data rows,
            ' tab-separated, since the headers were already written above. SelectAll plus SetText
            ' replaces whatever text the clipboard held before.
            DGV_CashDetails.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_CashDetails.SelectAll()
            clipboardData = TryCast(DGV_CashDetails.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            System.Windows.Forms.Clipboard.SetText(clipboardData, TextDataFormat.UnicodeText)

            ' Pasting at A3 leaves row 2 empty between the headers in row 1 and the data, which
            ' starts in row 3.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()

            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            WkSheet = Nothing
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' The whole used range is set to top and left first. The header row and several
            ' columns are realigned afterwards, and those later settings win.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            ' Selecting row 2 before setting FreezePanes freezes the rows above it. Header row 1
            ' stays visible while scrolling, and the blank row 2 scrolls with the data.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' Header row 1 is centered both ways, overriding the top-left alignment set on the
            ' used range.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Columns are autofitted first, then capped. A column wider than 80 is set to 80 and
            ' wraps its text; for example, an autofit width of 120 becomes 80 with wrapping, while
            ' 50 stays as it is.
            For i = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1)

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()

            Next
            Try
                ' Selecting from A2 gives column A, so the date column ends up right-aligned
                ' despite the left alignment set above. The next three selections right-align D, E
                ' and F, which hold the voucher number and the two amount columns.
                ' Application.Cells refers to the active sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).Select()

            Catch ex As Exception

            End Try
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                ' The built-in Comma style formats E and F, the two amount columns, as numbers
                ' with thousands separators.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            GlobalVariable1.EndProgressBar()
            Try
                ' test_Db.XML is written only by the parse fallback above and is removed here once
                ' the sheet is built; a failed delete is ignored. The empty-result path returns
                ' earlier and leaves the file in place.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' Called without a Try of its own, so a failure here goes to the outer Catch, unlike
            ' HormoniseColName next.
            GlobalVariable1.FreezeHeaderRow()
            Try
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' Reached only when a step of the fetch or sheet build throws without a local Catch;
            ' it turns screen updating and alerts back on. The normal path does not turn them back
            ' on in this method.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Try
            ' EmpRow and the AutoFilter step run after both the normal path and the outer Catch.
            ' They are skipped by the Exit Sub returns taken on a request failure or an empty
            ' result.
            EmpRow()
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' With A1 selected, AutoFilter called without arguments toggles filtering on the
            ' region around A1.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try

    End Sub
#End Region


#End Region
End Class
