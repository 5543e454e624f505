' Requests each checked ledger's vouchers for one financial year from the accounting server as
' XML, turns each response into rows of the DGV_LedVch_Summary grid, and then pastes the whole
' grid into a new Excel worksheet shaped into a list of "Pymt" vouchers. Ledger names are escaped
' into XML before sending, and characters the response lost are put back by matching the entity
' used in the name. Rows build up in the grid across all ledgers, and only after the loop is one
' sheet built, sorted, cut down to rows with a debit amount and trimmed of optional group columns.
' Form fields such as Ledger, RequestXML, Validation and NoRecord_All, together with the
' clipboard, carry state between the steps.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.IO
Imports System.Reflection
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports System.Xml
Imports PRISAREX_Tab
Imports PRISAREX_GRD
Imports PRISAREX_PF
Imports WinExcel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ' -----------  Tally Request Functions  ------------------------------
    Private Sub ListOfLedgersDetails4LedgersRcptAcsInPymt()
        ' Screen updating stays off for the whole run. With alerts off, the sheet and row
        ' deletions further down go through without Excel asking for confirmation.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try ' Select All Listed Ledgers 
            ' The loop below walks CheckedItems, so whatever this call leaves checked decides
            ' which ledgers are requested. Any error here is ignored and the current checks are
            ' used as they are.
            SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception
        End Try

        ' The grid is cleared once, before the loop, so rows from every ledger build up in it and
        ' are exported together after the loop ends.
        DGV_LedVch_Summary.Rows.Clear()
        DGV_LedVch_Summary.DataSource = Nothing

        StartProgressBar1()

        Dim StrResult As String = Nothing
        RequestXML = Nothing

        Dim oSheet As Object

        ' Ledger is a form field rather than a local, so each pass overwrites it with the next
        ' checked name. That escaped value is also what other members see through
        ' SelectedLedgerName.
        For Each item In Chk_ListOfLedgers.CheckedItems : Ledger = item.ToString

            ' The ledger name goes straight into the request XML, so "&" has to become "&amp;" and
            ' some accented letters become numeric character references. Each check below runs in
            ' turn, so every listed character the name contains is rewritten. The response chain
            ' at 207 tests the same entities in the same order, so the two lists must be kept in
            ' step.
            If Ledger.Contains("&") Then
                Try
                    ' The ampersand has to be escaped before any other rewrite. If it ran later,
                    ' the "&" inside "&lt;" or "&#194;" would be escaped again and become
                    ' "&amp;#194;".
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try
            End If
            ' This runs after the ampersand step, so the "&" of "&lt;" and "&gt;" is not escaped a
            ' second time.
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
            If Ledger.Contains("""") Then
                Try
                    ' The appended empty string changes nothing, so every double quote is simply
                    ' dropped from the name and is not escaped.
                    Ledger = Ledger.Replace("""" & "", "")
                Catch ex As Exception
                End Try
            End If
            ' Each replacement text contains only ASCII characters, so a later check in this chain
            ' can never match text that an earlier check inserted. The order among the accented
            ' letters therefore does not change the result. For example, "Â" becomes "&#194;".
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
                ' Assigning Ledger to itself leaves the name as the earlier checks built it.
                Ledger = Ledger
            End If

            ' SelectedLedgerName receives the escaped form, for example "A&amp;B" rather than
            ' "A&B".
            SelectedLedgerName = Ledger

            Try


                ' Both radio buttons build the same envelope. It asks for the "Ledger Vouchers"
                ' report of this ledger, with voucher numbers exploded and narration not exploded.
                ' It covers "01/04/" followed by gReMinVal through "31/03/" followed by gReMaxVal,
                ' so "2022" and "2023" give the range 01/04/2022 to 31/03/2023.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" + Ledger + "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" + gReMinVal + """</ADD><ADD> SET: SVTODATE :""31/03/" + gReMaxVal + """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" + Ledger + "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" + gReMinVal + """</ADD><ADD> SET: SVTODATE :""31/03/" + gReMaxVal + """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                End If


                StrResult = Nothing
                ' No argument is passed here; the request built above is left in the RequestXML
                ' field.
                StrResult = Response_TallyRequest()

                If Ledger.Contains("&#194;") Then
                    Try
                        StrResult = StrResult.Replace("?", "Â")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "Â")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        StrResult = StrResult.Replace("?", "Ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "Ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        StrResult = StrResult.Replace("?", "Ê")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "Ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        StrResult = StrResult.Replace("?", "Ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "Ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        StrResult = StrResult.Replace("?", "Ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "Ĥ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        StrResult = StrResult.Replace("?", "Î")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "Î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        StrResult = StrResult.Replace("?", "Ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "Ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        StrResult = StrResult.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "Ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        StrResult = StrResult.Replace("?", "Ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "Ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        StrResult = StrResult.Replace("?", "Û")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "Û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        StrResult = StrResult.Replace("?", "Ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "Ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        StrResult = StrResult.Replace("?", "Ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "Ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        StrResult = StrResult.Replace("?", "Ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "Ẑ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        StrResult = StrResult.Replace("?", "â")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        StrResult = StrResult.Replace("?", "ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        StrResult = StrResult.Replace("?", "ê")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        StrResult = StrResult.Replace("?", "ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        StrResult = StrResult.Replace("?", "ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "ĥ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        StrResult = StrResult.Replace("?", "î")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        StrResult = StrResult.Replace("?", "ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        StrResult = StrResult.Replace("?", "ô")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        StrResult = StrResult.Replace("?", "ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        StrResult = StrResult.Replace("?", "û")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        StrResult = StrResult.Replace("?", "ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        StrResult = StrResult.Replace("?", "ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        StrResult = StrResult.Replace("?", "ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        StrResult = StrResult.Replace("�", "ẑ")
                    Catch ex As Exception
                    End Try
                Else
                    StrResult = StrResult.Replace("?", "")
                End If

                ' An empty envelope means the server returned nothing for this ledger. Validation
                ' is set to "Yes" and the rest of the pass, including parsing, is skipped.
                If StrResult.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"
                    Try
                        HttpReplace()

                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
                ' After this message the steps below still run for the same ledger, using whatever
                ' StrResult holds at that point.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                EndProgressBar()
            End Try

            Try
                ' This call runs again whichever branch was taken above, and any error it raises
                ' is ignored.
                HttpReplace()
            Catch ex As Exception
            End Try

            Dim str_LedVch_Details As String = Nothing
            str_LedVch_Details = RTxt_XML.Text
            ' The response text replaces the RTxt_XML value, so the response is what gets cleaned
            ' and parsed below.
            str_LedVch_Details = StrResult

            ' Worksheets.Add, given only its After argument, inserts a new sheet after the active
            ' one and makes it active. That is the sheet deleted a few steps below once the
            ' clipboard is cleared.
            Clipboard.SetText(str_LedVch_Details)
            oSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try
                Try
                    ' Carriage returns and line feeds each become one space. The exact-spacing
                    ' match further down depends on this.
                    str_LedVch_Details = str_LedVch_Details.Replace(vbCr, " ")
                Catch ex As Exception
                End Try
                Try
                    str_LedVch_Details = str_LedVch_Details.Replace(vbLf, " ")
                Catch ex As Exception
                End Try
                If str_LedVch_Details.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    str_LedVch_Details = str_LedVch_Details.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If str_LedVch_Details.Contains("</DSPVCHCRAMT>") Then
                    ' An empty VCHLEDNARREXPLOSION element is added after every closing
                    ' credit-amount tag.
                    str_LedVch_Details = str_LedVch_Details.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                If str_LedVch_Details.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    ' Where a real narration element follows the credit amount, separated by
                    ' exactly six spaces, the empty element added above is taken out again. Any
                    ' other spacing leaves both elements in the text.
                    str_LedVch_Details = str_LedVch_Details.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception
            End Try
            StrResult = str_LedVch_Details

            Try
                ' Every double quote in the response is removed and the text is trimmed.
                StrResult = StrResult.Replace("""", "").Trim
            Catch ex As Exception
            End Try

            Try
                Clipboard.Clear()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Delete
            Catch ex As Exception
            End Try

            EndProgressBar()

            processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            ' In Visual Basic, comparing a string with Nothing is also true for an empty string,
            ' so an empty response skips the entity cleanup.
            If StrResult = Nothing Then
                EndProgressBar()
            Else

                Try
                    Dim s As String = StrResult
                    ' Encoded carriage returns, line feeds and &quot; references are removed
                    ' before parsing. For example, "A&#13;&#10;B" becomes "AB".
                    Dim reg As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim res As String = reg.Replace(s, "")
                    StrResult = res
                Catch ex As Exception
                End Try

            End If

            Try
                ' Character 5 is not allowed in an XML 1.0 document, and Load would reject the
                ' text if it stayed. It is turned into a space.
                StrResult = StrResult.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try


            'Load the Tally data into XML file
            Try
                Dim xml_Response As XmlDocument = New XmlDocument()
                Try
                    ' When the in-memory parse fails, GetNewXMLFile is handed the text and the
                    ' document is read from test_Db.XML under pfFolderPath. That same file is
                    ' deleted at the end of the export branch. If the second Load also fails, the
                    ' outer Catch records the ledger as having no records.
                    xml_Response.Load(New StringReader(StrResult))
                Catch ex As Exception
                    GetNewXMLFile(StrResult)
                    xml_Response.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Try
                    ' This runs after Load, so it changes only the StrResult string and not
                    ' xml_Response.
                    StrResult = StrResult.Replace("&amp:", "&")
                Catch ex As Exception
                End Try

                ' The absolute path "/ENVELOPE" matches only the root element, so the loop below
                ' runs once. Each SelectNodes inside it then reads direct children of ENVELOPE.
                Dim nodeXML_Response As XmlNodeList = xml_Response.DocumentElement.SelectNodes("/ENVELOPE")

                Dim PaymentsDate As String = Nothing
                Dim PaymentsDate_List As New ArrayList

                Dim PaymentsLedgerAccount As String = Nothing
                Dim PaymentsLedgerAccount_List As New ArrayList

                Dim PaymentsVchTYpe As String = Nothing
                Dim PaymentsVchType_List As New ArrayList

                Dim PaymentsVchNo As String = Nothing
                Dim PaymentsVchNo_List As New ArrayList

                Dim ReceiptsAmount As String = Nothing
                Dim ReceiptsAmount_List As New ArrayList

                Dim PaymentsAmount As String = Nothing
                Dim PaymentsAmount_List As New ArrayList

                ' Each element type is gathered into its own list in document order. The lists are
                ' matched up later purely by position, so entry i of every list is taken to belong
                ' to the same voucher line.
                For Each nodeMast As XmlNode In nodeXML_Response
                    Dim nodeMast_st As Integer = Nothing
                    Dim DSPVCHDATE As XmlNodeList = nodeMast.SelectNodes("DSPVCHDATE")
                    For Each nodeDetail As XmlNode In DSPVCHDATE
                        Try
                            PaymentsDate = nodeDetail.InnerText
                            ' The date is wrapped as CDate('...'). After the grid is pasted, two
                            ' Replace calls on column A strip the wrapper again.
                            PaymentsDate = "CDate('" & PaymentsDate & "')"
                            PaymentsDate_List.Add(PaymentsDate)

                        Catch ex As Exception
                        End Try

                    Next


                    Dim DSPVCHLEDACCOUNT As XmlNodeList = nodeMast.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each nodeDetail As XmlNode In DSPVCHLEDACCOUNT
                        Try
                            PaymentsLedgerAccount = nodeDetail.InnerText
                            PaymentsLedgerAccount_List.Add(PaymentsLedgerAccount)
                        Catch ex As Exception
                        End Try

                    Next
                    Dim DSPVCHTYPE As XmlNodeList = nodeMast.SelectNodes("DSPVCHTYPE")
                    For Each nodeDetail As XmlNode In DSPVCHTYPE
                        Try

                            If nodeDetail.InnerText <> "" Then
                                PaymentsVchTYpe = nodeDetail.InnerText
                            Else
                                ' An empty voucher type is stored as "-". Because that is not
                                ' "Pymt", such entries never produce a grid row.
                                PaymentsVchTYpe = "-"
                            End If

                            PaymentsVchType_List.Add(PaymentsVchTYpe)
                        Catch ex As Exception
                        End Try

                    Next
                    Dim DSPEXPLVCHNUMBER As XmlNodeList = nodeMast.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each nodeDetail As XmlNode In DSPEXPLVCHNUMBER
                        Try
                            If nodeDetail.InnerText <> "" Then
                                PaymentsVchNo = nodeDetail.InnerText
                                ' The first six characters are dropped, the rest is trimmed, and
                                ' the last character is removed. For example, "Xxxxx 42)" becomes
                                ' "42". Text shorter than six characters makes Remove throw, and
                                ' the Catch then adds no entry for that node.
                                PaymentsVchNo = PaymentsVchNo.Remove(0, 6)
                                PaymentsVchNo = PaymentsVchNo.Trim.Remove(PaymentsVchNo.Trim.Length - 1)
                            Else
                                PaymentsVchNo = "-"
                            End If

                            PaymentsVchNo_List.Add(PaymentsVchNo)
                        Catch ex As Exception
                        End Try

                    Next

                    Dim DSPVCHDRAMT As XmlNodeList = nodeMast.SelectNodes("DSPVCHDRAMT")
                    For Each nodeDetail As XmlNode In DSPVCHDRAMT
                        Try
                            ReceiptsAmount = nodeDetail.InnerText
                            ' Every minus sign is removed from the debit amount, so "-1,500.00" is
                            ' stored as "1,500.00".
                            ReceiptsAmount = ReceiptsAmount.Replace("-", "")
                            ReceiptsAmount_List.Add(ReceiptsAmount)
                        Catch ex As Exception
                        End Try

                    Next

                    Dim DSPVCHCRAMT As XmlNodeList = nodeMast.SelectNodes("DSPVCHCRAMT")
                    For Each nodeDetail As XmlNode In DSPVCHCRAMT
                        Try
                            PaymentsAmount = nodeDetail.InnerText
                            PaymentsAmount_List.Add(PaymentsAmount)
                        Catch ex As Exception
                        End Try

                    Next


                    ' The date count sets the number of iterations, and the same index i is used
                    ' to read every list. If the type list is shorter than the date list, the
                    ' lookup throws and the outer Catch adds the ledger to NoRecord_All.
                    For i = 0 To DSPVCHDATE.Count - 1

                        Dim VchTypeValue_Check As String = PaymentsVchType_List(i).ToString

                        ' Only entries whose type is exactly "Pymt" become rows. With types
                        ' ["Rcpt", "Pymt"], only index 1 is added.
                        If VchTypeValue_Check = "Pymt" Then

                        Else
                            Continue For
                        End If


                        DGV_LedVch_Summary.Rows.Add()

                        Try
                            ' Each cell is filled inside its own Try, so a missing list entry
                            ' leaves only that cell empty and the rest of the row is still
                            ' written.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = PaymentsDate_List(i)
                        Catch ex As Exception
                        End Try
                        Try
                            ' Only "&amp;" is turned back into "&" for display. Numeric entities
                            ' added at 44 stay in the name shown in column B.
                            Ledger = Ledger.Replace("&amp;", "&")
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = PaymentsLedgerAccount_List(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = PaymentsVchType_List(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = PaymentsVchNo_List(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = ReceiptsAmount_List(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = PaymentsAmount_List(i)
                        Catch ex As Exception
                        End Try


                    Next


                Next

            Catch ex As Exception
                ' Any failure while parsing or filling rows for this ledger adds its escaped name
                ' to NoRecord_All, and the loop moves on to the next ledger.
                NoRecord_All.Add(Ledger)
                EndProgressBar()
            End Try


        Next

        ' When no ledger gave a "Pymt" row, a new sheet holding only a bold "No Records Found" in
        ' A1 is added instead.
        If DGV_LedVch_Summary.RowCount = 0 Then
            EndProgressBar()

            oSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try
                SheetFileName = ListOfSheetNames(GFName)
                ' The sheet is named "Vch_" followed by whatever ListOfSheetNames returns for
                ' GFName. If renaming fails, the default name Excel gave the sheet is kept.
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

        Else

            ' Validation is reset here, so the Validation check further down cannot end the run
            ' early.
            Validation = "No"

            oSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try
                SheetFileName = ListOfSheetNames(GFName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try

            'Assign column names as Headers of Excel Sheet
            Dim DGVRowcount As Integer = Nothing
            ' Row 1 gets the grid's header texts, one per grid column, starting at column A.
            For DGVColumncount = 0 To DGV_LedVch_Summary.Columns.Count - 1

                DGVRowcount = 0
                Globals.ThisAddIn.Application.ActiveSheet.cells(DGVRowcount + 1, DGVColumncount + 1) = DGV_LedVch_Summary.Columns(DGVColumncount).HeaderText

            Next

            oSheet = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = Missing.Value

            'Apply font-style for heading
            With oSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                Dim sel As String
                ' The grid is copied as tab-separated Unicode text without headers and pasted
                ' starting at A2, so each row lands under the headers written above.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()
                sel = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(sel, TextDataFormat.UnicodeText)

                ' In Visual Basic, + binds tighter than &, so RowCount + 1 is added before
                ' joining. Ten grid rows therefore give a range ending on row 11.
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, misValue).Select()

                .Paste()
                Clipboard.Clear()
            End With

            'Release objects
            releaseObject1(oSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


            ' Any used column wider than 80 is narrowed to 80 and set to wrap its text.
            For iCol = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1).select
            Next

            FreezeHeaderRow()

            If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                Exit Sub
            End If

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            ' Removing the "CDate('" and "')" parts leaves only the raw date text in column A. For
            ' example, "CDate('1-Apr-2022')" becomes "1-Apr-2022".
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                ' After these steps, column A and columns E to G are right-aligned, and columns B
                ' to D are left-aligned.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try


            Try
                With Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn
                    .Select()
                End With
                ' The two amount columns, F and G, take the workbook's "Comma" number style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception
            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try

            'Delete the Rows with Subtotal
            Try
                ' Rows with a blank voucher type in column D are removed. SpecialCells throws when
                ' there are no blank cells, and the Catch then leaves the sheet as it is.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try

            'Sort the rows by date, voucher type and voucher number
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' The sort is set on the worksheet named by LedgerName1, while the key ranges come
                ' from Application.Range, which refers to the active sheet. The keys are the date
                ' (A), then the voucher type (D), then the voucher number (E), with row 1 treated
                ' as the header.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order _
                    :=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order _
                    :=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order _
                    :=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = WinExcel.Constants.xlBoth ' Top to Bottom
                    .SortMethod = XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception
            End Try


            'Delete the Rows with Subtotal
            Try
                ' Rows 2 to the last used row are selected, and the filter keeps only rows whose
                ' column F, the debit amount, is blank. With the filter on, Excel deletes only the
                ' visible rows of the selection, so only rows with a debit amount remain. Column
                ' G, the credit amount, is then deleted and F is relabelled "Amount".
                Dim LastRow_SubTotal As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                With Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & LastRow_SubTotal & "")
                    .Select()
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & LastRow_SubTotal & "")
                    .AutoFilter(Field:=6, Criteria1:="=")
                End With
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                With Globals.ThisAddIn.Application.ActiveSheet.Range("A1")
                    .Select()
                End With
                Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete()


                With Globals.ThisAddIn.Application.ActiveSheet.Range("F1")
                    .Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
                End With

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

            Catch ex As Exception
            End Try


            Try
                ' Parent and primary-group columns are added only when either box is checked. The
                ' active sheet's name is first saved in ActShtName.
                If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

                    AddingParentAndPrimaryGroup()
                End If
            Catch ex As Exception
            End Try

            ' When the box is unchecked, each named header is looked up in row 1 and its column
            ' deleted. If the header is absent, Find returns Nothing and .Select throws. The Catch
            ' then skips that deletion and nothing is removed.
            If Chk_PrimaryGroup.Checked = False Then
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole,
                   SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                    Dim Address As String = Globals.ThisAddIn.Application.Selection.Address
                    ' The Selection address passes through REMOVEALPHA, and the result is used
                    ' directly as the column reference in "X:X" form.
                    Address = REMOVEALPHA(Address)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(Address & ":" & Address & "").Delete()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole,
                   SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                    Dim Address As String = Globals.ThisAddIn.Application.Selection.Address
                    Address = REMOVEALPHA(Address)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(Address & ":" & Address & "").Delete()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
            End If

            If Chk_Parent.Checked = False Then
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole,
                   SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                    Dim Address As String = Globals.ThisAddIn.Application.Selection.Address
                    Address = REMOVEALPHA(Address)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(Address & ":" & Address & "").Delete()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole,
                   SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                    Dim Address As String = Globals.ThisAddIn.Application.Selection.Address
                    Address = REMOVEALPHA(Address)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(Address & ":" & Address & "").Delete()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try

            End If

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Range.AutoFilter with no arguments toggles the filter arrows on row 1. The
                ' result therefore depends on whether the filter applied earlier is still on.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try

            Try
                ' The fallback file written when in-memory parsing failed is removed here. This
                ' branch runs only when at least one row was exported.
                If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db" & ".XML") Then ' This is to delete the Extracted file, once used . 
                    IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db" & ".XML")
                End If
            Catch ex As Exception
            End Try


        End If
    End Sub

End Class
