' Builds an Excel sheet of Receipt voucher lines for the ledgers checked in Chk_ListOfLedgers.
' Each ledger name is escaped for XML and sent in a collection request for that ledger's vouchers
' over a year span. Accented letters lost in the reply are restored, and each VOUCHER's entries
' become rows of DGV_DisplayExt. Parent and primary group can be added from an ODBC ledger list.
' The grid then reaches a new sheet by clipboard, where it is filtered to one Amount column and
' formatted, with shared fields such as Ledger and RequestXML carrying state between the steps.
Imports System.IO
Imports System.Data.Odbc
Imports System.Xml
Imports System.Text
Imports Newtonsoft
Imports System.Text.RegularExpressions
Imports excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export in one pass and writes to Excel through Globals.ThisAddIn.Application.
    ''' Results build up in DGV_DisplayExt, which is emptied at the start, so the grid holds only
    ''' this run. Each ledger ends in one of three ways: its rows are added; it is skipped because
    ''' the reply was empty or would not parse; or a failure while requesting ends the method with a
    ''' message. Nothing is written to a worksheet until every checked ledger has been handled.
    ''' </summary>
    Private Sub ListOfLedgersDetails4VouchersPymtAcsInRcpt()
        ' Screen updating and alerts are switched off first. The many selections below then do not
        ' redraw the window, and the row and column deletions later on do not stop for Excel
        ' confirmation prompts.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' SelectAll is called on the ledger checklist before its CheckedItems are read in the
            ' loop below, so whatever it leaves checked decides which ledgers are fetched. A
            ' failure here is ignored and the user's own checks stand.
            SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception

        End Try
        ' Both the rows and the data binding are cleared, because rows are added by hand below and
        ' a DataGridView refuses Rows.Add while it is bound to a data source.
        DGV_DisplayExt.Rows.Clear() : DGV_DisplayExt.DataSource = Nothing
        Try
            ' StartProgressBar1 is called once for the whole run. EndProgressBar is called after
            ' each ledger and again before each way out of the method.
            StartProgressBar1()
            Dim t_Result As String = Nothing
            ' RequestXML is a shared field. It is cleared once here and then rebuilt inside the
            ' loop before each reply is requested.
            RequestXML = Nothing
            ' Ledgers are handled one at a time in list order, and every reply's rows are appended
            ' to the same grid. A voucher returned for two checked ledgers is therefore added once
            ' for each reply.
            For Each item In Chk_ListOfLedgers.CheckedItems
                ' Ledger is given the escaped form that goes into the request, while Tr_Led keeps
                ' the name exactly as it appears in the list.
                Ledger = item.ToString()
                Tr_Led = Ledger
                ' Each check below runs in turn, so every listed character found in the name is
                ' rewritten. '&' must become "&amp;" because the name is placed inside an XML
                ' element. Double quotes become "&quot;", so the name inside CHILDOF's quotes
                ' still matches its ledger.
                If Ledger.Contains("&") Then
                    Try
                        ' '&' is escaped before '<', '>', quotes and the accented letters, because
                        ' each of those later steps writes a reference that begins with '&'. Done
                        ' the other way round, "<" would end up as "&amp;lt;".
                        Ledger = Replace(Ledger, "&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' Angle brackets are escaped so a name such as "A<B" cannot open an element inside
                ' CHILDOF. After the step above, "A&B<C" becomes "A&amp;B&lt;C".
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                If Ledger.Contains(Chr(34)) Then
                    Try
                        Ledger = Replace(Ledger, Chr(34), "&quot;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Â") Then
                    Try
                        ' The accented letters are sent as decimal character references. For
                        ' example, "Â" is U+00C2, which is 194, so it is sent as "&#194;". The
                        ' response step below looks for these same reference strings, so the two
                        ' lists must be kept in step.
                        Ledger = Replace(Ledger, "Â", "&#194;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĉ") Then
                    Try
                        Ledger = Replace(Ledger, "Ĉ", "&#264;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ê") Then
                    Try
                        Ledger = Replace(Ledger, "Ê", "&#202;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĝ") Then
                    Try
                        Ledger = Replace(Ledger, "Ĝ", "&#284;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĥ") Then
                    Try
                        Ledger = Replace(Ledger, "Ĥ", "&#292;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Î") Then
                    Try
                        Ledger = Replace(Ledger, "Î", "&#206;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĵ") Then
                    Try
                        Ledger = Replace(Ledger, "Ĵ", "&#308;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ô") Then
                    Try
                        Ledger = Replace(Ledger, "Ô", "&#212;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŝ") Then
                    Try
                        Ledger = Replace(Ledger, "Ŝ", "&#348;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Û") Then
                    Try
                        Ledger = Replace(Ledger, "Û", "&#219;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŵ") Then
                    Try
                        Ledger = Replace(Ledger, "Ŵ", "&#372;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŷ") Then
                    Try
                        Ledger = Replace(Ledger, "Ŷ", "&#374;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ẑ") Then
                    Try
                        Ledger = Replace(Ledger, "Ẑ", "&#7824;")
                    Catch ex As Exception

                    End Try
                End If
                ' The lower-case letters have their own references. For the Latin-1 letters the
                ' reference is 32 above the capital: "Â" 194 gives "â" 226, and "Ô" 212 gives "ô"
                ' 244. For the others it is 1 above: "Ĉ" 264 gives "ĉ" 265, and "Ẑ" 7824 gives "ẑ"
                ' 7825.
                If Ledger.Contains("â") Then
                    Try
                        Ledger = Replace(Ledger, "â", "&#226;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĉ") Then
                    Try
                        Ledger = Replace(Ledger, "ĉ", "&#265;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ê") Then
                    Try
                        Ledger = Replace(Ledger, "ê", "&#234;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĝ") Then
                    Try
                        Ledger = Replace(Ledger, "ĝ", "&#285;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĥ") Then
                    Try
                        Ledger = Replace(Ledger, "ĥ", "&#293;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("î") Then
                    Try
                        Ledger = Replace(Ledger, "î", "&#238;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĵ") Then
                    Try
                        Ledger = Replace(Ledger, "ĵ", "&#309;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ô") Then
                    Try
                        Ledger = Replace(Ledger, "ô", "&#244;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŝ") Then
                    Try
                        Ledger = Replace(Ledger, "ŝ", "&#349;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("û") Then
                    Try
                        Ledger = Replace(Ledger, "û", "&#251;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŵ") Then
                    Try
                        Ledger = Replace(Ledger, "ŵ", "&#373;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŷ") Then
                    Try
                        Ledger = Replace(Ledger, "ŷ", "&#375;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ẑ") Then
                    Try
                        Ledger = Replace(Ledger, "ẑ", "&#7825;")
                    Catch ex As Exception

                    End Try
                Else
                    Ledger = Ledger
                End If
                Try
                    ' The gateway and custom choices send the same envelope text. If neither
                    ' button is checked, RequestXML is not reassigned in this pass.
                    If Rb_TallyGateway.Checked Then
                        ' The request exports a collection of type VOUCHERS:LEDGER, restricted by
                        ' CHILDOF to the escaped ledger name and fetching the listed voucher
                        ' fields. The dates run from 1 April of gReMinVal to 31 March of
                        ' gReMaxVal. With "2022" and "2023" the range is "01/04/2022" to
                        ' "31/03/2023", each written inside literal double quotes in its element.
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
                         "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" + gReMinVal + Chr(34) & "</SVFROMDATE>" & _
                         "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" + gReMaxVal + Chr(34) & "</SVTODATE>" & _
                       "</STATICVARIABLES>" & _
                       "<TDL>" & _
                        "<TDLMESSAGE>" & _
                        "<COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & ">" & _
                            "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
                            "<CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF>" & _
                            "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
                        "</COLLECTION>" & _
                        "</TDLMESSAGE>" & _
                       "</TDL>" & _
                      "</DESC>" & _
                     "</BODY>" & _
                    "</ENVELOPE>"
                    ElseIf Rb_Custom.Checked Then
                        ' This envelope matches the gateway branch character for character, so any
                        ' change to the request has to be made in both places.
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
                         "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" + gReMinVal + Chr(34) & "</SVFROMDATE>" & _
                         "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" + gReMaxVal + Chr(34) & "</SVTODATE>" & _
                       "</STATICVARIABLES>" & _
                       "<TDL>" & _
                        "<TDLMESSAGE>" & _
                        "<COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & ">" & _
                            "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
                            "<CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF>" & _
                            "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
                        "</COLLECTION>" & _
                        "</TDLMESSAGE>" & _
                       "</TDL>" & _
                      "</DESC>" & _
                     "</BODY>" & _
                    "</ENVELOPE>"
                    End If
                    t_Result = Nothing
                    ' Nothing is passed to Response_TallyRequest, so the envelope built above can
                    ' only reach it through shared state such as RequestXML. Any exception from
                    ' this call falls to the Catch further down, which ends the whole run.
                    t_Result = Response_TallyRequest()
                    Try
                        ' The chain treats '?' and the Unicode replacement character in the reply
                        ' as marks for a lost accented letter. It tests the escaped name for each
                        ' reference in turn and stops at the first match. It then turns every such
                        ' mark in the whole reply into that one letter. For a name holding both
                        ' "Ô" and "â", "&#212;" is tested first, so every mark becomes "Ô",
                        ' including a real '?' anywhere in the text.
                        If Ledger.Contains("&#194;") Then
                            Try
                                t_Result = t_Result.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                t_Result = t_Result.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                t_Result = t_Result.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                t_Result = t_Result.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                t_Result = t_Result.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                t_Result = t_Result.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                t_Result = t_Result.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                t_Result = t_Result.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                t_Result = t_Result.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                t_Result = t_Result.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                t_Result = t_Result.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                t_Result = t_Result.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                t_Result = t_Result.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                t_Result = t_Result.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "â")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                t_Result = t_Result.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                t_Result = t_Result.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                t_Result = t_Result.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                t_Result = t_Result.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                t_Result = t_Result.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                t_Result = t_Result.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                t_Result = t_Result.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                t_Result = t_Result.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                t_Result = t_Result.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                t_Result = t_Result.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                t_Result = t_Result.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                t_Result = t_Result.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                t_Result = t_Result.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ' When the name holds none of the listed references, every '?' is
                            ' deleted from the reply and the replacement character is left as it
                            ' is. This Replace has no Try of its own. A Nothing reply throws here,
                            ' the enclosing Try catches it, and t_Result stays Nothing.
                            t_Result = t_Result.Replace("?", "")
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' HttpReplace runs here and again just after this Try, so on success it is
                        ' called twice for each ledger. t_Result is local to this method, so
                        ' neither call can change the reply text held in it.
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' A failure while building or sending the request ends the method. Later
                    ' ledgers are not fetched, no sheet is written, and of the two Excel settings
                    ' only ScreenUpdating is switched back on here.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    ' This second call is reached only when the Try above finished without leaving
                    ' the method.
                    HttpReplace()
                Catch ex As Exception

                End Try
                EndProgressBar()
                ' The message shows the escaped name, so a ledger called "A & B" appears as "A
                ' &amp; B".
                PRISAREX_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' In VB an empty string also equals Nothing, so an empty reply skips this ledger
                ' as well, and the run goes on with the next one.
                If t_Result = Nothing Then
                    EndProgressBar() : Continue For
                End If
                Try
                    Dim mystring As String = t_Result
                    ' Encoded line breaks and &quot; are removed before parsing. Narrations
                    ' therefore lose their line breaks and quotes. The combined CR+LF alternative
                    ' is listed first so the pair is matched as one.
                    Dim objRegex As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result = objRegex.Replace(mystring, "")
                    t_Result = result
                Catch ex As Exception

                End Try
                Try
                    ' Character 5 is a control character that XML 1.0 does not allow, so
                    ' XmlDocument.Load would reject the reply while it is present. It becomes a
                    ' space rather than being removed, so the text on either side stays apart.
                    t_Result = t_Result.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try
                Try
                    Dim xmlDoc As New XmlDocument()
                    Try
                        ' If the string does not parse, GetNewXMLFile is given the reply and the
                        ' document is then loaded from test_Db.XML under pfFolderPath, so that
                        ' call must leave its output at exactly that path. If this second load
                        ' also fails, the enclosing Catch drops every voucher of this ledger
                        ' without any message.
                        xmlDoc.Load(New StringReader(t_Result))
                    Catch ex As Exception
                        GetNewXMLFile(t_Result)
                        xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try
                    ' The path is absolute from the document root, so only VOUCHER elements
                    ' directly under ENVELOPE/BODY/DATA/COLLECTION are read. A reply with any
                    ' other layout gives no rows for this ledger.
                    Dim accZoomNode As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each voucher As XmlNode In accZoomNode
                        Dim t_Date As String = ""
                        Dim t_VchType As String = ""
                        Dim t_VchNo As String = ""
                        Dim d_Date As String = Nothing
                        ' The defaults keep a voucher usable when nodes are missing. A missing
                        ' child makes SelectSingleNode return Nothing, so reading InnerText
                        ' throws. The Catch below then keeps whatever values were read before that
                        ' point.
                        Dim t_Opt As String = "NO"
                        Try
                            t_Date = voucher.SelectSingleNode("DATE").InnerText
                            t_VchType = voucher.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Only vouchers whose type name is exactly "Receipt", with that
                                ' case, go on; Continue For moves on to the next voucher. If DATE
                                ' or VOUCHERTYPENAME is missing, the exception skips past this
                                ' test, so that voucher is still listed with a blank date or type.
                                If t_VchType = "Receipt" Then

                                Else
                                    Continue For
                                End If
                            Catch ex As Exception

                            End Try
                            t_VchNo = voucher.SelectSingleNode("VOUCHERNUMBER").InnerText
                            t_Opt = voucher.SelectSingleNode("ISOPTIONAL").InnerText
                            ' ISOPTIONAL is compared without regard to case, so "Yes" and "YES"
                            ' both mark the number, turning "12" into "(Optional) 12". When
                            ' ISOPTIONAL is missing, the number read just before is kept without
                            ' the mark.
                            If LCase(t_Opt) = LCase("Yes") Then
                                t_VchNo = "(Optional) " & t_VchNo
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            If t_Date IsNot Nothing AndAlso t_Date <> "" Then
                                ' DATE is cut by position, with characters 0 to 3 as the year, 4
                                ' to 5 as the month and 6 to 7 as the day. For "20230415" the
                                ' parts are "2023", "04" and "15". CDate only checks that
                                ' "15/04/2023" parses; the next line overwrites its result. The
                                ' Catch builds the same text, so both paths give the same value. A
                                ' DATE shorter than eight characters also throws inside the Catch,
                                ' which ends this ledger's remaining vouchers. An empty DATE
                                ' leaves d_Date as Nothing.
                                d_Date = CStr(CDate(t_Date.Substring(6, 2) & "/" & t_Date.Substring(4, 2) & "/" & t_Date.Substring(0, 4)))
                                d_Date = (t_Date.Substring(6, 2) & " " & getMonthName(t_Date.Substring(4, 2))) & " " & t_Date.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            d_Date = (t_Date.Substring(6, 2) & " " & getMonthName(t_Date.Substring(4, 2))) & " " & t_Date.Substring(0, 4)
                        End Try
                        Try
                            DGV_DisplayExt.Refresh()
                            ' ColumnCount is set to 8 before every row, which gives the grid eight
                            ' unbound columns. In order they hold the date, ledger name, voucher
                            ' type, voucher number, minus-sign amount, other amount, parent and
                            ' primary group. Rows.Add fails on a grid with no columns, so this has
                            ' to come first.
                            DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception

                        End Try
                        ' The voucher's first row is added here with its date, type and number.
                        ' The first entry found fills in its name and amount. Every later entry
                        ' gets a new row that repeats those three cells.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = d_Date
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = t_VchType
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = t_VchNo
                        Dim accNode As XmlNodeList = voucher.SelectNodes("LEDGERENTRIES.LIST")
                        ' row counts entries across all three entry lists of the voucher, not
                        ' within each list. Only the very first entry found reuses the row added
                        ' above. A voucher with no entries at all keeps a row that has no ledger
                        ' name or amount.
                        Dim row As Integer = 0
                        For Each item2 As XmlNode In accNode
                            If row = 0 Then
                                Dim t_LedName As String = ""
                                Dim t_Amt As String = ""
                                Try
                                    ' A missing LEDGERNAME leaves both name and amount empty,
                                    ' while a missing AMOUNT keeps the name. An empty amount goes
                                    ' to cell 5 as an empty string, so the sheet filter later
                                    ' removes that row.
                                    t_LedName = item2.SelectSingleNode("LEDGERNAME").InnerText
                                    t_Amt = item2.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = t_LedName
                                ' Amounts containing '-' go to cell 4 with the sign removed; all
                                ' others go to cell 5. A plain "-1500.00" becomes "1500.00". When
                                ' the text has '=', only the part after the first '=' is kept. For
                                ' "-10 = -₹ 800" that part is " -₹ 800", which becomes " 800" once
                                ' "-₹ " is removed; the cleanup after the ledger loop then drops
                                ' the space.
                                If t_Amt.Contains("-") Then
                                    If t_Amt.Contains("=") Then
                                        Dim a_Amt() As String = t_Amt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = a_Amt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = t_Amt.Replace("-", "")
                                    End If
                                Else
                                    If t_Amt.Contains("=") Then
                                        Dim a_Amt() As String = t_Amt.Split("=")
                                        ' For a positive amount such as "10 = ₹ 800", the part
                                        ' after '=' is " ₹ 800". Removing " ₹ " leaves "800".
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = a_Amt(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = t_Amt
                                    End If

                                End If

                            Else
                                ' Each later entry repeats the first-entry handling on a new row
                                ' and copies the voucher's date, type and number. As a result,
                                ' every row carries the details of its own voucher.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 8
                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = d_Date
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = t_VchType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = t_VchNo
                                Dim t_LedName As String = ""
                                Dim t_Amt As String = ""
                                Try
                                    t_LedName = item2.SelectSingleNode("LEDGERNAME").InnerText
                                    t_Amt = item2.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = t_LedName
                                If t_Amt.Contains("-") Then
                                    If t_Amt.Contains("=") Then
                                        Dim a_Amt() As String = t_Amt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = a_Amt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = t_Amt.Replace("-", "")
                                    End If
                                Else
                                    If t_Amt.Contains("=") Then
                                        Dim a_Amt() As String = t_Amt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = a_Amt(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = t_Amt
                                    End If

                                End If
                            End If
                            row = row + 1
                        Next
                        Try
                            ' ALLLEDGERENTRIES.LIST is read after LEDGERENTRIES.LIST using the
                            ' same row counter. When the first list is empty, the first entry here
                            ' fills the row added for the voucher. A failure anywhere in this list
                            ' drops the rest of the list, but the inventory allocations below are
                            ' still read.
                            Dim accNode2 As XmlNodeList = voucher.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each item3 As XmlNode In accNode2
                                If row = 0 Then
                                    Dim t_LedName As String = ""
                                    Dim t_Amt As String = ""
                                    Try
                                        t_LedName = item3.SelectSingleNode("LEDGERNAME").InnerText
                                        t_Amt = item3.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = t_LedName
                                    If t_Amt.Contains("-") Then
                                        If t_Amt.Contains("=") Then
                                            Dim a_Amt() As String = t_Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = a_Amt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = t_Amt.Replace("-", "")
                                        End If
                                    Else
                                        If t_Amt.Contains("=") Then
                                            Dim a_Amt() As String = t_Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = a_Amt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = t_Amt
                                        End If

                                    End If

                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = d_Date
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = t_VchType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = t_VchNo
                                    Dim t_LedName As String = ""
                                    Dim t_Amt As String = ""
                                    Try
                                        t_LedName = item3.SelectSingleNode("LEDGERNAME").InnerText
                                        t_Amt = item3.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = t_LedName
                                    If t_Amt.Contains("-") Then
                                        If t_Amt.Contains("=") Then
                                            Dim a_Amt() As String = t_Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = a_Amt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = t_Amt.Replace("-", "")
                                        End If
                                    Else
                                        If t_Amt.Contains("=") Then
                                            Dim a_Amt() As String = t_Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = a_Amt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = t_Amt
                                        End If

                                    End If
                                End If
                                row = row + 1
                            Next
                        Catch ex As Exception

                        End Try
                        Try
                            ' Each accounting allocation nested under an ALLINVENTORYENTRIES.LIST
                            ' entry becomes its own row. The amount rules are the same as for the
                            ' two lists above, and the row counter carries on from them.
                            Dim accNode3 As XmlNodeList = voucher.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each item5 As XmlNode In accNode3
                                If row = 0 Then
                                    Dim t_LedName As String = ""
                                    Dim t_Amt As String = ""
                                    Try
                                        t_LedName = item5.SelectSingleNode("LEDGERNAME").InnerText
                                        t_Amt = item5.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = t_LedName
                                    If t_Amt.Contains("-") Then
                                        If t_Amt.Contains("=") Then
                                            Dim a_Amt() As String = t_Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = a_Amt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = t_Amt.Replace("-", "")
                                        End If
                                    Else
                                        If t_Amt.Contains("=") Then
                                            Dim a_Amt() As String = t_Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = a_Amt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = t_Amt
                                        End If

                                    End If

                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = d_Date
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = t_VchType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = t_VchNo
                                    Dim t_LedName As String = ""
                                    Dim t_Amt As String = ""
                                    Try
                                        t_LedName = item5.SelectSingleNode("LEDGERNAME").InnerText
                                        t_Amt = item5.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = t_LedName
                                    If t_Amt.Contains("-") Then
                                        If t_Amt.Contains("=") Then
                                            Dim a_Amt() As String = t_Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = a_Amt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = t_Amt.Replace("-", "")
                                        End If
                                    Else
                                        If t_Amt.Contains("=") Then
                                            Dim a_Amt() As String = t_Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = a_Amt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = t_Amt
                                        End If

                                    End If
                                End If
                                row = row + 1
                            Next
                        Catch ex As Exception

                        End Try

                    Next
                Catch ex As Exception

                End Try
            Next
            ' Parent and primary group are looked up only when at least one of the two boxes is
            ' checked. Otherwise cells 6 and 7 stay empty.
            If Chk_Parent.Checked Or Chk_PrimaryGroup.Checked Then
                Try
                    Dim cn1 As New OdbcConnection
                    Dim tblg As New DataTable
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the data
                        ' source name follows the bitness of the host process. If neither case
                        ' applies, cn1 stays the empty connection created above.
                        If IntPtr.Size = 4 Then
                            cn1 = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            cn1 = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception

                    End Try
                    Dim strSQL As String = ""
                    ' $Name, $Parent and $_PrimaryGroup come back as columns 0, 1 and 2 of tblg,
                    ' and the matching loop reads them by position.
                    strSQL = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    ' Open sits outside the inner Try, so a connection failure goes straight to
                    ' the outer Catch and skips both the query and the matching. The Finally
                    ' closes the connection even when Fill throws.
                    cn1.Open()
                    Try
                        Dim cmd As New OdbcDataAdapter(strSQL, cn1)
                        cmd.Fill(tblg)
                    Finally
                        cn1.Close()
                    End Try
                    ' Every ledger returned is compared with every grid row on the name in cell 1,
                    ' ignoring case, so the work grows with ledgers times rows. Each matching row
                    ' receives that ledger's parent and primary group. If the same name comes back
                    ' twice, the later row wins.
                    For Each drw As DataRow In tblg.Rows
                        For c As Integer = 0 To DGV_DisplayExt.RowCount - 1
                            If LCase(drw(0)) = LCase(DGV_DisplayExt.Rows(c).Cells(1).Value) Then
                                DGV_DisplayExt.Rows(c).Cells(6).Value = drw(1)
                                DGV_DisplayExt.Rows(c).Cells(7).Value = drw(2)
                            End If
                        Next
                    Next
                Catch ex As Exception

                End Try
            End If
            Try
                ' Each amount cell is cut down to digits and '.'. Commas, currency signs, spaces
                ' and signs are all removed, so " 8,000.00" becomes "8000.00" and the value stays
                ' a string. For Each walks the original string, and each Replace removes every
                ' copy of a character at once, so repeated characters are still covered.
                For t As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                    If DGV_DisplayExt.Rows(t).Cells(4).Value IsNot Nothing Then
                        DGV_DisplayExt.Rows(t).Cells(4).Value = DGV_DisplayExt.Rows(t).Cells(4).Value.ToString.Replace("-", "")
                        Dim str As String = DGV_DisplayExt.Rows(t).Cells(4).Value
                        ' In VB, str <> Nothing is also False for an empty string, so an empty
                        ' cell is written back unchanged.
                        If str <> Nothing Then
                            For Each c1 As Char In str
                                Select Case c1
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                    Case Else
                                        str = str.Replace(c1, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(t).Cells(4).Value = str
                    End If
                    ' Cell 5 goes through the same filter. Any '-' in it is removed too, because
                    ' '-' is not in the allowed set.
                    If DGV_DisplayExt.Rows(t).Cells(5).Value IsNot Nothing Then
                        Dim str As String = DGV_DisplayExt.Rows(t).Cells(5).Value
                        If str <> Nothing Then
                            For Each c1 As Char In str
                                Select Case c1
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                    Case Else
                                        str = str.Replace(c1, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(t).Cells(5).Value = str
                    End If
                Next
            Catch ex As Exception

            End Try
            ' This alignment only affects how the grid looks. The sheet gets its own alignment
            ' after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' With no rows at all, a sheet is still added and named, with a bold "No Records
            ' Found" in A1, and the method returns here. On this path test_Db.XML is not deleted.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()
                ' Worksheets.Add with only its second argument places the new sheet after the
                ' active one and makes it active. That is why the lines that follow can work on
                ' ActiveSheet.
                Dim newsheetrcpt = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim newNameRcpt As String = GFName
                Try
                    ' The sheet is named "Vch_" plus what ListOfSheetNames returns for GFName. If
                    ' renaming fails, for example because the name is already taken or longer than
                    ' Excel allows, the error is ignored and Excel's default name stays.
                    SheetFileName = ListOfSheetNames(newNameRcpt)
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
            Dim newsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim newName As String = GFName
            Try
                SheetFileName = ListOfSheetNames(newName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            Dim i1 As Integer
            For i1 = 0 To DGV_DisplayExt.Columns.Count - 1
                ' Row 1 receives the grid's header texts, one per column, so the grid's eight
                ' columns line up with sheet columns A to H.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1) = DGV_DisplayExt.Columns(i1).HeaderText.ToString()
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' The rows reach Excel through the clipboard. With headers left out, every grid
                ' cell is taken as tab-separated Unicode text and put on the system clipboard. It
                ' is then pasted at A2, under the header row. Whatever the user had on the
                ' clipboard is replaced.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                Dim dataStr As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataStr, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            ' xlWorkSheet is not used after releaseObject1. The remaining steps reach the sheet
            ' through Application.ActiveSheet again.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            ' FreezePanes freezes everything above and to the left of the active cell, so
            ' selecting row 2 first keeps the header row in view.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Each used column is selected in turn. Any column still wider than 80 after AutoFit
            ' is cut to 80 and set to wrap, so long text wraps instead of widening the sheet.
            For Col = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col + 1).select
            Next
            Try
                ' These settings come after the earlier left alignment, so column A ends up
                ' right-aligned. Columns D, E and F are right-aligned and G and H left-aligned.
                ' Cells here refers to the active sheet's cells.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 7).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 8).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 1).Select
            Catch ex As Exception

            End Try
            Try
                ' At this point E and F hold the two amount columns, so both get the Comma style
                ' before E is deleted below.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = ("Comma")
            Catch ex As Exception

            End Try
            Try
                ' UsedRange.Rows.Count equals the last row only because the used range starts at
                ' the header in row 1.
                Dim lastrow_Rcpt As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2" & ":" & lastrow_Rcpt & "").Select
                If Chk_Parent.Checked Or Chk_PrimaryGroup.Checked Then
                    ' The criterion "=" on field 6, column F, shows only rows whose cell 5 amount
                    ' is blank. With the filter on, deleting the selected rows 2 to the last
                    ' removes only the visible rows. That takes out rows with a minus-sign amount
                    ' and rows with no amount. After ShowAllData, column E is deleted, so the old
                    ' F moves into E and is titled "Amount". The range reaches H only when the
                    ' group columns may be filled, but field 6 is the same either way.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:" & "$H$" & lastrow_Rcpt & "").AutoFilter(Field:=6, Criteria1:="=")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:" & "$F$" & lastrow_Rcpt & "").AutoFilter(Field:=6, Criteria1:="=")
                End If
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=excel.XlDirection.xlUp)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch ex As Exception

            End Try
            Try
                ' After column E is removed, the primary group sits in G and the parent in F. G
                ' has to be removed before F. Removing F first would shift the primary group into
                ' F, and the G deletion would then hit the wrong column.
                If Not Chk_PrimaryGroup.Checked Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete()
                End If
            Catch ex As Exception

            End Try
            Try
                If Not Chk_Parent.Checked Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete()
                End If
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            EndProgressBar()
            Try
                ' test_Db.XML is the file the parse fallback reads. It is removed once the sheet
                ' is built, and any error while deleting it is ignored.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            FreezeHeaderRow()
            Try
                ' EmpCol and HormoniseColName share one Try, so if EmpCol throws, HormoniseColName
                ' does not run.
                EmpCol()
                HormoniseColName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Called with no arguments, Range.AutoFilter toggles the filter drop-downs on the
            ' region around A1 instead of applying a criterion.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
            ' Any other failure shows its message and skips the remaining sheet steps.
            ' EndProgressBar after this Try then runs on both the normal path and the failure
            ' path.
            MessageBox.Show("Error: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        EndProgressBar()
    End Sub

End Class
