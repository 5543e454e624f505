' Builds an XML export request for each ledger ticked in Chk_ListOfLedgers, covering the year span
' held in GlobalVariable1, and sends it through GlobalVariable1.Response_TallyRequest. The reply
' text is then cleaned until XmlDocument can load it. The reply's sibling elements (date, account,
' type, number, debit, credit) are paired up by position, and only vouchers whose type is "Rcpt"
' become rows in DGV_LedVch_Summary, which gathers rows across all ledgers. After the loop, the
' grid goes through the clipboard onto one new worksheet, which is then formatted, sorted,
' optionally extended by AddingParentAndPrimaryGroup, and filtered. If there are no rows at all, a
' sheet reading "No Records Found" is written instead. The form fields Ledger, SelectedLedgerName,
' Validation and NoRecord_All are shared with the rest of the class, and NoRecord_All receives
' each ledger whose reply could not be loaded or tabulated.
Imports System.IO
Imports System.Management
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml

Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.CallType
Imports Microsoft.VisualBasic.CompilerServices
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports Mixpanel
Imports Newtonsoft.Json
Imports System.Net.Http

Imports WINCER_GRD
Imports WINCER_PF

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs one request and reply per checked ledger, then writes a single sheet for all of them;
    ''' the grid is the only place rows collect between iterations.
    ''' </summary>
    Private Sub ListOfLedgersDetails4LedgersWithReceipt()
        ' Screen updating and alerts stay off for the whole run. ScreenUpdating is turned back on
        ' only in the reply-failure handler, and DisplayAlerts is never turned back on, so the
        ' sheet deletions further down go through without a confirmation prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' SelectAll runs before CheckedItems is read, so the loop works on whatever checked
            ' state it leaves; if it throws, the ticks already in the list are used.
            GlobalVariable1.SelectAll(Chk_ListOfLedgers)

        Catch ex As Exception

        End Try
        ' Rows are cleared and the data source dropped so that Rows.Add can fill the grid by hand;
        ' rows from every ledger pile up here until the export after the loop.
        DGV_LedVch_Summary.Rows.Clear()
        DGV_LedVch_Summary.DataSource = Nothing
        ' The progress bar is started once but ended in several places inside the loop (reply
        ' failure, before the status text, empty reply, parse failure), so it can be ended more
        ' than once.
        GlobalVariable1.StartProgressBar1()
        Dim strLed_Bal As String = Nothing
        GlobalVariable1.RequestXML = Nothing
        ' Ledger and SelectedLedgerName are form fields, so after the loop they still hold the
        ' last ledger handled.
        For Each lstitem In Chk_ListOfLedgers.CheckedItems
            Ledger = lstitem.ToString
            ' Each check below runs in turn, so every listed character found is rewritten. The
            ' reverse chain at 291 follows the same order.
            If Ledger.Contains("&") Then
                ' Ampersand must go first. If it ran after the angle-bracket or accent
                ' replacements, the & inside "&lt;" or "&#194;" would be escaped again, so "<"
                ' would end up as "&amp;lt;" in the request.
                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try

            End If
            ' Angle brackets would otherwise close or open tags inside LEDGERNAME; for example
            ' "A<B" is sent as "A&lt;B". Replace does nothing when the character is absent.
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
            If Ledger.Contains("""") Then
                Try
                    ' Double quotes are dropped rather than escaped, so a name such as 'Cash
                    ' "Main"' is sent as 'Cash Main'.
                    Ledger = Ledger.Replace("""", "")
                Catch ex As Exception

                End Try

            End If
            If Ledger.Contains("Â") Then
                Try
                    ' Accented letters are sent as decimal character references. For example, Â is
                    ' U+00C2, 194 in decimal, so it becomes &#194;.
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
            ' SelectedLedgerName receives the escaped form, with "&amp;" and any character
            ' references in place.
            SelectedLedgerName = Ledger
            Try
                ' Both radio-button branches build the same request: the Ledger Vouchers report
                ' for the escaped name, with voucher numbers exploded and the range fixed from
                ' 01/04 of gReMinVal to 31/03 of gReMaxVal. When gReMaxVal is one more than
                ' gReMinVal, that spans twelve months from April to March.
                If Rb_TallyGateway.Checked = True Then
                    GlobalVariable1.RequestXML = "<ENVELOPE>" &
                    "<HEADER>" &
                     "<VERSION>1</VERSION>" &
                    "<TALLYREQUEST>Export</TALLYREQUEST>" &
                    "<TYPE>Data</TYPE>" &
                    "<ID>Ledger Vouchers</ID>" &
                    "</HEADER>" &
                    "<BODY>" &
                   "<DESC>" &
                    "<STATICVARIABLES>" &
                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                    "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" &
                    "</STATICVARIABLES>" &
                    "<TDL>" &
                    "<TDLMESSAGE>" &
                    "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" &
                    "<ADD> SET:ExplodeVNum :""Yes""</ADD>" &
                    "<ADD> SET: ExplodeFlag :""No""</ADD>" &
                    "<ADD> SET: SVFROMDATE :""01/04/" & GlobalVariable1.gReMinVal & """</ADD>" &
                    "<ADD> SET: SVTODATE :""31/03/" & GlobalVariable1.gReMaxVal & """</ADD>" &
                    "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" &
                    "</REPORT>" &
                    "</TDLMESSAGE>" &
                    "</TDL>" &
                    "</DESC>" &
                    "</BODY>" &
                    "</ENVELOPE>"

                ElseIf Rb_Custom.Checked = True Then
                    ' If neither radio button is checked, RequestXML is not rebuilt. It keeps the
                    ' previous ledger's request, or Nothing for the first ledger, as set before
                    ' the loop.
                    GlobalVariable1.RequestXML = "<ENVELOPE>" &
                    "<HEADER>" &
                     "<VERSION>1</VERSION>" &
                    "<TALLYREQUEST>Export</TALLYREQUEST>" &
                    "<TYPE>Data</TYPE>" &
                    "<ID>Ledger Vouchers</ID>" &
                    "</HEADER>" &
                    "<BODY>" &
                   "<DESC>" &
                    "<STATICVARIABLES>" &
                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                    "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" &
                    "</STATICVARIABLES>" &
                    "<TDL>" &
                    "<TDLMESSAGE>" &
                    "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" &
                    "<ADD> SET:ExplodeVNum :""Yes""</ADD>" &
                    "<ADD> SET: ExplodeFlag :""No""</ADD>" &
                    "<ADD> SET: SVFROMDATE :""01/04/" & GlobalVariable1.gReMinVal & """</ADD>" &
                    "<ADD> SET: SVTODATE :""31/03/" & GlobalVariable1.gReMaxVal & """</ADD>" &
                    "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" &
                    "</REPORT>" &
                    "</TDLMESSAGE>" &
                    "</TDL>" &
                    "</DESC>" &
                    "</BODY>" &
                    "</ENVELOPE>"
                End If

                'This function is used to call the TallyRequest function to retrive the data in XML form
                strLed_Bal = Nothing

                ' The reply arrives as one string. Any exception from this call or from the text
                ' handling up to the HttpReplace call lands in the catch below, which reports that
                ' no response was received.
                strLed_Bal = GlobalVariable1.Response_TallyRequest()
                If Ledger.Contains("&#194;") Then
                    '"&#194;" = "Â"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "Â")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "Â")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#264;") Then
                    '"&#264;" = "Ĉ"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#202;") Then
                    '"&#202;" = "Ê"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#284;") Then
                    '"&#284;" = "Ĝ"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#292;") Then
                    '"&#292;" = "Ĥ"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    '"&#206;" = "Î"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "Î")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "Î")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#308;") Then
                    '"&#308;" = "Ĵ"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#212;") Then
                    '"&#212;" = "Ô"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "Ô")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#348;") Then
                    '"&#348;" = "Ŝ"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    '"&#219;" = "Û"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "Û")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "Û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    '"&#372;" = "Ŵ"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    '"&#374;" = "Ŷ"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    '"&#7824;" = "Ẑ"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    '"&#226;" = "â"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "â")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    '"&#265;" = "ĉ"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    '"&#234;" = "ê"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "ê")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    '"&#285;" = "ĝ"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    '"&#293;" = "ĥ"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    '"&#238;" = "î"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "î")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    '"&#309;" = "ĵ"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    '"&#244;" = "ô"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "ô")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    '"&#349;" = "ŝ"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    '"&#251;" = "û"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "û")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    '"&#373;" = "ŵ"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    '"&#375;" = "ŷ"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    '"&#7825;" = "ẑ"
                    Try
                        strLed_Bal = strLed_Bal.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        strLed_Bal = strLed_Bal.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try
                Else
                    strLed_Bal = strLed_Bal.Replace("?", "")
                End If

                ' A reply holding only an empty ENVELOPE element means nothing came back for this
                ' ledger. Validation becomes "Yes" and the ledger is skipped before any sheet is
                ' added.
                If strLed_Bal.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"

                    Continue For
                Else
                    Validation = "No"
                    Try
                        ' HttpReplace is called here and again right after this Try block, so it
                        ' runs twice for each ledger whose reply has content.
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                ' On failure, the progress bar is ended and screen updating switched back on
                ' before the message. If a reply string had already been received, processing
                ' carries on with it; otherwise the ledger is skipped.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                GlobalVariable1.EndProgressBar()
                If strLed_Bal Is Nothing Then Continue For
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex1 As Exception

            End Try

            Dim ObjLedgerXML As String = Nothing
            ObjLedgerXML = RTxt_XML.Text
            ObjLedgerXML = strLed_Bal

            ' The raw reply is put on the clipboard and cleared again after the clean-up below.
            ' Clipboard.SetText throws on an empty string, and this call sits outside any Try, so
            ' an empty reply ends the whole method with that exception.
            Clipboard.SetText(ObjLedgerXML)

            ' Worksheets.Add makes the new sheet active, so the ActiveSheet.Delete further down
            ' removes this same sheet; nothing is written to it in between.
            Dim CombinSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim objXML As XmlDocument
            Try
                Try
                    ' Raw CR and LF become spaces, which is why the fixed patterns below expect
                    ' runs of spaces between tags.
                    ObjLedgerXML = ObjLedgerXML.Replace(vbCr, " ")
                Catch ex As Exception

                End Try
                Try
                    ObjLedgerXML = ObjLedgerXML.Replace(vbLf, " ")
                Catch ex As Exception

                End Try

                ' Empty date elements are removed before parsing, so they are not counted among
                ' the DSPVCHDATE nodes that decide how many rows are read.
                If ObjLedgerXML.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    ObjLedgerXML = ObjLedgerXML.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If ObjLedgerXML.Contains("</DSPVCHCRAMT>") Then
                    ' Every credit-amount closing tag gets an empty narration element after it, so
                    ' a credit amount with no narration still has one following it.
                    ObjLedgerXML = ObjLedgerXML.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                ' For example, "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>Text" first became
                ' "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>
                ' <VCHLEDNARREXPLOSION>Text", and this Replace turns it back. The match needs
                ' exactly six spaces between the tags; any other spacing leaves both elements in
                ' place.
                If ObjLedgerXML.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    ObjLedgerXML = ObjLedgerXML.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try

            strLed_Bal = ObjLedgerXML

            Try
                ' Every double-quote character in the reply is stripped and the ends trimmed. This
                ' happens after the narration fix-up and before the regex pass.
                strLed_Bal = strLed_Bal.Replace(Chr(34), "").Trim
            Catch ex As Exception

            End Try
            Try
                Clipboard.Clear()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' With DisplayAlerts off, the sheet is deleted without a prompt; if the delete
                ' throws, the extra sheet stays in the workbook.
                Globals.ThisAddIn.Application.ActiveSheet.Delete
            Catch ex As Exception

            End Try

            ' The progress bar is ended for each ledger before the status text naming it is shown.
            GlobalVariable1.EndProgressBar()
            ' Ledger is still in its escaped form here, so the message shows "&amp;" where the
            ' name has "&".
            processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            ' In Visual Basic a string compared with = Nothing also counts as equal when it is the
            ' empty string, so an empty result takes this branch and skips the regex clean-up.
            If strLed_Bal = Nothing Then
                GlobalVariable1.EndProgressBar()
            Else
                Try
                    Dim inputXML As String = strLed_Bal
                    ' Encoded CR/LF and &quot; are removed with nothing put in their place. For
                    ' example, "Cash&#13;&#10;Sales" becomes "CashSales", whereas raw CR and LF
                    ' were turned into spaces at 651.
                    Dim myRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim cleanedXML As String = myRegex.Replace(inputXML, "")
                    strLed_Bal = cleanedXML
                Catch ex As Exception

                End Try
            End If
            Try

                ' Chr(5) is a control character that XML 1.0 does not allow, so XmlDocument.Load
                ' would reject text containing it; it becomes a space instead.
                strLed_Bal = strLed_Bal.Replace(Chr(5), " ")

            Catch ex As Exception

            End Try

            Try

                objXML = New XmlDocument
                ' With no resolver set, the document loads without fetching anything that DTD or
                ' external entity references point to.
                objXML.XmlResolver = Nothing
                Try
                    objXML.Load(New StringReader(strLed_Bal))

                Catch ex As Exception
                    ' If parsing from memory fails, the text is passed to GetNewXMLFile and the
                    ' document is read from test_Db.XML under pfFolderPath instead. A failure
                    ' there goes to the outer catch, which lists the ledger in NoRecord_All. The
                    ' file is deleted at the end of the export branch if it exists.
                    GetNewXMLFile(strLed_Bal)
                    objXML.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Try
                    strLed_Bal = strLed_Bal.Replace("&amp:", "&")
                Catch ex As Exception

                End Try
                Dim myNLst As XmlNodeList
                ' The absolute path "/ENVELOPE" matches only a root element named ENVELOPE, so the
                ' loop below runs once or not at all; a root with any other name adds no rows for
                ' this ledger.
                myNLst = objXML.DocumentElement.SelectNodes("/ENVELOPE")

                ' Six parallel lists, one per element name, are matched by position: item i of
                ' each list is taken to belong to the i-th voucher. They stay aligned only if
                ' every voucher contributes one element of each kind and no Add is skipped by a
                ' caught exception.
                Dim VchLed1DtST As String = Nothing
                Dim VchLed1DtLst As New ArrayList
                Dim vchled1LnST As String = Nothing
                Dim vchled1LnLst As New ArrayList
                Dim Vchlednarrexplosion1_ST As String = Nothing
                Dim Vchlednarrexplosion1_Lst As New ArrayList
                Dim Narration_ST As String = Nothing
                Dim NarrationLst As New ArrayList
                Dim LedBal As String = Nothing
                Dim LedBal1Lst As New ArrayList
                Dim StrValue As String = Nothing
                Dim LedBal2Lst As New ArrayList

                For Each envelope As XmlNode In myNLst

                    Dim myNLst1 As XmlNodeList
                    Dim i As Integer = 0
                    ' Only direct children of ENVELOPE are read, and the number of date nodes
                    ' found here sets how many rows the final loop reads.
                    myNLst1 = envelope.SelectNodes("DSPVCHDATE") 'Level 2
                    For Each ledger_Voucher_Details As XmlNode In myNLst1

                        Try
                            VchLed1DtST = ledger_Voucher_Details.InnerText

                            ' The date text is wrapped as CDate('...') and stays wrapped through
                            ' the grid and the paste. The two Replace calls on column A, after
                            ' formatting, strip the wrapper again and leave the bare value in the
                            ' cell.
                            VchLed1DtST = "CDate('" & VchLed1DtST & "')"
                            VchLed1DtLst.Add(VchLed1DtST)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim myNLst2 As XmlNodeList
                    myNLst2 = envelope.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each vch1LnNd As XmlNode In myNLst2

                        Try
                            vchled1LnST = vch1LnNd.InnerText
                            vchled1LnLst.Add(vchled1LnST)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim myNLst4 As XmlNodeList
                    myNLst4 = envelope.SelectNodes("DSPVCHTYPE")
                    For Each Vchlednarrexplosion1 As XmlNode In myNLst4

                        Try

                            ' An empty type is stored as "-" so it still takes its slot; only
                            ' entries equal to "Rcpt" produce rows later.
                            If Not Vchlednarrexplosion1.InnerText = "" Then
                                Vchlednarrexplosion1_ST = Vchlednarrexplosion1.InnerText
                            Else
                                Vchlednarrexplosion1_ST = "-"
                            End If
                            Vchlednarrexplosion1_Lst.Add(Vchlednarrexplosion1_ST)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim myNLst7 As XmlNodeList
                    myNLst7 = envelope.SelectNodes("DSPEXPLVCHNUMBER")

                    For Each ledger_Balance As XmlNode In myNLst7
                        Try
                            If Not ledger_Balance.InnerText = "" Then
                                Narration_ST = ledger_Balance.InnerText
                                ' The first six characters are cut, then the value is trimmed and
                                ' its last character cut; "ABCDEF 45X" becomes " 45X", then "45X",
                                ' then "45". A value with no non-space text after its sixth
                                ' character makes a Remove call throw, the catch adds nothing, and
                                ' later numbers then sit one position earlier than their dates.
                                Narration_ST = Narration_ST.Remove(0, 6)
                                Narration_ST = Narration_ST.Trim.Remove(Narration_ST.Trim.Length - 1)
                            Else
                                Narration_ST = "-"
                            End If
                            NarrationLst.Add(Narration_ST)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim myNLst3 As XmlNodeList
                    myNLst3 = envelope.SelectNodes("DSPVCHDRAMT")
                    For Each VchLed1Amt As XmlNode In myNLst3
                        Try

                            LedBal = VchLed1Amt.InnerText

                            ' Minus signs are stripped from debit amounts, so "-1500.00" is stored
                            ' as "1500.00"; credit amounts keep their text as received.
                            LedBal = LedBal.Replace("-", "")
                            LedBal1Lst.Add(LedBal)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim myNLst6 As XmlNodeList
                    myNLst6 = envelope.SelectNodes("DSPVCHCRAMT")
                    For Each vchled3 As XmlNode In myNLst6

                        Try
                            StrValue = vchled3.InnerText

                            LedBal2Lst.Add(StrValue)
                        Catch ex As Exception

                        End Try
                    Next


                    ' Rows are driven by the date count. If the type list is shorter, its Item
                    ' call throws, and the outer catch lists the ledger in NoRecord_All while
                    ' keeping rows already added. The cell assignments below each have their own
                    ' Try, so a short list there only leaves that cell empty.
                    For VchLed1Amt1 As Integer = 0 To myNLst1.Count - 1
                        Dim getVchType As String = Vchlednarrexplosion1_Lst.Item(VchLed1Amt1).ToString
                        ' Only vouchers whose type text is exactly "Rcpt", compared
                        ' case-sensitively, become grid rows.
                        If getVchType = "Rcpt" Then

                            ' Rows.Add appends one row, and RowCount - 1 addresses it for cells 0
                            ' to 6: date, ledger name, account, type, number, debit, credit.
                            DGV_LedVch_Summary.Rows.Add()
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = VchLed1DtLst.Item(VchLed1Amt1)
                            Catch ex As Exception

                            End Try
                            Try
                                ' Only "&amp;" is turned back. Other character references, such as
                                ' &#194;, stay in the ledger name cell.
                                Ledger = Ledger.Replace("&amp;", "&")
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = vchled1LnLst.Item(VchLed1Amt1)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = Vchlednarrexplosion1_Lst.Item(VchLed1Amt1)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = NarrationLst.Item(VchLed1Amt1)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = LedBal1Lst.Item(VchLed1Amt1)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = LedBal2Lst.Item(VchLed1Amt1)
                            Catch ex As Exception

                            End Try
                        End If
                    Next
                Next

            Catch ex As Exception
                ' Any failure while loading or reading the reply records the ledger in
                ' NoRecord_All, using Ledger as it stands at that moment: escaped, or with "&amp;"
                ' already turned back if a row was written.
                NoRecord_All.Add(Ledger)
                GlobalVariable1.EndProgressBar()
            End Try
        Next

        ' The branch depends on the grid after all ledgers. With zero receipt rows in total, a
        ' single placeholder sheet is written; otherwise one sheet holds every ledger's rows.
        If DGV_LedVch_Summary.RowCount = 0 Then
            GlobalVariable1.EndProgressBar()

            Dim CombinSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim GetFName As String = GlobalVariable1.GFName
            Try
                ' The sheet is named "Vch_" plus whatever ListOfSheetNames returns for GFName. If
                ' renaming throws, for instance for a name longer than Excel's 31-character limit
                ' or one already in use, the sheet keeps Excel's default name.
                SheetFileName = GlobalVariable1.ListOfSheetNames(GetFName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' The placeholder text goes in A1 of the new sheet and is bolded, with no header row,
            ' sort or filter.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
        Else
            ' Validation is reset to "No" here, clearing any "Yes" left by an empty reply for a
            ' ledger in the loop.
            Validation = "No"
            Dim CombinSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim GetFName As String = GlobalVariable1.GFName
            Try
                SheetFileName = GlobalVariable1.ListOfSheetNames(GetFName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            Dim columnindex As Integer = 0
            For columnindex = 0 To DGV_LedVch_Summary.Columns.Count - 1
                ' Row 1 gets the grid's header texts, one per column starting at A, which is why
                ' the paste below starts at A2.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, columnindex + 1) = DGV_LedVch_Summary.Columns(columnindex).HeaderText.ToString
            Next


            Dim oSht As Object
            Dim missing As Object = Type.Missing
            Dim Str As String

            oSht = Globals.ThisAddIn.Application.ActiveSheet
            oSht.Range("A1").EntireRow.Font.Bold = True

            'To Select DGV Complete Column and Copy to the Clipboard
            DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            ' SelectAll combined with EnableWithoutHeaderText makes GetClipboardContent return
            ' every cell as tab-separated rows without a header line. The Unicode text form keeps
            ' accented letters intact on the clipboard.
            DGV_LedVch_Summary.SelectAll()
            Str = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(
            DataFormats.UnicodeText), String)
            Clipboard.SetText(Str, TextDataFormat.UnicodeText)

            ''To paste the Clipboard contents in an Excel sheet at runtime.
            oSht.Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & (DGV_LedVch_Summary.RowCount + 1)).Select()
            ' The paste fills the selection made just above, from A2 to the last grid column at
            ' row RowCount + 1; with 10 grid rows the block ends on row 11.
            oSht.Paste()
            Clipboard.Clear()
            releaseObject1(oSht)


            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
            ' header row stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Any used column wider than 80 after autofit is capped at 80 and set to wrap. An
            ' autofit width of 120 becomes 80 with wrapped text, while a width of 60 is left
            ' alone.
            For n = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, n + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, n + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, n + 1).select
            Next

            GlobalVariable1.FreezeHeaderRow() 'Function Calling

            If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                Exit Sub
            End If

            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            ' Removing the text CDate(' and then ') from column A strips the wrapper added when
            ' dates were read. xlPart matches it inside each cell, so a cell reading CDate('X')
            ' ends as X.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Try
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                ' Column A (date) is right-aligned, B to D (ledger, account, type) left-aligned,
                ' and E to G (number, debit, credit) right-aligned. EntireColumn applies each
                ' setting to whole columns, header included.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select
                ' Debit and credit fill columns F and G, so the Comma number style is applied
                ' there.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                ' The header row ends up left-aligned, replacing the centring applied during the
                ' earlier formatting.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception

            End Try


            Try
                ' Rows whose type cell in column D is blank are deleted. SpecialCells throws when
                ' D has no blank cell in the used range, and the catch then skips the deletion.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            'Sort
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' The sort is applied through the worksheet that LedgerName1 names, while its key
                ' ranges come from Application.Range and so refer to the active sheet. If no sheet
                ' has that name, the catch skips the whole sort. Keys are column A, then D, then
                ' E, all ascending, with row 1 treated as the header.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576", Type.Missing), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576", Type.Missing), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576", Type.Missing), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576", Type.Missing))
                    .Header = XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                    .SortMethod = XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception

            End Try
            Try
                If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ' The active sheet's name is stored in ActShtName before
                    ' AddingParentAndPrimaryGroup runs; that call happens only when at least one
                    ' of the two boxes is ticked.
                    GlobalVariable1.ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    AddingParentAndPrimaryGroup()
                End If

            Catch ex As Exception

            End Try


            ' When the primary-group box is unticked, columns headed "CorrLN_PrimaryGroup" and
            ' "LN_PrimaryGroup" are removed if row 1 has them; the parent pair below works the
            ' same way.
            If Not Chk_PrimaryGroup.Checked = True Then
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    ' Find with xlWhole needs the entire header text to match, so
                    ' "LN_PrimaryGroup" does not hit "CorrLN_PrimaryGroup". When nothing matches,
                    ' Find returns Nothing, the Select throws, and the catch leaves the sheet
                    ' unchanged.
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:= _
                        Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select


                    ' The found cell's address is passed through REMOVEALPHA, and the result is
                    ' used as both ends of the Columns range that is deleted.
                    Dim strAddress2 As String = Globals.ThisAddIn.Application.Selection.Address
                    strAddress2 = GlobalVariable1.REMOVEALPHA(strAddress2)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(strAddress2 & ":" & strAddress2 & "").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:= _
                         Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select


                    Dim strAddress2 As String = Globals.ThisAddIn.Application.Selection.Address
                    strAddress2 = GlobalVariable1.REMOVEALPHA(strAddress2)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(strAddress2 & ":" & strAddress2 & "").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try
            End If

            ' Same removal for the "CorrLN_Parent" and "LN_Parent" headers when the parent box is
            ' unticked.
            If Not Chk_Parent.Checked = True Then
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:= _
                         Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select


                    Dim strAddress2 As String = Globals.ThisAddIn.Application.Selection.Address
                    strAddress2 = GlobalVariable1.REMOVEALPHA(strAddress2)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(strAddress2 & ":" & strAddress2 & "").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:= _
                         Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select


                    Dim strAddress2 As String = Globals.ThisAddIn.Application.Selection.Address
                    strAddress2 = GlobalVariable1.REMOVEALPHA(strAddress2)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(strAddress2 & ":" & strAddress2 & "").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try
            End If

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Selection.AutoFilter toggles filtering for the region around A1, so on this new
                ' sheet it turns filter buttons on in the header row.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try
            Try
                ' The fallback file read after a failed parse is removed only in this export
                ' branch; the "No Records Found" branch leaves it in place.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
End Class
