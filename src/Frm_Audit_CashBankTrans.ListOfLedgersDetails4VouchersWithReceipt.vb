' Turns the ledgers checked in Chk_ListOfLedgers into a new Excel worksheet listing their Receipt
' vouchers, with one row for each ledger entry. For each ledger, the name is escaped and an XML
' export request is placed in the shared RequestXML field. Response_TallyRequest then returns the
' reply, and placeholder characters in it are mapped back before parsing. Voucher rows build up in
' the DGV_DisplayExt grid across all ledgers. An optional ODBC query then fills the parent and
' primary group columns, and amount text is cut down to digits and points. Finally the grid is
' copied through the clipboard onto an added sheet under a header row, and formatted.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Management
Imports System.Windows.Forms.ComboBox
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Security
Imports System.Data.Odbc
Imports System.Drawing
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic
Imports System.Xml.Serialization
Imports WINCER_PF

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

#Region "Procedures"

    ''' <summary>
    ''' Most steps sit in their own empty Try, so a missing field usually gives an empty cell rather
    ''' than an error. Two kinds of failure behave differently. A failure while building or sending
    ''' a ledger's request ends the whole run. A failure while reading that ledger's reply only
    ''' lists the ledger as unread.
    ''' </summary>
    Private Sub ListOfLedgersDetails4VouchersWithReceipt()
        ' Redraw and Excel prompts are switched off while sheets are added and edited below.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Any failure of GlobalVariable1.SelectAll is ignored. The loop below reads only the
            ' checked items of Chk_ListOfLedgers, whatever that call did.
            GlobalVariable1.SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception
        End Try
        ' Rows from an earlier run are removed and the grid is unbound. Rows are added one at a
        ' time with Rows.Add below, and a grid that has a DataSource does not allow that.
        DGV_DisplayExt.Rows.Clear()
        DGV_DisplayExt.DataSource = Nothing
        Try
            StartProgressBar1()
            Dim XMLData As String = Nothing
            ' Unread collects the names of ledgers whose reply could not be read, one per line.
            ' They are reported together in a single message after the loop.
            Dim Unread As String = ""
            RequestXML = Nothing
            ' Checked entries are handled in list order, and their rows are appended to the same
            ' grid. The sheet therefore groups rows by ledger, in that order.
            For Each item In Chk_ListOfLedgers.CheckedItems
                ' Ledger is a shared field that ends up holding the escaped name sent in the
                ' request. Tr_Led keeps the name as it appears in the list, for the unread report
                ' and as a plain record of the current ledger.
                Ledger = item.ToString
                Tr_Led = Ledger
                ' Each check below runs in turn, so every listed character found is replaced.
                If (Ledger.Contains("&")) Then
                    Try
                        ' For example, "R&D" becomes "R&amp;D". The &#...; references added
                        ' further down also start with &. They stay intact because this
                        ' replacement runs before any of them are inserted.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' Angle brackets become entity references, so "A<B" gives "A&lt;B". The name is
                ' placed inside the CHILDOF element of the request, where a bare < would start a
                ' tag.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                If (Ledger.Contains(Chr(34))) Then
                    Try
                        ' Double quotes are removed, not escaped, before the name goes between the
                        ' literal quote characters of CHILDOF. A name such as 12"Pipe is sent as
                        ' 12Pipe.
                        Ledger = Ledger.Replace(Chr(34), "")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Â")) Then
                    Try
                        ' Accented letters are sent as decimal character references. For example,
                        ' Â is U+00C2, which is 194, giving &#194;. The response chain below
                        ' relies on these exact strings.
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception

                    End Try
                End If
                ' The same pattern repeats for every upper-case circumflex letter and then every
                ' lower-case one. Replace acts on all occurrences, so a name with Ê twice carries
                ' &#202; twice.
                If (Ledger.Contains("Ĉ")) Then
                    Try
                        Ledger = Ledger.Replace("Ĉ", "&#264;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ê")) Then
                    Try
                        Ledger = Ledger.Replace("Ê", "&#202;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ĝ")) Then
                    Try
                        Ledger = Ledger.Replace("Ĝ", "&#284;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ĥ")) Then
                    Try
                        Ledger = Ledger.Replace("Ĥ", "&#292;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Î")) Then
                    Try
                        Ledger = Ledger.Replace("Î", "&#206;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ĵ")) Then
                    Try
                        Ledger = Ledger.Replace("Ĵ", "&#308;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ô")) Then
                    Try
                        Ledger = Ledger.Replace("Ô", "&#212;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ŝ")) Then
                    Try
                        Ledger = Ledger.Replace("Ŝ", "&#348;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Û")) Then
                    Try
                        Ledger = Ledger.Replace("Û", "&#219;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ŵ")) Then
                    Try
                        Ledger = Ledger.Replace("Ŵ", "&#372;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ŷ")) Then
                    Try
                        Ledger = Ledger.Replace("Ŷ", "&#374;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ẑ")) Then
                    Try
                        ' Ẑ is outside Latin-1. It sits at U+1E90, which is 7824, so its reference
                        ' has four digits.
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception

                    End Try
                End If
                ' The lower-case letters have their own code points. For example, â is U+00E2,
                ' which is 226, so it is sent as &#226; and is distinct from the upper-case
                ' &#194;.
                If (Ledger.Contains("â")) Then
                    Try
                        Ledger = Ledger.Replace("â", "&#226;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ĉ")) Then
                    Try
                        Ledger = Ledger.Replace("ĉ", "&#265;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ê")) Then
                    Try
                        Ledger = Ledger.Replace("ê", "&#234;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ĝ")) Then
                    Try
                        Ledger = Ledger.Replace("ĝ", "&#285;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ĥ")) Then
                    Try
                        Ledger = Ledger.Replace("ĥ", "&#293;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("î")) Then
                    Try
                        Ledger = Ledger.Replace("î", "&#238;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ĵ")) Then
                    Try
                        Ledger = Ledger.Replace("ĵ", "&#309;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ô")) Then
                    Try
                        Ledger = Ledger.Replace("ô", "&#244;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ŝ")) Then
                    Try
                        Ledger = Ledger.Replace("ŝ", "&#349;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("û")) Then
                    Try
                        Ledger = Ledger.Replace("û", "&#251;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ŵ")) Then
                    Try
                        Ledger = Ledger.Replace("ŵ", "&#373;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ŷ")) Then
                    Try
                        Ledger = Ledger.Replace("ŷ", "&#375;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ẑ")) Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception

                    End Try
                Else
                    Ledger = Ledger
                End If
                ' This runs for every name after the If chain. Ampersands were already turned into
                ' &amp; above, so the & in the new &lt; and &gt; is not escaped again. Swapping
                ' the order would give &amp;lt;.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                ' Only this Try can stop the whole run. A failure while building the request or
                ' getting the reply jumps to its catch, which leaves the method before any later
                ' ledger is handled.
                Try
                    ' Both options produce the same envelope. It asks for an XML export of a
                    ' voucher collection whose parent is the escaped ledger name, and fetches the
                    ' listed fields. If neither option is checked, RequestXML is not rebuilt and
                    ' keeps its earlier value: Nothing for the first ledger, the previous ledger's
                    ' request after that.
                    If Rb_TallyGateway.Checked = True Then
                        ' The period runs from 1 April of gReMinVal to 31 March of gReMaxVal, in
                        ' day/month/year form. With gReMinVal 2022 and gReMaxVal 2023, the bounds
                        ' are 01/04/2022 and 31/03/2023. Each is wrapped in literal quote
                        ' characters inside its element.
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
                       "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE>" & _
                       "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE>" & _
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
                    ElseIf Rb_Custom.Checked = True Then
                        ' This text matches the branch above character for character. Any change
                        ' to the request must be made in both places, or the two options will send
                        ' different requests.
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
                        "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE>" & _
                        "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE>" & _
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

                    XMLData = Nothing
                    ' No argument is passed, so the request built above can reach
                    ' Response_TallyRequest only through shared fields, and RequestXML is the one
                    ' set here. Keep this call after the request is built.
                    XMLData = Response_TallyRequest()
                    Try
                        ' The reply is altered only if the escaped name holds one of these
                        ' references, and only the first matching branch of this ElseIf chain
                        ' runs. That branch turns every ? and every U+FFFD replacement character
                        ' anywhere in the reply into its letter. For example, a name with both Ê
                        ' and ô matches the &#202; branch first, so both kinds of placeholder come
                        ' back as Ê.
                        If (Ledger.Contains("&#194;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#264;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#202;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#284;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#292;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#206;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#308;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#212;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#348;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#219;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#372;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#374;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#7824;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#226;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#265;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#234;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#285;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#293;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#238;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#309;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#244;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#349;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#251;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#373;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#375;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf (Ledger.Contains("&#7825;")) Then
                            Try
                                XMLData = XMLData.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                XMLData = XMLData.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' The progress bar is closed, the exception text is shown and ScreenUpdating
                    ' is turned back on. Exit Sub then skips every ledger not yet handled, as well
                    ' as all sheet output.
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
                ' Ledger holds the escaped form here, so a name with "&" shows as "&amp;" in this
                ' message.
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' In VB, comparing a String to Nothing with = is also true for an empty string.
                ' Either case skips this ledger, and the run goes on with the next one.
                If XMLData = Nothing Then
                    ' The progress bar is closed again. A ledger with no reply adds no rows and is
                    ' not listed in Unread.
                    EndProgressBar()
                    Continue For
                End If
                Try
                    ' Encoded line breaks and &quot; are stripped before parsing. Multi-line
                    ' narrations therefore come out as one line, and double quotes vanish from all
                    ' text values.
                    Dim input = (XMLData)
                    ' At each position the alternatives are tried from left to right, so a CR-LF
                    ' pair is removed as one match before the single &#10; and &#13; forms are
                    ' tried. For example, "a&#13;&#10;b" becomes "ab", with no space left between
                    ' the parts.
                    Dim rgx As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result = rgx.Replace(input, "")
                    XMLData = result
                Catch ex As Exception

                End Try
                Try
                    ' XML 1.0 does not allow control characters below 32 other than tab, CR and
                    ' LF. A Chr(5) left in the text would make XmlDocument.Load reject the whole
                    ' reply, so it becomes a space first.
                    XMLData = XMLData.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try
                ' An exception that escapes the inner Try blocks of this block ends the current
                ' ledger. The voucher loop stops, the catch at the bottom adds Tr_Led to Unread,
                ' and rows already added for the ledger stay in the grid.
                Try
                    Dim i As Integer
                    Dim Voucher_Type As String
                    Dim Vch_Date_Chq As String
                    Dim Vch_Num As String
                    Dim VchDate As String
                    Dim XMLDoc As New XmlDocument
                    ' If the string cannot be parsed, GetNewXMLFile is given the same text, and
                    ' test_Db.XML under pfFolderPath is loaded instead. If that load also fails,
                    ' the outer Try skips this ledger's vouchers, and one message after the loop
                    ' names it. The file is deleted near the end of a normal run.
                    Try
                        XMLDoc.Load(New StringReader(XMLData))
                    Catch ex As Exception
                        GetNewXMLFile(XMLData)
                        XMLDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    Dim RootNode1 As XmlNodeList
                    ' This is an absolute path from the document root. A reply with any other
                    ' layout gives an empty list, so the ledger adds no rows and raises no error.
                    RootNode1 = XMLDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    Dim Tr_LedName, Tr_LedAmt As String
                    Dim Tr_Cr_Stat As String
                    ' Each voucher's fields are reset before it is read. A missing element
                    ' therefore leaves a blank value instead of carrying over the previous
                    ' voucher's value.
                    For Each RootNode In RootNode1
                        '------------For Each VouchersList----------------------
                        Vch_Date_Chq = ""
                        Voucher_Type = ""
                        Vch_Num = ""
                        VchDate = Nothing
                        Tr_Cr_Stat = "NO"
                        Try
                            ' A missing DATE or VOUCHERTYPENAME makes InnerText throw on Nothing.
                            ' The catch below then leaves the rest empty, and the voucher is still
                            ' listed because the Receipt check was never reached.
                            Vch_Date_Chq = RootNode.SelectSingleNode("DATE").InnerText
                            Voucher_Type = RootNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Only vouchers whose type name equals Receipt are kept. Continue
                                ' For moves to the next voucher before any row is added.
                                If Not (Voucher_Type = "Receipt") Then
                                    Continue For
                                End If
                            Catch ex As Exception
                            End Try
                            Vch_Num = RootNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                            Tr_Cr_Stat = RootNode.SelectSingleNode("ISOPTIONAL").InnerText
                            ' ISOPTIONAL is compared without regard to case, so Yes or YES turns
                            ' number 15 into "(Optional) 15". A missing ISOPTIONAL throws after
                            ' the number has been read, so the plain number is kept.
                            If LCase(Tr_Cr_Stat) = LCase("Yes") Then
                                Vch_Num = "(Optional) " & Vch_Num
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            ' DATE is read as yyyymmdd. For 20230415, the pieces are 15, 04 and
                            ' 2023. CDate only tests "15/04/2023" under the current culture,
                            ' because the next line overwrites the result with "15 " &
                            ' getMonthName("04") & " 2023". An empty DATE leaves the date cell
                            ' empty.
                            If (Not (Vch_Date_Chq Is Nothing) AndAlso Not (Vch_Date_Chq = "")) Then
                                VchDate = CDate((Vch_Date_Chq.Substring(6, 2) & "/" + Vch_Date_Chq.Substring(4, 2) & "/" + Vch_Date_Chq.Substring(0, 4)))
                                VchDate = Vch_Date_Chq.Substring(6, 2) & " " & getMonthName(Vch_Date_Chq.Substring(4, 2)) & " " & Vch_Date_Chq.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' If CDate rejects the text, the same display form is built here. A
                            ' DATE shorter than eight characters makes Substring throw again
                            ' inside this catch, and that ends the ledger through the outer catch,
                            ' adding it to Unread.
                            VchDate = Vch_Date_Chq.Substring(6, 2) & " " & getMonthName(Vch_Date_Chq.Substring(4, 2)) & " " & Vch_Date_Chq.Substring(0, 4)
                        End Try
                        Try
                            DGV_DisplayExt.Refresh()
                            ' Setting ColumnCount to 8 makes sure the unbound grid has eight
                            ' columns before rows are added. Cells are then used as follows: 0
                            ' date, 1 ledger name, 2 voucher type, 3 voucher number, 4 and 5
                            ' amounts split by sign, 6 parent, 7 primary group.
                            DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception

                        End Try
                        ' Each voucher starts a new row holding its date, type and number. The
                        ' first ledger entry found below fills this row's name and amount instead
                        ' of adding another row.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VchDate
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Voucher_Type
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_Num
                        Dim RootNode2 As XmlNodeList 'List Of All Ledgers
                        ' i counts entries across all three lists of the voucher and is not reset
                        ' between them. Only the very first entry overall (i = 0) reuses the
                        ' voucher's row; every later entry, from any list, appends a new row. A
                        ' voucher with no entries in any list keeps a single row with empty name
                        ' and amounts.
                        RootNode2 = RootNode.SelectNodes("LEDGERENTRIES.LIST")
                        i = 0
                        For Each RootNode02 In RootNode2
                            If (i = 0) Then
                                Tr_LedName = ""
                                Tr_LedAmt = ""
                                Try
                                    ' LEDGERNAME is read before AMOUNT, so a missing name also
                                    ' leaves the amount empty. A missing AMOUNT on its own leaves
                                    ' an empty string, which ends up in column 5.
                                    Tr_LedName = RootNode02.SelectSingleNode("LEDGERNAME").InnerText
                                    Tr_LedAmt = RootNode02.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Tr_LedName
                                ' Amounts containing - go to column 4, and any other amount goes
                                ' to column 5. When the text has =, only the part between the
                                ' first and any second = is kept, and the currency prefix is cut.
                                ' For example, "X = -₹ 820" splits into "X " and " -₹ 820",
                                ' leaving " 820". The stray space is stripped in the clean-up
                                ' after the loop.
                                If Tr_LedAmt.Contains("-") Then
                                    If Tr_LedAmt.Contains("=") Then
                                        Dim DrCrAmt() As String = Tr_LedAmt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = DrCrAmt(1).Replace("-₹ ", "")
                                    Else
                                        ' Without =, every minus in the text is removed, so
                                        ' -500.00 becomes 500.00.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Tr_LedAmt.Replace("-", "")
                                    End If
                                Else
                                    If Tr_LedAmt.Contains("=") Then
                                        Dim DrCrAmt() As String = Tr_LedAmt.Split("=")
                                        ' The positive case cuts " ₹ " with its spaces, so "X = ₹
                                        ' 820" yields "820".
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = DrCrAmt(1).Replace(" ₹ ", "")
                                    Else
                                        ' A positive amount without = is stored as it stands. Any
                                        ' separators or spaces in it are removed in the clean-up
                                        ' pass after the loop.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Tr_LedAmt
                                    End If
                                End If
                            Else
                                ' Every later entry gets its own row that repeats the voucher's
                                ' date, type and number. Every row then carries its voucher
                                ' fields, even after the sheet is sorted or filtered.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 8
                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VchDate
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Voucher_Type
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_Num
                                Tr_LedName = ""
                                Tr_LedAmt = ""
                                Try
                                    Tr_LedName = RootNode02.SelectSingleNode("LEDGERNAME").InnerText
                                    Tr_LedAmt = RootNode02.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Tr_LedName
                                If Tr_LedAmt.Contains("-") Then
                                    If Tr_LedAmt.Contains("=") Then
                                        Dim DrCrAmt() As String = Tr_LedAmt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = DrCrAmt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Tr_LedAmt.Replace("-", "")
                                    End If
                                Else
                                    If Tr_LedAmt.Contains("=") Then
                                        Dim DrCrAmt() As String = Tr_LedAmt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = DrCrAmt(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Tr_LedAmt
                                    End If
                                End If
                            End If
                            i = i + 1
                        Next
                        Try
                            Dim RootNode7 As XmlNodeList 'List Of All Ledgers
                            ' This list is read after LEDGERENTRIES.LIST under the same row rules.
                            ' If that list had any entry, i is already above 0, so every entry
                            ' here gets a row of its own. An error here stops only this list; rows
                            ' already added stay, and inventory allocations are still read.
                            RootNode7 = RootNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each RootNode07 In RootNode7
                                If (i = 0) Then
                                    Tr_LedName = ""
                                    Tr_LedAmt = ""
                                    Try
                                        Tr_LedName = RootNode07.SelectSingleNode("LEDGERNAME").InnerText
                                        Tr_LedAmt = RootNode07.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Tr_LedName
                                    If Tr_LedAmt.Contains("-") Then
                                        If Tr_LedAmt.Contains("=") Then
                                            Dim DrCrAmt() As String = Tr_LedAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = DrCrAmt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Tr_LedAmt.Replace("-", "")
                                        End If
                                    Else
                                        If Tr_LedAmt.Contains("=") Then
                                            Dim DrCrAmt() As String = Tr_LedAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = DrCrAmt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Tr_LedAmt
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VchDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Voucher_Type
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_Num
                                    Tr_LedName = ""
                                    Tr_LedAmt = ""
                                    Try
                                        Tr_LedName = RootNode07.SelectSingleNode("LEDGERNAME").InnerText
                                        Tr_LedAmt = RootNode07.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Tr_LedName
                                    If Tr_LedAmt.Contains("-") Then
                                        If Tr_LedAmt.Contains("=") Then
                                            Dim DrCrAmt() As String = Tr_LedAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = DrCrAmt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Tr_LedAmt.Replace("-", "")
                                        End If
                                    Else
                                        If Tr_LedAmt.Contains("=") Then
                                            Dim DrCrAmt() As String = Tr_LedAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = DrCrAmt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Tr_LedAmt
                                        End If
                                    End If
                                End If
                                i = i + 1
                            Next
                        Catch ex As Exception

                        End Try
                        Try
                            Dim RootNode8 As XmlNodeList
                            ' Accounting allocations nested under inventory entries are the third
                            ' source. The path is relative to the voucher node, so only
                            ' allocations inside this voucher's ALLINVENTORYENTRIES.LIST are
                            ' matched.
                            RootNode8 = RootNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each RootNode08 In RootNode8
                                If (i = 0) Then
                                    Tr_LedName = ""
                                    Tr_LedAmt = ""
                                    Try
                                        Tr_LedName = RootNode08.SelectSingleNode("LEDGERNAME").InnerText
                                        Tr_LedAmt = RootNode08.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Tr_LedName
                                    If Tr_LedAmt.Contains("-") Then
                                        If Tr_LedAmt.Contains("=") Then
                                            Dim DrCrAmt() As String = Tr_LedAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = DrCrAmt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Tr_LedAmt.Replace("-", "")
                                        End If
                                    Else
                                        If Tr_LedAmt.Contains("=") Then
                                            Dim DrCrAmt() As String = Tr_LedAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = DrCrAmt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Tr_LedAmt
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = VchDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Voucher_Type
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_Num
                                    Tr_LedName = ""
                                    Tr_LedAmt = ""
                                    Try
                                        Tr_LedName = RootNode08.SelectSingleNode("LEDGERNAME").InnerText
                                        Tr_LedAmt = RootNode08.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Tr_LedName
                                    If Tr_LedAmt.Contains("-") Then
                                        If Tr_LedAmt.Contains("=") Then
                                            Dim DrCrAmt() As String = Tr_LedAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = DrCrAmt(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Tr_LedAmt.Replace("-", "")
                                        End If
                                    Else
                                        If Tr_LedAmt.Contains("=") Then
                                            Dim DrCrAmt() As String = Tr_LedAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = DrCrAmt(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Tr_LedAmt
                                        End If
                                    End If
                                End If
                                i = i + 1
                            Next
                        Catch ex As Exception

                        End Try
                    Next
                Catch ex As Exception
                    ' Tr_Led holds the unescaped name. Each failed ledger adds a line break and
                    ' its name, so two failures named A and B give vbCrLf & "A" & vbCrLf & "B",
                    ' listed under the heading of the message below.
                    Unread = Unread & vbCrLf & Tr_Led
                End Try
            Next
            If Unread <> "" Then
                MessageBox.Show("Error in reading the Transactions of:" & Unread, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' Parent and primary group are looked up only when either option is checked. The query
            ' always fetches both; the column for an unchecked option is deleted from the sheet
            ' later.
            If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                Try
                    Dim cnn_tally As New OdbcConnection
                    Dim dt_tally As New System.Data.DataTable
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                        ' is picked to match the bitness of the host process. Both settings point
                        ' at port 9000 on the local machine.
                        If IntPtr.Size = 4 Then
                            cnn_tally = New OdbcConnection(("DSN=TallyODBC_9000;" _
                                        & "PORT=9000;" _
                                        & "DRIVER=Tally ODBC Driver;" _
                                        & "SERVER={(local)}"))

                        ElseIf IntPtr.Size = 8 Then

                            cnn_tally = New OdbcConnection(("DSN=TallyODBC64_9000;" _
                                        & "PORT=9000;" _
                                        & "DRIVER=Tally ODBC Driver;" _
                                        & "SERVER={(local)}"))

                        End If
                    Catch ex As Exception

                    End Try
                    Dim query As String = ""
                    ' One query reads the name, parent and primary group of every ledger. Column 0
                    ' is matched against grid names, and columns 1 and 2 are copied into grid
                    ' columns 6 and 7.
                    query = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"

                    ' If no connection string was set, or the DSN or server is unavailable, Open
                    ' throws. The outer catch then skips the whole lookup without a message, and
                    ' columns 6 and 7 stay empty.
                    cnn_tally.Open()
                    Dim dataadapter As New OdbcDataAdapter(query, cnn_tally)
                    ' Finally closes the connection even when Fill throws. The exception still
                    ' goes on to the outer catch.
                    Try
                        dataadapter.Fill(dt_tally)
                    Finally
                        cnn_tally.Close()
                    End Try
                    ' Every ODBC row is compared with every grid row, so the work grows with
                    ' ledgers times rows. Names match without regard to case, and a ledger on many
                    ' rows fills all of them. Grid names come from InnerText, so entities are
                    ' already decoded and compare as plain text.
                    For Each vRow As DataRow In dt_tally.Rows
                        For i As Integer = 0 To DGV_DisplayExt.RowCount - 1 Step 1
                            If LCase(vRow(0)) = LCase(DGV_DisplayExt.Rows(i).Cells(1).Value) Then
                                DGV_DisplayExt.Rows(i).Cells(6).Value = vRow(1)
                                DGV_DisplayExt.Rows(i).Cells(7).Value = vRow(2)
                            End If
                        Next
                    Next
                Catch ex As Exception

                End Try
            End If
            ' Amount cells are cut down to digits and decimal points, so " 1,250.50" becomes
            ' "1250.50". Minus signs, thousands separators, spaces and currency signs are all
            ' removed. A value with two points, such as 1.2.3, keeps both of them.
            Try
                For i As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                    If DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing Then
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                        Dim amountText As String = DGV_DisplayExt.Rows(i).Cells(4).Value
                        If (amountText <> Nothing) Then
                            ' For Each walks the string amountText referred to when the loop
                            ' began. Reassigning amountText inside the loop does not change what
                            ' is visited, and each Replace removes every copy of that character at
                            ' once.
                            For Each c As Char In amountText
                                If Char.IsDigit(c) = False Then
                                    If c <> "." Then
                                        amountText = amountText.Replace(c, String.Empty)
                                    End If
                                End If
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(4).Value = amountText
                    End If
                    If DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim amountText As String = DGV_DisplayExt.Rows(i).Cells(5).Value
                        If (amountText <> Nothing) Then
                            For Each c As Char In amountText
                                If Char.IsDigit(c) = False Then
                                    If c <> "." Then
                                        amountText = amountText.Replace(c, String.Empty)
                                    End If
                                End If
                            Next
                        End If
                        DGV_DisplayExt.Rows(i).Cells(5).Value = amountText
                    End If
                Next
            Catch ex As Exception

            End Try
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' An empty grid still gets a sheet of its own, with No Records Found in bold in A1.
            ' The method ends there, without the header row, the formatting steps or removal of
            ' the fallback XML file.
            If (DGV_DisplayExt.RowCount = 0) Then
                EndProgressBar()
                ' Worksheets.Add with the After argument set to the active sheet inserts the new
                ' sheet straight after it and makes it active. Every later ActiveSheet call works
                ' on this new sheet.
                Dim dftwb = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim CompDt As String = GFName
                Try
                    ' The sheet is named "Vch_" followed by the value ListOfSheetNames returns for
                    ' GFName. If Excel rejects that name, for example because it is over 31
                    ' characters or already in use, the error is ignored and the default name
                    ' stays.
                    SheetFileName = ListOfSheetNames(CompDt)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.formulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Exit Sub
            End If
            Tr_Bal = "No"
            ' The sheet is created and named the same way as in the empty case above, but this
            ' time the grid has rows to write to it.
            Dim dftwb1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim CompDt1 As String = GFName
            Try
                SheetFileName = ListOfSheetNames(CompDt1)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            Dim j As Int16 = 0

            ' Row 1 gets the header text of each grid column. Excel columns start at 1 and grid
            ' columns at 0, hence j + 1. The data is pasted from A2 in the same column order, so
            ' the headers and the data must stay aligned.
            For j = 0 To DGV_DisplayExt.Columns.Count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = (DGV_DisplayExt.Columns(j).HeaderText.ToString)
            Next

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.Font.Bold = True
            ' Copying without header text and pasting at A2 keeps the headers written above in row
            ' 1. The grid's clipboard text is tab-separated, so Excel splits each line into
            ' columns on paste. The user's previous clipboard contents are replaced.
            DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_DisplayExt.SelectAll()
            Dim dataObj As DataObject = DGV_DisplayExt.GetClipboardContent()
            Dim Trans As String = (TryCast(dataObj.GetData(DataFormats.UnicodeText), String))
            Clipboard.SetText(Trans, TextDataFormat.UnicodeText)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Paste()

            releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' The whole used range is first set to top and left alignment. Later steps override
            ' this for the header row and for columns A and D to H.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Selecting row 2 before FreezePanes freezes everything above it, so the header row
            ' stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' After AutoFit, each used column is capped at width 80. Wider columns are narrowed
            ' and set to wrap, so long text grows taller instead of wider.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next
            Try
                ' Column alignment is set as follows: A, the date, goes right, overriding the left
                ' setting above; D, E and F go right; G and H go left. Application.Cells refers to
                ' the active sheet, which is the new one.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 7).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 8).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Catch ex As Exception

            End Try
            Try
                ' E and F hold the two amount columns. The built-in Comma style gives them a
                ' thousands-separated number format.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                ' H is deleted before G on purpose. Deleting G first would shift the primary group
                ' column from H into G, and the second delete would then remove the wrong column.
                ' With both options off, both columns go; with both on, all eight columns stay.
                If (Not (Chk_PrimaryGroup.Checked) = True) Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete()
                End If
            Catch ex As Exception

            End Try
            Try
                If (Not (Chk_Parent.Checked) = True) Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete()
                End If
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
            EndProgressBar()
            Try
                ' This removes the file that GetNewXMLFile wrote for a reply that failed to parse.
                ' The path is the same one used by the fallback load in the ledger loop.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            FreezeHeaderRow()
            Try
                EmpCol()
                HormoniseColName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' AutoFilter with no arguments switches filtering on or off for the block around A1.
            ' The sheet is new, so here it turns filtering on under the header row.
            Globals.ThisAddIn.Application.Selection.AutoFilter()

        Catch ex As Exception
            ' Errors not handled further in, such as ones from clipboard or sheet work, end here
            ' with their message. Anything already written to the sheet stays.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' This runs after a normal finish and after the outer catch. Paths that leave through Exit
        ' Sub have already closed the progress bar themselves.
        EndProgressBar()
    End Sub
#End Region

End Class
