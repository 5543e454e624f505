' Builds an Excel worksheet of the vouchers that post to the ledgers checked in Chk_SelectLedger.
' It sends one XML export request per ledger, parses each reply and writes one DGV_DisplayExt row
' per ledger entry of every voucher. State passes through shared form fields: Ledger and
' RequestXML carry each request, and LedgerNameContainsGST with its counter gathers one voucher's
' ledger names for the TDS test. The grid collects rows from all ledgers and is cleaned before it
' is copied through the clipboard into a new sheet. Only after the paste does an AutoFilter on the
' voucher-number column delete the rows blanked for TDS vouchers, so this order must hold.
Imports System
Imports System.IO
Imports System.Xml
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.Marshal

Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Net.Mail
Imports System.Net.NetworkInformation

Imports System.Text.RegularExpressions
Imports WINCER_PF

Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists every ledger entry of the checked expense ledgers' vouchers and drops the vouchers that
    ''' also post to a ledger whose name contains TDS, so only vouchers without TDS remain.
    ''' </summary>
    Private Sub VouchersInLedgers_ExpVchWithoutTDS()
        processThread.Show("Extracting the Results...Please wait...")

        ' Neither setting is turned back on by the normal path through this method. The
        ' connection-error branch restores only ScreenUpdating, and the outer Catch restores both.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' StartProgressBar1 opens the progress display. EndProgressBar closes it at every exit
        ' below, and also once per ledger inside the loop.
        Try
            StartProgressBar1()
            ' GSTXML holds the raw reply text for the ledger being processed and is reset before
            ' each request.
            Dim GSTXML As String = Nothing

            ' RequestXML is cleared once, not once per ledger. If neither Rb_TallyGateway nor
            ' Rb_Custom is checked, it stays Nothing for every ledger when Response_TallyRequest
            ' is called.
            RequestXML = Nothing

            ' Each checked ledger is finished, from request through parsing to grid rows, before
            ' the next one starts. A voucher that posts to two checked ledgers is fetched and
            ' listed once for each of them.
            For Each lvItem3 As Object In Chk_SelectLedger.CheckedItems

                ' Ledger is a shared field. After the replacements below it holds the escaped
                ' name, and that is what the CHILDOF element and the later status message both
                ' use.
                Ledger = lvItem3.ToString

                ' The ampersand must be escaped before the accented letters below, because those
                ' replacements insert numeric references that begin with an ampersand. Running
                ' this step afterwards would turn &#194; into &amp;#194; and break the request.
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' Double quotes are dropped rather than escaped because the name is wrapped in
                ' literal double quotes inside CHILDOF. A name such as 12" Pipes is sent as 12
                ' Pipes.
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try
                End If
                ' Each circumflex capital and small letter is swapped for its decimal numeric
                ' character reference, so these letters travel as plain ASCII in the request. For
                ' example, Rôle is sent as R&#244;le. The Contains checks only skip a Replace that
                ' would change nothing.
                If Ledger.Contains("Â") Then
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

                ' Building the request, the call and the character fixups share one Try. Any
                ' exception that escapes it is reported as a connection error and ends the whole
                ' method, so the remaining checked ledgers are abandoned.
                Try

                    ' Both request shapes ask for the same collection: vouchers that are children
                    ' of the named ledger, with the listed fields fetched and EXPLODEFLAG set to
                    ' Yes. They differ only in whether date bounds are sent.
                    If Rb_TallyGateway.Checked = True Then

                        ' No SVFROMDATE or SVTODATE is included in this shape, so the request
                        ' carries no period.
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
                                                    "</STATICVARIABLES>" & _
                                                    "<TDL>" & _
                                                    "<TDLMESSAGE>" & _
                                                    "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" & _
                                                    "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
                                                    "<CHILDOF>""" & Ledger & """</CHILDOF>" & _
                                                    "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
                                                    "</COLLECTION>" & _
                                                    "</TDLMESSAGE>" & _
                                                    "</TDL>" & _
                                                    "</DESC>" & _
                                                    "</BODY>" & _
                                                    "</ENVELOPE>"

                    ElseIf Rb_Custom.Checked = True Then

                        ' The bounds come from Dtp_StartDate_Ext and Dtp_EndDate_Ext as
                        ' day/month/year with no zero padding, each wrapped in double quotes. Day
                        ' 5 of month 4 is written as 5/4/ followed by the four-digit year, not
                        ' 05/04/.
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
                                                "<SVFROMDATE TYPE=""Date"">""" & CStr(Dtp_StartDate_Ext.Value.Day) & "/" & CStr(Dtp_StartDate_Ext.Value.Month) & "/" & CStr(Dtp_StartDate_Ext.Value.Year) & """</SVFROMDATE>" & _
                                                "<SVTODATE TYPE=""Date"">""" & CStr(Dtp_EndDate_Ext.Value.Day) & "/" & CStr(Dtp_EndDate_Ext.Value.Month) & "/" & CStr(Dtp_EndDate_Ext.Value.Year) & """</SVTODATE>" & _
                                                "</STATICVARIABLES>" & _
                                                "<TDL>" & _
                                                "<TDLMESSAGE>" & _
                                                "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" & _
                                                "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
                                                "<CHILDOF>""" & Ledger & """</CHILDOF>" & _
                                                "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
                                                "</COLLECTION>" & _
                                                "</TDLMESSAGE>" & _
                                                "</TDL>" & _
                                                "</DESC>" & _
                                                "</BODY>" & _
                                                "</ENVELOPE>"

                    End If

                    GSTXML = Nothing

                    ' Response_TallyRequest takes no argument. The request reaches it only through
                    ' the RequestXML field set just above.
                    GSTXML = Response_TallyRequest()
                    ' When the escaped name holds one of the numeric references, every question
                    ' mark and every Unicode replacement character in the whole reply becomes that
                    ' accented letter. This touches narrations and party names too, not only the
                    ' ledger name. The ElseIf chain stops at the first reference it finds, so a
                    ' name with two different accented letters gets only one of them restored.
                    Try
                        If Ledger.Contains("&#194;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Û")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "â")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                GSTXML = GSTXML.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                GSTXML = GSTXML.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ' When the name has none of those references, every question mark
                            ' anywhere in the reply is removed. Unicode replacement characters are
                            ' left as they are.
                            GSTXML = GSTXML.Replace("?", "")

                        End If

                    Catch ex As Exception

                    End Try

                    ' HttpReplace takes no arguments, and any failure in it is ignored here and
                    ' again just after this block.
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' On a connection error the progress bar is closed and ScreenUpdating restored
                    ' before leaving. No sheet is created and DisplayAlerts stays off.
                    EndProgressBar()
                    System.Windows.Forms.MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                EndProgressBar()
                ' The status line shows the escaped form of the name, so an accented ledger
                ' appears with its numeric references.
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' In VB, comparing a String to Nothing with = is also true for an empty string. So
                ' both a missing reply and an empty reply skip this ledger without adding any
                ' rows.
                If GSTXML = Nothing Then
                    EndProgressBar()
                    Continue For
                End If

                Try
                    Dim input As String = GSTXML
                    ' Encoded line breaks and &quot; entities are stripped from the raw text
                    ' before parsing, so narrations come out on one line without double quotes.
                    ' For example, Paid&#13;&#10;cash becomes Paidcash.
                    Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = pattern.Replace(input, "")
                    GSTXML = result
                Catch ex As Exception

                End Try

                Try

                    ' Character code 5 is not allowed in XML 1.0 and would make Load throw, so it
                    ' is turned into a space first.
                    GSTXML = GSTXML.Replace(ChrW(5), " ")

                Catch ex As Exception

                End Try

                ' A failure while parsing or walking this reply ends work on this ledger without a
                ' message. Rows already added stay in the grid, and the loop moves to the next
                ' checked ledger.
                Try

                    Dim xmlDocument As XmlDocument = New XmlDocument()
                    ' When the text will not parse as it is, GetNewXMLFile is given the same text
                    ' and the document is loaded from test_Db.XML under pfFolderPath instead. That
                    ' file is deleted near the end of a run that reaches the sheet formatting. If
                    ' this second Load also throws, the enclosing Catch skips the ledger.
                    Try
                        xmlDocument.Load(New StringReader(GSTXML))
                    Catch ex As Exception
                        GetNewXMLFile(GSTXML)
                        xmlDocument.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' Only VOUCHER elements directly under the reply's COLLECTION are read. An
                    ' empty list adds nothing for this ledger.
                    Dim nodes As XmlNodeList = xmlDocument.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each vchnode As XmlNode In nodes

                        ' These per-voucher values start fresh for each voucher. The name
                        ' accumulator and its counter are shared fields that are reset here,
                        ' filled by the entry loops and read by the TDS test once all of this
                        ' voucher's rows are written.
                        Dim Date_Ext As String = ""
                        Dim VoucherType_Ext As String = ""
                        Dim InstrumentNo_Ext As String = ""
                        Dim PartyName_Ext As String = ""
                        Dim Narration_Ext As String = Nothing
                        Dim Date_NewFormat As String = Nothing
                        Dim isOptional_Ext As String = "NO"
                        LedgerNameContainsGST = Nothing
                        LedgerNameContainsGST_Count = 0

                        ' The reads run in order inside one Try, and a missing node throws at its
                        ' SelectSingleNode so the rest of the block is skipped. A voucher without
                        ' VOUCHERNUMBER therefore keeps an empty number, and its rows are later
                        ' removed by the blank-number filter just as TDS vouchers are.
                        Try
                            Date_Ext = vchnode.SelectSingleNode("DATE").InnerText
                            VoucherType_Ext = vchnode.SelectSingleNode("VOUCHERTYPENAME").InnerText

                            Try
                                ' Continue For inside this Try applies to the voucher loop, so
                                ' Attendance vouchers are dropped before any grid row is added for
                                ' them.
                                If VoucherType_Ext = "Attendance" Then Continue For
                            Catch ex As Exception

                            End Try

                            InstrumentNo_Ext = vchnode.SelectSingleNode("VOUCHERNUMBER").InnerText

                            isOptional_Ext = vchnode.SelectSingleNode("ISOPTIONAL").InnerText
                            ' Optional vouchers stay in the list, but their number is prefixed.
                            ' Number 45 becomes (Optional) 45. The comparison ignores case.
                            If LCase(isOptional_Ext) = LCase("Yes") Then
                                InstrumentNo_Ext = "(Optional) " & InstrumentNo_Ext
                            End If

                        Catch ex As Exception

                        End Try

                        Try
                            PartyName_Ext = vchnode.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            Narration_Ext = vchnode.SelectSingleNode("NARRATION").InnerText
                            Narration_Ext = Narration_Ext.Replace("&#13;&#10;", "")

                        Catch ex As Exception

                        End Try

                        ' DATE is read as eight digits: the year in positions 0 to 3, the month in
                        ' 4 to 5 and the day in 6 to 7. Both paths produce the day, then whatever
                        ' getMonthName returns for the two month digits, then the year, separated
                        ' by spaces. The CDate step succeeds only when the pieces form a valid
                        ' date, and its value is replaced straight after. If DATE is shorter than
                        ' eight characters, the Substring in the Catch throws and the rest of the
                        ' ledger is skipped.
                        Try
                            If Date_Ext IsNot Nothing AndAlso Date_Ext <> "" Then
                                Date_NewFormat = CDate(Date_Ext.Substring(6, 2) & "/" & Date_Ext.Substring(4, 2) & "/" & Date_Ext.Substring(0, 4))
                                Date_NewFormat = Date_Ext.Substring(6, 2) & " " & getMonthName(Date_Ext.Substring(4, 2)) & " " & Date_Ext.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            Date_NewFormat = Date_Ext.Substring(6, 2) & " " & getMonthName(Date_Ext.Substring(4, 2)) & " " & Date_Ext.Substring(0, 4)
                        End Try

                        ' ColumnCount is set to 8 before each Rows.Add so that every cell index
                        ' used below exists. Column 0 is the date, 1 the ledger, 2 the voucher
                        ' type, 3 the voucher number, 4 and 5 the amounts, 6 the party and 7 the
                        ' narration.
                        Try

                            DGV_DisplayExt.Refresh()
                            DGV_DisplayExt.ColumnCount = 8

                        Catch ex As Exception

                        End Try
                        ' The voucher's first row is the only one that carries the narration. Rows
                        ' added later for its other entries leave column 7 empty.
                        DGV_DisplayExt.Rows.Add()

                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Date_NewFormat

                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType_Ext

                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = InstrumentNo_Ext
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName_Ext
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(7).Value = Narration_Ext

                        ' LedgerCount is shared by this loop and the two that follow. Only the
                        ' first entry found in any of the three lists is written onto the voucher
                        ' row, and each later entry adds a new row repeating the date, type,
                        ' number and party. A voucher with two entries here and one in
                        ' ALLLEDGERENTRIES.LIST fills three rows.
                        Dim LedgerEntryNodes As XmlNodeList = vchnode.SelectNodes("LEDGERENTRIES.LIST")
                        Dim LedgerCount As Integer = 0
                        For Each ledgernode As XmlNode In LedgerEntryNodes

                            If LedgerCount = 0 Then

                                Dim LedgerName As String = ""
                                Dim LedgerAmount As String = ""

                                Try
                                    LedgerName = ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                    ' Each name is appended with " , " as a separator and the
                                    ' counter rises by one. After entries Rent, TDS Payable and
                                    ' Vendor, the accumulator reads "Rent , TDS Payable , Vendor ,
                                    ' " and the count is 3. If LEDGERNAME is missing, neither
                                    ' changes, but the row is still written.
                                    LedgerNameContainsGST = LedgerNameContainsGST & LedgerName & " , "
                                    LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                    LedgerAmount = ledgernode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                ' The sign decides the column. Amount text containing a minus goes
                                ' to column 4 with the minus removed, and any other text goes to
                                ' column 5. So -1500.00 shows as 1500.00 in column 4, while
                                ' 1500.00 stays as it is in column 5.
                                If LedgerAmount.Contains("-") Then

                                    ' When the amount text contains an equals sign, only the piece
                                    ' between the first and second equals signs is kept, and the
                                    ' rupee prefix is stripped from it. For example, "x = -₹
                                    ' 820.00" leaves " 820.00". Leftover spaces or other
                                    ' characters are removed later by the numeric clean-up pass.
                                    If LedgerAmount.Contains("=") Then
                                        Dim values() As String = LedgerAmount.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = values(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                    End If

                                Else

                                    If LedgerAmount.Contains("=") Then
                                        Dim values() As String = LedgerAmount.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = values(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                    End If

                                End If

                            Else

                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 8

                                Catch ex As Exception

                                End Try
                                ' This further-entry branch repeats the voucher's header fields on
                                ' its own new row, so each row can be read, filtered and deleted
                                ' on its own in the sheet.
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Date_NewFormat

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType_Ext

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = InstrumentNo_Ext
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName_Ext

                                Dim LedgerName As String = ""
                                Dim LedgerAmount As String = ""

                                Try
                                    LedgerName = ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerNameContainsGST = LedgerNameContainsGST & LedgerName & " , "
                                    LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                    LedgerAmount = ledgernode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                If LedgerAmount.Contains("-") Then

                                    If LedgerAmount.Contains("=") Then
                                        Dim values() As String = LedgerAmount.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = values(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                    End If

                                Else

                                    If LedgerAmount.Contains("=") Then
                                        Dim values() As String = LedgerAmount.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = values(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                    End If

                                End If

                            End If
                            LedgerCount = LedgerCount + 1

                        Next

                        ' Entries from ALLLEDGERENTRIES.LIST follow those from LEDGERENTRIES.LIST
                        ' and are handled the same way. An exception here skips only the rest of
                        ' this list, and the inventory allocations below are still read.
                        Try
                            Dim AllLedgerEntryNodes As XmlNodeList = vchnode.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each ledgernode As XmlNode In AllLedgerEntryNodes

                                If LedgerCount = 0 Then

                                    Dim LedgerName As String = ""
                                    Dim LedgerAmount As String = ""

                                    Try
                                        LedgerName = ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST = LedgerNameContainsGST & LedgerName & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                        LedgerAmount = ledgernode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                    If LedgerAmount.Contains("-") Then

                                        If LedgerAmount.Contains("=") Then
                                            Dim values() As String = LedgerAmount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = values(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If

                                    Else

                                        If LedgerAmount.Contains("=") Then
                                            Dim values() As String = LedgerAmount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = values(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If

                                    End If

                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8

                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Date_NewFormat

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType_Ext

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = InstrumentNo_Ext
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName_Ext

                                    Dim LedgerName As String = ""
                                    Dim LedgerAmount As String = ""

                                    Try
                                        LedgerName = ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST = LedgerNameContainsGST & LedgerName & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                        LedgerAmount = ledgernode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                    If LedgerAmount.Contains("-") Then

                                        If LedgerAmount.Contains("=") Then
                                            Dim values() As String = LedgerAmount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = values(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If

                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Dim values() As String = LedgerAmount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = values(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If

                                    End If

                                End If
                                LedgerCount = LedgerCount + 1

                            Next

                        Catch ex As Exception

                        End Try

                        Try

                            ' Accounting allocations nested under each inventory entry are a third
                            ' source of ledger entries. Ledgers reached only through stock lines
                            ' also get rows and count toward the TDS test.
                            Dim AllInventoryLedgerEntryNodes As XmlNodeList = vchnode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            For Each ledgernode As XmlNode In AllInventoryLedgerEntryNodes

                                If LedgerCount = 0 Then

                                    Dim LedgerName As String = ""
                                    Dim LedgerAmount As String = ""

                                    Try
                                        LedgerName = ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST = LedgerNameContainsGST & LedgerName & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                        LedgerAmount = ledgernode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                    If LedgerAmount.Contains("-") Then

                                        If LedgerAmount.Contains("=") Then
                                            Dim values() As String = LedgerAmount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = values(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If

                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Dim values() As String = LedgerAmount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = values(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If

                                    End If

                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8

                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Date_NewFormat

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType_Ext

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = InstrumentNo_Ext
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName_Ext

                                    Dim LedgerName As String = ""
                                    Dim LedgerAmount As String = ""

                                    Try
                                        LedgerName = ledgernode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST = LedgerNameContainsGST & LedgerName & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                        LedgerAmount = ledgernode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName

                                    If LedgerAmount.Contains("-") Then

                                        If LedgerAmount.Contains("=") Then
                                            Dim values() As String = LedgerAmount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = values(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedgerAmount.Replace("-", "")
                                        End If

                                    Else
                                        If LedgerAmount.Contains("=") Then
                                            Dim values() As String = LedgerAmount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = values(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedgerAmount
                                        End If

                                    End If

                                End If
                                LedgerCount = LedgerCount + 1

                            Next

                        Catch ex As Exception

                        End Try

                        Try
                            ' The test is a case-insensitive substring match over all the names
                            ' gathered for this voucher, so names such as tds payable or Rent TDS
                            ' both mark it. YY walks back from the newest row over this voucher's
                            ' own rows and blanks their voucher number so the later filter deletes
                            ' them. With a count of 3, rows RowCount-1, RowCount-2 and RowCount-3
                            ' are cleared. If no name was read, the accumulator is still Nothing,
                            ' ToUpper throws, and the rows are left as they are.
                            If LedgerNameContainsGST.ToUpper().Contains("TDS") Then
                                For YY As Integer = 1 To LedgerNameContainsGST_Count
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - YY).Cells(3).Value = ""
                                Next
                            End If
                        Catch ex As Exception

                        End Try

                    Next

                Catch ex As Exception

                End Try

            Next

            Try
                ' Once every ledger is done, both amount columns are reduced to digits and dots.
                ' Column 4 first loses any minus, and then every other character is removed from
                ' both columns. For example, " ₹ 1,500.00 Dr" becomes 1500.00.
                For y As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                    If DGV_DisplayExt.Rows(y).Cells(4).Value IsNot Nothing Then
                        DGV_DisplayExt.Rows(y).Cells(4).Value = DGV_DisplayExt.Rows(y).Cells(4).Value.ToString().Replace("-", "")
                        Dim value As String = DGV_DisplayExt.Rows(y).Cells(4).Value
                        ' `value <> Nothing` is false for an empty string, so an empty cell is
                        ' written back unchanged.
                        If (value <> Nothing) Then
                            Dim nonNunericCharacters As String = value

                            ' The loop walks a copy of the original text while value shrinks.
                            ' Replace removes every occurrence of a character at once, so a
                            ' character that repeats is simply not found again.
                            For Each c As Char In nonNunericCharacters
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        value = value.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(y).Cells(4).Value = value
                    End If

                    If DGV_DisplayExt.Rows(y).Cells(5).Value IsNot Nothing Then
                        Dim value As String = DGV_DisplayExt.Rows(y).Cells(5).Value

                        If (value <> Nothing) Then
                            Dim nonNunericCharacters As String = value

                            For Each c As Char In nonNunericCharacters
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        value = value.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(y).Cells(5).Value = value
                    End If
                Next
            Catch ex As Exception

            End Try

            ' The amount columns are right aligned in the grid. The sheet alignment is set
            ' separately after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            GFName = "DayBook_Extract"
            ' When no rows were gathered, a new sheet is still added with only "No Records Found"
            ' in bold in A1. Exit Sub then skips everything below, including the temporary-file
            ' deletion, EmpRow, the filter-delete step and the closing EndProgressBar.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()
                ' Worksheets.Add given only its second argument places the new sheet after the
                ' active one and activates it, so every later ActiveSheet reference points at it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), , )
                Dim sheetName As String = "ExpVchWithoutTDS"
                Try

                    ' ListOfSheetNames supplies the name given to the sheet. If that call or the
                    ' rename fails, the sheet keeps Excel's default name.
                    SheetFileName = ListOfSheetNames(sheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

                Exit Sub
            End If
            ' Same placement as the empty case: the result sheet is added after the sheet that was
            ' active and becomes the target of all the writes below.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), , )
            Dim sheetName1 As String = "ExpVchWithoutTDS"
            Try

                SheetFileName = ListOfSheetNames(sheetName1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception

            End Try

            Try
                ' Delimiters runs before the paste, and any failure in it is ignored.
                Delimiters()
            Catch ex As Exception

            End Try
            ' Row 1 gets the grid's header texts. Data is pasted from A3, which leaves row 2 empty
            ' until the blank-number filter removes it.
            For J As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, J + 1) = DGV_DisplayExt.Columns(J).HeaderText.ToString
            Next

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").entirerow.Font.Bold = True

            ' The grid is copied without headers as Unicode text, with tabs between columns and
            ' one line per row, so Excel splits the paste into cells. This replaces whatever was
            ' on the user's clipboard.
            DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

            DGV_DisplayExt.SelectAll()

            ' SelectAll just selected every cell, so GetClipboardContent covers the whole grid.
            ' The UnicodeText form is the tab-separated text that the paste at A3 expects.
            Dim dataObj As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

            Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()

            Globals.ThisAddIn.Application.ActiveSheet.Paste()

            ReleaseObject1(Globals.ThisAddIn.Application.ActiveSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Dim iCol As Object
            ' Every used column is measured after AutoFit. Any column wider than 80 is capped at
            ' 80 and set to wrap, so long narrations wrap instead of stretching the sheet.
            For iCol = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1).select()
            Next
            ' Columns A, D, E and F are right aligned, and B, C, G and H left aligned. This
            ' overrides the earlier left alignment of column A. If a step throws, the steps after
            ' it in this block are skipped.
            Try

                Globals.ThisAddIn.Application.Cells(1, 1).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 2).EntireColumn.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 3).EntireColumn.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 7).EntireColumn.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 8).EntireColumn.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' Columns E and F, which hold the two amount columns, get the Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()
            Try

                ' test_Db.XML is removed if a ledger's fallback load created it. Reaching this
                ' point requires that no exception escaped the outer Try.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then

                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                End If

            Catch ex As Exception

            End Try
            Call FreezeHeaderRow()

            Try
                Call HormoniseColName()
            Catch ex As Exception

            End Try

        Catch ex As Exception
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

        Try
            ' EmpRow runs after the outer Try whether that block finished or failed. Only the
            ' empty-grid path never reaches it.
            EmpRow()
        Catch ex As Exception

        End Try

        Try
            ' Column H holds the narrations. It gets a fixed width of 50 with wrapping, and
            ' AutoFilter on A1 then adds filter buttons to the header row's region.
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
            Globals.ThisAddIn.Application.Selection.AutoFilter()

        Catch ex As Exception

        End Try

        Try
            ' lastRow is the last used row because the used range starts at the header in row 1.
            Dim lastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & CStr(lastRow) & "").Select()

            ' Filtering field 4, column D, for blanks leaves visible only the rows with an empty
            ' voucher number: the rows blanked for TDS vouchers, the empty row 2 and any voucher
            ' that had no number. Deleting the selected rows 2 to lastRow removes only those
            ' visible rows, and ShowAllData then clears the filter. Row 2 is always blank, so at
            ' least one row stays visible.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & CStr(lastRow) & "").AutoFilter(Field:=4, Criteria1:="=")
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception

        End Try

        Try
            ' CheckRecordsAvailableOrNot runs only after the TDS rows have been deleted, so it
            ' sees the final sheet.
            CheckRecordsAvailableOrNot()

        Catch ex As Exception

        End Try

        EndProgressBar()

        Try
            ' A sheet named Sheet1 is deleted if it exists. With alerts off, no confirmation
            ' dialog appears, and when no such sheet exists the error is ignored.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets("Sheet1").Delete()
        Catch ex As Exception

        End Try

        ' Last, A1 on the active sheet is selected and the header row is centred and bolded again
        ' after the deletions.
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
    End Sub

End Class
