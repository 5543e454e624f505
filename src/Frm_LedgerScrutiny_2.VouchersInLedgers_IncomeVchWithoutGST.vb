' Fetches from Tally the vouchers of each ledger ticked in Chk_SelectLedger, keeps only vouchers
' that post to no IGST, CGST or SGST ledger, and writes them to a new Excel sheet. For each
' ledger, the name is escaped into an XML export request, and the reply is patched, parsed and
' spread over DGV_DisplayExt as one row per ledger entry of each voucher. A voucher that touches a
' GST ledger has its voucher number blanked in the grid. After all ledgers are read, the amounts
' are reduced to digits and the grid is pasted into a new sheet through the clipboard. An
' AutoFilter on blank voucher numbers then deletes those rows.
Imports Microsoft.Office.Interop
Imports System.IO
Imports Newtonsoft.Json
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq
Imports System.Collections.Generic
Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices
Imports System.Net.Http
Imports System.Reflection
Imports System.Security.Cryptography
Imports Mixpanel
Imports System.Linq
Imports Microsoft.Office.Tools.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Net.Mail
Imports WINCER_GRD

Imports System.Runtime.CompilerServices



Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rows are appended to DGV_DisplayExt and never cleared in this method, so the grid should be
    ''' empty when it starts. Every row the grid holds at the end is written to the sheet. Ledger,
    ''' RequestXML, LedgerNameContainsGST and LedgerNameContainsGST_Count are class-level state that
    ''' this method overwrites on every pass.
    ''' </summary>
    Private Sub VouchersInLedgers_IncomeVchWithoutGST()
        ' The message stays up while each ledger is fetched. A separate message naming the ledger
        ' replaces it once that ledger's reply has arrived.
        WINCER_PF.processThread.Show("Extracting the Results...Please wait...")

        'GET TALLY CONNECTION AND FETCH RESULTS
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Screen updating and alerts stay off for the whole run. The Excel work further down
        ' relies on alerts being off, so that deleting rows or a sheet does not stop for a prompt.
        ' Only the error handlers turn screen updating back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Any exception that no inner Try catches ends the whole run here, with the "Error in
        ' Extraction" message. In that case the sheet formatting and clean-up steps further down
        ' are skipped.
        Try
            Dim ResFromTallyserver As String

            StartProgressBar1()

            ResFromTallyserver = Nothing
            ' RequestXML is cleared only once, before the first ledger. A later ledger starts with
            ' the previous ledger's request still in it until one of the radio-button branches
            ' rebuilds it.
            RequestXML = Nothing
            ' Each check below runs in turn, so every listed character the name contains is
            ' escaped or removed.
            For Each item In Chk_SelectLedger.CheckedItems
                'GET LEDGER NAMES
                Ledger = item.ToString()

                'REPLACE WITH XML CHARACTERS
                If Ledger.Contains("&") Then
                    Try
                        ' The name is pasted straight into the CHILDOF text, so a bare &, < or >
                        ' would make the request invalid XML.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' This runs after the & step, so the & inside "&lt;" and "&gt;" is not escaped a
                ' second time. In the reverse order, "<" would end up as "&amp;lt;" and Tally
                ' would be asked for the wrong name. The numeric references added below also start
                ' with &, and they survive for the same reason.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                ' The name is sent wrapped in Chr(34) inside CHILDOF, so a quote inside it would
                ' end the quoted string early. The quote is therefore deleted rather than escaped.
                ' For example, A "B" Traders is requested as A B Traders.
                If Ledger.Contains(Chr(34)) Then
                    Try
                        Ledger = Ledger.Replace(Chr(34), "")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Â") Then
                    Try
                        ' Accented letters go out as numeric character references; for example,
                        ' "Â" becomes "&#194;", its code point. The response patching below looks
                        ' for this escaped form in Ledger, so this step must run first.
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception
                    End Try
                End If
                ' Each remaining letter follows the same pattern: it becomes its decimal code
                ' point written as "&#n;". For example, Ĉ becomes "&#264;" and ẑ becomes
                ' "&#7825;". A name can contain several of these letters and all of them are
                ' escaped here. The reply patching further down, however, restores only the first
                ' one its ElseIf chain matches.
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
                ' A failure while building the request or fetching the reply is handled by the
                ' Catch at the end of this block. That Catch ends the whole method, not just this
                ' ledger.
                Try
                    ' Both branches request the same "Vouchers of Party" collection of type
                    ' VOUCHERS:LEDGER, with the quoted ledger in CHILDOF. Only the Custom branch
                    ' adds SVFROMDATE and SVTODATE, built from the two date pickers as
                    ' day/month/year without padding. For example, 5 April 2023 is sent as
                    ' "5/4/2023" in quotes. If neither button is checked, RequestXML keeps its
                    ' earlier value: Nothing for the first ledger, and the previous ledger's
                    ' request after that.
                    If Rb_TallyGateway.Checked = True Then 'for tally gateway
                        'REQUEST XML
                        RequestXML = "<ENVELOPE>" &
                                      "<HEADER>" &
                                      "<VERSION>1</VERSION>" &
                                      "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                      "<TYPE>Collection</TYPE>" &
                                      "<ID>Vouchers of Party</ID>" &
                                      "</HEADER>" &
                                      "<BODY>" &
                                      "<DESC>" &
                                      "<STATICVARIABLES>" &
                                      "<EXPLODEFLAG>Yes</EXPLODEFLAG>" &
                                       "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                      "</STATICVARIABLES>" &
                                      "<TDL>" &
                                      "<TDLMESSAGE>" &
                                      "<COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & ">" &
                                      "<TYPE>VOUCHERS:LEDGER</TYPE>" &
                                      "<CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF>" &
                                        "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" &
                                      "</COLLECTION>" &
                                      "</TDLMESSAGE>" &
                                      "</TDL>" &
                                      "</DESC>" &
                                      "</BODY>" &
                                      "</ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        'REQUEST XML
                        RequestXML = "<ENVELOPE>" &
                                   "<HEADER>" &
                                   "<VERSION>1</VERSION>" &
                                   "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                   "<TYPE>Collection</TYPE>" &
                                   "<ID>Vouchers of Party</ID>" &
                                   "</HEADER>" &
                                   "<BODY>" &
                                   "<DESC>" &
                                   "<STATICVARIABLES>" &
                                   "<EXPLODEFLAG>Yes</EXPLODEFLAG>" &
                                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                    "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & Chr(34) & "</SVFROMDATE>" &
                                    "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & Chr(34) & "</SVTODATE>" &
                                   "</STATICVARIABLES>" &
                                   "<TDL>" &
                                   "<TDLMESSAGE>" &
                                   "<COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & ">" &
                                   "<TYPE>VOUCHERS:LEDGER</TYPE>" &
                                   "<CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF>" &
                                   "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" &
                                   "</COLLECTION>" &
                                   "</TDLMESSAGE>" &
                                   "</TDL>" &
                                   "</DESC>" &
                                   "</BODY>" &
                                   "</ENVELOPE>"
                    End If
                    'Response
                    ResFromTallyserver = Nothing
                    ' A reply that is Nothing passes through the patching below without effect. It
                    ' is then caught by the empty-reply check, and the loop moves on to the next
                    ' ledger.
                    ResFromTallyserver = Response_TallyRequest()
                    Try
                        'REPLACE HTTP CHARACTERS
                        If Ledger.Contains("&#194;") Then
                            Try
                                ' Because this is a plain string Replace, an unrelated "?"
                                ' elsewhere in the reply, for example inside a narration, also
                                ' becomes Â.
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                ResFromTallyserver = ResFromTallyserver.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ResFromTallyserver = ResFromTallyserver.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try
                    ' HttpReplace runs inside its own empty Try, so a failure there never counts
                    ' as a connection error. It is called a second time just after this block,
                    ' again inside a Try of its own.
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' After a connection error, this handler stops the progress bar, shows the
                    ' message and turns screen updating back on. Exit Sub then skips every
                    ' remaining ledger and the whole sheet output. DisplayAlerts is not reset on
                    ' this path.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True 'if any error display screen

                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                ' EndProgressBar runs once per ledger. The message that follows therefore replaces
                ' the progress display while this ledger's reply is parsed.
                EndProgressBar()
                ' Ledger still holds its escaped form, so a name with & shows as "&amp;" in this
                ' message.
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' In VB a string equals Nothing when it is Nothing or "". An empty reply therefore
                ' also skips this ledger, and the next checked ledger is fetched.
                If ResFromTallyserver = Nothing Then
                    EndProgressBar()
                    Continue For
                End If
                'REPLACE PATTERNS
                Try
                    ' This step runs on the patched reply before parsing, so the entities it
                    ' removes never reach the XML reader.
                    Dim singleLine As String = ResFromTallyserver
                    ' Removes encoded CR, LF and CRLF, and the &quot; entity. Multi-line values
                    ' end up on one line, and quote marks vanish from the text.
                    Dim expression As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim substitution As String = ""
                    Dim result As String = expression.Replace(singleLine, substitution)
                    ResFromTallyserver = result
                Catch ex As Exception

                End Try
                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow, so
                    ' XmlDocument.Load would reject the text. Each one is turned into a space
                    ' before parsing.
                    ResFromTallyserver = ResFromTallyserver.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try

                'GET XML RESULT NODES
                Try
                    ' A fresh XmlDocument is created for every ledger, so the nodes from one reply
                    ' never mix with the next.
                    Dim xmldoc = New XmlDocument
                    Try
                        ' If the text does not parse, the code falls back to loading a file from
                        ' disk. That file is deleted again after the sheet is built.
                        xmldoc.Load(New IO.StringReader(ResFromTallyserver))
                    Catch ex As Exception
                        ' If the text still does not parse, the fallback reads test_Db.XML from
                        ' pfFolderPath. A failure here lands in the outer Catch, which shows it, and
                        ' this ledger adds no rows.
                        GetNewXMLFile(ResFromTallyserver)
                        xmldoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                    End Try
                    Dim xmlnode As XmlNodeList
                    ' The path is absolute from the root. If the reply's root is not ENVELOPE, or
                    ' it holds no VOUCHER under BODY/DATA/COLLECTION, the list is empty and this
                    ' ledger adds no rows.
                    xmlnode = xmldoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each xmlnod As XmlNode In xmlnode

                        ' These locals are declared inside the loop, so each voucher starts over.
                        ' A node that is missing or unreadable leaves its field as "", or Nothing
                        ' for Narration and ConvDate, rather than a value carried over from the
                        ' previous voucher.
                        Dim VoucherDate As String = ""
                        Dim VoucherType As String = ""
                        Dim VoucherNumber As String = ""
                        Dim PartyName As String = ""
                        Dim Narration As String = Nothing
                        Dim ConvDate As String = Nothing
                        Dim IsOptional As String = "NO"

                        ' The shared name list and its counter are reset for each voucher. The GST
                        ' test at the end of this loop therefore sees only the ledgers of the
                        ' current voucher.
                        LedgerNameContainsGST = Nothing
                        LedgerNameContainsGST_Count = 0
                        'GET VALUES
                        Try
                            ' DATE, VOUCHERTYPENAME, VOUCHERNUMBER and ISOPTIONAL are read inside
                            ' one Try. If any of them is missing, the reads after it are skipped
                            ' and those fields keep their defaults.
                            VoucherDate = xmlnod.SelectSingleNode("DATE").InnerText
                            VoucherType = xmlnod.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Continue For jumps to the next voucher here, because the voucher
                                ' loop is the innermost For Each. An Attendance voucher therefore
                                ' gets no row at all.
                                If VoucherType = "Attendance" Then
                                    Continue For
                                End If
                            Catch ex As Exception
                            End Try
                            VoucherNumber = xmlnod.SelectSingleNode("VOUCHERNUMBER").InnerText
                            IsOptional = xmlnod.SelectSingleNode("ISOPTIONAL").InnerText
                            ' The test ignores letter case, so "Yes" and "YES" both match. For
                            ' example, voucher number 45 is shown as "(Optional) 45". If
                            ' ISOPTIONAL is missing, the number is kept without the prefix.
                            If LCase(IsOptional) = LCase("Yes") Then VoucherNumber = "(Optional) " & VoucherNumber
                        Catch ex As Exception
                        End Try
                        Try
                            PartyName = xmlnod.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            ' If the voucher has no NARRATION node, Narration stays Nothing and
                            ' cell 7 is left empty.
                            Narration = xmlnod.SelectSingleNode("NARRATION").InnerText
                            Narration = Narration.Replace("&#13;&#10;", "")
                        Catch ex As Exception
                        End Try
                        Try
                            ' The DATE text is expected as yyyymmdd. For "20230415",
                            ' Substring(6,2) gives "15", Substring(4,2) gives "04" and
                            ' Substring(0,4) gives "2023". Whether CDate accepts "15/04/2023" or
                            ' throws, ConvDate ends up as "15 " & getMonthName("04") & " 2023".
                            If VoucherDate IsNot Nothing AndAlso VoucherDate <> "" Then
                                ConvDate = CStr(CDate(VoucherDate.Substring(6, 2) & "/" & VoucherDate.Substring(4, 2) & "/" & VoucherDate.Substring(0, 4)))
                                ConvDate = VoucherDate.Substring(6, 2) & " " & getMonthName(VoucherDate.Substring(4, 2)) & " " & VoucherDate.Substring(0, 4)
                            End If

                        Catch ex As Exception
                            ' A DATE shorter than eight characters makes this Substring throw as
                            ' well. The outer Catch then drops the rest of this ledger's vouchers.
                            ' A missing DATE, left as "", is skipped above.
                            ConvDate = VoucherDate.Substring(6, 2) & " " & getMonthName(VoucherDate.Substring(4, 2)) & " " & VoucherDate.Substring(0, 4)
                        End Try
                        'BIND ROW DATA         

                        'NEW ROW
                        Try
                            DGV_DisplayExt.Refresh()
                            ' Setting ColumnCount to 8 before each new row makes sure cell indexes
                            ' 0 to 7 exist before they are written. Any error from this step is
                            ' ignored, and the Rows.Add below still runs.
                            DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception
                        End Try
                        ' The cell layout is: 0 date, 1 the entry's ledger, 2 voucher type, 3
                        ' voucher number, 4 amounts that carried a minus sign, 5 other amounts, 6
                        ' party, 7 narration. On the sheet these become columns A to H.
                        DGV_DisplayExt.Rows.Add()

                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = ConvDate
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName
                        ' Only this first row of the voucher gets the narration. The extra rows
                        ' added for its other entries leave cell 7 empty.
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(7).Value = Narration
                        'POST VOUCHER         

                        Dim xmllistnode As XmlNodeList
                        xmllistnode = xmlnod.SelectNodes("LEDGERENTRIES.LIST")
                        ' The count is shared by all three entry loops below. Only the very first
                        ' entry of the voucher, in whichever list it appears, fills this pre-added
                        ' row. Every later entry adds a row of its own, so count ends up equal to
                        ' the number of rows this voucher occupies.
                        Dim count As Integer = 0
                        For Each xmllistnod As XmlNode In xmllistnode
                            If count = 0 Then
                                Dim LedName As String = ""
                                Dim AmtVal As String = ""
                                Try
                                    LedName = xmllistnod.SelectSingleNode("LEDGERNAME").InnerText
                                    ' Names are joined as "name , name , ". The GST test then
                                    ' searches this single string rather than each name
                                    ' separately.
                                    LedgerNameContainsGST = LedgerNameContainsGST & LedName & " , "
                                    LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                    AmtVal = xmllistnod.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception
                                End Try
                                ' If LEDGERNAME could not be read, LedName stays "". The row still
                                ' gets an amount, or an empty amount, in cell 5.
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName

                                ' A minus sign sends the amount to cell 4, and anything else goes
                                ' to cell 5. For example, "-1500.00" becomes 1500.00 in cell 4,
                                ' while "2500.00" goes to cell 5 unchanged. For a text with "=",
                                ' only the part after the first "=" is kept. For example, "x = -₹
                                ' 800.00" leaves " 800.00" in cell 4.
                                If AmtVal.Contains("-") Then ' Old credit LOC(ledger openning price) tally 6.4 save
                                    If AmtVal.Contains("=") Then ' Old credit LOC(ledger openning price) tally 6.5 save
                                        Dim NewAMT() As String = AmtVal.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = NewAMT(1).Replace("-₹ ", "")
                                    Else 'new ledger price but old debit value save
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtVal.Replace("-", "")
                                    End If
                                Else
                                    If AmtVal.Contains("=") Then
                                        Dim NewAMT() As String = AmtVal.Split("=")
                                        ' Only " ₹ " with a space on each side is removed here.
                                        ' Other spacing or symbols survive until the digit filter
                                        ' after the ledger loop.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = NewAMT(1).Replace(" ₹ ", "")
                                    Else
                                        ' An empty AmtVal, left when AMOUNT could not be read,
                                        ' lands here and gives cell 5 an empty value.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtVal
                                    End If
                                End If

                            Else
                                'NEW ROW
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 8
                                Catch ex As Exception
                                End Try
                                ' Each entry after the first gets its own row. That row repeats
                                ' the voucher's date, type, number and party, so the row still
                                ' identifies its voucher after sorting or filtering on the sheet.
                                DGV_DisplayExt.Rows.Add()

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = ConvDate
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName



                                Dim LedName As String = ""
                                Dim AmtVal As String = ""
                                Try
                                    LedName = xmllistnod.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerNameContainsGST = LedgerNameContainsGST & LedName & " , "
                                    LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                    AmtVal = xmllistnod.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName

                                If AmtVal.Contains("-") Then ' Old credit LOC(ledger openning price) tally 6.4 save
                                    If AmtVal.Contains("=") Then ' Old credit LOC(ledger openning price) tally 6.5 save
                                        Dim NewAMT() As String = AmtVal.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = NewAMT(1).Replace("-₹ ", "")
                                    Else 'new ledger price but old debit value save
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtVal.Replace("-", "")
                                    End If
                                Else
                                    If AmtVal.Contains("=") Then
                                        Dim NewAMT() As String = AmtVal.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = NewAMT(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtVal
                                    End If
                                End If
                            End If

                            ' The count goes up for every entry, even one whose names could not be
                            ' read. The blanking loop further down counts on this to reach back
                            ' over exactly this voucher's rows.
                            count += 1
                        Next
                        'POST VOUCHER-2         
                        Try
                            Dim xmllistnode3 As XmlNodeList
                            ' ALLLEDGERENTRIES.LIST is read with the same rules. It takes the
                            ' pre-added row only if LEDGERENTRIES.LIST had no entries; otherwise
                            ' each of its entries adds a new row.
                            xmllistnode3 = xmlnod.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each xmllistnod3 As XmlNode In xmllistnode3
                                ' Because count carries on from the previous loop, this branch
                                ' runs only when the voucher had no LEDGERENTRIES.LIST.
                                If count = 0 Then
                                    Dim LedName3 As String = ""
                                    Dim AmtVal3 As String = ""

                                    Try
                                        LedName3 = xmllistnod3.SelectSingleNode("LEDGERNAME").InnerText

                                        LedgerNameContainsGST = LedgerNameContainsGST & LedName3 & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1

                                        AmtVal3 = xmllistnod3.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName3

                                    If AmtVal3.Contains("-") Then ' Old credit LOC(ledger openning price) tally 6.4 save
                                        If AmtVal3.Contains("=") Then ' Old credit LOC(ledger openning price) tally 6.5 save
                                            Dim NewAMT() As String = AmtVal3.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = NewAMT(1).Replace("-₹ ", "")
                                        Else 'new ledger price but old debit value save
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtVal3.Replace("-", "")
                                        End If
                                    Else
                                        If AmtVal3.Contains("=") Then
                                            Dim NewAMT() As String = AmtVal3.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = NewAMT(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtVal3
                                        End If
                                    End If
                                Else
                                    'NEW ROW
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = ConvDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName

                                    Dim LedName3 As String = ""
                                    Dim AmtVal3 As String = ""


                                    Try
                                        LedName3 = xmllistnod3.SelectSingleNode("LEDGERNAME").InnerText

                                        LedgerNameContainsGST = LedgerNameContainsGST & LedName3 & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1

                                        AmtVal3 = xmllistnod3.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName3
                                    If AmtVal3.Contains("-") Then ' Old credit LOC(ledger openning price) tally 6.4 save
                                        If AmtVal3.Contains("=") Then ' Old credit LOC(ledger openning price) tally 6.5 save
                                            Dim NewAMT() As String = AmtVal3.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = NewAMT(1).Replace("-₹ ", "")
                                        Else 'new ledger price but old debit value save
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtVal3.Replace("-", "")
                                        End If
                                    Else
                                        If AmtVal3.Contains("=") Then
                                            Dim NewAMT() As String = AmtVal3.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = NewAMT(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtVal3
                                        End If

                                    End If
                                End If
                                count += 1
                            Next
                        Catch ex As Exception
                        End Try

                        Try
                            Dim xmllistnode4 As XmlNodeList
                            ' This picks up the ledger postings nested inside inventory entries.
                            ' They are handled like the two lists above, and they continue the
                            ' same count.
                            xmllistnode4 = xmlnod.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            For Each xmllistnod4 As XmlNode In xmllistnode4
                                If count = 0 Then
                                    Dim LedName4 As String = ""
                                    Dim AmtVal4 As String = ""

                                    Try
                                        LedName4 = xmllistnod4.SelectSingleNode("LEDGERNAME").InnerText

                                        LedgerNameContainsGST = LedgerNameContainsGST & LedName4 & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1

                                        AmtVal4 = xmllistnod4.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName4

                                    If AmtVal4.Contains("-") Then ' Old credit LOC(ledger openning price) tally 6.4 save
                                        If AmtVal4.Contains("=") Then ' Old credit LOC(ledger openning price) tally 6.5 save
                                            Dim NewAMT() As String = AmtVal4.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = NewAMT(1).Replace("-₹ ", "")
                                        Else 'new ledger price but old debit value save
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtVal4.Replace("-", "")
                                        End If
                                    Else
                                        If AmtVal4.Contains("=") Then
                                            Dim NewAMT() As String = AmtVal4.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = NewAMT(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtVal4
                                        End If
                                    End If
                                Else
                                    'NEW ROW
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = ConvDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName

                                    Dim LedName4 As String = ""
                                    Dim AmtVal4 As String = ""

                                    Try
                                        LedName4 = xmllistnod4.SelectSingleNode("LEDGERNAME").InnerText

                                        LedgerNameContainsGST = LedgerNameContainsGST & LedName4 & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1

                                        AmtVal4 = xmllistnod4.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName4

                                    If AmtVal4.Contains("-") Then ' Old credit LOC(ledger openning price) tally 6.4 save
                                        If AmtVal4.Contains("=") Then ' Old credit LOC(ledger openning price) tally 6.5 save
                                            Dim NewAMT() As String = AmtVal4.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = NewAMT(1).Replace("-₹ ", "")
                                        Else 'new ledger price but old debit value save
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtVal4.Replace("-", "")
                                        End If
                                    Else
                                        If AmtVal4.Contains("=") Then
                                            Dim NewAMT() As String = AmtVal4.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = NewAMT(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtVal4
                                        End If
                                    End If
                                End If
                                count += 1
                            Next
                        Catch ex As Exception
                        End Try

                        ' A voucher with no entries of any kind leaves LedgerNameContainsGST as
                        ' Nothing. ToUpper then throws, the empty Catch keeps the voucher's single
                        ' row, and its voucher number stays in place.
                        Try
                            ' Tests this voucher's joined ledger names by substring, in any
                            ' letter case, so "Cgst Output" is caught too. Any name containing
                            ' these letters is caught, including the selected ledger itself.
                            If LedgerNameContainsGST.ToUpper().Contains("IGST") Or LedgerNameContainsGST.ToUpper().Contains("CGST") Or LedgerNameContainsGST.ToUpper().Contains("SGST") Then
                                ' The voucher's first entry used the pre-added row, and each later
                                ' entry added one more row. The last count rows of the grid are
                                ' therefore exactly this voucher's rows. For example, with count 3
                                ' and RowCount 10, rows 9, 8 and 7 lose their voucher number. The
                                ' blank number is what the AutoFilter on column D uses later to
                                ' delete them.
                                For i1 As Integer = 1 To count
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - i1).Cells(3).Value = ""
                                Next
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                    ' A parse or read failure shows this message and moves on to the next ledger.
                    ' Rows already added for this ledger before the failure stay in the grid.
                    MessageBox.Show("Error in reading " & Ledger & " Transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

            Next

            ' This pass runs once over the whole grid, after all ledgers are read. It leaves only
            ' digits and dots in the two amount cells, so Excel can treat them as numbers.
            Try
                Dim rowIndex As Integer

                For rowIndex = 0 To DGV_DisplayExt.Rows.Count - 1

                    If DGV_DisplayExt.Rows(rowIndex).Cells(4).Value IsNot Nothing Then
                        ' The minus sign is dropped, so the sign of the amount is not kept in the
                        ' value. Which column an amount sits in, 4 or 5, is the only mark of its
                        ' direction.
                        DGV_DisplayExt.Rows(rowIndex).Cells(4).Value = DGV_DisplayExt.Rows(rowIndex).Cells(4).Value.ToString().Replace("-", "")
                        Dim B1Amt As String = DGV_DisplayExt.Rows(rowIndex).Cells(4).Value
                        ' In VB an empty string equals Nothing, so an empty amount skips the
                        ' filter and is written back unchanged.
                        If B1Amt <> Nothing Then
                            ' For Each walks the string as it was when the loop began. Each
                            ' Replace removes every copy of a rejected character at once. For
                            ' example, "₹ 1,250.00" becomes "1250.00". Two dots in one value would
                            ' both be kept.
                            For Each c As Char In B1Amt
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        B1Amt = B1Amt.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(rowIndex).Cells(4).Value = B1Amt
                    End If

                    If DGV_DisplayExt.Rows(rowIndex).Cells(5).Value IsNot Nothing Then
                        ' Cell 5 gets no separate minus-sign step. A "-" is neither a digit nor a
                        ' dot, so the filter below removes it anyway.
                        Dim B1Amt As String = DGV_DisplayExt.Rows(rowIndex).Cells(5).Value
                        If B1Amt <> Nothing Then
                            For Each c As Char In B1Amt
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        B1Amt = B1Amt.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(rowIndex).Cells(5).Value = B1Amt
                    End If

                Next
            Catch ex As Exception

            End Try

            ' These two alignments affect only the grid view. The sheet's alignment is set
            ' separately after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            GFName = "DayBook_Extract"

            ' When no ledger produced any row, the new sheet holds only the "No Records Found"
            ' line.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()
                ' Worksheets.Add takes Before, After, Count and Type. Passing the active sheet as
                ' After places the new sheet right after it, and the new sheet becomes active,
                ' which is why ActiveSheet is renamed next.
                Dim xlNewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Missing.Value, Missing.Value)
                Dim SheetFileNamePart As String = "IncomeVchWithoutGST"
                Try
                    ' If ListOfSheetNames fails, or Excel rejects the name, the error is ignored
                    ' and the sheet keeps the default name Excel gave it.
                    SheetFileName = ListOfSheetNames(SheetFileNamePart)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                ' The method returns at once on this path. The formatting, the deletion of the
                ' fallback file and the Sheet1 clean-up below do not run for an empty result.
                Exit Sub
            End If
            ' This adds the result sheet the same way, right after the active sheet. From here on,
            ' every ActiveSheet reference points at it.
            Dim xlNewSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Missing.Value, Missing.Value)

            Dim SheetFileNamePart1 As String = "IncomeVchWithoutGST"
            Try
                SheetFileName = ListOfSheetNames(SheetFileNamePart1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try

            For x As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                ' Excel cells are 1-based, so grid column x goes to sheet column x + 1. This fills
                ' row 1 with the grid's header texts.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, x + 1) = DGV_DisplayExt.Columns(x).HeaderText.ToString()
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The grid is copied without headers, because row 1 already holds them. The copy
                ' is Unicode text with tabs between cells, so each grid column pastes into its own
                ' sheet column and accented names survive. The user's clipboard contents are
                ' replaced.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll() 'copy all from datagrid
                ' If the grid yields no text, TryCast returns Nothing and Clipboard.SetText
                ' throws. That error is caught by the method's outer Catch.
                Dim testcopy As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(testcopy, TextDataFormat.UnicodeText)

                ' The paste starts at A3, which leaves row 2 empty. That empty row has a blank
                ' column D, so the later filter-and-delete step removes it together with the GST
                ' vouchers.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' With row 2 selected, FreezePanes keeps row 1, the headers, in view while the data
            ' scrolls.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Any column wider than 80 after AutoFit is capped at 80 and set to wrap, so long
            ' narrations or names do not stretch across the screen.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select

                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next

            ' From left to right, the date, voucher number and the two amount columns are
            ' right-aligned. The ledger, type, party and narration columns are left-aligned.
            Try
                Globals.ThisAddIn.Application.Cells(1, 1).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 2).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 3).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 7).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 8).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception

            End Try

            ' E and F hold grid cells 4 and 5, the two amount columns. They get Excel's built-in
            ' Comma style.
            Try
                'GRID
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            EndProgressBar()

            Try
                ' This deletes the file that the parse fallback may have written. It runs only on
                ' the success path, not when the method stops early.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            FreezeHeaderRow()
            Try
                HormoniseColName()
            Catch ex As Exception
            End Try

        Catch ex As Exception
            ' The method stops here, so the steps below do not run against whichever sheet is
            ' active.
            Globals.ThisAddIn.Application.ScreenUpdating = True 'if any error display screen
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
            MessageBox.Show("Error in Extraction: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try
            EmpRow()
        Catch ex As Exception

        End Try

        Try
            ' H is the narration column. Its width is fixed at 50 with wrapping, so long
            ' narrations grow the row's height rather than the column's width.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select()
            Globals.ThisAddIn.Application.Selection.ColumnWidth = 50
            With Globals.ThisAddIn.Application.Selection
                .WrapText = True
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Called with no arguments, Range.AutoFilter switches the filter on or off. The sheet
            ' is new here, so the call turns it on over the block starting at A1.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try

        Try
            'Delete the empty row
            Dim lrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & lrow & "").Select()
            ' Field 4 is column D, the voucher number, and the criterion "=" shows only blank
            ' cells. The rows left visible are the empty row 2, the rows of vouchers blanked for
            ' touching a GST ledger, and any row whose voucher number was empty from the start.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & lrow & "").AutoFilter(Field:=4, Criteria1:="=")
            ' While the filter is on, deleting the selected rows removes only the visible ones.
            ' The hidden rows, the vouchers that keep their number, stay on the sheet.
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' ShowAllData brings back the rows that are left and keeps the filter arrows. If no
            ' filter is active it throws, and the empty Catch ignores that.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception

        End Try
        Try
            CheckRecordsAvailableOrNot()
        Catch ex As Exception

        End Try

        EndProgressBar()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Deletes an empty sheet named exactly "Sheet1" in the workbook, with no prompt
            ' because alerts are off. If there is no such sheet, the error is swallowed.
            If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.Sheets("Sheet1").UsedRange) = 0 Then
                ' Because alerts are off, Excel deletes the sheet without asking for confirmation.
                Globals.ThisAddIn.Application.Sheets("Sheet1").Delete
            End If
        Catch ex As Exception

        End Try

        ' These steps run even after the earlier Try blocks fail, so the header row of the active
        ' sheet always ends up bold and centred.
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

    End Sub
End Class
