' For each ledger ticked in Chk_SelectLedger, the code requests that ledger's vouchers for a
' financial-year span as XML and turns the reply into rows of the DGV_Greater grid. It then copies
' the grid onto a new Excel worksheet named after the ledger. Each ledger follows one path:
' escaped name, request text, repaired reply, cleaned text, XmlDocument, parallel lists, grid
' rows, clipboard, sheet. Steps share form-level state, mainly Ledger, RequestXML, Validation and
' LedgerName1. Excel calls act on the active sheet or selection, so the order of sheet adds and
' selects matters. Label 11 closes every pass.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Win32
Imports Microsoft.Win32.TaskScheduler
Imports Mixpanel
Imports Newtonsoft.Json
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.StartPanel
Imports T_CAAT.Common_ThreadSafeObjects
Imports System.Data.SqlDbType
Imports System.Data
Imports WINCER_PF
Imports System.Windows.Input

Partial Public Class Frm_Audit_CashBankTrans
    Inherits Form
    ''' <summary>The running add-in, which this class's code reads as ThisAddIn.Application.</summary>
    Private Shared ReadOnly Property ThisAddIn As ThisAddIn
        Get
            Return Globals.ThisAddIn
        End Get
    End Property

    ''' <summary>
    ''' Runs with Excel screen updating and alerts switched off. Within this method, screen updating
    ''' is switched back on only in the failure path of the request step. DGV_Greater is cleared
    ''' here and again before each ledger is parsed, so it only ever holds the current ledger's
    ''' rows. An exception not handled by an inner Try lands in the outer Catch, which ends the
    ''' whole run and leaves any later ledgers unprocessed.
    ''' </summary>
    Private Sub VouchersInLedgers_CashReceiptGr10k()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        DGV_Greater.Rows.Clear()
        DGV_Greater.DataSource = Nothing
        Try
            StartProgressBar1()
            Dim tResponse_To_Parse As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            ' Checked items are handled one at a time. Each item's text goes into the form-level
            ' Ledger, which is rewritten below into its escaped form. It stays escaped for the
            ' request, for the repair of the reply and for the sheet naming.
            For Each selLedger In Chk_SelectLedger.CheckedItems
                Ledger = selLedger.ToString
                '' to avoid the Request XML execption in Tally, converting the Standard specific characters in Tally when Reading the Ledger Variable.
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                ' Double quotes become &quot;, so the name can sit as plain text inside the
                ' LEDGERNAME element of the request.
                If Ledger.Contains(Chr(34)) Then
                    Try
                        Ledger = Ledger.Replace(Chr(34), "&quot;")
                    Catch ex As Exception
                    End Try
                End If
                ' From here on, each listed character code n is replaced by the decimal numeric
                ' reference &#n; with the same number. The same list of codes is checked again, in
                ' the same order, when the reply is repaired further down. A code added here needs
                ' a matching branch there.
                If Ledger.Contains(ChrW(194)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(194), "&#194;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(264)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(264), "&#264;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(202)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(202), "&#202;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(284)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(284), "&#284;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(292)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(292), "&#292;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(206)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(206), "&#206;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(308)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(308), "&#308;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(212)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(212), "&#212;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(348)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(348), "&#348;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(219)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(219), "&#219;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(372)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(372), "&#372;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(374)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(374), "&#374;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(7824)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(7824), "&#7824;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(226)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(226), "&#226;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(265)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(265), "&#265;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(234)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(234), "&#234;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(285)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(285), "&#285;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(293)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(293), "&#293;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(238)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(238), "&#238;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(309)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(309), "&#309;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(244)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(244), "&#244;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(349)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(349), "&#349;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(251)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(251), "&#251;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(373)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(373), "&#373;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(ChrW(375)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(375), "&#375;")
                    Catch ex As Exception
                    End Try
                End If
                ' The final Else belongs only to this last check and changes nothing; every
                ' earlier check has already run on its own.
                If Ledger.Contains(ChrW(7825)) Then
                    Try
                        Ledger = Ledger.Replace(ChrW(7825), "&#7825;")
                    Catch ex As Exception
                    End Try
                Else
                    Ledger = Ledger
                End If
                ' NarrationExplosion is fixed at Yes, so every request sets ExplodeNarrFlag. The
                ' parse below reads narrations from VCHLEDNARREXPLOSION elements.
                Dim NarrationExplosion As String = "Yes"

                Try
                    ' Both radio options build the same request text. The period runs from 01/04
                    ' of gReMinVal to 31/03 of gReMaxVal. For example, gReMinVal '2022' and
                    ' gReMaxVal '2023' give 01/04/2022 to 31/03/2023.
                    If Rb_TallyGateway.Checked Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" + gReMinVal + """</ADD><ADD> SET: SVTODATE :""31/03/" + gReMaxVal + """</ADD><ADD> SET:ExplodeNarrFlag :""" + NarrationExplosion + """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" + gReMinVal + """</ADD><ADD> SET: SVTODATE :""31/03/" + gReMaxVal + """</ADD><ADD> SET:ExplodeNarrFlag :""" + NarrationExplosion + """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                    tResponse_To_Parse = Nothing
                    ' The reply is fetched once per ledger, right after the request text is set,
                    ' and is returned as a single string.
                    tResponse_To_Parse = GlobalVariable1.Response_TallyRequest()
                    If Ledger.Contains("&#194;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(194))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(194))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#264;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(264))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(264))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#202;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(202))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(202))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#284;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(284))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(284))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#292;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(292))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(292))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#206;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(206))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(206))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#308;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(308))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(308))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#212;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(212))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(212))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#348;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(348))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(348))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#219;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(219))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(219))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#372;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(372))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(372))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#374;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(374))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(374))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#7824;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(7824))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(7824))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#226;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(226))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(226))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#265;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(265))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(265))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#234;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(234))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(234))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#285;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(285))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(285))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#293;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(293))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(293))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#238;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(238))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(238))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#309;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(309))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(309))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#244;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(244))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(244))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#349;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(349))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(349))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#251;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(251))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(251))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#373;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(373))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(373))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#375;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(375))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(375))
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#7825;") Then
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("?", ChrW(7825))
                        Catch ex As Exception
                        End Try
                        Try
                            tResponse_To_Parse = tResponse_To_Parse.Replace("�", ChrW(7825))
                        Catch ex As Exception
                        End Try
                    Else
                        tResponse_To_Parse = tResponse_To_Parse.Replace("?", "")
                    End If
                    ' An empty ENVELOPE means the ledger returned nothing. Validation records
                    ' this, and the jump to 11 skips parsing and sheet creation. Such a ledger
                    ' gets no sheet at all, unlike a ledger whose parse yields no rows, which gets
                    ' a 'No Records Found' sheet.
                    If tResponse_To_Parse.Contains("<ENVELOPE></ENVELOPE>") Then
                        Validation = "Yes"
                        GoTo 11
                    Else
                        Validation = "No"
                    End If
                    '' to avoid the Request XML execption in Tally, re-converting the Standard specific characters in Tally when Reading the Ledger Variable.

                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' Any exception in the request block lands here, including string calls on a
                    ' reply that came back as Nothing. The handler turns screen updating back on,
                    ' shows the message and continues with the next checked ledger through label
                    ' 11.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    GoTo 11
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try

                Dim tResponse As String = Nothing
                tResponse = RTxt_XML.Text
                tResponse = tResponse_To_Parse
                ' The reply is put on the clipboard and a worksheet is added after the active
                ' sheet. Both are undone below once the text is cleaned.
                Clipboard.SetText(tResponse)
                ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=ThisAddIn.Application.ActiveWorkbook.Sheets(ThisAddIn.Application.ActiveSheet.name))
                Try
                    Try
                        ' Carriage returns and line feeds become spaces, so the reply is one line.
                        ' The six-space match two steps below depends on the whitespace left
                        ' between tags after this.
                        tResponse = tResponse.Replace(vbCr, " ")
                    Catch ex As Exception
                    End Try
                    Try
                        tResponse = tResponse.Replace(vbLf, " ")
                    Catch ex As Exception
                    End Try
                    ' Empty date elements are dropped before parsing, so they never count toward
                    ' the rows. The row count below comes from the number of DSPVCHDATE elements.
                    If tResponse.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                        tResponse = tResponse.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                    End If
                    If tResponse.Contains("</DSPVCHCRAMT>") Then
                        ' An empty narration element is inserted after every credit amount, so
                        ' each voucher has a VCHLEDNARREXPLOSION in position order. Where the
                        ' reply already has a narration right after the credit amount, separated
                        ' by exactly six spaces, the next replacement removes the inserted empty
                        ' element. The reply's own narration then takes that place.
                        tResponse = tResponse.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                    End If
                    If tResponse.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                        tResponse = tResponse.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                    End If
                Catch ex As Exception
                End Try


                tResponse_To_Parse = tResponse
                Try
                    ' Every double-quote character is removed from the text and both ends are
                    ' trimmed before parsing.
                    tResponse_To_Parse = tResponse_To_Parse.Replace(Chr(34), "").Trim()
                Catch ex As Exception
                End Try
                Try
                    Clipboard.Clear()
                Catch ex As Exception
                End Try
                Try
                    ThisAddIn.Application.DisplayAlerts = False
                    ' The temporary sheet added above is deleted here. It is the active sheet
                    ' because Worksheets.Add activates the new sheet, and DisplayAlerts off stops
                    ' Excel asking for confirmation.
                    ThisAddIn.Application.ActiveSheet.Delete()
                Catch ex As Exception
                End Try
                EndProgressBar()
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                If (tResponse_To_Parse = Nothing) Then
                    EndProgressBar()
                Else
                    Try
                        ' The encoded line breaks and &quot; entities are deleted outright, not
                        ' turned into spaces.
                        Dim patterns = "&#13;&#10;|&#10;|&#13;|&quot;"
                        Dim InputText = tResponse_To_Parse
                        ' Example: 'Paid&#13;&#10;cash' becomes 'Paidcash'. The paired reference
                        ' is listed first in the pattern, so a CR-LF pair is matched as one.
                        Dim r As Regex = New Regex(patterns, RegexOptions.Compiled)
                        Dim OutputText As String = r.Replace(InputText, "")
                        tResponse_To_Parse = OutputText
                    Catch ex As Exception
                    End Try
                End If
                Try
                    ' Character code 5 is not allowed in an XML 1.0 document and would make Load
                    ' throw, so it is turned into a space.
                    tResponse_To_Parse = tResponse_To_Parse.Replace(Chr(&H5), " ")
                Catch ex As Exception
                End Try
                ' The grid is emptied again for each ledger, so rows from the previous ledger
                ' never reach this ledger's sheet.
                DGV_Greater.Rows.Clear()
                Try
                    Dim XmlDocument As XmlDocument = New XmlDocument()
                    ' With XmlResolver set to Nothing, the document does not fetch any external
                    ' DTD or entity that the reply refers to.
                    XmlDocument.XmlResolver = Nothing
                    Try
                        ' If the text does not parse, GetNewXMLFile is given the text and the
                        ' document is loaded from test_Db.XML under pfFolderPath instead. That
                        ' file is deleted near the end of the branch that formats a sheet with
                        ' rows. If the second load also fails, the Catch at the end of this block
                        ' handles it.
                        XmlDocument.Load(New StringReader(tResponse_To_Parse))
                    Catch ex As Exception
                        GetNewXMLFile(tResponse_To_Parse)
                        XmlDocument.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    Try
                        tResponse_To_Parse = tResponse_To_Parse.Replace("&amp:", "&")
                    Catch ex As Exception
                    End Try
                    ' The absolute path matches the root element only when it is named ENVELOPE.
                    ' The voucher fields are read as direct children of that root, repeated once
                    ' per voucher. The fields of one voucher are therefore linked only by their
                    ' position in each list.
                    Dim toplevelnode As XmlNodeList = XmlDocument.DocumentElement.SelectNodes("/ENVELOPE")
                    Dim VouchDate As String = Nothing
                    Dim VouchDate_ary As New ArrayList
                    ' This local Ledger hides the form-level Ledger only inside this Try block.
                    ' The sheet naming further down still reads the escaped selected name.
                    Dim Ledger As String = Nothing
                    Dim Ledger_ary As New ArrayList
                    Dim VouchType As String = Nothing
                    Dim VouchType_ary As New ArrayList
                    Dim VouchNo As String = Nothing
                    Dim VouchNo_ary As New ArrayList
                    Dim Debit As String = Nothing
                    Dim Debit_ary As New ArrayList
                    Dim Credit As String = Nothing
                    Dim Credit_ary As New ArrayList
                    Dim Narr As String = Nothing
                    Dim Narr_ary As New ArrayList
                    For Each node As XmlNode In toplevelnode
                        Dim InnerCount As Integer = 0
                        ' A non-empty date is stored as the text CDate('...'), and the Excel
                        ' Replace calls after the paste strip that wrapper from column A. An empty
                        ' date adds nothing to its list, while the type, number and narration
                        ' lists store '-' in that case.
                        For Each subnode As XmlNode In node.SelectNodes("DSPVCHDATE")
                            Try
                                If subnode.InnerText <> "" Then
                                    VouchDate = subnode.InnerText
                                    VouchDate = "CDate('" & VouchDate & "')"
                                    VouchDate_ary.Add(VouchDate)
                                Else
                                    VouchDate = "-"
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                        ' Ledger names are stored as found, empty ones included, so this list
                        ' keeps one entry per DSPVCHLEDACCOUNT element.
                        For Each subnode As XmlNode In node.SelectNodes("DSPVCHLEDACCOUNT")
                            Try
                                Ledger = subnode.InnerText
                                Ledger_ary.Add(Ledger)
                            Catch ex As Exception
                            End Try
                        Next
                        For Each subnode As XmlNode In node.SelectNodes("DSPVCHTYPE")
                            Try
                                If subnode.InnerText <> "" Then
                                    VouchType = subnode.InnerText
                                Else
                                    VouchType = "-"
                                End If
                                VouchType_ary.Add(VouchType)
                            Catch ex As Exception
                            End Try
                        Next
                        ' The voucher-number text loses its first six characters, then is trimmed
                        ' and loses its last character. Example: 'abcdef 123)' gives ' 123)' and
                        ' then '123'. Text of six characters or fewer makes Remove throw, the
                        ' Catch skips the Add, and this list then holds fewer entries than the
                        ' others.
                        For Each subnode As XmlNode In node.SelectNodes("DSPEXPLVCHNUMBER")
                            Try
                                If subnode.InnerText <> "" Then
                                    VouchNo = subnode.InnerText
                                    VouchNo = VouchNo.Remove(0, 6)
                                    ' The index given to Remove comes from the length after Trim.
                                    VouchNo = VouchNo.Trim.Remove(VouchNo.Trim.Length - 1)
                                Else
                                    VouchNo = "-"
                                End If
                                VouchNo_ary.Add(VouchNo)
                            Catch ex As Exception
                            End Try
                        Next
                        ' Minus signs are stripped from debit amounts, so '-1500.00' is stored as
                        ' '1500.00'. Credit amounts below are kept as given.
                        For Each subnode As XmlNode In node.SelectNodes("DSPVCHDRAMT")
                            Try
                                Debit = subnode.InnerText
                                Debit = Debit.Replace("-", "")
                                Debit_ary.Add(Debit)
                            Catch ex As Exception
                            End Try
                        Next
                        For Each subnode As XmlNode In node.SelectNodes("DSPVCHCRAMT")
                            Try
                                Credit = subnode.InnerText
                                Credit_ary.Add(Credit)
                            Catch ex As Exception
                            End Try
                        Next
                        Try
                            For Each subnode As XmlNode In node.SelectNodes("VCHLEDNARREXPLOSION")
                                Try
                                    If subnode.InnerText <> "" Then
                                        Narr = subnode.InnerText
                                    Else
                                        Narr = "-"
                                    End If
                                    Narr_ary.Add(Narr)
                                Catch ex As Exception
                                End Try
                            Next
                        Catch ex As Exception
                        End Try
                        ' One grid row is added per DSPVCHDATE element, and row M takes entry M of
                        ' each list. An index past the end of a shorter list throws, and the
                        ' per-cell Catch leaves that cell empty while keeping the row. The
                        ' narration is written to both column index 6 and column index 10.
                        For M = 0 To node.SelectNodes("DSPVCHDATE").Count - 1
                            DGV_Greater.Rows.Add()
                            Try
                                DGV_Greater.Rows(DGV_Greater.RowCount - 1).Cells(0).Value = VouchDate_ary(M)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_Greater.Rows(DGV_Greater.RowCount - 1).Cells(1).Value = Ledger_ary(M)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_Greater.Rows(DGV_Greater.RowCount - 1).Cells(2).Value = VouchType_ary(M)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_Greater.Rows(DGV_Greater.RowCount - 1).Cells(3).Value = VouchNo_ary(M)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_Greater.Rows(DGV_Greater.RowCount - 1).Cells(4).Value = Debit_ary(M)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_Greater.Rows(DGV_Greater.RowCount - 1).Cells(5).Value = Credit_ary(M)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_Greater.Rows(DGV_Greater.RowCount - 1).Cells(6).Value = Narr_ary(M)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_Greater.Rows(DGV_Greater.RowCount - 1).Cells(10).Value = Narr_ary(M)
                            Catch ex As Exception
                            End Try
                        Next
                    Next
                Catch ex As Exception
                    ' A parse failure only ends the progress bar. Any rows already added stay in
                    ' the grid, and the ledger goes on to the sheet step.
                    EndProgressBar()
                End Try
                ' An empty grid means nothing was parsed for this ledger. The sheet gets "No
                ' Records Found", and GoTo 11 then moves on to the next checked ledger.
                If DGV_Greater.RowCount = 0 Then
                    EndProgressBar()
                    ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=ThisAddIn.Application.ActiveWorkbook.Sheets(ThisAddIn.Application.ActiveSheet.name))
                    Try
                        ' The &amp; and &quot; escapes are turned back into characters before the
                        ' name is cut to Excel's 31-character sheet-name limit. Substring throws
                        ' for names shorter than 31, and the Catch then keeps the whole name.
                        LedgerName1 = Ledger.Replace("&amp;", "&").Replace("&quot;", Chr(34))
                        LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)
                        LedgerName1 = LedgerName1.Replace(" ", "_")
                        Try
                            LedgerName1 = LedgerName1.Substring(0, 31)
                        Catch ex As Exception
                            LedgerName1 = LedgerName1
                        End Try
                        LedgerName1 = RemoveSpecialCharacters(LedgerName1)
                        ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                    Catch ex As Exception
                        ' This runs when naming fails, for example when a sheet with that name
                        ' already exists. The name is cut to 20 characters and given '_' plus the
                        ' current millisecond (0 to 999). So 'Cash_in_Hand' can become
                        ' 'Cash_in_Hand_457', which is at most 24 characters.
                        LedgerName1 = Ledger.Replace("&amp;", "&").Replace("&quot;", Chr(34))
                        LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)
                        LedgerName1 = LedgerName1.Replace(" ", "_")
                        Try
                            LedgerName1 = LedgerName1.Substring(0, 20)
                        Catch ex1 As Exception
                            LedgerName1 = LedgerName1
                        End Try
                        LedgerName1 = LedgerName1 & "_" & Now.Millisecond
                        LedgerName1 = RemoveSpecialCharacters(LedgerName1)
                        ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                    End Try
                    ' Every sheet made for a ledger has its name collected in
                    ' Ary_PaymentAndReceiptShtNames, whether or not it has rows.
                    Ary_PaymentAndReceiptShtNames.Add(LedgerName1)
                    ' A1 receives the bold text and the columns are auto-fitted. None of the later
                    ' sorting or column work is applied to this sheet.
                    ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ThisAddIn.Application.Selection.Font.Bold = True
                    ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                    GoTo 11
                Else
                    ThisAddIn.Application.ActiveWorkbook.Activate()
                    ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=ThisAddIn.Application.ActiveWorkbook.Sheets(ThisAddIn.Application.ActiveSheet.name))
                    ' ListOfSheetNames is called in the same Try as the naming. If it throws, the
                    ' new sheet keeps Excel's default name and no name is added to
                    ' Ary_PaymentAndReceiptShtNames.
                    Dim WBName As String = GFName
                    Try
                        SheetFileName = ListOfSheetNames(WBName)
                        Try
                            LedgerName1 = Ledger.Replace("&amp;", "&").Replace("&quot;", Chr(34))
                            LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)
                            LedgerName1 = LedgerName1.Replace(" ", "_")
                            Try
                                LedgerName1 = LedgerName1.Substring(0, 31)
                            Catch ex As Exception
                                LedgerName1 = LedgerName1
                            End Try
                            LedgerName1 = RemoveSpecialCharacters(LedgerName1)
                            ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                        Catch ex As Exception
                            LedgerName1 = Ledger.Replace("&amp;", "&").Replace("&quot;", Chr(34))
                            LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)
                            LedgerName1 = LedgerName1.Replace(" ", "_")
                            Try
                                LedgerName1 = LedgerName1.Substring(0, 20)
                            Catch ex1 As Exception
                                LedgerName1 = LedgerName1
                            End Try
                            LedgerName1 = LedgerName1 & "_" & Now.Millisecond
                            LedgerName1 = RemoveSpecialCharacters(LedgerName1)
                            ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                        End Try
                        Ary_PaymentAndReceiptShtNames.Add(LedgerName1)
                    Catch ex As Exception
                    End Try
                    Try
                        Delimiters()
                    Catch ex As Exception
                    End Try
                    Dim index As Integer = 0
                    ' Row 1 receives the HeaderText of every grid column, including columns that
                    ' the fill loop leaves empty.
                    For index = 0 To DGV_Greater.Columns.Count - 1
                        ThisAddIn.Application.ActiveSheet.cells(1, index + 1).value = DGV_Greater.Columns(index).HeaderText.ToString
                    Next
                    With ThisAddIn.Application.ActiveSheet
                        .Range("A1").EntireRow.Font.Bold = True
                    End With
                    Dim stringData As String
                    ' With EnableWithoutHeaderText, the copied text holds only the data rows,
                    ' tab-separated, because the headers were already written. The paste starts at
                    ' A2 and ends at the column that ConvertToLetter gives for ColumnCount, on row
                    ' RowCount + 1. With 50 grid rows, for example, it ends on row 51.
                    DGV_Greater.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_Greater.SelectAll()
                    stringData = TryCast(DGV_Greater.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(stringData, TextDataFormat.UnicodeText)
                    ThisAddIn.Application.ActiveSheet.Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_Greater.ColumnCount) & DGV_Greater.RowCount + 1).Select()
                    ThisAddIn.Application.ActiveSheet.Paste()
                    Clipboard.Clear()
                    releaseObject1(ThisAddIn.Application.ActiveSheet)
                    With ThisAddIn.Application.ActiveSheet
                        .Tab.ColorIndex = 33
                        .Columns.AutoFit()
                        .UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                        .UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                        .Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                        .Rows(2).Select()
                        ' Row 2 is selected before FreezePanes is set, so only row 1, the header
                        ' row, is frozen.
                        .Application.ActiveWindow.FreezePanes = True
                        .cells(1, 1).select()
                        .Cells(1, 1).EntireRow.VerticalAlignment = XlVAlign.xlVAlignCenter
                        .Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                        .cells(1, 1).entirerow.font.bold = True
                        .columns.autofit()
                    End With
                    Dim co As Integer
                    ' Any used column wider than 80 after AutoFit is capped at 80 and set to wrap,
                    ' so long narrations stay readable within a fixed width.
                    For co = 0 To ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        ThisAddIn.Application.ActiveSheet.cells(1, co + 1).entirecolumn.select()
                        If ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            ThisAddIn.Application.Selection.ColumnWidth = 80
                            ThisAddIn.Application.ActiveSheet.cells(1, co + 1).entirecolumn.WrapText = True
                        End If
                        ThisAddIn.Application.ActiveSheet.cells(1, co + 1).select()
                    Next
                End If
                ' Column A still holds the CDate('...') text from parsing, and both branches strip
                ' that wrapper. The Else branch, taken for a sheet with pasted rows, then applies
                ' the filter, alignments, number style and a two-key sort.
                If DGV_Greater.RowCount = 0 Or Validation = "Yes" Then
                    Try
                        ThisAddIn.Application.DisplayAlerts = False
                        ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                        ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Catch ex As Exception
                    End Try
                Else

                    ThisAddIn.Application.DisplayAlerts = False
                    ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                    ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Try
                        HormoniseColName()
                    Catch ex As Exception
                    End Try
                    Try
                        ThisAddIn.Application.Range("A1").Select()
                        ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception
                    End Try
                    ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Try
                        ' Alignment is set for whole columns: A right, B and C left, D to F right,
                        ' G and H left.
                        ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        ThisAddIn.Application.Selection.entirecolumn.select()
                        ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                        ThisAddIn.Application.Selection.entirecolumn.select()
                        ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                        ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                        ThisAddIn.Application.Selection.entirecolumn.select()
                        ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        ThisAddIn.Application.ActiveSheet.Range("G2:H2").Select()
                        ThisAddIn.Application.Selection.entirecolumn.select()
                        ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                        ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception
                    End Try
                    Try
                        ' Columns E and F get Excel's built-in Comma style, which shows the
                        ' amounts with thousands separators.
                        ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                        ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try
                    Try
                        ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        ThisAddIn.Application.Selection.EntireRow.Select()
                        ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                        ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception
                    End Try
                    Try
                    Catch ex As Exception
                    End Try
                    ' The sort covers the whole sheet, with row 1 as the header, ordered by column
                    ' A and then column E, both ascending. Worksheets(LedgerName1) refers to the
                    ' sheet just named for this ledger.
                    Try
                        ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                        ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:= _
                       XlSortDataOption.xlSortNormal)
                        ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:= _
                        XlSortDataOption.xlSortNormal)
                        With ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                            .SetRange(ThisAddIn.Application.Range("A1:XFD1048576"))
                            .Header = XlYesNoGuess.xlYes
                            .MatchCase = False
                            .Orientation = Excel.Constants.xlTopToBottom
                            .SortMethod = XlSortMethod.xlPinYin
                            .Apply()
                        End With
                    Catch ex As Exception
                    End Try
                    Try
                        ' test_Db.XML, which is written only when the reply needed the file-based
                        ' fallback, is removed once this ledger's sheet is formatted.
                        If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                            System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                        End If
                    Catch ex As Exception
                    End Try

                End If
                Try
                    ' Rows whose column C is blank are deleted. SpecialCells raises an error when
                    ' it finds no blank cells, and the Catch then leaves the sheet unchanged.
                    ThisAddIn.Application.ActiveSheet.Columns("C").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception
                End Try
                ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Try
                    HormoniseColName()
                Catch ex As Exception
                End Try
                FreezeHeaderRow()
                Try
                    Delete_EmptyColumns()
                Catch ex As Exception
                End Try
                ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                ' The first AutoFilter call turns the filter off and the second turns it on again.
                ' The filter then spans the sheet as it stands after the row and column deletes.
                Try
                    ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ThisAddIn.Application.Selection.AutoFilter()
                    ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try
                Dim SheetName As String
                Dim LastRowNumber As Integer
                Dim NewLastRowNumber As String
                Dim cellsRangeStorage() As String
                ' UsedRange.Address gives text such as $A$1:$K$51. Removing the dollar signs and
                ' splitting on ':' leaves K51 as the last cell, so A1:K51 is selected. A
                ' single-cell used range has no ':', the index throws and the sort is skipped. The
                ' sort keys are column A and then column D.
                Try
                    SheetName = ThisAddIn.Application.ActiveSheet.Name()
                    LastRowNumber = ThisAddIn.Application.ActiveSheet.UsedRange.Rows.count()
                    NewLastRowNumber = ThisAddIn.Application.ActiveSheet.UsedRange.Address 'gets the usedcell address
                    NewLastRowNumber = NewLastRowNumber.Replace("$", "")
                    cellsRangeStorage = NewLastRowNumber.Split(":")
                    ThisAddIn.Application.ActiveSheet.Range("A1:" + cellsRangeStorage(1).ToString).Select()
                    ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).AutoFilter.Sort.SortFields.Clear()
                    ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).AutoFilter.Sort.SortFields.Add(Key:=ThisAddIn.Application.ActiveSheet.Range("A2:A" & LastRowNumber), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).AutoFilter.Sort.SortFields.Add(Key:=ThisAddIn.Application.ActiveSheet.Range("D2:D" & LastRowNumber), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    With ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).AutoFilter.Sort
                        .Header = XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlTopToBottom
                        .SortMethod = XlSortMethod.xlPinYin
                        .Apply()
                    End With
                Catch ex As Exception
                End Try
                ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' LcnTo keeps the used row count from before the OB and CB rows are moved. Moving
                ' a row by cut and insert does not change the row count, so LcnTo still marks the
                ' last data row afterwards.
                Dim LcnTo As Integer = ThisAddIn.Application.ActiveSheet.UsedRange.Rows.count()
                Try
                    Try
                        ' The first whole-cell match of 'OB' in column C is moved to row 2,
                        ' directly under the headers. The found cell's address is passed through
                        ' REMOVENUMERICAadhar, and the result is used as a row number; '2' means
                        ' the row is already in place. When nothing matches, Find returns Nothing,
                        ' Select throws and the Catch skips the move.
                        ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                        ThisAddIn.Application.Selection.Find(What:="OB", After:=ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, _
                            SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                        Dim aadhaarFound As String = ThisAddIn.Application.Selection.Address
                        aadhaarFound = REMOVENUMERICAadhar(aadhaarFound)
                        If aadhaarFound = "2" Then
                        Else
                            ThisAddIn.Application.ActiveSheet.Rows(aadhaarFound & ":" & aadhaarFound).Select()
                            ThisAddIn.Application.Selection.Cut()
                            ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()
                            ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown)
                        End If
                        ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try

                    Try
                        ' The 'CB' row is cut and inserted above row LcnTo + 1, which puts it on
                        ' row LcnTo, the last data row. Example: with LcnTo 51 and CB on row 30,
                        ' rows 31 to 51 move up one and CB ends on row 51.
                        ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                        ThisAddIn.Application.Selection.Find(What:="CB", After:=ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, _
                            SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                        Dim aadhaarFound As String = ThisAddIn.Application.Selection.Address
                        aadhaarFound = REMOVENUMERICAadhar(aadhaarFound)
                        ThisAddIn.Application.ActiveSheet.Rows(aadhaarFound & ":" & aadhaarFound).Select()
                        ThisAddIn.Application.Selection.Cut()
                        ThisAddIn.Application.ActiveSheet.Rows(LcnTo + 1 & ":" & LcnTo + 1).Select()
                        ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown)
                        ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try
                    Try
                        ' Only when the OB row now heads the data (type "OB" in C2) do the labels "OB"
                        ' and "CB" go into column B of the first and last data rows, and their G and
                        ' H cells are cleared; otherwise those rows are vouchers and stay as they are.
                        If ThisAddIn.Application.ActiveSheet.Range("C2").Value <> "OB" Then Exit Try
                        ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                        ThisAddIn.Application.ActiveCell.FormulaR1C1 = "OB"
                        ThisAddIn.Application.ActiveSheet.Range("B2").HorizontalAlignment = XlHAlign.xlHAlignLeft
                        ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                        ThisAddIn.Application.Selection.ClearContents()
                        ThisAddIn.Application.ActiveSheet.Range("H2").Select()
                        ThisAddIn.Application.Selection.ClearContents()
                        ThisAddIn.Application.ActiveSheet.Range("B" & LcnTo).Select()
                        ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CB"
                        ThisAddIn.Application.ActiveSheet.Range("B" & LcnTo).HorizontalAlignment = XlHAlign.xlHAlignLeft
                        ThisAddIn.Application.ActiveSheet.Range("G" & LcnTo).Select()
                        ThisAddIn.Application.Selection.ClearContents()
                        ThisAddIn.Application.ActiveSheet.Range("H" & LcnTo).Select()
                        ThisAddIn.Application.Selection.ClearContents()
                    Catch ex As Exception
                    End Try
                    Try
                        ' A CumTotal column is inserted at G, which moves the old G and later
                        ' columns one place right. G2 is E2 minus F2, and each later row adds its
                        ' own E minus F to the total above. With E2 1000, F2 0, E3 0 and F3 300,
                        ' G2 is 1000 and G3 is 700. The fill stops at LstRowCN, the row before the
                        ' last used row; when that is row 3, the formula in G3 already covers it.
                        Dim LstRowCN As Integer = ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
                        LstRowCN = LstRowCN - 1
                        ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
                        ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                        ThisAddIn.Application.ActiveSheet.Range("G1").Select()
                        ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CumTotal"
                        ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                        ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
                        ThisAddIn.Application.ActiveSheet.Range("G3").Select()
                        ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=R[-1]C+RC[-2]-RC[-1]"
                        ThisAddIn.Application.ActiveSheet.Range("G3").Select()
                        If LstRowCN = 3 Then

                        Else
                            ThisAddIn.Application.Selection.AutoFill(Destination:=ThisAddIn.Application.ActiveSheet.Range("G3:G" & LstRowCN))
                        End If
                        ' The formulas are replaced by their values. The column cuts and deletes
                        ' that follow then move plain numbers rather than references to
                        ' neighbouring cells.
                        ThisAddIn.Application.ActiveSheet.Range("G2:G" & LstRowCN).Select()
                        ThisAddIn.Application.Selection.Copy()
                        ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                        ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                        ThisAddIn.Application.CutCopyMode = False
                        ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.AutoFit()
                    Catch ex As Exception
                    End Try
                    Try
                        ' Columns J and K are deleted. The column that then sits in J is headed
                        ' Narration and moved in front of G, which shifts CumTotal to H. The next
                        ' block moves H back in front of G, so the final order is CumTotal in G
                        ' and Narration in H.
                        ThisAddIn.Application.ActiveSheet.Columns("J:K").Delete()
                        ThisAddIn.Application.ActiveSheet.Range("J1").Select()
                        ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Narration"
                        ThisAddIn.Application.ActiveSheet.Columns("J:J").Select()
                        ThisAddIn.Application.Selection.Cut()
                        ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
                        ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)
                        ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try
                    Try
                        ThisAddIn.Application.ActiveSheet.Columns("H:H").Select()
                        ThisAddIn.Application.Selection.Cut()
                        ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
                        ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)
                        ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try
                    ' Rows 2 to the last used row are selected, and column B is filtered to
                    ' Opening Balance or Closing balance. Deleting the selection while the filter
                    ' is on removes the rows the filter shows. ShowAllData then brings back the
                    ' remaining rows.
                    Try
                        Dim LstRowCN1 As Integer = ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
                        ThisAddIn.Application.ActiveSheet.Rows("2:" & LstRowCN1).Select()
                        ThisAddIn.Application.ActiveSheet.Range("$A$1:$J$" & LstRowCN1).AutoFilter(Field:=2, Criteria1:= _
                            "=Opening Balance", Operator:=XlAutoFilterOperator.xlOr, Criteria2:= _
                            "=Closing balance")
                        ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                        ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        ThisAddIn.Application.ActiveSheet.ShowAllData()
                    Catch ex As Exception
                    End Try
                    ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
11:
                ' Label 11 is where an empty reply, a failed request or a ledger with no rows
                ' lands, so the progress bar ends for every ledger either way.
                EndProgressBar()
            Next

            Try
                ' After the loop, HormoniseColName, EmpRow and AutoFit run once more, on whichever
                ' sheet is active. That is the sheet of the last ledger that produced one.
                HormoniseColName()
            Catch ex As Exception
            End Try
            Try
                EmpRow()
            Catch ex As Exception
            End Try

            ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

            ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            'there is possibility of exception if the Voucher in Tally contains Zero (0) country, state, Pincode, hence the process is stopped.
        End Try
        ' The progress bar is also ended here after the loop, including when an exception stops
        ' the run early.
        EndProgressBar()
    End Sub
End Class
