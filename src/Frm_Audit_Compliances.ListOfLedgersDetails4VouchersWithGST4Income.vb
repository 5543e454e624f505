' Builds an Excel worksheet that lists the vouchers of each ledger in
' Ary_LedgersUnderIncomeVouchers, keeping only vouchers that also touch a ledger whose name
' contains "gst". For each ledger, the name is escaped into a request XML and sent through
' Response_TallyRequest. The reply is then cleaned, parsed and written into DGV_DisplayExt as one
' row per ledger entry. After all ledgers are read, parent and primary group names can be filled
' in from an ODBC query, and the amount text is cut down to digits and dots. The grid is then
' copied through the clipboard onto a new sheet placed after the active one.
' ListOfLedgersDetails4VouchersWithGST runs the same routine over the expense ledgers by swapping
' that shared list in for the call and back afterwards.
Imports System.Collections.Generic
Imports System.Data

Imports T_CAAT.GlobalVariable
Imports System.IO
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Deployment.Application
Imports System.Xml
Imports Microsoft.Win32.TaskScheduler
Imports System.Math
Imports System.Net.Mail
Imports iTextSharp.text
Imports System.Text.Json
Imports Newtonsoft.Json.Linq
Imports System.Linq
Imports Newtonsoft.Json

Imports System.Data.SqlClient
Imports System.Management
Imports Mixpanel
Imports WINEXCEL = Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in three phases inside one Try. First it fetches and parses vouchers ledger by ledger
    ''' into DGV_DisplayExt. Then it can add group columns from ODBC. Last, it exports the grid to a
    ''' new sheet. Grid cells 0 to 7 hold date, ledger name, voucher type, voucher number, amount
    ''' with a minus sign, other amount, parent and primary group, and they become sheet columns A
    ''' to H. A failed request stops the whole run, but a failed parse only drops the rest of that
    ''' ledger, which is reported once at the end.
    ''' </summary>
    Private Sub ListOfLedgersDetails4VouchersWithGST4Income()
        ' Excel repainting and prompts are turned off because the sheet is built through many
        ' separate automation calls further down.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Rows from an earlier run are cleared here because the whole grid is later copied to the
        ' sheet, and leftover rows would be pasted along with the new ones.
        DGV_DisplayExt.Rows.Clear()
        DGV_DisplayExt.DataSource = Nothing
        Dim strRes As String
        Try
            StartProgressBar1()
            strRes = Nothing
            ' RequestXML is rebuilt for every ledger just before Response_TallyRequest is called,
            ' and that call takes no arguments.
            GlobalVariable1.RequestXML = Nothing


            ' Collects the names of ledgers whose response could not be parsed, using the
            ' unescaped Tr_Led form, so that all of them are shown in one message after the loop
            ' instead of one message per failure.
            Dim Failed_Ledgers As New List(Of String)
            ' Each ledger gets its own request and response. Ledger and Tr_Led are not local
            ' variables. Tr_Led keeps the name as listed for error messages, while Ledger is
            ' escaped below and then used in the request, the progress message and the response
            ' fix-up.
            For Each item In Ary_LedgersUnderIncomeVouchers
                Ledger = item.ToString
                Tr_Led = Ledger
                ' Each check below runs in turn, so every listed character found in the name is
                ' rewritten. "&" must become "&amp;" because the name is placed inside the request
                ' XML.
                If Ledger.Contains("&") Then
                    Try
                        ' This step must run before every other replacement. If it ran later, the
                        ' "&" at the start of entities added below, such as "&lt;" or "&#194;",
                        ' would be escaped again to "&amp;lt;".
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' For example, "A<B>" becomes "A&lt;B&gt;". Because the ampersand step has already
                ' run, the new entities are left as they are.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                If Ledger.Contains(Chr(34)) Then
                    Try
                        ' Double quotes are removed rather than escaped, because the name is
                        ' wrapped in literal quote characters inside CHILDOF. A name like 'Ab"c'
                        ' is therefore sent as 'Abc'.
                        Ledger = Ledger.Replace(Chr(34), "")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Â") Then
                    ' Each accented letter becomes its decimal character reference. For example,
                    ' "Â" is code point 194 and becomes "&#194;". The matching branch after the
                    ' request relies on finding this same entity text in Ledger.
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
                ' Code point 7824 is above 255, so this letter's reference has five digits. The
                ' response branch for it searches for the same "&#7824;" text.
                If Ledger.Contains("Ẑ") Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception
                    End Try

                End If
                ' Lowercase letters follow the same pattern as the uppercase ones. Because every
                ' check runs, one name can end up with several different references.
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
                    ' Both branches build the same envelope. The voucher collection is limited to
                    ' ledger Ledger through CHILDOF and to a date range from 1 April of gReMinVal
                    ' to 31 March of gReMaxVal. For example, 2022 and 2023 give "01/04/2022" to
                    ' "31/03/2023", each written inside literal double quotes. If neither option
                    ' is checked, no new request is built and RequestXML keeps what it held
                    ' before.
                    If Rb_TallyGateway.Checked = True Then
                        GlobalVariable1.RequestXML = "<ENVELOPE>" & _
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
                                                        "<CHILDOF>" & Chr(34) & "" & Ledger & "" & Chr(34) & "</CHILDOF>" & _
                                                             "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
                                                       "</COLLECTION>" & _
                                                    "</TDLMESSAGE>" & _
                                                "</TDL>" & _
                                            "</DESC>" & _
                                      "</BODY>" & _
                                    "</ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        GlobalVariable1.RequestXML = "<ENVELOPE>" & _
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
                                                        "<CHILDOF>" & Chr(34) & "" & Ledger & "" & Chr(34) & "</CHILDOF>" & _
                                                             "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
                                                       "</COLLECTION>" & _
                                                    "</TDLMESSAGE>" & _
                                                "</TDL>" & _
                                            "</DESC>" & _
                                      "</BODY>" & _
                                    "</ENVELOPE>"
                    End If

                    strRes = Nothing
                    ' The reply arrives as one string. If the call throws, the exception goes to
                    ' the catch at the end of this block, which shows a connection error and
                    ' leaves the method. No later ledger is fetched and no sheet is written in
                    ' that case.
                    strRes = Response_TallyRequest()
                    Try
                        ' Only the first entity in this chain that is found in Ledger is used.
                        ' Every "?" and every replacement character in the whole response is then
                        ' turned into that one letter. For example, for "Côte" Ledger holds
                        ' "&#244;", so each "?" anywhere in strRes becomes "ô". If strRes is
                        ' Nothing, Replace throws, the surrounding catch leaves it Nothing, and
                        ' the ledger is skipped further down.
                        If Ledger.Contains("&#194;") Then
                            Try
                                strRes = strRes.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                strRes = strRes.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                strRes = strRes.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                strRes = strRes.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                strRes = strRes.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                strRes = strRes.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                strRes = strRes.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                strRes = strRes.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                strRes = strRes.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                strRes = strRes.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                strRes = strRes.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                strRes = strRes.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                strRes = strRes.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                strRes = strRes.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                strRes = strRes.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                strRes = strRes.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                strRes = strRes.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                strRes = strRes.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                strRes = strRes.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                strRes = strRes.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                strRes = strRes.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                strRes = strRes.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                strRes = strRes.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                strRes = strRes.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                strRes = strRes.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                strRes = strRes.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                strRes = strRes.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ' When Ledger holds none of the listed references, question marks are
                            ' deleted from the whole response rather than replaced.
                            strRes = strRes.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        ' Errors from HttpReplace are swallowed here, so they never reach the
                        ' connection-error handler below.
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' This handler is reached by errors in building the request or calling
                    ' Response_TallyRequest. It closes the progress bar, turns repainting back on
                    ' and leaves the method. Rows already parsed for earlier ledgers stay in the
                    ' grid but are not exported.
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
                ' The message shows the escaped form of the name, so a ledger named "A & B" is
                ' shown as "A &amp; B".
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions" & "...Please wait...")
                ' For a String, "= Nothing" is also true when the response is empty. An empty or
                ' missing response skips that ledger, and later ledgers are still fetched.
                If strRes = Nothing Then
                    EndProgressBar()
                    Continue For
                End If

                Try

                    Dim input As String = strRes
                    ' Encoded line breaks and &quot; are removed before parsing. Otherwise they
                    ' would become real line breaks or quotes in InnerText, and a line break
                    ' inside a cell splits the row when the grid is later pasted into Excel as
                    ' text.
                    Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim replacement As String = ""
                    ' For example, "Line1&#13;&#10;Line2" becomes "Line1Line2" with no space put
                    ' in, and "&quot;" disappears completely, which also drops quote characters
                    ' from values.
                    Dim result As String = pattern.Replace(input, replacement)
                    strRes = result
                Catch ex As Exception

                End Try
                Try
                    ' Character 5 is a control character that XML 1.0 does not allow, so leaving
                    ' it in would make the parse below fail. It is replaced with a space.
                    strRes = strRes.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try

                Try
                    Dim xmlDoc As New XmlDocument()
                    Try
                        ' The first attempt parses the text in memory. If that fails,
                        ' GetNewXMLFile is given the text and test_Db.XML is loaded from
                        ' pfFolderPath\WINCER\T_CAAT instead. If the second load also fails, the
                        ' exception goes to the outer catch, and this ledger is added to
                        ' Failed_Ledgers.
                        xmlDoc.Load(New StringReader(strRes))
                    Catch ex As Exception
                        Call GetNewXMLFile(strRes)
                        xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                    End Try

                    ' The absolute path selects only VOUCHER elements under
                    ' ENVELOPE/BODY/DATA/COLLECTION. A reply without that structure yields an
                    ' empty list, and no rows are added for the ledger.
                    Dim CmpNodeList As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each node As XmlNode In CmpNodeList
                        ' k counts the grid rows added for this one voucher, so they can be
                        ' removed together if the GST test fails. Ary collects the voucher's
                        ' ledger names in lowercase for that test.
                        Dim k As Integer = 0
                        Dim Ary As New ArrayList

                        Dim Vch_Dt As String = ""
                        Dim Vch_Typ As String = ""
                        Dim Vch_NO As String = ""
                        Dim DateTrnsfr As String = Nothing
                        Dim Expmd_Typ As String = "NO"

                        Try
                            ' If one of these elements is missing, SelectSingleNode returns
                            ' Nothing and InnerText throws. The catch stops the reading there, so
                            ' fields read earlier keep their values and later ones stay empty. For
                            ' example, with no VOUCHERNUMBER the number is "" and ISOPTIONAL is
                            ' never read.
                            Vch_Dt = node.SelectSingleNode("DATE").InnerText
                            Vch_Typ = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Attendance vouchers are skipped before any grid row is added, so
                                ' they need no clean-up.
                                If Vch_Typ = "Attendance" Then Continue For
                            Catch ex As Exception
                            End Try
                            Vch_NO = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                            Expmd_Typ = node.SelectSingleNode("ISOPTIONAL").InnerText
                            ' The comparison ignores case, so "yes" or "YES" also mark the
                            ' voucher. For example, voucher number "12" is shown as "(Optional)
                            ' 12".
                            If LCase(Expmd_Typ) = LCase("Yes") Then
                                Vch_NO = "(Optional) " & Vch_NO
                            End If
                        Catch ex As Exception
                        End Try

                        Try
                            If Vch_Dt IsNot Nothing AndAlso (Vch_Dt <> "") Then

                                ' DATE is read as yyyymmdd. For example, "20230415" gives day
                                ' "15", month "04" and year "2023", and the cell receives "15 "
                                ' followed by getMonthName's result for "04" and then " 2023". The
                                ' CDate line only matters by succeeding or throwing, because the
                                ' next line overwrites DateTrnsfr. An empty date leaves DateTrnsfr
                                ' as Nothing.
                                DateTrnsfr = CDate(Vch_Dt.Substring(6, 2) & "/" & Vch_Dt.Substring(4, 2) & "/" & Vch_Dt.Substring(0, 4))
                                DateTrnsfr = Vch_Dt.Substring(6, 2) & " " & getMonthName(Vch_Dt.Substring(4, 2)) & " " & Vch_Dt.Substring(0, 4)

                            End If
                        Catch ex As Exception
                            ' This builds the same text as the Try branch. If the date is shorter
                            ' than eight characters, Substring throws again here, and that
                            ' exception ends this ledger's parsing through the outer catch.
                            DateTrnsfr = Vch_Dt.Substring(6, 2) & " " & getMonthName(Vch_Dt.Substring(4, 2)) & " " & Vch_Dt.Substring(0, 4)
                        End Try

                        Try
                            DGV_DisplayExt.Refresh()
                            ' Setting the column count before each new row makes sure cells 0 to 7
                            ' exist for the index writes that follow.
                            DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception
                        End Try

                        ' Every voucher starts with one row holding date, type and number. The
                        ' first ledger entry found, from whichever of the three lists comes first,
                        ' fills in this row's ledger name and amount.
                        DGV_DisplayExt.Rows.Add()
                        k = k + 1
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateTrnsfr
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vch_Typ
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_NO


                        Dim LedgerEntriesNodeList As XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")

                        ' g is shared by all three entry loops and is not reset between them. Only
                        ' the voucher's very first entry writes into the row added above, and
                        ' every later entry adds its own row. For example, two LEDGERENTRIES and
                        ' one ALLLEDGERENTRIES entry give three rows, and k becomes 3.
                        Dim g As Integer = 0
                        For Each SubEntryNode As XmlNode In LedgerEntriesNodeList
                            If g = 0 Then
                                Dim ledNme As String = ""
                                Dim amtt As String = ""
                                Try
                                    ledNme = SubEntryNode.SelectSingleNode("LEDGERNAME").InnerText
                                    ' The name is added to Ary before the amount is read, so it
                                    ' still counts for the GST test even if AMOUNT is missing.
                                    Ary.Add(LCase(ledNme))
                                    amtt = SubEntryNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledNme
                                ' Any amount text that contains a minus sign goes to cell 4 with
                                ' the sign removed, and all other amounts go to cell 5. For
                                ' example, "-5000.00" puts "5000.00" in cell 4, and "5000.00" puts
                                ' "5000.00" in cell 5.
                                If amtt.Contains("-") Then
                                    If amtt.Contains("=") Then
                                        Dim nmArray() As String = amtt.Split("=")
                                        ' Only the text between the first and second "=" is kept.
                                        ' For example, "x = -₹ 750.00" splits into "x " and " -₹
                                        ' 750.00", and the Replace leaves " 750.00". The leading
                                        ' space is stripped later by the digit filter.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = nmArray(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amtt.Replace("-", "")
                                    End If
                                Else
                                    If amtt.Contains("=") Then
                                        Dim nmArray() As String = amtt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = nmArray(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amtt
                                    End If

                                End If
                            Else
                                ' Every entry after the first gets a new row that repeats the
                                ' voucher's date, type and number, so that each row can stand
                                ' alone once it is pasted into the sheet.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 8
                                Catch ex As Exception
                                End Try

                                DGV_DisplayExt.Rows.Add()
                                k = k + 1
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateTrnsfr
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vch_Typ
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_NO

                                Dim ledNme As String = ""
                                Dim amtt As String = ""
                                Try
                                    ledNme = SubEntryNode.SelectSingleNode("LEDGERNAME").InnerText
                                    Ary.Add(LCase(ledNme))
                                    amtt = SubEntryNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledNme
                                If amtt.Contains("-") Then
                                    If amtt.Contains("=") Then
                                        Dim nmArray() As String = amtt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = nmArray(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amtt.Replace("-", "")
                                    End If
                                Else
                                    If amtt.Contains("=") Then
                                        Dim nmArray() As String = amtt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = nmArray(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amtt
                                    End If
                                End If

                            End If
                            ' g is incremented for every entry, including entries whose name or
                            ' amount could not be read, so those entries still produce rows.
                            g = g + 1
                        Next

                        Try
                            ' This loop has its own Try, so an error here ends only the remaining
                            ' entries of this list for this voucher. Rows already added stay and
                            ' remain counted in k.
                            Dim ALLLedgerEntriesNodeList As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each SubEntryNode As XmlNode In ALLLedgerEntriesNodeList
                                ' This branch fills the voucher's first row only when
                                ' LEDGERENTRIES.LIST had no entries.
                                If g = 0 Then

                                    Dim ledNme As String = ""
                                    Dim amtt As String = ""
                                    Try
                                        ledNme = SubEntryNode.SelectSingleNode("LEDGERNAME").InnerText
                                        Ary.Add(LCase(ledNme))
                                        amtt = SubEntryNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledNme
                                    If amtt.Contains("-") Then
                                        If amtt.Contains("=") Then
                                            Dim nmArray() As String = amtt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = nmArray(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amtt.Replace("-", "")
                                        End If
                                    Else
                                        If amtt.Contains("=") Then
                                            Dim nmArray() As String = amtt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = nmArray(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amtt
                                        End If

                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    k = k + 1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateTrnsfr
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vch_Typ
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_NO
                                    Dim ledNme As String = ""
                                    Dim amtt As String = ""
                                    Try
                                        ledNme = SubEntryNode.SelectSingleNode("LEDGERNAME").InnerText
                                        Ary.Add(LCase(ledNme))
                                        amtt = SubEntryNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledNme
                                    If amtt.Contains("-") Then
                                        If amtt.Contains("=") Then
                                            Dim nmArray() As String = amtt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = nmArray(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amtt.Replace("-", "")
                                        End If
                                    Else
                                        If amtt.Contains("=") Then
                                            Dim nmArray() As String = amtt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = nmArray(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amtt
                                        End If
                                    End If

                                End If
                                g = g + 1
                            Next
                        Catch ex As Exception
                        End Try


                        Try
                            ' Names taken from inventory allocations are not added to Ary. Their
                            ' rows are shown, but they cannot make a voucher pass the GST test.
                            Dim LedgerNodeList As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            For Each SubEntryNode As XmlNode In LedgerNodeList
                                If g = 0 Then

                                    Dim ledNme As String = ""
                                    Dim amtt As String = ""
                                    Try
                                        ledNme = SubEntryNode.SelectSingleNode("LEDGERNAME").InnerText
                                        amtt = SubEntryNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledNme
                                    If amtt.Contains("-") Then
                                        If amtt.Contains("=") Then
                                            Dim nmArray() As String = amtt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = nmArray(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amtt.Replace("-", "")
                                        End If
                                    Else
                                        If amtt.Contains("=") Then
                                            Dim nmArray() As String = amtt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = nmArray(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amtt
                                        End If

                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    k = k + 1
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateTrnsfr
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vch_Typ
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_NO
                                    Dim ledNme As String = ""
                                    Dim amtt As String = ""
                                    Try
                                        ledNme = SubEntryNode.SelectSingleNode("LEDGERNAME").InnerText
                                        amtt = SubEntryNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = ledNme
                                    If amtt.Contains("-") Then
                                        If amtt.Contains("=") Then
                                            Dim nmArray() As String = amtt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = nmArray(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = amtt.Replace("-", "")
                                        End If
                                    Else
                                        If amtt.Contains("=") Then
                                            Dim nmArray() As String = amtt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = nmArray(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = amtt
                                        End If
                                    End If

                                End If
                                g = g + 1
                            Next
                        Catch ex As Exception
                        End Try

                        Try

                            ' A voucher is kept when any collected name contains "gst" anywhere in
                            ' the lowercased text. For example, "output cgst 9%" and "igst
                            ' payable" both match. A voucher with no entries has an empty Ary and
                            ' is always removed.
                            If Ary.ToArray.Any(Function(x As [Object]) x.ToString.Contains("gst")) Then
                            Else
                                ' Rows are only ever appended, so the last k rows are exactly this
                                ' voucher's rows. For example, with k = 3, three RemoveAt calls
                                ' undo the voucher's three rows.
                                For H As Integer = 1 To k

                                    DGV_DisplayExt.Rows.RemoveAt(DGV_DisplayExt.Rows.Count - 1)
                                Next
                            End If
                        Catch ex As Exception
                        End Try
                    Next

                Catch ex As Exception
                    ' An error here drops the remaining vouchers of this ledger, while rows
                    ' already added for it stay in the grid. The loop then moves on to the next
                    ' ledger.
                    Failed_Ledgers.Add(Tr_Led)
                End Try

            Next
            If Failed_Ledgers.Count > 0 Then MessageBox.Show("Error in extracting the transactions of:" & vbCrLf & String.Join(vbCrLf, Failed_Ledgers), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            ' The group lookup runs only when one of the two group options is checked. Otherwise
            ' cells 6 and 7 stay empty, and the matching sheet columns are deleted further down.
            If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                Try
                    Dim connection1 As New Data.Odbc.OdbcConnection
                    Dim ledgerTable As New DataTable
                    Dim adapter1 As Data.Odbc.OdbcDataAdapter

                    Try
                        ' The DSN is chosen by process bitness: IntPtr.Size is 4 in a 32-bit
                        ' process and 8 in a 64-bit one. Both DSNs use port 9000.
                        If IntPtr.Size = 4 Then
                            connection1 = New Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            connection1 = New Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try

                    Dim Query As String = ""
                    ' The three selected fields map to Item(0), Item(1) and Item(2) of each row:
                    ' ledger name, parent and primary group.
                    Query = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    ' Open is outside the inner Try. If the connection fails, the outer catch
                    ' skips the group columns without a message, and the export goes ahead without
                    ' them.
                    connection1.Open()
                    Try
                        adapter1 = New Data.Odbc.OdbcDataAdapter(Query, connection1)
                        adapter1.Fill(ledgerTable)
                    Finally
                        ' The connection is closed whether Fill succeeds or throws. A Fill error
                        ' still reaches the outer catch, so ledgerTable may be partly filled or
                        ' empty.
                        connection1.Close()
                    End Try
                    ' Every ledger row is compared with every grid row, with case ignored. If two
                    ' ledger rows match the same name, the later one overwrites cells 6 and 7.
                    For Each cusRow As DataRow In ledgerTable.Rows
                        For j As Integer = 0 To DGV_DisplayExt.RowCount - 1

                            If LCase(cusRow.Item(0)) = LCase(DGV_DisplayExt.Rows(j).Cells(1).Value) Then

                                DGV_DisplayExt.Rows(j).Cells(6).Value = cusRow.Item(1)
                                DGV_DisplayExt.Rows(j).Cells(7).Value = cusRow.Item(2)
                            End If
                        Next
                    Next

                Catch ex As Exception
                End Try
            End If

            Try
                ' Both amount cells are reduced to digits and dots so that Excel reads them as
                ' numbers after the paste. Cell 5 can still hold a minus sign from an "=" amount,
                ' and this filter removes it as well.
                For j As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                    If DGV_DisplayExt.Rows(j).Cells(4).Value IsNot Nothing Then

                        DGV_DisplayExt.Rows(j).Cells(4).Value = DGV_DisplayExt.Rows(j).Cells(4).Value.ToString.Replace("-", "")

                        Dim CellPhoneNumber As String = DGV_DisplayExt.Rows(j).Cells(4).Value
                        If Not CellPhoneNumber = Nothing Then
                            ' For Each walks the original text, and each Replace removes every
                            ' copy of that character. For example, "₹ 1,25,000.50" becomes
                            ' "125000.50". A value with no digits becomes an empty string.
                            For Each c As Char In CellPhoneNumber
                                Select Case c
                                    Case "1"c To "9"c, "0"c, "."c
                                    Case Else
                                        CellPhoneNumber = CellPhoneNumber.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(j).Cells(4).Value = CellPhoneNumber
                    End If
                    If DGV_DisplayExt.Rows(j).Cells(5).Value IsNot Nothing Then

                        Dim CellPhoneNumber As String = DGV_DisplayExt.Rows(j).Cells(5).Value
                        If Not CellPhoneNumber = Nothing Then
                            For Each c As Char In CellPhoneNumber
                                Select Case c
                                    Case "1"c To "9"c, "0"c, "."c
                                    Case Else
                                        CellPhoneNumber = CellPhoneNumber.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(j).Cells(5).Value = CellPhoneNumber
                    End If
                Next
            Catch ex As Exception

            End Try
            ' Right alignment applies only to the on-screen grid. The sheet gets its own alignment
            ' after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' When no voucher passed the GST test, or none was parsed, a sheet holding only "No
            ' Records Found" is created instead of a table.
            If DGV_DisplayExt.RowCount = 0 Then


                EndProgressBar()
                ' Worksheets.Add is given only the After argument, so the new sheet is placed
                ' right after the current sheet and becomes the active sheet. Every ActiveSheet
                ' call that follows refers to it.
                Dim oWB_New As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim GrName As String = GFName
                Try
                    ' The sheet name is "Vch_" followed by ListOfSheetNames(GFName). If Excel
                    ' rejects the name, the error is ignored and the sheet keeps the name Excel
                    ' gave it.
                    SheetFileName = ListOfSheetNames(GrName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                ' Leaving here skips the rest of the export, including the removal of test_Db.XML.
                Exit Sub
            End If
            Tr_Bal = "No"
            ' This is the same sheet creation and naming as in the no-records branch, used here
            ' for the real export.
            Dim wbCombine_New As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim GrNam As String = GFName
            Try
                SheetFileName = ListOfSheetNames(GrNam)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            For Z As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                ' Excel cells are numbered from 1 while grid columns are numbered from 0, so grid
                ' column Z goes to sheet column Z + 1 in the header row.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Z + 1) = DGV_DisplayExt.Columns(Z).HeaderText.ToString()
            Next
            Dim objWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With objWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' Copying without header text sends only the data rows. They come out as
                ' tab-separated Unicode text, and pasting at A2 puts them under the header row
                ' written above. This replaces whatever the user had on the clipboard.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                Dim CopyToClipboard1 As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(CopyToClipboard1, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            releaseObject1(objWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, FreezePanes keeps row 1, the header row, fixed while the sheet
            ' scrolls.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Each used column is autofitted first and then capped at a width of 80. Capped
            ' columns get wrapped text, so long ledger names grow taller instead of wider.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next
            Try
                ' These settings run after the earlier UsedRange and column A alignment, so they
                ' set the final result: columns A, D, E and F are right-aligned, and G and H are
                ' left-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 7).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 8).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 1).Select
            Catch ex As Exception
            End Try
            Try
                ' E and F hold the two amount columns, grid cells 4 and 5, and they get Excel's
                ' built-in Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                ' H is deleted before G on purpose. If G were deleted first, the old column H
                ' would move into G and "H:H" would hit an empty column. With both options
                ' unchecked, the sheet ends at column F.
                If Chk_PrimaryGroup.Checked = False Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete()
                End If
            Catch ex As Exception
            End Try
            Try
                If Chk_Parent.Checked = False Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete()
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            EndProgressBar()
            Try
                ' The fallback file that may have been loaded during parsing is removed once the
                ' export is done.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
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
            ' AutoFilter is applied to the table around A1 on this new sheet. The sheet has no
            ' filter before this call, so the call turns filtering on for the header row.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
            ' This outer handler catches errors that escape the inner Try blocks, such as a
            ' failure while creating or filling the sheet. The run then ends with a message, and
            ' the sheet may be only partly built.
            MessageBox.Show("Error: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' This runs after normal completion and after the outer catch, but not on the Exit Sub
        ' paths above, which each close the progress bar themselves.
        EndProgressBar()
    End Sub

    ''' <summary>
    ''' The same listing over the expense ledgers: the income routine reads
    ''' Ary_LedgersUnderIncomeVouchers, so that name is pointed at Ary_LedgersUnderExpenseVouchers
    ''' for the call and put back after.
    ''' </summary>
    Private Sub ListOfLedgersDetails4VouchersWithGST()
        ' IncomeLedgers holds a reference to the same list object, so restoring it puts back
        ' exactly the list that was there before.
        Dim IncomeLedgers As ArrayList = Ary_LedgersUnderIncomeVouchers
        Ary_LedgersUnderIncomeVouchers = Ary_LedgersUnderExpenseVouchers
        Try
            ' The Finally block restores the income list even if the call throws, so later income
            ' runs never see the expense ledgers.
            ListOfLedgersDetails4VouchersWithGST4Income()
        Finally
            Ary_LedgersUnderIncomeVouchers = IncomeLedgers
        End Try
    End Sub
End Class
