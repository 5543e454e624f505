' Builds an Excel worksheet of the Payment vouchers for each ledger ticked in Chk_ListOfLedgers,
' with one row per ledger entry. For each ticked ledger it escapes the name, places it in an XML
' export request through GlobalVariable1, then repairs and cleans the response text and reads each
' VOUCHER node into the unbound grid DGV_DisplayExt. When the parent or primary-group box is
' ticked, one ODBC query fills two more grid columns by matching ledger names. The grid then goes
' through the clipboard into a new sheet placed after the active one, which is formatted and loses
' any lookup columns the user left unticked. Ledgers whose response cannot be read are collected
' and named in one message after the loop.
Imports System.Windows.Forms
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Net.Dns
Imports Microsoft.VisualBasic
Imports WINCER_PF
Imports System.Xml
Imports Microsoft.Office.Tools.Excel
Imports System.Runtime.InteropServices
Imports System.Data
Imports System.Data.Odbc
Imports System.Drawing.Rectangle
Imports System.Drawing
Imports System.Drawing.Drawing2D

Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Imaging
Imports WinForms = System.Windows.Forms
Imports System.Threading.Thread
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Management
Imports System.Reflection.Assembly
Imports System.Xml.XPath
Imports Microsoft.Win32
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form


    Private Sub ListOfLedgersDetails4VouchersWithPayments()
        ' Screen redraw and Excel prompts are turned off while the sheet is built, so the many
        ' Select calls below do not flicker and Delete and Add raise no dialogs. The
        ' connection-error path sets ScreenUpdating back before it leaves.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' This runs before the loop reads CheckedItems, so the ledgers it ticks are the ones
            ' fetched. If it throws, the error is ignored and the ticks as they stand are used.
            GlobalVariable1.SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception
        End Try


        ' Rows are later added one by one with Rows.Add. That needs an unbound grid, so the old
        ' rows are cleared and any DataSource is dropped before the first ledger is read.
        DGV_DisplayExt.Rows.Clear()
        DGV_DisplayExt.DataSource = Nothing

        Try
            GlobalVariable1.StartProgressBar1()
            ' Unread collects the names of ledgers whose response could not be read. Each is added
            ' on a new line, so one message after the loop can list them all.
            Dim response As String = Nothing
            Dim Unread As String = ""

            ' Each pass of the loop builds a fresh request, which the response call then reads.
            GlobalVariable1.RequestXML = Nothing
            ' Each ticked item's ToString is taken as the ledger name. Ledgers are fetched one at
            ' a time, in the order the list shows them.
            For Each itemid As Object In Chk_ListOfLedgers.CheckedItems
                Ledger = itemid.ToString

                ' Tr_Led keeps the name as the user sees it, before any escaping. The error list
                ' and the message after the loop therefore show readable names, not entity text.
                Tr_Led = Ledger
                ' Each check below runs in turn, so every listed character found is replaced.
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")

                    Catch ex As Exception

                    End Try
                End If
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                ' Double quotes are removed, not escaped, because the name is later placed between
                ' literal quote characters inside CHILDOF. For example, the name He said "Hi" is
                ' sent as He said Hi. Apostrophes are left as they are.
                If Ledger.Contains(Chr(34)) Then
                    Try
                        Ledger = Ledger.Replace(Chr(34), "")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Â") Then
                    Try
                        ' Accented characters are sent as numeric character references, e.g. Â
                        ' as &#194;. The response check below looks for the same reference, so
                        ' the two tables must stay in step.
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
                ' The lower-case letters have their own references, separate from the upper-case
                ' ones above, so each case needs its own entry here and in the response check
                ' below.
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
                    ' Both options build the same envelope text. A change to the request has to be
                    ' made in both branches to keep them alike.
                    If Rb_TallyGateway.Checked Then
                        ' The ledger name goes into CHILDOF as element content between quote
                        ' characters, which is why it was escaped and stripped of quotes above.
                        ' The period runs from 1 April of gReMinVal to 31 March of gReMaxVal in
                        ' dd/mm/yyyy form. For example, 2022 and 2023 give "01/04/2022" to
                        ' "31/03/2023". The collection defined in TDLMESSAGE has the same NAME as
                        ' the ID in the HEADER, so the request names the collection it defines.
                        GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                                          "<HEADER>" & _
                                                "<VERSION>1" & "</VERSION>" & _
                                                "<TALLYREQUEST>Export" & "</TALLYREQUEST>" & _
                                                "<TYPE>Collection" & "</TYPE>" & _
                                                "<ID>Vouchers of Party" & "</ID>" & _
                                          "</HEADER>" & _
                                          "<BODY>" & _
                                                 "<DESC>" & _
                                                      "<STATICVARIABLES>" & _
                                                            "<EXPLODEFLAG>Yes" & "</EXPLODEFLAG>" & _
                                                           "<SVEXPORTFORMAT>" & "$$SysName:XML" & "</SVEXPORTFORMAT>" & _
                                                           "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & GlobalVariable1.gReMinVal & Chr(34) & "</SVFROMDATE>" & _
                                                           "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & GlobalVariable1.gReMaxVal & Chr(34) & "</SVTODATE>" & _
                                                       "</STATICVARIABLES>" & _
                                                      "<TDL>" & _
                                                           "<TDLMESSAGE>" & _
                                                              "<COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & ">" & _
                                                                "<TYPE>" & "VOUCHERS:LEDGER" & "</TYPE>" & _
                                                                "<CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF>" & _
                                                                "<FETCH>" & "ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY" & "</FETCH>" & _
                                                              "</COLLECTION>" & _
                                                           "</TDLMESSAGE>" & _
                                                     "</TDL>" & _
                                                "</DESC>" & _
                                          "</BODY>" & _
                                    "</ENVELOPE>"
                    ElseIf Rb_Custom.Checked Then

                        ' This text is identical to the branch above, date range and FETCH list
                        ' included.
                        GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                                         "<HEADER>" & _
                                               "<VERSION>1" & "</VERSION>" & _
                                               "<TALLYREQUEST>Export" & "</TALLYREQUEST>" & _
                                               "<TYPE>Collection" & "</TYPE>" & _
                                               "<ID>Vouchers of Party" & "</ID>" & _
                                         "</HEADER>" & _
                                         "<BODY>" & _
                                                "<DESC>" & _
                                                     "<STATICVARIABLES>" & _
                                                           "<EXPLODEFLAG>Yes" & "</EXPLODEFLAG>" & _
                                                          "<SVEXPORTFORMAT>" & "$$SysName:XML" & "</SVEXPORTFORMAT>" & _
                                                          "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & GlobalVariable1.gReMinVal & Chr(34) & "</SVFROMDATE>" & _
                                                          "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & GlobalVariable1.gReMaxVal & Chr(34) & "</SVTODATE>" & _
                                                      "</STATICVARIABLES>" & _
                                                     "<TDL>" & _
                                                          "<TDLMESSAGE>" & _
                                                             "<COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & ">" & _
                                                               "<TYPE>" & "VOUCHERS:LEDGER" & "</TYPE>" & _
                                                               "<CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF>" & _
                                                               "<FETCH>" & "ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY" & "</FETCH>" & _
                                                             "</COLLECTION>" & _
                                                          "</TDLMESSAGE>" & _
                                                    "</TDL>" & _
                                               "</DESC>" & _
                                         "</BODY>" & _
                                   "</ENVELOPE>"
                    End If
                    response = Nothing
                    ' The call takes no arguments and is made right after RequestXML is set, so
                    ' the request for this ledger has to be in place first. Any exception from
                    ' building the request or from this call reaches the handler below, which ends
                    ' the whole method, not only this ledger.
                    response = GlobalVariable1.Response_TallyRequest()
                    Try
                        ' Ledger still holds the escaped form here, so the test looks for the
                        ' numeric reference, not the character. When it matches, every "?" and
                        ' every U+FFFD in the whole response becomes that one accented
                        ' character, not only those inside this ledger's name. A name without
                        ' one leaves the response as it came.
                        If Ledger.Contains("&#194;") Then

                            Try
                                ' If the response is Nothing, Replace throws, the empty Catch lets
                                ' the run go on, and the Nothing check after the progress bar then
                                ' skips this ledger.
                                response = response.Replace("?", "Â")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then

                            Try
                                response = response.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#202;") Then

                            Try
                                response = response.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then

                            Try
                                response = response.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then

                            Try
                                response = response.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then

                            Try
                                response = response.Replace("?", "Î")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then

                            Try
                                response = response.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then

                            Try
                                response = response.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then

                            Try
                                response = response.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then

                            Try
                                response = response.Replace("?", "Û")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then

                            Try
                                response = response.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then

                            Try
                                response = response.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then

                            Try
                                response = response.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then

                            ' The lower-case branches start here. They are reached only when none
                            ' of the upper-case references above is found in the escaped name.
                            Try
                                response = response.Replace("?", "â")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then

                            Try
                                response = response.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then

                            Try
                                response = response.Replace("?", "ê")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then

                            Try
                                response = response.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then

                            Try
                                response = response.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then

                            Try
                                response = response.Replace("?", "î")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then

                            Try
                                response = response.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then

                            Try
                                response = response.Replace("?", "ô")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then

                            Try
                                response = response.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then

                            Try
                                response = response.Replace("?", "û")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then

                            Try
                                response = response.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then

                            Try
                                response = response.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then

                            Try
                                response = response.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try

                            Try
                                response = response.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' On a connection failure, the progress bar is closed and the message is
                    ' shown. Screen updating is turned back on before the method exits, so ledgers
                    ' after this one are not fetched and no sheet is built.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
                ' The progress bar is closed after each ledger's request. The status text shown
                ' next then tells the user which ledger is being read.
                GlobalVariable1.EndProgressBar()
                ' Ledger is shown in its escaped form here, e.g. "&amp;" for "&".
                processThread.Show("Extracting " & Ledger & " Transactions" & "...Please wait...")
                ' For a String, "= Nothing" is also true for "", so an empty response skips
                ' this ledger and the run goes on with the next one.
                If response = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Continue For
                End If
                Try
                    Dim input As String = response
                    ' Removes encoded line breaks and &quot; entities before parsing.
                    ' Multi-line narrations therefore come out on one line, and quotes inside
                    ' values disappear. All replacements are empty, so the order of the
                    ' alternatives does not change the result.
                    Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    Dim replacement As String = ""
                    ' The pattern and options are the same for every ledger, so the result depends
                    ' only on the response text. If the Replace fails, response keeps the text it
                    ' had before.
                    Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)
                    response = result.ToString
                Catch ex As Exception
                End Try
                Try
                    ' Character 5 is a control character that XML 1.0 does not allow in a
                    ' document. Turning each one into a space lets XmlDocument load the text
                    ' instead of failing.
                    response = response.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try
                Try
                    ' The document is rebuilt for each ledger. Any error from here down to the end
                    ' of the voucher loop marks this ledger as unread, and the run goes on with
                    ' the next ticked ledger.
                    Dim xmlfile As New XmlDocument
                    Try

                        ' If the string cannot be parsed, the response goes to GetNewXMLFile
                        ' and the document is loaded from test_Db.XML under pfFolderPath
                        ' instead. A failure in this second load reaches the handler around
                        ' the voucher loop, so every voucher of this ledger is skipped, and one
                        ' message after the loop names it.
                        xmlfile.Load(New StringReader(response))
                    Catch ex As Exception
                        GetNewXMLFile(response)
                        xmlfile.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    Dim voucherNodes As XmlNodeList
                    ' The path is absolute from the root. A response with a different structure
                    ' gives an empty list, which adds no rows and raises no error. A document
                    ' without a root element throws, and the ledger is listed as unread.
                    voucherNodes = xmlfile.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each xmlndOuter As XmlNode In voucherNodes
                        ' VNum holds the DATE text, LedNo holds the voucher number, and Vchdt
                        ' holds the parsed date. They are reset for every voucher, so a value read
                        ' for one voucher is never left over for the next.
                        Dim VNum, VType, LedNo, Vchdt As String
                        Dim FormatDate As String = Nothing
                        ' IsOptnal starts at "NO", so a voucher without an ISOPTIONAL node keeps
                        ' its number without the optional prefix.
                        Dim IsOptnal As String = "NO"
                        VNum = ""
                        VType = ""
                        LedNo = ""
                        Vchdt = Nothing
                        Try
                            VNum = xmlndOuter.SelectSingleNode("DATE").InnerText
                            VType = xmlndOuter.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' The test is case-sensitive and exact. Only a VOUCHERTYPENAME of
                                ' "Payment" goes on to give rows, and every other voucher type is
                                ' skipped before any row is added.
                                If VType = "Payment" Then
                                Else
                                    Continue For
                                End If
                            Catch ex1 As Exception

                            End Try

                            LedNo = xmlndOuter.SelectSingleNode("VOUCHERNUMBER").InnerText
                            ' When ISOPTIONAL reads "Yes" in any letter case, the voucher number
                            ' is shown with an "(Optional) " prefix. For example, number 12
                            ' becomes "(Optional) 12". If VOUCHERNUMBER or ISOPTIONAL is missing,
                            ' the Catch below leaves the values read so far.
                            IsOptnal = xmlndOuter.SelectSingleNode("ISOPTIONAL").InnerText
                            If LCase(IsOptnal) = LCase("Yes") Then
                                LedNo = "(Optional) " & LedNo
                            End If
                        Catch
                        End Try
                        Try
                            ' DATE is read as yyyymmdd. For example, "20230415" gives day "15",
                            ' month "04" and year "2023". CDate then gets "15/04/2023", and
                            ' FormatDate becomes "15 " plus getMonthName("04") plus " 2023". A
                            ' DATE shorter than eight characters leaves FormatDate as Nothing and
                            ' the Date cell empty.
                            If VNum IsNot Nothing AndAlso VNum.Length >= 8 Then
                                Vchdt = CDate(VNum.Substring(6, 2) & "/" & VNum.Substring(4, 2) & "/" & VNum.Substring(0, 4))
                                FormatDate = VNum.Substring(6, 2) & " " & getMonthName(VNum.Substring(4, 2)) & " " & VNum.Substring(0, 4)
                            End If

                        Catch ex As Exception
                            ' The label is rebuilt here so it does not depend on CDate
                            ' accepting the date under the current culture. The test above
                            ' ensures VNum holds at least eight characters here.
                            FormatDate = VNum.Substring(6, 2) & " " & getMonthName(VNum.Substring(4, 2)) & " " & VNum.Substring(0, 4)
                        End Try
                        Try
                            DGV_DisplayExt.Refresh()
                            ' Setting eight columns makes sure Rows.Add has columns to fill. Once
                            ' the grid has eight columns, setting the same count again changes
                            ' nothing.
                            DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception
                        End Try
                        ' Each Payment voucher first gets one row with its date label, type and
                        ' number. Its first ledger entry from any of the three lists below fills
                        ' the name and amount cells of this same row.
                        DGV_DisplayExt.Rows.Add()

                        ' Grid layout: cell 0 date label, 1 ledger name, 2 voucher type, 3 voucher
                        ' number, 4 amounts containing "-", 5 other amounts, 6 parent, 7 primary
                        ' group. The sheet columns A to H follow this order.
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = FormatDate
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VType
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = LedNo
                        ' The path is relative to the voucher node, so only this voucher's own
                        ' LEDGERENTRIES.LIST children are read, in document order.
                        Dim xmlndList As XmlNodeList = xmlndOuter.SelectNodes("LEDGERENTRIES.LIST")
                        Dim LedgNum As Integer
                        ' LedgNum counts entries across all three lists of a voucher. The first
                        ' list that has an entry fills the row added above. For example, no
                        ' LEDGERENTRIES and two ALLLEDGERENTRIES give two rows: the first reuses
                        ' the voucher row and the second is added.
                        LedgNum = 0
                        For Each xmlndInner As XmlNode In xmlndList
                            Dim LedgName, LedgAmt As String
                            If LedgNum = 0 Then
                                LedgName = ""
                                LedgAmt = ""

                                Try
                                    LedgName = xmlndInner.SelectSingleNode("LEDGERNAME").InnerText
                                    ' If LEDGERNAME is missing, both values stay empty. If only
                                    ' AMOUNT is missing, the name is kept, and the empty amount
                                    ' goes to cell 5 because it holds neither "-" nor "=".
                                    LedgAmt = xmlndInner.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgName
                                ' The sign decides the column. "-2500.00" has its minus removed
                                ' and goes to cell 4 as "2500.00", while "2500.00" goes to cell 5
                                ' unchanged.
                                If LedgAmt.Contains("-") Then
                                    If LedgAmt.Contains("=") Then
                                        ' When the amount holds "=", only the text between the
                                        ' first and second "=" is kept, and the currency prefix is
                                        ' stripped from it. For example, "abc=-₹ 500.00" keeps "-₹
                                        ' 500.00", which becomes "500.00". The digit filter after
                                        ' the loops removes anything still left.
                                        Dim spliter As String() = LedgAmt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = spliter(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgAmt.Replace("-", "")
                                    End If
                                Else
                                    If LedgAmt.Contains("=") Then
                                        Dim spliter As String() = LedgAmt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = spliter(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgAmt
                                    End If
                                End If
                            Else
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 8
                                Catch ex As Exception
                                End Try

                                ' Each further entry gets its own row that repeats the voucher's
                                ' date, type and number. Every row is therefore complete on its
                                ' own once it is pasted and filtered in the sheet.
                                DGV_DisplayExt.Rows.Add()

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = FormatDate
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = LedNo
                                LedgName = ""
                                LedgAmt = ""

                                Try
                                    LedgName = xmlndInner.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgAmt = xmlndInner.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgName
                                If LedgAmt.Contains("-") Then
                                    If LedgAmt.Contains("=") Then
                                        Dim spliter As String() = LedgAmt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = spliter(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgAmt.Replace("-", "")
                                    End If
                                Else
                                    If LedgAmt.Contains("=") Then
                                        Dim spliter As String() = LedgAmt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = spliter(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgAmt
                                    End If
                                End If
                            End If
                            LedgNum = LedgNum + 1
                        Next
                        Try
                            ' The handling matches LEDGERENTRIES.LIST above. Because LedgNum
                            ' carries over, this list fills the voucher row only when the earlier
                            ' list had no entries.
                            Dim xmlndList1 As XmlNodeList = xmlndOuter.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each xmlndInner1 As XmlNode In xmlndList1
                                Dim LedgName1, LedgAmt1 As String
                                If LedgNum = 0 Then
                                    LedgName1 = ""
                                    LedgAmt1 = ""
                                    Try
                                        LedgName1 = xmlndInner1.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgAmt1 = xmlndInner1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgName1
                                    If LedgAmt1.Contains("-") Then
                                        If LedgAmt1.Contains("=") Then
                                            Dim spliter As String() = LedgAmt1.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = spliter(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgAmt1.Replace("-", "")
                                        End If
                                    Else
                                        If LedgAmt1.Contains("=") Then
                                            Dim spliter As String() = LedgAmt1.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = spliter(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgAmt1
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = FormatDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = LedNo
                                    LedgName1 = ""
                                    LedgAmt1 = ""
                                    Try
                                        LedgName1 = xmlndInner1.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgAmt1 = xmlndInner1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgName1
                                    If LedgAmt1.Contains("-") Then
                                        If LedgAmt1.Contains("=") Then
                                            Dim spliter As String() = LedgAmt1.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = spliter(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgAmt1.Replace("-", "")
                                        End If
                                    Else
                                        If LedgAmt1.Contains("=") Then
                                            Dim spliter As String() = LedgAmt1.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = spliter(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgAmt1
                                        End If
                                    End If
                                End If
                                LedgNum = LedgNum + 1
                            Next
                        Catch ex As Exception

                        End Try
                        Try
                            ' This selects every ACCOUNTINGALLOCATIONS.LIST under every
                            ' ALLINVENTORYENTRIES.LIST of the voucher, in document order, so
                            ' inventory vouchers also give one row per allocation.
                            Dim xmlndList2 As XmlNodeList = xmlndOuter.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each xmlndInner As XmlNode In xmlndList2
                                Dim LedgName2, LedgAmt2 As String
                                If LedgNum = 0 Then
                                    LedgName2 = ""
                                    LedgAmt2 = ""
                                    Try
                                        LedgName2 = xmlndInner.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgAmt2 = xmlndInner.SelectSingleNode("AMOUNT").InnerText
                                    Catch
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgName2
                                    If LedgAmt2.Contains("-") Then
                                        If LedgAmt2.Contains("=") Then
                                            Dim spliter As String() = LedgAmt2.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = spliter(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgAmt2.Replace("-", "")
                                        End If
                                    Else
                                        If LedgAmt2.Contains("=") Then
                                            Dim spliter As String() = LedgAmt2.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = spliter(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgAmt2
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = FormatDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = LedNo
                                    LedgName2 = ""
                                    LedgAmt2 = ""
                                    Try
                                        LedgName2 = xmlndInner.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgAmt2 = xmlndInner.SelectSingleNode("AMOUNT").InnerText
                                    Catch
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgName2
                                    If LedgAmt2.Contains("-") Then
                                        If LedgAmt2.Contains("=") Then
                                            Dim spliter As String() = LedgAmt2.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = spliter(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgAmt2.Replace("-", "")
                                        End If
                                    Else
                                        If LedgAmt2.Contains("=") Then
                                            Dim spliter As String() = LedgAmt2.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = spliter(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgAmt2
                                        End If
                                    End If
                                End If
                                LedgNum = LedgNum + 1
                            Next
                        Catch ex As Exception

                        End Try

                    Next
                Catch ex As Exception
                    ' Tr_Led is the unescaped name, so the message shows the ledger as it appears
                    ' in the list. A ledger that fails after some of its vouchers were read keeps
                    ' the rows already added.
                    Unread = Unread & vbCrLf & Tr_Led
                End Try
            Next
            If Unread <> "" Then
                MessageBox.Show("Error in reading the Transactions of:" & Unread, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' The lookup runs once, after all ledgers are read, and fills cells 6 and 7 for both
            ' boxes. The sheet formatting later deletes the column the user left unticked.
            If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then

                Try
                    Dim conAR As New OdbcConnection
                    Dim DTAR As New DataTable
                    Try
                        ' The pointer size shows whether the process runs as 32-bit (4 bytes) or
                        ' 64-bit (8 bytes). Each case uses the data source name that belongs to
                        ' that bitness.
                        If IntPtr.Size = 4 Then
                            conAR = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            conAR = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try
                    Dim selectfrmAR = ""
                    selectfrmAR = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"

                    ' Open is outside the inner Try. If the connection cannot be opened, the outer
                    ' handler ends the lookup, cells 6 and 7 stay empty, and the sheet is still
                    ' built. Finally closes the connection even when Fill fails.
                    conAR.Open()
                    Try
                        Dim odbcDApAR As New OdbcDataAdapter(selectfrmAR, conAR)
                        odbcDApAR.Fill(DTAR)
                    Finally
                        conAR.Close()
                    End Try
                    For Each row As DataRow In DTAR.Rows
                        ' Every returned ledger is compared with every grid row in column 1,
                        ' ignoring case. A match copies $Parent into cell 6 and $_PrimaryGroup
                        ' into cell 7. If names repeat, later rows of the query result overwrite
                        ' earlier matches.
                        For ctrrow = 0 To DGV_DisplayExt.RowCount - 1

                            If (LCase(row(0)) = LCase(DGV_DisplayExt.Rows(ctrrow).Cells(1).Value)) Then


                                DGV_DisplayExt.Rows(ctrrow).Cells(6).Value = row(1)
                                DGV_DisplayExt.Rows(ctrrow).Cells(7).Value = row(2)

                            End If

                        Next
                    Next
                Catch ex As Exception

                End Try
            End If

            Try
                ' Cell 4 loses its minus signs, and then both amount cells keep only digits and
                ' "." characters. For example, " 1,234.50" becomes "1234.50". The pasted values
                ' can then be read as plain numbers for the Comma style set later.
                For row = 0 To DGV_DisplayExt.Rows.Count - 1
                    If DGV_DisplayExt.Rows(row).Cells(4).Value IsNot Nothing Then
                        DGV_DisplayExt.Rows(row).Cells(4).Value = DGV_DisplayExt.Rows(row).Cells(4).Value.ToString().Replace("-", "")
                        Dim deb As String = DGV_DisplayExt.Rows(row).Cells(4).Value
                        If (deb <> Nothing) Then
                            For Each c As Char In deb
                                Select Case c
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        ' Ignore 
                                    Case Else
                                        ' Replace removes every occurrence of the character at
                                        ' once. The For Each goes on over the original text, so
                                        ' later repeats of the same character change nothing more.
                                        deb = deb.Replace(c, String.Empty)
                                End Select
                            Next c

                        End If
                        DGV_DisplayExt.Rows(row).Cells(4).Value = deb
                    End If
                    If DGV_DisplayExt.Rows(row).Cells(5).Value IsNot Nothing Then
                        Dim cre As String = DGV_DisplayExt.Rows(row).Cells(5).Value
                        If (cre <> Nothing) Then
                            For Each c As Char In cre
                                Select Case c
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        ' Ignore 
                                    Case Else
                                        cre = cre.Replace(c, String.Empty)
                                End Select
                            Next c
                        End If
                        DGV_DisplayExt.Rows(row).Cells(5).Value = cre
                    End If

                Next
            Catch ex As Exception
            End Try
            ' Right alignment applies to the amount columns in the grid. The sheet gets its own
            ' alignment further down.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' When no Payment rows were found, a sheet named like a normal result holds only a
            ' bold "No Records Found". The method then exits before the paste, the formatting and
            ' the file clean-up.
            If DGV_DisplayExt.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                ' The first argument of Worksheets.Add is skipped, so the new sheet goes after the
                ' active sheet and becomes the active sheet that the following lines rename and
                ' write to.
                Dim xlValue = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim ShtName = GlobalVariable1.GFName
                Try
                    ' The sheet name is "Vch_" plus the name that ListOfSheetNames gives for
                    ' GFName. If that lookup or the rename fails, the sheet keeps the name Excel
                    ' gave it.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(ShtName)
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
            Dim xlValue1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim ShtName1 = GlobalVariable1.GFName
            Try
                SheetFileName = GlobalVariable1.ListOfSheetNames(ShtName1)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            ' The header row is written cell by cell from the grid's column headers, because the
            ' clipboard copy below leaves out header text. Grid column 0 lands in sheet column A.
            For COLUMN_CTR = 0 To DGV_DisplayExt.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, COLUMN_CTR + 1) = DGV_DisplayExt.Columns(COLUMN_CTR).HeaderText.ToString
            Next

            Dim xlWorkSheet = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' All grid cells are copied as tab-separated Unicode text and pasted at A2. Excel
                ' splits the tabs into columns, so the rows line up under the headers. This
                ' replaces whatever the user had on the clipboard.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                'Copy to clipboard
                Dim dataObj2 As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataObj2, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            ' From here on the sheet is reached again through ActiveSheet, not through the
            ' released reference.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            'start format
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before FreezePanes keeps row 1, the header, in view while the rows
            ' below scroll.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' After AutoFit, any column wider than 80 is set to 80 and wraps its text, so long
            ' narrations or names grow taller instead of wider.
            For h = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, h + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, h + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, h + 1).select()
            Next
            Try

                ' Column A is set to right alignment here, after the left alignment above, and
                ' this later setting is the one that stays. Columns D to F, which hold the voucher
                ' number and the two amounts, are aligned right. G and H, the lookup columns, are
                ' aligned left.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 7).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 8).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' E and F are the two amount columns, grid cells 4 and 5. This runs before any
                ' lookup column is deleted, so the letters still match.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                ' H is removed before G. If G went first, the primary-group column would move into
                ' G, and the H delete would then hit an empty column.
                If Chk_PrimaryGroup.Checked = False Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete
                End If
            Catch ex As Exception

            End Try
            Try
                If Chk_Parent.Checked = False Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete
                End If
            Catch ex As Exception
            End Try
            'end format
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            GlobalVariable1.EndProgressBar()
            Try
                ' The fallback copy of the response that the parse step may have loaded is removed
                ' once the sheet is built.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            GlobalVariable1.FreezeHeaderRow()
            Try
                ' HormoniseColName shares this Try with EmpCol, so it is skipped when EmpCol
                ' throws.
                EmpCol()
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' AutoFilter on A1 puts filter buttons on the header row over the pasted block.
            Globals.ThisAddIn.Application.Selection.AutoFilter()


        Catch ex As Exception
        End Try
        ' The progress bar is closed here as well, so it is also closed when the main Try ends
        ' early on an unexpected error.
        GlobalVariable1.EndProgressBar()
    End Sub

End Class
